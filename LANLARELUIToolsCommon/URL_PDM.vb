Option Explicit On
Option Strict On

''' <summary>
''' Holds the parts that GetPDM_URL joins into one string. The setters only store values and do no
''' checking.
''' </summary>
Public Class URL_PDM
  Private mstrPortalID As String = String.Empty
  Private mstrProjectID As String = String.Empty
  Private mstrFolderID As String = String.Empty
  Private mstrItemID As String = String.Empty
  Private mblnViewItem As Boolean = False

  Private mstrExternalSystemName As String = String.Empty
  Private mstrExternalId As String = String.Empty

#Region " Properties "
  Public Property PortalID() As String
    Get
      Return mstrPortalID
    End Get
    Set(ByVal Value As String)
      mstrPortalID = Value
    End Set
  End Property

  Public Property ProjectID() As String
    Get
      Return mstrProjectID
    End Get
    Set(ByVal Value As String)
      mstrProjectID = Value
    End Set
  End Property

  Public Property FolderID() As String
    Get
      Return mstrFolderID
    End Get
    Set(ByVal Value As String)
      mstrFolderID = Value
    End Set
  End Property

  Public Property ItemID() As String
    Get
      Return mstrItemID
    End Get
    Set(ByVal Value As String)
      mstrItemID = Value
    End Set
  End Property

  Public Property ViewItem() As Boolean
    Get
      Return mblnViewItem
    End Get
    Set(ByVal Value As Boolean)
      mblnViewItem = Value
    End Set
  End Property

  Public Property ExternalSystemName() As String
    Get
      Return mstrExternalSystemName
    End Get
    Set(ByVal Value As String)
      mstrExternalSystemName = Value
    End Set
  End Property

  Public Property ExternalSystemId() As String
    Get
      Return mstrExternalId
    End Get
    Set(ByVal Value As String)
      mstrExternalId = Value
    End Set
  End Property
#End Region

#Region " Methods "
  Public Function GetPDM_URL() As String
    Dim strPDMURL As String = "PDM://"

    ' The <> "" comparison treats Nothing the same as an empty string, so a Nothing portal id is
    ' skipped rather than appended.
    If mstrPortalID <> "" Then
      strPDMURL &= "?portalid=" & mstrPortalID
    End If

    If mstrProjectID <> "" Then
      strPDMURL &= "?projectid=" & mstrProjectID
    End If

    ' The folder id is written on its own, but the item and viewitem parts below depend on it
    ' being set.
    If mstrFolderID <> "" Then
      strPDMURL &= "?folderid=" & mstrFolderID
    End If

    ' The item id is written only when a folder id is also set. An item id on its own is
    ' dropped.
    If (mstrItemID.Length > 0) Then
      If (mstrFolderID.Length > 0) Then
        strPDMURL &= "?itemid=" & mstrItemID
      End If
    End If

    ' viewitem=1 needs ViewItem plus both item and folder ids. Otherwise the flag is silently
    ' omitted.
    If (mblnViewItem) Then
      If (mstrItemID.Length > 0) Then
        If (mstrFolderID.Length > 0) Then
          strPDMURL &= "?viewitem=1"
        End If
      End If
    End If

    ' The external pair is written only when both parts are set. Either one alone is dropped.
    If (mstrExternalSystemName.Length > 0) AndAlso (mstrExternalId.Length > 0) Then
      strPDMURL &= "?externalsystemname=" & mstrExternalSystemName
      strPDMURL &= "?externalid=" & mstrExternalId
    End If

    ' The length check runs on the finished string. Exactly 2083 characters is still returned,
    ' while 2084 or more throws with the actual length as the reported value.
    If (strPDMURL.Length > 2083) Then
      Throw New ArgumentOutOfRangeException("GetPDM_URL", strPDMURL.Length, "URL is limited to 2083")
    Else
      Return strPDMURL
    End If
  End Function
#End Region

End Class
