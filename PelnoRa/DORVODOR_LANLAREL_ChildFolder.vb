' Holds one child folder's display name, ID, status, type and two sequence numbers, and carries
' them through .NET serialization by implementing ISerializable. GetObjectData writes every field
' under a key equal to the field's name. The protected constructor reads back whichever of those
' keys it finds, so the two key lists must stay in step. ToString yields the display name.
Imports System
Imports System.Security.Permissions
Imports System.Runtime.Serialization

<Serializable()> _
Public Class DORVODOR_LANLAREL_ChildFolder
  Implements ISerializable

  ''' <summary>
  ''' Objects built with New start at 1. The serialization constructor resets this to 0 first, so
  ''' data without an "iObjectVersion" entry reads as version 0.
  ''' </summary>
  Private iObjectVersion As Integer = 1
  Private sDisplayName As String = ""
  Private sID As String = ""
  Private sStatus As String = ""
  Private sStatusDisplayName As String = ""
  ''' <summary>
  ''' -1 is the starting value for Type and both sequence fields, and it stays when a serialized
  ''' stream has no entry for them.
  ''' </summary>
  Private iType As Integer = -1
  Private sTypeDisplayName As String = ""
  Private iSequence As Integer = -1
  Private iSequence_New As Integer = -1

  ''' <summary>
  ''' Runs after all known entries are read, so any extra restore work placed here sees the loaded
  ''' fields.
  ''' </summary>
  Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

  Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Walks the stored entries instead of asking for each key, so missing keys leave the field
  ''' initializer values in place (for example iType stays -1), and unknown keys are skipped without
  ''' error.
  ''' </summary>
  Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    iObjectVersion = 0
    Dim sie As SerializationInfoEnumerator = si.GetEnumerator()
    Do While sie.MoveNext() 'Loop through each property, set our private var from the arraylist 
      Select Case sie.Name
        Case "sDisplayName"
          sDisplayName = si.GetString("sDisplayName")
        Case "sID"
          sID = si.GetString("sID")
        Case "sStatus"
          sStatus = si.GetString("sStatus")
        Case "sStatusDisplayName"
          sStatusDisplayName = si.GetString("sStatusDisplayName")
        Case "iType"
          iType = si.GetInt32("iType")
        Case "sTypeDisplayName"
          sTypeDisplayName = si.GetString("sTypeDisplayName")
        Case "iObjectVersion"
          iObjectVersion = si.GetInt32("iObjectVersion")
        Case "iSequence"
          iSequence = si.GetInt32("iSequence")
        Case "iSequence_New"
          iSequence_New = si.GetInt32("iSequence_New")
      End Select
    Loop
    NewHelper(si, ctx)
  End Sub

  ''' <summary>
  ''' Writes all nine fields with keys that match the Case labels of the serialization constructor;
  ''' renaming a key on one side only loses that value when it is read back.
  ''' </summary>
  Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
    With si
      .AddValue("sDisplayName", sDisplayName)
      .AddValue("sID", sID)
      .AddValue("sStatus", sStatus)
      .AddValue("sStatusDisplayName", sStatusDisplayName)
      .AddValue("iType", iType)
      .AddValue("sTypeDisplayName", sTypeDisplayName)
      .AddValue("iObjectVersion", iObjectVersion)
      .AddValue("iSequence", iSequence)
      .AddValue("iSequence_New", iSequence_New)
    End With
    GetObjectDataHelper(si, ctx)
  End Sub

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
  Public Property Status() As String
    Get
      Return sStatus
    End Get
    Set(ByVal Value As String)
      sStatus = Value
    End Set
  End Property
  Public Property StatusDisplayName() As String
    Get
      Return sStatusDisplayName
    End Get
    Set(ByVal Value As String)
      sStatusDisplayName = Value
    End Set
  End Property
  Public Property Type() As Integer
    Get
      Return iType
    End Get
    Set(ByVal Value As Integer)
      iType = Value
    End Set
  End Property

  Public Property TypeDisplayName() As String
    Get
      Return sTypeDisplayName
    End Get
    Set(ByVal Value As String)
      sTypeDisplayName = Value
    End Set
  End Property

  Public Property Sequence() As Integer
    Get
      Return iSequence
    End Get
    Set(ByVal Value As Integer)
      iSequence = Value
    End Set
  End Property

  Public Property Sequence_New() As Integer
    Get
      Return iSequence_New
    End Get
    Set(ByVal Value As Integer)
      iSequence_New = Value
    End Set
  End Property

  Public ReadOnly Property ObjectVersion() As Integer
    Get
      Return iObjectVersion
    End Get
  End Property

  ''' <summary>
  ''' Returns "" for an object whose display name was never set.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return sDisplayName
  End Function

End Class 'DORVODOR_LANLAREL_ChildFolder
