' Runs the main window's life cycle, from start-up to close. The constructor shows a connecting
' dialog before Load runs. Load sets up the controls, restores the saved window bounds, splitter,
' status filters and view mode, then follows the command line. AdjustFunctionality then sets the
' menus for the licence tier and connects to the remote or local store. TimerState is the one
' state that gates work: CommandLineCheck and the Ctrl+V paste only proceed from allowed states.
' Move and Resize keep the normal bounds that Closing writes back to the registry key Load reads.
#Region " Imports "

Imports System.IO
Imports DFMcore.DFM_Core.Functions
Imports DFMcore.DFM_Constants
Imports DevExpress.XtraTreeList.Nodes
Imports DFMcore.DFM_Core
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports System.Drawing
Imports LANLAREL.UITools.Common

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Public Events "

#End Region

#Region " DLLs "
#End Region

#Region " Declarations "

#Region "Dialogis & subforms..."

#End Region 'Dialogs & subforms

#Region "General Purpose..."
    ''' <summary>
    ''' Core object whose ApplicationName, functionality flags, Settings, Tables and Remote are read
    ''' all through this form. It is declared WithEvents so the form can handle its events.
    ''' </summary>
    Private WithEvents oDFM As New GarviTo.DFM_Loose
    ' Summary:
    '     Separator between SubMenus and Items

    Private oEditProcess As New Collections.Hashtable
    ''' <summary>
    ''' Public counter that starts at zero.
    ''' </summary>
    Public iFolderItemCount As Integer = 0
    ''' <summary>
    ''' Plain field rather than WithEvents, so Load wires its Tick with AddHandler. A paste sets it
    ''' to 250 ms and starts it.
    ''' </summary>
    Public tmrNewItems As New Windows.Forms.Timer
    ''' <summary>
    ''' When no command-line action is given, CommandLineCheck fills the portal, project and folder
    ''' IDs from the last saved GUIDs.
    ''' </summary>
    Private sCommandLibraryID As String = ""
    Private sCommandPortalID As String = ""
    Private sCommandProjectID As String = ""
    Private sCommandFolderID As String = ""
    Private sCommandItemID As String = ""
    Private sCommandCompanyID As String = ""
    Private sCommandOwnerID As String = ""
    Private sCommandEntityID As String = ""
    Private sCommandDORVODOR_URL As String = ""
    Private sViewURL As String = ""
    Private sDownloadFolder As String = ""
    ''' <summary>
    ''' Bounds from the last time the window was in Normal state, saved by Closing. The defaults
    ''' (648 x 544, split 280) apply until the registry holds values.
    ''' </summary>
    Private iNormalLeft As Integer = 0
    Private iNormalTop As Integer = 0
    Private iNormalWidth As Integer = 648
    Private iNormalHeight As Integer = 544
    Private iNormalSplit As Integer = 280
    Private bLookLikeContractor As Boolean = False
    ''' <summary>
    ''' False until Load has run CommandLineCheck once. Later calls are then treated as links
    ''' (FollowingLink) rather than start-up.
    ''' </summary>
    Private bRunOnce As Boolean = False

    ''' <summary>
    ''' Lock object used only by the EditProcess getter.
    ''' </summary>
    Private oSync As Object = New Object
    ''' <summary>
    ''' Single state shared by Load, CommandLineCheck and KeyUp. A paste is accepted only in Idle or
    ''' WaitingPendingToActive, and a forced link is refused in the busy states listed in
    ''' CommandLineCheck.
    ''' </summary>
    Private TimerState As ProgramState = ProgramState.Idle
    ''' <summary>
    ''' Each value names the operation in progress. CommandLineCheck shows that name in the status
    ''' bar when it ignores a link.
    ''' </summary>
    Private Enum ProgramState
        Idle
        Setup
        RefreshTree
        StartingUp
        ProcessingDownload
        ProcessingDragDrop
        ProcessingBatchUpload
        ProcessingBatchLink
        DoingCheckOut
        DoingUndoCheckO
        DoingCheckIn
        DoingMarkup
        Deleting
        RunningReport
        ApprovingDelete
        LoadingProjectFolders
        LoadingProjectItems
        WaitingForTimer
        WaitingPendingToActive
        FollowingLink
        SchedulingFolder
        SchedulingBatchUpload
    End Enum


#End Region

#End Region

#Region " Properties "

#Region "DLL Properties..."
#End Region 'DLL Properties

#Region "Application Properties..."

    ''' <summary>
    ''' Turning this on hides the 72 px header and moves pnlLANLAREL up from 96 to 24, and the same 72 px
    ''' is added to its height so the bottom edge stays put. For example, top 96 with height 400
    ''' ends at 496, and top 24 with height 472 also ends at 496. Height is changed relative to its
    ''' current value, so the layout is only consistent when the value alternates between True and
    ''' False.
    ''' </summary>
    Private Property LookLikeContractor() As Boolean
        Get
            Return bLookLikeContractor
        End Get
        Set(ByVal value As Boolean)
            bLookLikeContractor = value
            If bLookLikeContractor Then
                Me.BackgroundImage = Nothing
                BackColor = Color.WhiteSmoke
                pnlLANLAREL_Header.Visible = False
                pnlLANLAREL.Top = 24
                pnlLANLAREL.Height += 72
                MenuItem1_SHH.Visible = False
                mnuEnvironmentSettings.Visible = False
                ' The title takes the project's display name only when the combo holds a
                ' ProductInfo; otherwise the title is left as it was.
                If TypeOf cboProjects.EditValue Is PelnoRa.DORVODOR_LANLAREL_ProductInfo Then
                    Me.Text = "Project: " & CType(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).DisplayName & " - [File Management]"
                End If
            Else
                ' The backdrop is chosen by application name. "No License" gets dim gray with no
                ' image, and any name not listed falls back to the texture on white smoke.
                Select Case oDFM.ApplicationName
                    Case "•GarraRio•", "GarraRio"
                        Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
                        BackColor = Color.WhiteSmoke
                    Case "Manage Documents (PDM Pro)", "Manage Documents (PDM Enterprise)"
                        Me.BackgroundImage = Nothing
                        BackColor = Color.WhiteSmoke
                    Case "No License"
                        Me.BackgroundImage = Nothing
                        BackColor = Color.DimGray
                    Case Else
                        Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
                        BackColor = Color.WhiteSmoke
                End Select
                pnlLANLAREL_Header.Visible = True
                pnlLANLAREL.Top = 96
                pnlLANLAREL.Height -= 72
                MenuItem1_SHH.Visible = True
                mnuEnvironmentSettings.Visible = True
                ' Restores the plain application name, replacing any project title set while in
                ' contractor mode.
                Me.Text = oDFM.ApplicationName
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the shared Hashtable itself under oSync. The lock is released as soon as the
    ''' reference is returned, so it covers only the fetch.
    ''' </summary>
    Protected Friend ReadOnly Property EditProcess() As Collections.Hashtable
        Get
            SyncLock oSync
                Return oEditProcess
            End SyncLock
        End Get
    End Property

