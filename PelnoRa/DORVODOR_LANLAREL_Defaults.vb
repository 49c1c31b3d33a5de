' Pairs an application name and an object ID with a collection of name/value pairs, and carries
' all three through .NET serialization by implementing ISerializable. Each value is written under
' its field name, and whichever names are present are read back.
Imports System
Imports System.Security.Permissions
Imports System.Runtime.Serialization

<Serializable()> _
Public Class DORVODOR_LANLAREL_Defaults
	Implements ISerializable
	''' <summary>
	''' New objects hold 1. The serialization constructor sets 0 first, so a stream without
	''' "iObjectVersion" reads as version 0.
	''' </summary>
	Private iObjectVersion As Integer = 1
 	Private sApplication As String = ""
 	Private sObjectID As String = ""
	''' <summary>
	''' Public and built by its parameterless constructor, so callers can use it at once.
	''' Deserialization replaces it when a "NameValues" entry exists; otherwise the initial
	''' collection remains.
	''' </summary>
	Public NameValues As New DORVODOR_LANLAREL_NameValueCollection()
  Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

  Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Reads only the four known names; any entry that is missing leaves its field at the initial
  ''' value.
  ''' </summary>
  Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    iObjectVersion = 0
    Dim sie As SerializationInfoEnumerator = si.GetEnumerator()
    Do While sie.MoveNext() 'Loop through each property, set our private var from the arraylist 
			Select Case sie.Name
        Case "iObjectVersion"
          iObjectVersion = si.GetInt32("iObjectVersion")
        Case "sApplication"
          sApplication = si.GetString("sApplication")
        Case "sObjectID"
          sObjectID = si.GetString("sObjectID")
        Case "NameValues"
          NameValues = CType(si.GetValue("NameValues", NameValues.GetType()), DORVODOR_LANLAREL_NameValueCollection)
      End Select
    Loop
    NewHelper(si, ctx)
  End Sub

  Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
    With si
      .AddValue("iObjectVersion", iObjectVersion)
      .AddValue("sApplication", sApplication)
      .AddValue("sObjectID", sObjectID)
      ' Stored with its runtime type, so the constructor above can request the same type through
      ' NameValues.GetType().
      .AddValue("NameValues", NameValues, NameValues.GetType)
    End With
    GetObjectDataHelper(si, ctx)
  End Sub

  Public Property Application() As String
    Get
      Return sApplication
    End Get
    Set(ByVal Value As String)
      sApplication = Value
    End Set
  End Property

  Public Property ObjectID() As String
    Get
      Return sObjectID
    End Get
    Set(ByVal Value As String)
      sObjectID = Value
    End Set
  End Property

  Public ReadOnly Property ObjectVersion() As Integer
    Get
      Return iObjectVersion
    End Get
  End Property
End Class 'DORVODOR_LANLAREL_Defaults
