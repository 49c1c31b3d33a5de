' Stores one company's display name, ID, folder ID, library ID and status text, and moves them
' through .NET serialization by implementing ISerializable. GetObjectData writes each field under
' its own name, and the protected constructor reads back whichever of those names it finds.
' ToString returns the display name.
Imports System
Imports System.Security.Permissions
Imports System.Runtime.Serialization

<Serializable()> _
Public Class DORVODOR_LANLAREL_CompanyInfo
  Implements ISerializable
  ''' <summary>
  ''' Objects made with New hold 1. Deserialization sets 0 first, so streams without an
  ''' "iObjectVersion" entry read as version 0.
  ''' </summary>
  Private iObjectVersion As Integer = 1
  Private sDisplayName As String = ""
  Private sFolderID As String = ""
  Private sID As String = ""
  Private sLibraryID As String = ""
  Private sStatus As String = ""
  Private sStatusDisplayName As String = ""

  ''' <summary>
  ''' Called last in the serialization constructor, after every known entry has been copied into the
  ''' fields.
  ''' </summary>
  Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

  Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Iterates the stored entries, so absent keys keep their "" defaults and unrecognised keys are
  ''' ignored rather than raising an error.
  ''' </summary>
  Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    iObjectVersion = 0
    Dim sie As SerializationInfoEnumerator = si.GetEnumerator()
    Do While sie.MoveNext() 'Loop through each property, set our private var from the arraylist 
      Select Case sie.Name
        Case "sDisplayName"
          sDisplayName = si.GetString("sDisplayName")
        Case "sFolderID"
          sFolderID = si.GetString("sFolderID")
        Case "sID"
          sID = si.GetString("sID")
        Case "sLibraryID"
          sLibraryID = si.GetString("sLibraryID")
        Case "iObjectVersion"
          iObjectVersion = si.GetInt32("iObjectVersion")
        Case "sStatus"
          sStatus = si.GetString("sStatus")
        Case "sStatusDisplayName"
          sStatusDisplayName = si.GetString("sStatusDisplayName")
      End Select
    Loop
    NewHelper(si, ctx)
  End Sub

  ''' <summary>
  ''' The seven keys written here must match the Case labels of the serialization constructor for a
  ''' round trip to restore every field.
  ''' </summary>
  Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
    With si
      .AddValue("sDisplayName", sDisplayName)
      .AddValue("sFolderID", sFolderID)
      .AddValue("sID", sID)
      .AddValue("sLibraryID", sLibraryID)
      .AddValue("iObjectVersion", iObjectVersion)
      .AddValue("sStatus", sStatus)
      .AddValue("sStatusDisplayName", sStatusDisplayName)
    End With
    ' Runs after the standard values are added, so it can add more entries but must not reuse any
    ' of the seven names above, since SerializationInfo rejects a duplicate name.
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

  Public Property FolderID() As String
    Get
      Return sFolderID
    End Get
    Set(ByVal Value As String)
      sFolderID = Value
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

  Public Property LibraryID() As String
    Get
      Return sLibraryID
    End Get
    Set(ByVal Value As String)
      sLibraryID = Value
    End Set
  End Property

  Public ReadOnly Property ObjectVersion() As Integer
    Get
      Return iObjectVersion
    End Get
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

  Public Overrides Function ToString() As String
    Return DisplayName
  End Function

End Class 'DORVODOR_LANLAREL_CompanyInfo