#End Region 'General and Application Properties

#End Region

#Region "Main Form"

#Region " Form Constructor "

    ''' <summary>
    ''' InitializeComponent must run first so that the designer controls exist. The connecting
    ''' dialog is then shown before Load, so the user sees progress while start-up runs.
    ''' AdjustFunctionality hides and disposes it when no network is available.
    ''' </summary>
    Public Sub New()
        '=============================================
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        '=============================================

        'Add any initialization after the InitializeComponent() call

        'Create instance of connecting dialog.  DO NOT SHOW YET.
        m_frmConnecting = New GarviTo.dlgConnecting(bLookLikeContractor)

        'Set default Connecitng form properties
        If bLookLikeContractor Then
            ' The captions depend on bLookLikeContractor as it stands when the constructor runs,
            ' before Load or the property setter.
            m_frmConnecting.Text = "PDM File Management"
            m_frmConnecting.lblConnecting.Text = "Loading PDM File Management"
        Else
            m_frmConnecting.Text = "GarraRio"
            m_frmConnecting.lblConnecting.Text = "Loading GarraRio"
        End If
        ' The server display name comes from the core settings.
        m_frmConnecting.lblDesginServer.Text = oDFM.Settings.Core.LANLAREL_Display_Name
        m_frmConnecting.lblStatus.Text = "Loading"

        'Show Connecting dialog box
        m_frmConnecting.Show()
        ' Refresh paints the dialog at once, without waiting for the message loop, which is busy
        ' until Load finishes.
        m_frmConnecting.Refresh()
    End Sub

#End Region 'New

#Region " Form Load "

    ''' <summary>
    ''' Sets up what the designer leaves bare, reads back what Closing and the menus saved, then
    ''' follows the command line and connects. Start-up ends here, so the form goes Idle.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Folder tree columns, portal and project combos, the project menu and the new-items timer
        DFMcore.DFM_Core.Functions.UI.InitializeTreeList_Folder(tvwFolders, False, False, False)
        DFMcore.DFM_Core.Functions.UI.InitializeImageComboBoxEdit_Portals(cboPortals)
        DFMcore.DFM_Core.Functions.UI.InitializeImageComboBoxEdit_Products(cboProjects)
        cboProjects.ContextMenu = cmnuProjects
        pnlMyPC.Visible = False
        ' Tick is hooked here because the field was created with New, not WithEvents.
        AddHandler tmrNewItems.Tick, AddressOf tmrNewItems_Tick

        'Thumbnail size from the Options, e.g. "100%" of the 225 x 150 thumbnail images
        Dim dScale As Double = Val(GarviTo.DFM_Settings.ThumbnailSize) / 100
        ' Val reads the leading number and stops at "%". For example, "50%" gives 0.5, and a 225 x
        ' 150 image becomes CInt(112.5)=112 by 75, since CInt rounds halves to even. Text with no
        ' leading number gives 0 and a zero size.
        oThumbnailSize = New Size(CInt(DFMcore.DFM_Core.Functions.UI.ThumbnailImages.ImageSize.Width * dScale), _
                                  CInt(DFMcore.DFM_Core.Functions.UI.ThumbnailImages.ImageSize.Height * dScale))

        'Window position, splitter and status filters as Closing and mnuStatusToggle saved them
        Dim m_RegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")
        ' The key is opened read-only and is Nothing if it has never been written. In that case
        ' the designer bounds and filter checks stay as they are.
        If m_RegKey IsNot Nothing Then
            ' Bounds are restored only once MainWidth exists. A missing Left, Top or Height falls
            ' back to the matching iNormal field.
            If m_RegKey.GetValue("MainWidth") IsNot Nothing Then
                Me.SetBounds(CInt(m_RegKey.GetValue("MainLeft", iNormalLeft)), CInt(m_RegKey.GetValue("MainTop", iNormalTop)), _
                             CInt(m_RegKey.GetValue("MainWidth")), CInt(m_RegKey.GetValue("MainHeight", iNormalHeight)))
                iNormalSplit = CInt(m_RegKey.GetValue("MainSplit", iNormalSplit))
                ' The saved split is applied as the folder tree's width.
                tvwFolders.Width = iNormalSplit
            End If
            ' Each status item's check is stored under its own Text as the value name, so renaming
            ' an item loses its saved state. Items with no stored value keep their designer
            ' setting.
            For Each oStatusItem As ToolStripItem In mnuStatus.DropDownItems
                If TypeOf oStatusItem Is ToolStripMenuItem AndAlso m_RegKey.GetValue(oStatusItem.Text) IsNot Nothing Then
                    CType(oStatusItem, ToolStripMenuItem).Checked = CBool(m_RegKey.GetValue(oStatusItem.Text))
                End If
            Next
            m_RegKey.Close()
        End If
        ' The current Checked value is the default, so an unsaved setting leaves the menu as
        ' designed.
        mnuObserveReleaseExpireDate.Checked = CBool(GetSetting("Garvador DFM", "DFM_LooseFileClient", mnuObserveReleaseExpireDate.Text, CStr(mnuObserveReleaseExpireDate.Checked)))

        'List or Thumbnail view as last chosen
        If GetSetting("Garvador DFM", "DFM_LooseFileClient", mnuThumbnailView.Text, "False") = "True" Then
            ' The view handler is called directly with Nothing args to apply the saved view mode.
            mnuViewMode(mnuThumbnailView, Nothing)
        Else
            mnuViewMode(mnuListView, Nothing)
        End If

        ' GetCommandLineArgs puts the program path at index 0, which CommandLineCheck skips. False
        ' means this is start-up, so the busy check does not apply.
        CommandLineCheck(Environment.GetCommandLineArgs(), False)
        AdjustFunctionality()
        ' Set after the first CommandLineCheck, so any later call counts as a link rather than
        ' start-up.
        bRunOnce = True
        ' CommandLineCheck leaves StartingUp in place. It is cleared here only if nothing else has
        ' replaced it in the meantime.
        If TimerState = ProgramState.StartingUp Then TimerState = ProgramState.Idle
    End Sub

