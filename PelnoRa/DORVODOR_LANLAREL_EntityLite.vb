Imports System
Imports System.Runtime.Serialization

''' ****************************************************************************
''' <summary>
''' class used to represent DORVODOR_LANLAREL_entity (base class) 
''' </summary>
''' <remarks>
''' </remarks>
''' ****************************************************************************
<Serializable()> Public Class DORVODOR_LANLAREL_EntityLite
  Implements ISerializable

  '/* This code handles whether an object has been serialized using an ancestor
  '/*  object's GetObjectData method.  To do this we define a member variable
  '/*  called sSerializationPrefix.  Prepending this prefix to a serialized
  '/*  item provides a serialization key unique to the ancestor object doing
  '/*  the serialization (e.g. DORVODOR_LANLAREL_EntityLite versus DORVODOR_LANLAREL_Entity) */

	Private iObjectVersionBase As Integer = 1
  ''' <summary>
  ''' This is empty for an instance built in code or read as a plain DORVODOR_LANLAREL_EntityLite, so its
  ''' keys have no prefix. A subclass passing its base type name sets it to
  ''' "DORVODOR_LANLAREL_EntityLite+". Example: the e-mail key is "sEmailAddress" in the first case and
  ''' "DORVODOR_LANLAREL_EntityLite+sEmailAddress" in the second, so one form cannot be read back as the
  ''' other.
  ''' </summary>
  Private sSerializationPrefix As String = ""

