' Describes a component by class, type ID and name, description, display name and ID, plus an
' attribute list, and serializes through ISerializable. Both reading constructors pass the work to
' NewWorker, and both GetObjectData overloads pass it to GetObjectDataWorker. The overloads that
' take a base type name put that name plus "+" before every key except "Attributes". This lets a
' derived type write its own fields into the same SerializationInfo without key clashes, but
' reading must use the same prefix as writing.
Imports System
Imports System.Security.Permissions
Imports System.Runtime.Serialization

<Serializable()> _
Public Class DORVODOR_LANLAREL_Component
  Implements ISerializable

  ''' <summary>
  ''' New objects hold 1. NewWorker resets this to 0, so a stream without this entry reads as
  ''' version 0.
  ''' </summary>
  Private iObjectVersionBase As Integer = 1
  ''' <summary>
  ''' Stays empty unless one of the base-type-name overloads sets it. Once set, it stays on the
  ''' object, so later plain GetObjectData calls also write prefixed keys.
  ''' </summary>
  Private sSerializationPrefix As String = ""
	''' <summary>
	''' Serialized under the fixed key "Attributes" with no prefix, so a derived type must not add
	''' its own entry with that name.
	''' </summary>
	Public Attributes As New DORVODOR_LANLAREL_AttributeList()
  ''' <summary>
  ''' Has no initializer, so Class is Nothing rather than "" until it is set or read from a stream.
  ''' </summary>
  Private sClass As String
  Private sComponentTypeID As String = ""
  Private sComponentTypeName As String = ""
  Private sDescription As String = ""
  Private sDisplayName As String = ""
  Private sID As String = ""
  Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

  Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

  Public Sub New()
  End Sub

  Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    NewWorker(si, ctx)
  End Sub

  'This New is for tricky serialization using polymorhism
  Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext, ByVal sBaseTypeName As String)
    ' For example, a base type name of "Comp" makes the keys read here "Comp+sID", "Comp+sClass"
    ' and so on.
    sSerializationPrefix = sBaseTypeName + "+"
    NewWorker(si, ctx)
  End Sub

  Private Sub NewWorker(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    iObjectVersionBase = 0
    Dim sie As SerializationInfoEnumerator = si.GetEnumerator()
    Do While sie.MoveNext() 'Loop through each property, set our private var from the arraylist 
      Select Case sie.Name
        ' The Case labels are computed from the prefix, so data written with one prefix and read
        ' with another leaves these fields at their defaults without any error.
        Case sSerializationPrefix + "iObjectVersionBase"
          iObjectVersionBase = si.GetInt32(sSerializationPrefix + "iObjectVersionBase")
        Case "Attributes"
          ' Replaces the list built by the field initializer, requesting the runtime type of that
          ' default object.
          Attributes = CType(si.GetValue("Attributes", Attributes.GetType()), DORVODOR_LANLAREL_AttributeList)
        Case sSerializationPrefix + "sClass"
          sClass = si.GetString(sSerializationPrefix + "sClass")
        Case sSerializationPrefix + "sComponentTypeID"
          sComponentTypeID = si.GetString(sSerializationPrefix + "sComponentTypeID")
        Case sSerializationPrefix + "sComponentTypeName"
          sComponentTypeName = si.GetString(sSerializationPrefix + "sComponentTypeName")
        Case sSerializationPrefix + "sDescription"
          sDescription = si.GetString(sSerializationPrefix + "sDescription")
        Case sSerializationPrefix + "sDisplayName"
          sDisplayName = si.GetString(sSerializationPrefix + "sDisplayName")
        Case sSerializationPrefix + "sID"
          sID = si.GetString(sSerializationPrefix + "sID")
      End Select
    Loop
    NewHelper(si, ctx)
  End Sub

  ''' <summary>
  ''' Callers must hold the permission to supply serialization formatters before this runs.
  ''' </summary>
  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
    GetObjectDataWorker(si, ctx)
  End Sub

  'This lets us get tricky with our serialization using polymorphism
  Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext, ByVal sBaseTypeName As String)
    ' Set before the worker runs, so every prefixed key it writes uses this base type name.
    sSerializationPrefix = sBaseTypeName + "+"
    GetObjectDataWorker(si, ctx)
  End Sub

  Private Sub GetObjectDataWorker(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    With si
      .AddValue(sSerializationPrefix + "iObjectVersionBase", iObjectVersionBase)
      .AddValue("Attributes", Attributes, Attributes.GetType)
      .AddValue(sSerializationPrefix + "sClass", sClass)
      .AddValue(sSerializationPrefix + "sComponentTypeID", sComponentTypeID)
      .AddValue(sSerializationPrefix + "sComponentTypeName", sComponentTypeName)
      .AddValue(sSerializationPrefix + "sDescription", sDescription)
      .AddValue(sSerializationPrefix + "sDisplayName", sDisplayName)
      .AddValue(sSerializationPrefix + "sID", sID)
    End With
    GetObjectDataHelper(si, ctx)
  End Sub

  Public Property [Class]() As String
    Get
      Return sClass
    End Get
    Set(ByVal Value As String)
      sClass = Value
    End Set
  End Property

  Public Property ComponentTypeID() As String
    Get
      Return sComponentTypeID
    End Get
    Set(ByVal Value As String)
      sComponentTypeID = Value
    End Set
  End Property

  Public Property ComponentTypeName() As String
    Get
      Return sComponentTypeName
    End Get
    Set(ByVal Value As String)
      sComponentTypeName = Value
    End Set
  End Property

  Public Property Description() As String
    Get
      Return sDescription
    End Get
    Set(ByVal Value As String)
      sDescription = Value
    End Set
  End Property

  Public Property DisplayName() As String
    Get
      Return sDisplayName
    End Get
    Set(ByVal Value As String)
      sDisplayName = Value
    End Set
  End Property

  Public Property ID() As String
    Get
      Return sID
    End Get
    Set(ByVal Value As String)
      sID = Value
    End Set
  End Property

  Public ReadOnly Property ObjectVersionBase() As Integer
    Get
      Return iObjectVersionBase
    End Get
  End Property

  Public Overrides Function ToString() As String
    Return DisplayName
  End Function

End Class 'DORVODOR_LANLAREL_Component