#End Region 'Load

#Region " Public Sub AdjustFunctionality() "

    ''' <summary>
    ''' Shows or hides the tier-dependent menus, sets the backdrop, then connects. Best
    ''' functionality exposes RFI, link, markup, remote/local mode, offline sync and search. Lower
    ''' tiers hide all of these and are forced to remote.
    ''' </summary>
    Public Sub AdjustFunctionality()
        'Show changes in user interface based on functionality
        oDFM.SetFunctionality()

        'Set form title text
        Me.Text = oDFM.ApplicationName

        'Show changes in the user interface
        If oDFM.Best_Functionality Then
            cmnuRFI.Visible = True
            cmnuRFI.Enabled = True
            mnuSubmitRFI.Enabled = True
            mnuSubmitRFI.Visible = True
            mnuSepRFISubmit.Visible = True
            tvwItems.OptionsView.ShowRoot = True
            cmnuLink.Visible = True
            cmnuLink.Enabled = True
            cmnuMarkup.Visible = True
            cmnuMarkup.Enabled = True
            mnuRemote.Visible = True
            mnuRemote.Enabled = True
            mnuLocal.Visible = True
            mnuLocal.Enabled = True
            mnuMode.Visible = True
            mnuMode.Enabled = True
            cmnuSyncProjectOffline.Visible = True
            cmnuSyncProjectOffline.Enabled = True
            MenuItem6.Visible = True
            cmnuSyncFolderOffline.Visible = True
            cmnuSyncFolderOffline.Enabled = True
            mnuSearch.Visible = True
            mnuSearch.Enabled = True

        Else
            cmnuRFI.Visible = False
            cmnuRFI.Enabled = False
            mnuSubmitRFI.Enabled = False
            mnuSubmitRFI.Visible = False
            mnuSepRFISubmit.Visible = False
            tvwItems.OptionsView.ShowRoot = True
            cmnuLink.Visible = False
            cmnuLink.Enabled = False
            cmnuMarkup.Enabled = False
            cmnuMarkup.Visible = False
            mnuRemote.Visible = False
            mnuRemote.Enabled = False
            mnuLocal.Visible = False
            mnuLocal.Enabled = False
            mnuMode.Visible = False
            mnuMode.Enabled = False
            cmnuSyncProjectOffline.Visible = False
            cmnuSyncProjectOffline.Enabled = False
            MenuItem6.Visible = False
            cmnuSyncFolderOffline.Visible = False
            cmnuSyncFolderOffline.Enabled = False
            mnuSearch.Visible = False
            mnuSearch.Enabled = False

            'Set the default project searching to remote
            mnuRemote.Checked = True
        End If

        'CreateCommand SubMenu for Resequence...
        Dim resequenceSubFolder As New System.Windows.Forms.MenuItem("Subfolders...", New EventHandler(AddressOf cmnuResequenceFolders_Click))
        Dim resequenceSubContents As New System.Windows.Forms.MenuItem("Contents...", New EventHandler(AddressOf cmnuResequence_Click))
        cmnuResequence.Text = "Resequence"
        cmnuResequence.MenuItems.Add(resequenceSubFolder)
        cmnuResequence.MenuItems.Add(resequenceSubContents)

        'Show changes in the user interface
        If oDFM.Medium_Functionality Then
            Me.BackgroundImage = Nothing
            cmnuAddViewableFormat.Visible = True
            cmnuAddViewableFormat.Enabled = True
        Else
            ' Below medium tier, "No License" gets a dim gray colour and any other name gets the
            ' texture.
            If oDFM.ApplicationName = "No License" Then
                Me.BackColor = Color.DimGray
            Else
                Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
            End If

            cmnuAddViewableFormat.Visible = False
            cmnuAddViewableFormat.Enabled = False
        End If

        'Automatically Connect to the remote LANLAREL
        If oDFM.Best_Functionality Then
            Try
                If My.Computer.Network.IsAvailable Then
                    If mnuRemote.Checked Then
                    Else
                        mnuRemote_Click(Nothing, Nothing)
                    End If
                Else
                    If mnuLocal.Checked Then

                    Else
                        mnuLocal_Click(Nothing, Nothing)
                    End If
                End If
            Catch ex As Exception
                Try
                    oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), _
                        ex.ToString, "Unhandled exception in AdjustFunctionality", _
                        System.Windows.Forms.Application.ProductName, _
                        System.Windows.Forms.Application.ProductVersion, _
                        "", "")
                Catch ex_ex As Exception

                End Try
            End Try
        ElseIf My.Computer.Network.IsAvailable Then
            'Try connecting everytime
            staStatus.Text = "Connecting to Remote Server"
            staStatus.Refresh()
            mnuRemote_Click(Nothing, Nothing)
        Else
            'Other wise connect when launched
            staStatus.Text = "Network connection not available"
            staStatus.Refresh()
            ' The dialog is disposed and set to Nothing here, because no connect step will run to
            ' close it.
            If m_frmConnecting IsNot Nothing Then
                m_frmConnecting.Hide()
                m_frmConnecting.Dispose()
                m_frmConnecting = Nothing
            End If
        End If 'Local/remote menu logic

    End Sub

#End Region 'AdjustFunctionality

#Region " cboProjectView_SelectedIndexChanged "

    Private Sub cboProjectView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProjectView.SelectedIndexChanged
        ' Switches between the remote panels and the My PC panel by the item's text. Any other
        ' text raises an alert.
        If cboProjectView.SelectedItem.ToString = "Remote Server" Then
            pnlLANLAREL.Visible = True
            pnlLANLAREL_Header.Visible = True
            pnlMyPC.Visible = False
        ElseIf cboProjectView.SelectedItem.ToString = "Local Computer" Then
            pnlLANLAREL.Visible = False
            pnlLANLAREL_Header.Visible = False
            pnlMyPC.Visible = True
        Else
            DFMcore.DFM_Core.Functions.ShowAlert("Internal Error! - Line 717", _
                oDFM.ApplicationName, _
                "OK", "", "", 1, 0, False)
        End If
    End Sub

#End Region 'cboProjectView_SelectedIndexChanged

#Region " CommandLineCheck(.....) "

    ''' <summary>
    ''' Scans the arguments for an action keyword followed by a parameter and passes it to
    ''' FollowCommandLine. With no action, it falls back to the last saved location. TimerState
    ''' marks the call as start-up or link while it runs.
    ''' </summary>
    Public Sub CommandLineCheck(ByVal sCommandLine() As String, ByVal bForceProjectSwitch As Boolean)
        Dim iArg As Integer
        Dim sAction As String
        Dim sParameter As String = ""
        sAction = ""

        'Ignore links while busy
        If bForceProjectSwitch Then
            If TimerState = ProgramState.ProcessingBatchUpload OrElse _
               TimerState = ProgramState.ProcessingDragDrop OrElse _
               TimerState = ProgramState.WaitingForTimer OrElse _
               TimerState = ProgramState.ProcessingDownload OrElse _
               TimerState = ProgramState.StartingUp OrElse _
               TimerState = ProgramState.FollowingLink Then
                staStatus.Text = "Ignored Link: Busy in state '" & TimerState.ToString & "'"
                staStatus.Refresh()
                Beep()
                Exit Sub
            End If
        End If

        If Not bRunOnce Then
            TimerState = ProgramState.StartingUp
        Else
            TimerState = ProgramState.FollowingLink
        End If

        'Look for an action and its parameter
        For iArg = 1 To UBound(sCommandLine, 1)
            If sCommandLine(iArg) = "DORVODOR_LANLAREL" Then
                If iArg <= UBound(sCommandLine, 1) - 1 Then
                    sParameter = sCommandLine(iArg + 1)
                    sAction = "DORVODOR_LANLAREL"
                    Exit For
                End If
                DFMcore.DFM_Core.Functions.ShowAlert("Command line error.  The 'DORVODOR_LANLAREL' action was specified," & vbCrLf & _
                    "but it was not followed by a full path filename." & vbCrLf & vbCrLf & Environment.CommandLine, _
                    "File Sharing Error", "OK", "", "", 1, 0, False)
            ElseIf sCommandLine(iArg) = "DORVODOR_URL" Then
                If iArg <= UBound(sCommandLine, 1) - 1 Then
                    sParameter = sCommandLine(iArg + 1)
                    sAction = "DORVODOR_URL"
                    Exit For
                End If
                DFMcore.DFM_Core.Functions.ShowAlert("Missing Parameters.  FileSharing was started with the 'DORVODOR_URL' action," & vbCrLf & _
                    "but it was not followed by the connection parameters." & vbCrLf & _
                    "The default connection information from Environment Settings will be used." & vbCrLf & vbCrLf & Environment.CommandLine, _
                    "File Sharing Warning", "OK", "", "", 1, 0, False)
            End If
        Next

        Select Case sAction
            Case "DORVODOR_LANLAREL"
                FollowCommandLine(sParameter, sAction, bForceProjectSwitch)
            Case "DORVODOR_URL"
                FollowCommandLine(sParameter, sAction, bForceProjectSwitch)
            ' Never-saved settings give empty strings for the IDs.
            Case Else
                'Use the last location
                sCommandPortalID = GetSetting("Garvador DFM", "DFM_LooseFileClient", "LastPortalGUID", "")
                sCommandProjectID = GetSetting("Garvador DFM", "DFM_LooseFileClient", "LastProjectGUID", "")
                sCommandFolderID = GetSetting("Garvador DFM", "DFM_LooseFileClient", "LastFolderGUID", "")
        End Select

        ' Only FollowingLink is cleared. StartingUp is left for Load to clear, and any state set
        ' by FollowCommandLine stays.
        If TimerState = ProgramState.FollowingLink Then
            TimerState = ProgramState.Idle
        End If
    End Sub

