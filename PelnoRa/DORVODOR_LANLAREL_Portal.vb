' Holds one portal's settings as eighteen strings, a version number and a Settings collection, and
' saves and restores them through ISerializable under keys equal to the field names. GetObjectData
' writes every field, and the protected constructor copies back only the keys it finds, leaving
' defaults for the rest, so the two key lists must change in step. Settings is a public field
' rather than a property; it is created with the object and replaced wholesale by the stored
' instance on deserialization. Each private helper runs last in its path, and ToString gives the
' display name.
Imports System.Runtime.Serialization

<Serializable()> _
Public Class DORVODOR_LANLAREL_Portal
	Implements ISerializable
	
	''' <summary>
	''' New objects get 1 here. The deserialization constructor resets it to 0 first, so a stream
	''' lacking this key reports ObjectVersion 0.
	''' </summary>
	Private iObjectVersion as integer = 1
	Private sAuthenticationMethod As String = ""
	Private sDefaultItemSearchId As String = ""
	Private sDefaultPrintLocationID As String = ""
	Private sDefaultProductSearchID As String = ""
	Private sDescription As String = ""
	Private sDisplayName As String = ""
	Private sEntitySearchID As String = ""
	Private sEULAFileId As String = ""
	Private sID As String = ""
	Private sLayoutID As String = ""
	Private sOwnerID As String = ""
	Private sPaymentMethods As String = ""
	Private sPortalThemeID As String = ""
	Private sPriceDisplayOption As String = ""
	Private sPriceText As String = ""
	Private sStatus As String = ""
	Private sStatusDisplayName As String = ""
	
	''' <summary>
	''' Created for every instance, so Settings.GetType in both serialization paths has an object to
	''' call on. If a caller assigns Nothing to this public field, GetObjectData throws
	''' NullReferenceException at that call.
	''' </summary>
	Public Settings as new DORVODOR_LANLAREL_NameValueCollection
	Private sBasePortalURL As String = ""
	
	''' <summary>
	''' Runs after the loop, so logic placed here sees Settings and every other recognised field
	''' already restored.
	''' </summary>
	Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		'Called when we deserialize an object into this class
	End Sub
	
	''' <summary>
	''' Runs once all twenty keys are in the SerializationInfo; reusing one of those names here
	''' would make AddValue throw.
	''' </summary>
	Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		'Called when we serialize the object
	End Sub
	
	'Default constructor
	Sub New()
	End Sub
	
	'Deserialization constructor for ISerializable interface
	Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		
		' Overrides the initializer's 1, so the version reflects only what the stream carries.
		iObjectVersion = 0
		Dim ose As SerializationInfoEnumerator = si.GetEnumerator
		
		' Iterating the stored entries means a key absent from the stream leaves its empty-string
		' or fresh-collection default, and a key this class does not know is skipped without
		' error.
		Do While ose.MoveNext
			Select Case ose.Name
				Case "iObjectVersion"
					iObjectVersion = si.GetInt32("iObjectVersion")
				Case "sAuthenticationMethod"
					sAuthenticationMethod = si.GetString("sAuthenticationMethod")
				Case "sDefaultItemSearchId"
					sDefaultItemSearchId = si.GetString("sDefaultItemSearchId")
				Case "sDefaultPrintLocationID"
					sDefaultPrintLocationID = si.GetString("sDefaultPrintLocationID")
				Case "sDefaultProductSearchID"
					sDefaultProductSearchID = si.GetString("sDefaultProductSearchID")
				Case "sDescription"
					sDescription = si.GetString("sDescription")
				Case "sDisplayName"
					sDisplayName = si.GetString("sDisplayName")
				Case "sEntitySearchID"
					sEntitySearchID = si.GetString("sEntitySearchID")
				Case "sEULAFileId"
					sEULAFileId = si.GetString("sEULAFileId")
				Case "sID"
					sID = si.GetString("sID")
				Case "sLayoutID"
					sLayoutID = si.GetString("sLayoutID")
				Case "sOwnerID"
					sOwnerID = si.GetString("sOwnerID")
				Case "sPaymentMethods"
					sPaymentMethods = si.GetString("sPaymentMethods")
				Case "sPortalThemeID"
					sPortalThemeID = si.GetString("sPortalThemeID")
				Case "sPriceDisplayOption"
					sPriceDisplayOption = si.GetString("sPriceDisplayOption")
				Case "sPriceText"
					sPriceText = si.GetString("sPriceText")
				Case "sStatus"
					sStatus = si.GetString("sStatus")
				Case "sStatusDisplayName"
					sStatusDisplayName = si.GetString("sStatusDisplayName")
					
				Case "Settings"
					' Settings.GetType takes the type of the collection the field initializer
					' already created, and the restored instance replaces that one rather than
					' being merged into it.
					Settings = DirectCast(si.GetValue("Settings", Settings.GetType), DORVODOR_LANLAREL_NameValueCollection)
				Case "sBasePortalURL"
					sBasePortalURL = si.GetString("sBasePortalURL")
			End Select
		Loop
		
		NewHelper(si, ctx)
	End Sub
	
	'Serializer to fulfill ISerializable interface
	Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
		' The key strings, not the property names, are the stream contract. For example, the key
		' is sDefaultItemSearchId while its property is DefaultItemSearchID, so a property can be
		' renamed freely, but a key changed on only one side silently comes back as its default.
		With si
			.AddValue("iObjectVersion", iObjectVersion)
			.AddValue("sAuthenticationMethod", sAuthenticationMethod)
			.AddValue("sDefaultItemSearchId", sDefaultItemSearchId)
			.AddValue("sDefaultPrintLocationID", sDefaultPrintLocationID)
			.AddValue("sDefaultProductSearchID", sDefaultProductSearchID)
			.AddValue("sDescription", sDescription)
			.AddValue("sDisplayName", sDisplayName)
			.AddValue("sEntitySearchID", sEntitySearchID)
			.AddValue("sEULAFileId", sEULAFileId)
			.AddValue("sID", sID)
			.AddValue("sLayoutID", sLayoutID)
			.AddValue("sOwnerID", sOwnerID)
			.AddValue("sPaymentMethods", sPaymentMethods)
			.AddValue("sPortalThemeID", sPortalThemeID)
			.AddValue("sPriceDisplayOption", sPriceDisplayOption)
			.AddValue("sPriceText", sPriceText)
			.AddValue("sStatus", sStatus)
			.AddValue("sStatusDisplayName", sStatusDisplayName)

			' Records the runtime type of the current collection, which the constructor's GetValue
			' later asks for again through Settings.GetType.
			.AddValue("Settings", Settings, Settings.GetType)
			.AddValue("sBasePortalURL", sBasePortalURL)
		End With
		GetObjectDataHelper(si, ctx)
	End Sub

	Public Property AuthenticationMethod() As String
		Get
			return sAuthenticationMethod
		End Get
		Set(Value As String)
			sAuthenticationMethod = Value
		End Set
	End Property
	
	Public Property DefaultItemSearchID() As String
		Get
			return sDefaultItemSearchId
		End Get
		Set(Value As String)
			sDefaultItemSearchId = Value
		End Set
	End Property
	
	Public Property DefaultPrintLocationID() As String
		Get
			return sDefaultPrintLocationID
		End Get
		Set(Value As String)
			sDefaultPrintLocationID = Value
		End Set
	End Property
	
	Public Property DefaultProductSearchID() As String
		Get
			return sDefaultProductSearchID
		End Get
		Set(Value As String)
			sDefaultProductSearchID = Value
		End Set
	End Property
	
	Public Property Description() As String
		Get
			return sDescription
		End Get
		Set(Value As String)
			sDescription = Value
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
	
	Public Property EntitySearchID() As String
		Get
			return sEntitySearchID
		End Get
		Set(Value As String)
			sEntitySearchID = Value
		End Set
	End Property
	
	Public Property EULAFileID() As String
		Get
			return sEULAFileId
		End Get
		Set(Value As String)
			sEULAFileId = Value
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
	
	Public Property LayoutID() As String
		Get
			return sLayoutID
		End Get
		Set(Value As String)
			sLayoutID = Value
		End Set
	End Property
	
	Public Property OwnerID() As String
		Get
			return sOwnerID
		End Get
		Set(Value As String)
			sOwnerID = Value
		End Set
	End Property
	
	Public Property PaymentMethods() As String
		Get
			return sPaymentMethods
		End Get
		Set(Value As String)
			sPaymentMethods = Value
		End Set
	End Property
	
	Public Property PortalThemeID() As String
		Get
			return sPortalThemeID
		End Get
		Set(Value As String)
			sPortalThemeID = Value
		End Set
	End Property
	
	Public Property PriceDisplayOption() As String
		Get
			Return sPriceDisplayOption
		End Get
		Set(Value As String)
			sPriceDisplayOption = Value
		End Set
	End Property
	
	Public Property PriceText() As String
		Get
			Return sPriceText
		End Get
		Set(Value As String)
			sPriceText = Value
		End Set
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
	
	Public ReadOnly Property ObjectVersion() As Integer
		Get
			Return iObjectVersion
		End Get
	End Property
	
	Public Overrides Function ToString() As String
		' Returns the field directly, so an object whose DisplayName was set to Nothing yields
		' Nothing here.
		Return sDisplayName
	End Function
	
End Class
