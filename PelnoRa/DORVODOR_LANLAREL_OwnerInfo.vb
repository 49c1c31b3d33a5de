' Holds an owner record as ten strings plus a version number, and saves and restores them through
' ISerializable under keys equal to the field names. GetObjectData writes every field, and the
' protected constructor copies back only the keys it finds, so both key lists must change
' together. Each private helper runs last in its path, and ToString yields the display name.
Imports System.Runtime.Serialization

<Serializable()> _
Public Class DORVODOR_LANLAREL_OwnerInfo
	Implements ISerializable
	
	''' <summary>
	''' New objects get 1 from this initializer. The deserialization constructor resets it to 0
	''' first, so a stream without this key reports ObjectVersion 0.
	''' </summary>
	Private iObjectVersion as integer = 1
	''' <summary>
	''' Every string starts empty rather than Nothing, and a deserialized object keeps that empty
	''' value for any key the stream lacks.
	''' </summary>
	Private sCompanyDisplayName As String = ""
	Private sCompanyID As String = ""
	Private sCompanyName As String = ""
	Private sDisplayName As String = ""
	Private sFirstName As String = ""
	Private sFolderID As String = ""
	Private sID As String = ""
	Private sLastName As String = ""
	Private sStatus As String = ""
	Private sStatusDisplayName As String = ""
	
	''' <summary>
	''' Runs after the loop has copied in every recognised key, so code placed here sees the
	''' restored values.
	''' </summary>
	Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		'Called when we deserialize an object into this class
	End Sub
	
	''' <summary>
	''' Runs once all eleven keys are added; adding one of those names again here would make
	''' AddValue throw.
	''' </summary>
	Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		'Called when we serialize the object
	End Sub
	
	'Default constructor
	Sub New()
	End Sub
	
	'Deserialization constructor for ISerializable interface
	Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		
		iObjectVersion = 0
		Dim ose As SerializationInfoEnumerator = si.GetEnumerator
		
		' Walking the stored entries, rather than asking for each key by name, means a missing key
		' keeps its default instead of throwing, and unrecognised keys fall through the Select
		' Case unread.
		Do While ose.MoveNext
			Select Case ose.Name
				Case "iObjectVersion"
					iObjectVersion = si.GetInt32("iObjectVersion")
				Case "sCompanyDisplayName"
					sCompanyDisplayName = si.GetString("sCompanyDisplayName")
				Case "sCompanyID"
					sCompanyID = si.GetString("sCompanyID")
				Case "sCompanyName"
					sCompanyName = si.GetString("sCompanyName")
				Case "sDisplayName"
					sDisplayName = si.GetString("sDisplayName")
				Case "sFirstName"
					sFirstName = si.GetString("sFirstName")
				Case "sFolderID"
					sFolderID = si.GetString("sFolderID")
				Case "sID"
					sID = si.GetString("sID")
				Case "sLastName"
					sLastName = si.GetString("sLastName")
				Case "sStatus"
					sStatus = si.GetString("sStatus")
				Case "sStatusDisplayName"
					sStatusDisplayName = si.GetString("sStatusDisplayName")
			End Select
		Loop
		
		NewHelper(si, ctx)
	End Sub
	
	'Serializer to fulfill ISerializable interface
	Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
		' These key strings must match the Case labels in the constructor exactly; a key renamed
		' on one side only comes back as an empty string.
		With si
			.AddValue("iObjectVersion", iObjectVersion)
			.AddValue("sCompanyDisplayName", sCompanyDisplayName)
			.AddValue("sCompanyID", sCompanyID)
			.AddValue("sCompanyName", sCompanyName)
			.AddValue("sDisplayName", sDisplayName)
			.AddValue("sFirstName", sFirstName)
			.AddValue("sFolderID", sFolderID)
			.AddValue("sID", sID)
			.AddValue("sLastName", sLastName)
			.AddValue("sStatus", sStatus)
			.AddValue("sStatusDisplayName", sStatusDisplayName)
		End With
		GetObjectDataHelper(si, ctx)
	End Sub
	

	Public Property CompanyDisplayName() As String
		Get
			return sCompanyDisplayName
		End Get
		Set(Value As String)
			sCompanyDisplayName = Value
		End Set
	End Property
	
	Public Property CompanyID() As String
		Get
			return sCompanyID
		End Get
		Set(Value As String)
			sCompanyID = Value
		End Set
	End Property
	
	Public Property CompanyName() As String
		Get
			return sCompanyName
		End Get
		Set(Value As String)
			sCompanyName = Value
		End Set
	End Property
	
	Public Property DisplayName() As String
		Get
			return sDisplayName
		End Get
		Set(Value As String)
			sDisplayName = Value
		End Set
	End Property
	
	Public Property FirstName() As String
		Get
			return sFirstName
		End Get
		Set(Value As String)
			sFirstName = Value
		End Set
	End Property
	
	Public Property FolderID() As String
		Get
			return sFolderID
		End Get
		Set(Value As String)
			sFolderID = Value
		End Set
	End Property
	
	Public Property ID() As String
		Get
			return sID
		End Get
		Set(Value As String)
			sID = Value
		End Set
	End Property
	
	Public Property LastName() As String
		Get
			return sLastName
		End Get
		Set(Value As String)
			sLastName = Value
		End Set
	End Property
	
	''' <summary>
	''' Has no setter, so only the initializer or the stream sets it.
	''' </summary>
	Public ReadOnly Property ObjectVersion() As Integer
		Get
			Return iObjectVersion
		End Get
	End Property
	
	Public Property Status() As String
		Get
			return sStatus
		End Get
		Set(Value As String)
			sStatus = Value
		End Set
	End Property
	
	Public Property StatusDisplayName() As String
		Get
			return sStatusDisplayName
		End Get
		Set(Value As String)
			sStatusDisplayName = Value
		End Set
	End Property
	
	Public Overrides Function ToString() As String 
		Return DisplayName
	End Function
	
End Class
