Imports System.Runtime.Serialization

''' <summary>
''' Short portal entry held by DORVODOR_LANLAREL_PortalList. Its keys use "Id" casing (sId, sOwnerId,
''' sFolderId), unlike the sID key of the owner record.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_PortalInfo
Implements ISerializable
	
	Private iObjectVersion as integer = 1
	Private sDisplayName As String = ""
	Private sFolderId As String = ""
	Private sId As String = ""
	Private sOwnerId As String = ""
	Private sStatus As String = ""
	Private sStatusDisplayName As String = ""
	
	Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		'Called when we deserialize an object into this class
	End Sub
	
	Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		'Called when we serialize the object
	End Sub
	
	'Default constructor
	Sub New()
	End Sub
	
	'Deserialization constructor for ISerializable interface
	Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		
		' Resets the initializer value of 1, so data saved without a version key reads as version
		' 0.
		iObjectVersion = 0
		Dim ose As SerializationInfoEnumerator = si.GetEnumerator
		
		' Missing keys leave fields empty, and unknown keys are skipped.
		Do While ose.MoveNext
			Select Case ose.Name
				Case "iObjectVersion"
					iObjectVersion = si.GetInt32("iObjectVersion")
				Case "sDisplayName"
					sDisplayName = si.GetString("sDisplayName")
				Case "sFolderId"
					sFolderId = si.GetString("sFolderId")
				Case "sId"
					sId = si.GetString("sId")
				Case "sOwnerId"
					sOwnerId = si.GetString("sOwnerId")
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
		' Keys must stay identical to the Case labels, because SerializationInfo names are
		' case-sensitive.
		With si
			.AddValue("iObjectVersion", iObjectVersion)
			.AddValue("sDisplayName", sDisplayName)
			.AddValue("sFolderId", sFolderId)
			.AddValue("sId", sId)
			.AddValue("sOwnerId", sOwnerId)
			.AddValue("sStatus", sStatus)
			.AddValue("sStatusDisplayName", sStatusDisplayName)
		End With
		GetObjectDataHelper(si, ctx)
	End Sub
	
	Public Property DisplayName() As String
		Get
			Return sDisplayName
		End Get
		Set(Value As String)
			sDisplayName = Value
		End Set
	End Property
	
	Public Property FolderID() As String
		Get
			Return sFolderId
		End Get
		Set(Value As String)
			sFolderId = Value
		End Set
	End Property
	
	''' <summary>
	''' The lookup in DORVODOR_LANLAREL_PortalList calls ToUpper on this value, so it must not be Nothing
	''' for entries stored there.
	''' </summary>
	Public Property ID() As String
		Get
			Return sId
		End Get
		Set(Value As String)
			sId = Value
		End Set
	End Property
	
	Public Property OwnerID() As String
		Get
			Return sOwnerId
		End Get
		Set(Value As String)
			sOwnerId = Value
		End Set
	End Property
	
	Public Property Status() As String
		Get
			Return sStatus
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
	
	Public ReadOnly Property ObjectVersion() As Integer
		Get
			Return iObjectVersion
		End Get
	End Property
	
	Public Overrides Function ToString() As String
		Return sDisplayName
	End Function
	
End Class