#Region "Implementation of ISerializable interface..."

  '/* ------------------------------------------------------------
  '/* New()
  '/* 
  '/* Purpose: deserializing constructor
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ------------------------------------------------------------- */
  Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    ' Used for a stream written by a plain DORVODOR_LANLAREL_EntityLite, whose keys carry no prefix.
    NewWorker(si, ctx)
  End Sub

  '/* ------------------------------------------------------------
  '/* Protected Sub New()
  '/* 
  '/* Purpose: deserializing constructor for base object 
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ------------------------------------------------------------- */
  Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext, ByVal sBaseTypeName As String)

    '/* set the prefix used for serialization */
    sSerializationPrefix = sBaseTypeName & "+"

    ' The prefix must be set before this call, because every Case label in NewWorker is built from
    ' it.
    NewWorker(si, ctx)

  End Sub

  ''' <summary>
  ''' Shared by both deserializing constructors. It reads only keys that start with the current
  ''' prefix. Other keys, including a subclass's own, match no case and are skipped, and an absent
  ''' key leaves its field at the initializer value. NewHelper runs after the base fields are loaded
  ''' but before any subclass field is read.
  ''' </summary>
  Private Sub NewWorker(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)

    '/* set the object version number when created (deserialized) */
    iObjectVersionBase = 0

    '/* load the values that were serialized from the collection into the object */
    Dim enumSerializationInfo As SerializationInfoEnumerator
    enumSerializationInfo = si.GetEnumerator()
    Do While enumSerializationInfo.MoveNext()
      Select Case enumSerializationInfo.Name
        ' iObjectVersionBase was just set to 0, so it stays 0 unless the stream holds this key.
        Case Me.sSerializationPrefix & "iObjectVersionBase" : iObjectVersionBase = si.GetInt32(Me.sSerializationPrefix & "iObjectVersionBase")
        Case Me.sSerializationPrefix & "sCompany" : sCompany = si.GetString(Me.sSerializationPrefix & "sCompany")
        Case Me.sSerializationPrefix & "sContactPreference" : sContactPreference = si.GetString(Me.sSerializationPrefix & "sContactPreference")
        Case Me.sSerializationPrefix & "sDisplayName" : sDisplayName = si.GetString(Me.sSerializationPrefix & "sDisplayName")
        Case Me.sSerializationPrefix & "sEmailAddress" : sEmailAddress = si.GetString(Me.sSerializationPrefix & "sEmailAddress")
        Case Me.sSerializationPrefix & "sEntityType" : sEntityType = si.GetString(Me.sSerializationPrefix & "sEntityType")
        Case Me.sSerializationPrefix & "sEntityTypeDisplayName" : sEntityTypeDisplayName = si.GetString(Me.sSerializationPrefix & "sEntityTypeDisplayName")
        Case Me.sSerializationPrefix & "sFirstName" : sFirstName = si.GetString(Me.sSerializationPrefix & "sFirstName")
        Case Me.sSerializationPrefix & "sID" : sID = si.GetString(Me.sSerializationPrefix & "sID")
        Case Me.sSerializationPrefix & "sLastName" : sLastName = si.GetString(Me.sSerializationPrefix & "sLastName")
        Case Me.sSerializationPrefix & "sLibraryId" : sLibraryId = si.GetString(Me.sSerializationPrefix & "sLibraryId")
      End Select
    Loop

    '/* custom deserialization processing */
    NewHelper(si, ctx)
  End Sub

  '/* -----------------------------------------------------
  '/* GetObjectData()
  '/* 
  '/* Purpose: serialization method for base object
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ----------------------------------------------------- */
  <Security.Permissions.SecurityPermissionAttribute(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Overridable Overloads Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
    ' This writes with whatever prefix the instance already holds. A subclass override replaces
    ' this method as the ISerializable entry point.
    GetObjectDataWorker(si, ctx)
  End Sub

  ''' <summary>
  ''' The prefix set here stays on the instance, so a later call through the two-argument overload
  ''' writes the same prefixed keys.
  ''' </summary>
  Overridable Overloads Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext, ByVal sBaseTypeName As String)

    '/* set the prefix used for serialization, note we are overriding the
    '/*  derived class setting (if this sub is being called from a subclass) */
    Me.sSerializationPrefix = sBaseTypeName & "+"
    GetObjectDataWorker(si, ctx)

  End Sub

  Private Sub GetObjectDataWorker(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    '/* add values for serialization */
    With si
      ' Keys must stay identical to the Case labels in NewWorker. A renamed key raises no error on
      ' reading; its field just keeps its default.
      .AddValue(sSerializationPrefix & "iObjectVersionBase", iObjectVersionBase)
      .AddValue(sSerializationPrefix & "sCompany", sCompany)
      .AddValue(sSerializationPrefix & "sContactPreference", sContactPreference)
      .AddValue(sSerializationPrefix & "sDisplayName", sDisplayName)
      .AddValue(sSerializationPrefix & "sEmailAddress", sEmailAddress)
      .AddValue(sSerializationPrefix & "sEntityType", sEntityType)
      .AddValue(sSerializationPrefix & "sEntityTypeDisplayName", sEntityTypeDisplayName)
      .AddValue(sSerializationPrefix & "sFirstName", sFirstName)
      .AddValue(sSerializationPrefix & "sID", sID)
      .AddValue(sSerializationPrefix & "sLastName", sLastName)
      .AddValue(sSerializationPrefix & "sLibraryId", sLibraryId)
    End With

    '/* custom serialization processing */
    GetObjectDataHelper(si, ctx)
  End Sub

  '/* ----------------------------------------------------------------------------
  '/* NewHelper(SerializationInfo, StreamingContext)
  '/* 
  '/* Purpose: Used to perform custom deserialization actions in addition to the
  '/*  standard actions performed by the deserializing constructor. Note that this
  '/*  function is always defined but is empty by default.
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ---------------------------------------------------------------------------- */
  Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

  '/* -----------------------------------------------------------------------------
  '/* GetObjectDataHelper(SerializationInfo, StreamingContext)
  '/* 
  '/* Purpose:  Used to perform custom serialization actions in addition to the
  '/*  standard actions performed by the GetObjectData method. Note that this 
  '/*  function is always defined but is empty by default. 
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ------------------------------------------------------------------- */
  Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

#End Region

#Region " Base Object property declarations "

	Public Sub New()
	End Sub

  Private sCompany As String = ""
  Public Property Company() As String
    Get
      Return sCompany
    End Get
    Set(ByVal Value As String)
      sCompany = Value
    End Set
  End Property

  Private sContactPreference As String = ""
  Public Property ContactPreference() As String
    Get
      Return sContactPreference
    End Get
    Set(ByVal Value As String)
      sContactPreference = Value
    End Set
  End Property

  Private sDisplayName As String = ""
  Public Property DisplayName() As String
    Get
      Return sDisplayName
    End Get
    Set(ByVal Value As String)
      sDisplayName = Value
    End Set
  End Property

  Private sEmailAddress As String = ""
  Public Property EmailAddress() As String
    Get
      Return sEmailAddress
    End Get
    Set(ByVal Value As String)
      sEmailAddress = Value
    End Set
  End Property

  Private sEntityType As String = ""
  Public Property EntityType() As String
    Get
      Return sEntityType
    End Get
    Set(ByVal Value As String)
      sEntityType = Value
    End Set
  End Property

  Private sEntityTypeDisplayName As String = ""
  Public Property EntityTypeDisplayName() As String
    Get
      Return sEntityTypeDisplayName
    End Get
    Set(ByVal Value As String)
      sEntityTypeDisplayName = Value
    End Set
  End Property

  Private sFirstName As String = ""
  Public Property FirstName() As String
    Get
      Return sFirstName
    End Get
    Set(ByVal Value As String)
      sFirstName = Value
    End Set
  End Property

  Private sID As String = ""
  Public Property ID() As String
    Get
      Return sID
    End Get
    Set(ByVal Value As String)
      sID = Value
    End Set
  End Property

  Private sLastName As String = ""
  Public Property LastName() As String
    Get
      Return sLastName
    End Get
    Set(ByVal Value As String)
      sLastName = Value
    End Set
  End Property

  Private sLibraryId As String = ""
  Public Property LibraryId() As String
    Get
      Return sLibraryId
    End Get
    Set(ByVal Value As String)
      sLibraryId = Value
    End Set
  End Property

  Public ReadOnly Property ObjectVersionBase() As Integer
    Get
      Return iObjectVersionBase
    End Get
  End Property

#End Region

	''' <summary>
	''' A new instance shows as empty text, because DisplayName starts empty.
	''' </summary>
	Public Overrides Function ToString() As String
		Return Me.DisplayName
	End Function
End Class
