' Extends the base entity with account, address, phone, delivery and status fields and carries the
' whole object through custom ISerializable serialization. Writing runs the base first, which
' stores its fields under prefixed keys; this class then adds its own fields under bare field
' names and calls an empty hook. Reading mirrors this: the base constructor loads the prefixed
' keys, then this constructor scans the same SerializationInfo and claims only the bare names. The
' two sides stay compatible only while both key lists use the same spelling and the same value
' types.
Imports System
Imports System.Runtime.Serialization

''' ****************************************************************************
''' <summary>
''' class used to represent DORVODOR_LANLAREL_entity 
''' </summary>
''' <remarks>
''' </remarks>
''' ****************************************************************************
<Serializable()> Public Class DORVODOR_LANLAREL_Entity
	Inherits DORVODOR_LANLAREL_EntityLite

	'/* **** implementation of ISerializable interface **** */

#Region "Implementation of ISerializable interface..."

  '/* -----------------------------------------------------
  '/* New()
  '/* 
  '/* Purpose: deserializing constructor
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ----------------------------------------------------- */
  Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    ' The prefix passed here must match the one passed to MyBase.GetObjectData below. The base
    ' reads only keys that begin with "DORVODOR_LANLAREL_EntityLite+", so a mismatch leaves every base
    ' field at its default and raises no error. This call runs before this class's field
    ' initializers, so base fields are loaded first and derived fields start from their declared
    ' defaults.
    MyBase.New(si, ctx, "DORVODOR_LANLAREL_EntityLite")

    'set the object version number when created (deserialized)
    iObjectVersionDerived = 0

    'load the values that were serialized from the collection into the object
    Dim enumSerializationInfo As SerializationInfoEnumerator
    ' Scanning the entries, rather than calling GetString for each expected key, means a key
    ' missing from the stream is skipped instead of raising SerializationException. A field absent
    ' from an older stream therefore keeps its declared default, an empty string or False.
    enumSerializationInfo = si.GetEnumerator()
    Do While enumSerializationInfo.MoveNext()
      ' The base's prefixed keys, and any key this class does not know, fall through every Case
      ' and are ignored. Matching is exact and case-sensitive, so each Case string must equal its
      ' AddValue name in GetObjectData character for character; changing the spelling on one side
      ' alone silently drops that field.
      Select Case enumSerializationInfo.Name
        ' This overrides the 0 set above. GetObjectData always writes this key, so a stream from
        ' this class restores the stored number: an object built in code with 1 comes back as 1,
        ' and 0 remains only when the key is absent.
        Case "iObjectVersionDerived" : iObjectVersionDerived = si.GetInt32("iObjectVersionDerived")
        Case "sAccountNumber" : sAccountNumber = si.GetString("sAccountNumber")
        Case "sAccountType" : sAccountType = si.GetString("sAccountType")
        Case "sAddress1" : sAddress1 = si.GetString("sAddress1")
        Case "sAddress2" : sAddress2 = si.GetString("sAddress2")
        Case "sCellPhone" : sCellPhone = si.GetString("sCellPhone")
        Case "sCity" : sCity = si.GetString("sCity")
        Case "sCountry" : sCountry = si.GetString("sCountry")
        Case "sDefaultEntityCollectionId" : sDefaultEntityCollectionId = si.GetString("sDefaultEntityCollectionId")
        Case "sDescription" : sDescription = si.GetString("sDescription")
        Case "sDuplicateKey" : sDuplicateKey = si.GetString("sDuplicateKey")
        Case "sElectronicDeliveryAccount" : sElectronicDeliveryAccount = si.GetString("sElectronicDeliveryAccount")
        Case "sElectronicDeliveryFormat" : sElectronicDeliveryFormat = si.GetString("sElectronicDeliveryFormat")
        Case "sElectronicDeliveryMethod" : sElectronicDeliveryMethod = si.GetString("sElectronicDeliveryMethod")
        Case "sExternalId" : sExternalId = si.GetString("sExternalId")
        Case "sFax" : sFax = si.GetString("sFax")
        Case "sFolderID" : sFolderID = si.GetString("sFolderID")
        ' This is the only Boolean in the list, so it is read with GetBoolean to match the Boolean
        ' written by AddValue; every other field here is a string.
        Case "bIsPublic" : bIsPublic = si.GetBoolean("bIsPublic")
        Case "sLoginName" : sLoginName = si.GetString("sLoginName")
        Case "sOccupation" : sOccupation = si.GetString("sOccupation")
        Case "sParentEntityId" : sParentEntityId = si.GetString("sParentEntityId")
        Case "sPaymentPreference" : sPaymentPreference = si.GetString("sPaymentPreference")
        Case "sPostalCode" : sPostalCode = si.GetString("sPostalCode")
        Case "sPrintDeliveryAccount" : sPrintDeliveryAccount = si.GetString("sPrintDeliveryAccount")
        Case "sPrintDeliveryMethod" : sPrintDeliveryMethod = si.GetString("sPrintDeliveryMethod")
        Case "sRegion" : sRegion = si.GetString("sRegion")
        Case "sStatus" : sStatus = si.GetString("sStatus")
        ' This is the last field read. NewHelper runs only after every entry has been scanned, so
        ' a custom step there sees the fields of both classes already loaded.
        Case "sWorkPhone" : sWorkPhone = si.GetString("sWorkPhone")
      End Select
    Loop

    '/* custom deserialization processing */
    NewHelper(si, ctx)
  End Sub

  '/* -----------------------------------------------------
  '/* GetObjectData()
  '/* 
  '/* Purpose: serialization method
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ----------------------------------------------------- */
  <Security.Permissions.SecurityPermissionAttribute(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Overrides Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    ' Calling the three-argument overload makes the base write its fields under the
    ' "DORVODOR_LANLAREL_EntityLite+" prefix; the two-argument form would write them unprefixed. The
    ' prefix keeps base and derived keys apart. AddValue throws SerializationException on a
    ' repeated name, so a derived key equal to a base key would otherwise break serialization. The
    ' call also leaves the prefix stored on this instance.
    MyBase.GetObjectData(si, ctx, "DORVODOR_LANLAREL_EntityLite")

    '/* add values for serialization */
    With si
      ' Keys are the bare field names. The base has already added its keys with the prefix, so
      ' these do not collide with them unless a name here itself starts with that prefix. Each
      ' name must stay identical to its Case in the deserializing constructor.
      .AddValue("iObjectVersionDerived", iObjectVersionDerived)
      .AddValue("sAccountNumber", sAccountNumber)
      .AddValue("sAccountType", sAccountType)
      .AddValue("sAddress1", sAddress1)
      .AddValue("sAddress2", sAddress2)
      .AddValue("sCellPhone", sCellPhone)
      .AddValue("sCity", sCity)
      .AddValue("sCountry", sCountry)
      .AddValue("sDefaultEntityCollectionId", sDefaultEntityCollectionId)
      .AddValue("sDescription", sDescription)
      .AddValue("sDuplicateKey", sDuplicateKey)
      .AddValue("sElectronicDeliveryAccount", sElectronicDeliveryAccount)
      .AddValue("sElectronicDeliveryFormat", sElectronicDeliveryFormat)
      .AddValue("sElectronicDeliveryMethod", sElectronicDeliveryMethod)
      .AddValue("sExternalId", sExternalId)
      .AddValue("sFax", sFax)
      .AddValue("sFolderID", sFolderID)
      ' Stored as a Boolean; the constructor's GetBoolean call depends on this type.
      .AddValue("bIsPublic", bIsPublic)
      .AddValue("sLoginName", sLoginName)
      .AddValue("sOccupation", sOccupation)
      .AddValue("sParentEntityId", sParentEntityId)
      .AddValue("sPaymentPreference", sPaymentPreference)
      .AddValue("sPostalCode", sPostalCode)
      .AddValue("sPrintDeliveryAccount", sPrintDeliveryAccount)
      .AddValue("sPrintDeliveryMethod", sPrintDeliveryMethod)
      .AddValue("sRegion", sRegion)
      .AddValue("sStatus", sStatus)
      ' GetObjectDataHelper runs after the fields of both classes are in the SerializationInfo.
      ' Any extra key it adds must avoid every name used above and the prefixed base names, or
      ' AddValue throws.
      .AddValue("sWorkPhone", sWorkPhone)
    End With

    '/* custom serialization processing */
    GetObjectDataHelper(si, ctx)

  End Sub

  '/* -----------------------------------------------------
  '/* NewHelper()
  '/* 
  '/* Purpose: hook for custom deserialization actions
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ----------------------------------------------------- */
  Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

  '/* -----------------------------------------------------
  '/* GetObjectDataHelper()
  '/* 
  '/* Purpose: hook for custom serialization actions
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ----------------------------------------------------- */
  Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

#End Region

#Region " Object property declarations "

	''' <summary>
	''' Builds an instance in code. The base's parameterless constructor leaves its prefix empty and
	''' its version at 1, and this class's initializers set its own version to 1, every string to
	''' empty and IsPublic to False.
	''' </summary>
	Public Sub New()
    '/* NOTE: this function is also defined in the base proxy */
	End Sub

	''' <summary>
	''' Shows how the instance came to be: 1 when built in code, the stored number when read from a
	''' stream that carries the key, and 0 only when the stream lacks it.
	''' </summary>
	Private iObjectVersionDerived As Integer = 1
  ''' <summary>
  ''' Read-only, so only the initializer and the deserializing constructor set the version; nothing
  ''' in this class increments it.
  ''' </summary>
  Public ReadOnly Property ObjectVersionDerived() As Integer
    Get
      Return iObjectVersionDerived
    End Get
  End Property

	''' <summary>
	''' Strings start as empty rather than Nothing, so an untouched field is written to the stream
	''' as an empty string and read back the same way.
	''' </summary>
	Private sAccountNumber As String = ""
  ''' <summary>
  ''' This property and every one below pass straight through to their fields, with no validation,
  ''' trimming or null check, so whatever a caller assigns is exactly what GetObjectData writes.
  ''' </summary>
  Public Property AccountNumber() As String
    Get
      Return sAccountNumber
    End Get
    Set(ByVal Value As String)
      sAccountNumber = Value
    End Set
  End Property

	Private sAccountType As String = ""
  Public Property AccountType() As String
    Get
      Return sAccountType
    End Get
    Set(ByVal Value As String)
      sAccountType = Value
    End Set
  End Property

	Private sAddress1 As String = ""
  Public Property Address1() As String
    Get
      Return sAddress1
    End Get
    Set(ByVal Value As String)
      sAddress1 = Value
    End Set
  End Property

	Private sAddress2 As String = ""
  Public Property Address2() As String
    Get
      Return sAddress2
    End Get
    Set(ByVal Value As String)
      sAddress2 = Value
    End Set
  End Property

	Private sCellPhone As String = ""
  Public Property CellPhone() As String
    Get
      Return sCellPhone
    End Get
    Set(ByVal Value As String)
      sCellPhone = Value
    End Set
  End Property

	Private sCity As String = ""
  Public Property City() As String
    Get
      Return sCity
    End Get
    Set(ByVal Value As String)
      sCity = Value
    End Set
  End Property

	Private sCountry As String = ""
  Public Property Country() As String
    Get
      Return sCountry
    End Get
    Set(ByVal Value As String)
      sCountry = Value
    End Set
  End Property

	Private sDefaultEntityCollectionId As String = ""
  Public Property DefaultEntityCollectionId() As String
    Get
      Return sDefaultEntityCollectionId
    End Get
    Set(ByVal Value As String)
      sDefaultEntityCollectionId = Value
    End Set
  End Property

	Private sDescription As String = ""
  Public Property Description() As String
    Get
      Return sDescription
    End Get
    Set(ByVal Value As String)
      sDescription = Value
    End Set
  End Property

	Private sDuplicateKey As String = ""
  Public Property DuplicateKey() As String
    Get
      Return sDuplicateKey
    End Get
    Set(ByVal Value As String)
      sDuplicateKey = Value
    End Set
  End Property

	Private sElectronicDeliveryAccount As String = ""
  Public Property ElectronicDeliveryAccount() As String
    Get
      Return sElectronicDeliveryAccount
    End Get
    Set(ByVal Value As String)
      sElectronicDeliveryAccount = Value
    End Set
  End Property

	Private sElectronicDeliveryFormat As String = ""
  Public Property ElectronicDeliveryFormat() As String
    Get
      Return sElectronicDeliveryFormat
    End Get
    Set(ByVal Value As String)
      sElectronicDeliveryFormat = Value
    End Set
  End Property

	Private sElectronicDeliveryMethod As String = ""
  Public Property ElectronicDeliveryMethod() As String
    Get
      Return sElectronicDeliveryMethod
    End Get
    Set(ByVal Value As String)
      sElectronicDeliveryMethod = Value
    End Set
  End Property

	Private sExternalId As String = ""
  Public Property ExternalId() As String
    Get
      Return sExternalId
    End Get
    Set(ByVal Value As String)
      sExternalId = Value
    End Set
  End Property

	Private sFax As String = ""
  Public Property Fax() As String
    Get
      Return sFax
    End Get
    Set(ByVal Value As String)
      sFax = Value
    End Set
  End Property

	Private sFolderID As String = ""
  Public Property FolderID() As String
    Get
      Return sFolderID
    End Get
    Set(ByVal Value As String)
      sFolderID = Value
    End Set
  End Property

	''' <summary>
	''' Defaults to False, and stays False after reading a stream that lacks the key.
	''' </summary>
	Private bIsPublic As Boolean = False
  Public Property IsPublic() As Boolean
    Get
      Return bIsPublic
    End Get
    Set(ByVal Value As Boolean)
      bIsPublic = Value
    End Set
  End Property

	Private sLoginName As String = ""
  Public Property LoginName() As String
    Get
      Return sLoginName
    End Get
    Set(ByVal Value As String)
      sLoginName = Value
    End Set
  End Property

	Private sOccupation As String = ""
  Public Property Occupation() As String
    Get
      Return sOccupation
    End Get
    Set(ByVal Value As String)
      sOccupation = Value
    End Set
  End Property

	Private sParentEntityId As String = ""
  Public Property ParentEntityId() As String
    Get
      Return sParentEntityId
    End Get
    Set(ByVal Value As String)
      sParentEntityId = Value
    End Set
  End Property

	Private sPaymentPreference As String = ""
  Public Property PaymentPreference() As String
    Get
      Return sPaymentPreference
    End Get
    Set(ByVal Value As String)
      sPaymentPreference = Value
    End Set
  End Property

	Private sPostalCode As String = ""
  Public Property PostalCode() As String
    Get
      Return sPostalCode
    End Get
    Set(ByVal Value As String)
      sPostalCode = Value
    End Set
  End Property

	Private sPrintDeliveryAccount As String = ""
  Public Property PrintDeliveryAccount() As String
    Get
      Return sPrintDeliveryAccount
    End Get
    Set(ByVal Value As String)
      sPrintDeliveryAccount = Value
    End Set
  End Property

	Private sPrintDeliveryMethod As String = ""
  Public Property PrintDeliveryMethod() As String
    Get
      Return sPrintDeliveryMethod
    End Get
    Set(ByVal Value As String)
      sPrintDeliveryMethod = Value
    End Set
  End Property

	Private sRegion As String = ""
  Public Property Region() As String
    Get
      Return sRegion
    End Get
    Set(ByVal Value As String)
      sRegion = Value
    End Set
  End Property

	Private sStatus As String = ""
  Public Property Status() As String
    Get
      Return sStatus
    End Get
    Set(ByVal Value As String)
      sStatus = Value
    End Set
  End Property

	Private sWorkPhone As String = ""
  ''' <summary>
  ''' WorkPhone is the last field in both key lists. A new field needs a property here, an AddValue
  ''' call in GetObjectData and a matching Case in the deserializing constructor, or it will not
  ''' survive a round trip.
  ''' </summary>
  Public Property WorkPhone() As String
    Get
      Return sWorkPhone
    End Get
    Set(ByVal Value As String)
      sWorkPhone = Value
    End Set
  End Property


#End Region
End Class