#End Region 'CommandLineCheck

#Region " Form Closing event- Write all registry settings "

    ''' <summary>
    ''' Writes the iNormal values rather than the current bounds, so a window closed while maximized
    ''' reopens at its last normal size. CreateSubKey opens the key, or creates it if missing.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'Save Loaction of form
        Dim m_RegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")
        m_RegKey.SetValue("MainLeft", iNormalLeft)
        m_RegKey.SetValue("MainTop", iNormalTop)
        m_RegKey.SetValue("MainWidth", iNormalWidth)
        m_RegKey.SetValue("MainHeight", iNormalHeight)
        m_RegKey.SetValue("MainSplit", iNormalSplit)
        m_RegKey.Close()
    End Sub

#End Region

#Region " frmMain_KeyDown "

    Private Sub frmMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Shortcuts work only while the remote panel is visible.
        If pnlLANLAREL.Visible = True Then
            If (e.KeyCode = Keys.V) AndAlso (e.Modifiers = Keys.Control) Then
                Dim iData As IDataObject = Clipboard.GetDataObject
                If TimerState = ProgramState.Idle Or TimerState = ProgramState.WaitingPendingToActive Then
                    ' The dropped file list is stored for tmrNewItems to process after 250 ms. The
                    ' clipboard is then replaced with an empty DataObject, so the same paste
                    ' cannot be queued twice.
                    If iData.GetDataPresent(DataFormats.FileDrop) Then
                        sDragDropList = iData.GetData(DataFormats.FileDrop)

                        TimerState = ProgramState.WaitingForTimer
                        tmrNewItems.Interval = 250
                        Clipboard.SetDataObject(New DataObject)
                        e.Handled = True
                        tmrNewItems.Start()
                    End If
                End If
            ElseIf (e.KeyCode = Keys.F5) AndAlso (Not Me.tvwFolders.FocusedNode Is Nothing) Then
                cmnuRefreshItems_Click(Nothing, Nothing)
            ElseIf (e.KeyCode = Keys.A) AndAlso (e.Modifiers = Keys.Control) Then
                ' Collects every node through the iterator, then selects them all inside
                ' BeginUpdate/EndUpdate so the tree repaints once. Finally makes sure EndUpdate
                ' runs even if selection throws.
                Dim accumulateNodesOp As New TreeListOperationAccumulateNode
                tvwItems.NodesIterator.DoOperation(accumulateNodesOp)

                tvwItems.BeginUpdate()
                Try
                    tvwItems.Selection.Clear()
                    tvwItems.Selection.Add(accumulateNodesOp.Nodes)
                    e.Handled = True
                Finally
                    tvwItems.EndUpdate()
                End Try
            ElseIf (e.KeyCode = Keys.F2) AndAlso (Not Me.tvwFolders.FocusedNode Is Nothing) Then
                cmnuRenameFolder_Click(Nothing, Nothing)
                e.Handled = True
            ElseIf (e.KeyCode = Keys.Escape) AndAlso (Me.tvwItems.Selection.Count > 1) AndAlso (Not Me.tvwItems.FocusedNode Is Nothing) Then
                Me.tvwItems.Selection.Clear()
                Me.tvwItems.Selection.Add(tvwItems.FocusedNode)
                e.Handled = True
            End If
        End If
    End Sub

#End Region

#Region " frmMain_Move "

    Private Sub frmMain_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ' Only Normal-state positions are kept, so minimized or maximized placement never reaches
        ' the registry.
        If Me.WindowState = FormWindowState.Normal Then
            iNormalLeft = Me.Left
            iNormalTop = Me.Top
        End If
    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Same rule as Move, for width and height.
        If Me.WindowState = FormWindowState.Normal Then
            iNormalWidth = Me.Width
            iNormalHeight = Me.Height
        End If
    End Sub

#End Region 'frmMain.Resize, Move Events

#Region " mnu... "

    Private Sub mnuEnvironmentSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEnvironmentSettings.Click
        ' Reconnects to the remote server only when the settings dialog reports True.
        If oDFM.ManageSettings(False, "", "", "", "", "") Then
            mnuRemote_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Manage File Sharing Preferences: every DFM_Settings value.
    ''' </summary>
    Private Sub mnuOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOptions.Click
        Dim dlgOptions As New GarviTo.dlgManageDefaults(oDFM)
        dlgOptions.Icon = Me.Icon
        dlgOptions.ShowDialog(Me)
        ' ShowDialog does not dispose a modal form, so it is disposed here.
        dlgOptions.Dispose()
    End Sub

    ''' <summary>
    ''' End stops the process at once, so frmMain_Closing does not run and the bounds are not
    ''' written.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        End
    End Sub

#End Region 'Menu bar item clicks

#Region " ChooseComponent(...) "

    ''' <summary>
    ''' Takes "|"-separated component paths and returns one of them as a full path, or "" if the
    ''' input is blank or the chooser is cancelled. With several paths, the list shows only the text
    ''' after the last backslash. For example, "parts\a.prt|b.asm" lists "a.prt" and "b.asm". An
    ''' entry that already contains DesignPath anywhere is returned as it is. Otherwise it is
    ''' combined with DesignPath, so "b.asm" becomes Path.Combine(DesignPath, "b.asm").
    ''' </summary>
    Private Function ChooseComponent(ByVal sFormatString As String) As String
        Dim lRet As Integer = -1
        If sFormatString.Trim = "" Then Return ""
        Dim sModel() As String = Split(sFormatString, "|")
        If sModel.Length > 1 Then
            Dim dlgList As New DFMcore.dlgListChooser
            dlgList.Text = "Components"
            dlgList.lblListTitle.Text = "Choose a Component to Open"
            For iRet As Integer = 0 To sModel.Length - 1
                dlgList.lstList.Items.Add(sModel(iRet).Substring(sModel(iRet).LastIndexOf("\") + 1))
            Next
            If dlgList.ShowDialog = Windows.Forms.DialogResult.OK Then
                lRet = dlgList.lstList.SelectedIndex
                dlgList.Dispose()
            Else
                dlgList.Dispose()
                Return ""
            End If
            If sModel(lRet).IndexOf(oDFM.Tables.Design.DesignPath) > -1 Then
                Return sModel(lRet)
            Else
                Return IO.Path.Combine(oDFM.Tables.Design.DesignPath, sModel(lRet))
            End If

        Else
            If Not sFormatString.IndexOf(oDFM.Tables.Design.DesignPath) > -1 Then
                Return IO.Path.Combine(oDFM.Tables.Design.DesignPath, sFormatString)
            Else
                Return sFormatString
            End If
        End If
    End Function

#End Region 'ChooseComponent(...) - Used to resolve multiple sub-file links

#End Region

#Region "Application-specific Code..."

#End Region 'Application-specific Code

End Class
