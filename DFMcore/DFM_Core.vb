''' <summary>
''' The core of the client. It holds the shared Functions, the Remote calls and the exception
''' helper; a derived class (GarviTo.DFM_Loose) hands in its settings and file operations through
''' ParentSettingsCore and ParentFileOpsCore. The key (sDFMCoreDllHash) is the hash of this
''' assembly's file and is handed to Functions and Remote here.
''' </summary>
Public Class DFM_Core

    ''' <summary>
    ''' The shared helper functions: DFM_Core.Functions.X, or X alone after
    ''' Imports DFMcore.DFM_Core.Functions.
    ''' </summary>
    Public Class Functions
        Inherits DFM_Functions
    End Class

    Public Remote As New DFM_Remote
    Public DFMex As New DFM_Exception

    Protected sDFMCoreDllHash As String = ""

    Private oParentSettingsCore As DFM_CoreSettings
    Private oParentFileOpsCore As DFM_CoreFileOps

    ''' <summary>
    ''' Progress text for the user interface. It is raised on the thread doing the work.
    ''' </summary>
    Public Event DFMmessage(ByVal sMessage As String)

    Public Sub New()
        sDFMCoreDllHash = Functions.GetFileHash(GetType(DFM_Core).Assembly.Location)
        Functions.Key = sDFMCoreDllHash
        Remote.Key = sDFMCoreDllHash
    End Sub

    Public Property ParentSettingsCore() As DFM_CoreSettings
        Get
            Return oParentSettingsCore
        End Get
        Set(ByVal Value As DFM_CoreSettings)
            oParentSettingsCore = Value
            Remote.ParentSettingsCore = Value
        End Set
    End Property

    Public Property ParentFileOpsCore() As DFM_CoreFileOps
        Get
            Return oParentFileOpsCore
        End Get
        Set(ByVal Value As DFM_CoreFileOps)
            oParentFileOpsCore = Value
        End Set
    End Property

    Protected Sub RaiseDFMmessage(ByVal sMessage As String)
        RaiseEvent DFMmessage(sMessage)
    End Sub

    ''' <summary>
    ''' Shows the gateway settings. A gateway URL given here is offered as a new gateway, with the
    ''' name, library (LANLAREL) ID and credentials that come with it. Returns True when the user
    ''' saved the settings with another gateway, library or user than before, so the caller
    ''' reconnects. All callers pass False for bReserved; nothing reads it.
    ''' </summary>
    Public Function ManageSettings(ByVal bReserved As Boolean, Optional ByVal sDORVODOR_URL As String = "", Optional ByVal sDORVODOR_Name As String = "", Optional ByVal sLANLAREL_ID As String = "", Optional ByVal sUserName As String = "", Optional ByVal sUserPassword As String = "") As Boolean
        Dim frmSettings As New frmManageSettings

        frmSettings.ParentCore = Me
        frmSettings.ParentSettingsCore = ParentSettingsCore
        frmSettings.ParentFileOpsCore = ParentFileOpsCore
        frmSettings.NewServerURL = sDORVODOR_URL
        frmSettings.NewServerName = sDORVODOR_Name
        frmSettings.NewLANLAREL_ID = sLANLAREL_ID
        frmSettings.NewUserName = sUserName
        frmSettings.NewUserPassword = sUserPassword

        frmSettings.ShowDialog()
        ManageSettings = frmSettings.ServerChanged

        frmSettings.Dispose()
    End Function

End Class
