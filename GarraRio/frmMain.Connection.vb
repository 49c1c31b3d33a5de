' Connects the main form to the remote gateway and loads what the browser needs. ConnectRemote
' runs in two stages: the first clears cached lists, tests the connection, may prompt for login,
' and settles admin rights and the library ID; the second checks the minimum client version,
' fetches projects, companies and owners, and applies server-side menu overrides. ConnectRemote
' then calls PopulatePortalsComboBox, which fills the portal combo and calls ProposeOfflineContent
' to offer pending offline documents and count waiting RFI files. All three share the
' m_frmConnecting progress dialog; the other two write to it while it exists and to the status bar
' otherwise. Admin status from the first stage sets the status filters on oDFM and, through
' mnuStatus.Visible, which portals are listed.
Option Explicit On

Imports System.Reflection
Imports DFMcore.DFM_Core
Imports GarviTo.DFM_Globals
Imports LANLAREL.UITools.Common
Imports PelnoRa


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Properties"

#End Region

#Region "Controls"

#End Region

#Region "Variables"

    Private sStaticValue As String

#End Region

#Region "Connection"

    ''' <summary>
    ''' Each stage is its own Try. Every Exit Sub in the first stage still runs that stage's
    ''' Finally, and every such exit sets bAbort, so the Finally disposes the dialog. The second
    ''' stage is reached only when the first stage ran to its end without an error or an abort.
    ''' </summary>
    Private Sub ConnectRemote()
        ' Starts False so that any early exit falls into the Finally's non-admin branch and
        ' applies the fixed default status filters.
        Dim bAdminNeeded As Boolean = False
        Dim bAbort As Boolean = False
        Dim oCompanyList As PelnoRa.DORVODOR_LANLAREL_CompanyList
        Dim oOwnerList As PelnoRa.DORVODOR_LANLAREL_OwnerList
        Dim oProjectList As PelnoRa.DORVODOR_LANLAREL_ProductList
        Dim sTestConnectionResult As String
        Dim sLibraryID As String = ""
        Dim sLibraryWebAppPath As String = ""

        '   make sure that we have enabled at least one LANLAREL
        If oDFM.Settings.Core.DORVODOR_Servers.Count = 0 Then
            staStatus.Text = "No Gateways are configured"
            Exit Sub
        End If

        '   show the connecting form
        If m_frmConnecting Is Nothing Then
            ' The dialog is created only when none exists. Each Finally that disposes it sets the
            ' field to Nothing so the next call builds a fresh one.
            m_frmConnecting = New GarviTo.dlgConnecting(bLookLikeContractor)
            m_frmConnecting.Show()
        End If
        ' Title and labels are set on every call, so a dialog left over from an earlier call still
        ' matches the current bLookLikeContractor value.
        If bLookLikeContractor Then
            m_frmConnecting.LookLikeContractor = True
            m_frmConnecting.Text = "PDM File Management"
            m_frmConnecting.lblConnecting.Text = "Loading PDM File Management"
        Else
            m_frmConnecting.LookLikeContractor = False
            m_frmConnecting.Text = oDFM.ApplicationName
            m_frmConnecting.lblConnecting.Text = "Loading " & oDFM.ApplicationName
        End If

        m_frmConnecting.lblDesginServer.Text = oDFM.Settings.Core.LANLAREL_Display_Name
        m_frmConnecting.lblStatus.Text = "1 of 4: Contacting DFM Gateway"
        m_frmConnecting.Refresh()

        Try
            Me.Cursor = Cursors.WaitCursor

            ' Combos, trees and caches are emptied before the server is contacted, so a failed
            ' connection leaves an empty form rather than data from the previous server. Each
            ' cache is tested for Nothing because it is only assigned later from server results.
            cboPortals.Properties.Items.Clear()
            cboProjects.Properties.Items.Clear()
            tvwFolders.ClearNodes()
            tvwItems.ClearNodes()
            If Not oDFM.ProjectCache Is Nothing Then
                oDFM.ProjectCache.ClearAll()
            End If
            If Not oDFM.CompanyCache Is Nothing Then
                oDFM.CompanyCache.ClearAll()
            End If
            If Not oDFM.OwnerCache Is Nothing Then
                oDFM.OwnerCache.ClearAll()
            End If
            oDFM.ClearDefaultCache()

            '   test the connection
            sTestConnectionResult = oDFM.Remote.TestDORVODORConnection.Trim
            If sTestConnectionResult = "" Then
                DFMcore.DFM_Core.Functions.ShowAlert("Unable to connect to the server.  Use menu Manage | Environment Settings to choose a different design server.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                bAdministrator = False
                bAbort = True
                Exit Sub
            End If

            sViewURL = ""
            ' sViewURL stays blank when no server row has the configured LANLAREL_ID.
            For Each ServerRow As DORVODOR_LANLAREL_Servers_Row In oDFM.Remote.GetLANLARELServersForUser
                ' The first row whose LANLAREL_ID matches supplies the viewer URL; later rows are
                ' not examined.
                If ServerRow.LANLAREL_ID = oDFM.Settings.Core.LANLAREL_ID Then
                    sViewURL = ServerRow.LANLAREL_Viewer_URL
                    Exit For
                End If
            Next

            '   prompt for login, if necessary
            Dim bCustomerLogin, bUserLogin As Boolean
            ' Each optional server call is guarded by FunctionalityExists, so a server that does
            ' not expose the call simply skips the step.
            If oDFM.Remote.FunctionalityExists("GetPromptSettings") Then
                oDFM.Remote.GetPromptSettings(bCustomerLogin, bUserLogin)
                ' A prompt is needed when the server asks for either kind of login. A configured
                ' user name containing "[Prompt]" suppresses it.
                If bCustomerLogin Or bUserLogin Then
                    If oDFM.Settings.Core.UserName.Contains("[Prompt]") Then
                        '   don't prompt
                    Else
                        Dim oVersion As System.Diagnostics.FileVersionInfo
                        ' The login dialog footer is the LegalCopyright of the running assembly's
                        ' file version info, followed by a line reading "All rights reserved."
                        oVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                            System.Reflection.Assembly.GetExecutingAssembly.Location)
                        ' A login that returns False is handled like a failed connection test: not
                        ' admin, abort, and the Finally closes the dialog.
                        If Not oDFM.Remote.PromptLogin( _
                                bCustomerLogin, _
                                bUserLogin, , , _
                                oVersion.LegalCopyright & vbCrLf & "All rights reserved.", _
                                oDFM.ApplicationName) Then
                            bAdministrator = False
                            bAbort = True
                            Exit Sub
                        End If
                        oVersion = Nothing
                        m_frmConnecting.Refresh()
                    End If
                End If
            End If

            '   set admin status
            bAdministrator = oDFM.Remote.UserIsAdmin

            ' The combined call is preferred because it also supplies the web app path, which is
            ' stored on oDFM. With only GetLibraryID available, sLibraryWebAppPath stays blank.
            ' With neither call, sLibraryID stays blank.
            If oDFM.Remote.FunctionalityExists("GetLibraryIDAndWebAppPath") Then
                oDFM.Remote.GetLibraryIDAndWebAppPath(sLibraryID, sLibraryWebAppPath)
                oDFM.LibraryWebAppPath = sLibraryWebAppPath
            Else
                If oDFM.Remote.FunctionalityExists("GetLibraryID") Then
                    sLibraryID = oDFM.Remote.GetLibraryID
                End If
            End If

            ' Example: an admin always gets True. A non-admin with library ID "L1" gets True only
            ' when SUPPORTALLSTATUSOPTIONS reads yes for that library. A non-admin with a blank
            ' library ID gets False without asking the server.
            If bAdministrator Then
                bAdminNeeded = True
            Else
                If sLibraryID.Trim <> "" Then
                    If oDFM.GetFileShareDefaultYesNo("SUPPORTALLSTATUSOPTIONS", "", "", sLibraryID, "", "", "", "") Then
                        bAdminNeeded = True
                    Else
                        bAdminNeeded = False
                    End If
                Else
                    bAdminNeeded = False
                End If
            End If

            ' Contains tests by library ID, and Remove is passed the newly built row. The fresh
            ' row, with the current admin flag and web app path, is then added.
            If oDFM.Best_Functionality AndAlso sLibraryID <> "" Then
                Dim LANLARELLibraryRow As New GarviTo.LANLAREL_LibraryRow
                LANLARELLibraryRow.LibraryID = sLibraryID
                LANLARELLibraryRow.UserIsAdmin = bAdministrator
                LANLARELLibraryRow.WebAppPath = sLibraryWebAppPath

                If oDFM.LibraryCache.Contains(sLibraryID) Then
                    oDFM.LibraryCache.Remove(LANLARELLibraryRow)
                End If
                oDFM.LibraryCache.Add(LANLARELLibraryRow)
            End If

        Catch ex As Exception
            ' Only an exception whose message contains "DORVODOR_112" is reported as a licence failure;
            ' every other error gets the generic server dialog.
            If ex.Message.Contains("DORVODOR_112") Then
                DFMcore.DFM_Core.Functions.ShowAlert("You do not have the proper licensing to run this application.  Please contact your system administrator or hosting provider.", "PDM License Error", "OK", "", "", 1, 0, True)
            Else
                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Connect to Server", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString(), True, 0, True)
            End If
            ' After any error in this stage the session fields fall back to non-admin with no
            ' viewer URL, and bAbort makes the Finally close the dialog.
            bAdministrator = False
            bAdminNeeded = False
            sViewURL = ""
            bAbort = True
            staStatus.Text = "Not connected to remote server"
            Exit Sub
        Finally
            ' The Finally also runs after a normal finish. The dialog is kept only when not
            ' aborting, so the second stage can keep reporting progress on it.
            If bAbort Then
                m_frmConnecting.Hide()
                m_frmConnecting.Dispose()
                m_frmConnecting = Nothing
            End If
            ' When status options apply, each filter comes from the Status menu through
            ' StatusInteger, and expiry observance follows its menu check. Otherwise fixed masks
            ' are used: portals and items get 1 Or 2 = 3, projects and folders get 1 Or 2 Or 16 =
            ' 19, and ObserveReleaseExpire is forced on.
            If bAdminNeeded Then
                mnuStatus.Visible = True
                oDFM.StatusFilterPortal = StatusInteger(StatusMenu.Portals)
                oDFM.StatusFilterProject = StatusInteger(StatusMenu.Projects)
                oDFM.StatusFilterFolder = StatusInteger(StatusMenu.Folders)
                oDFM.StatusFilterItem = StatusInteger(StatusMenu.Items)
                oDFM.ObserveReleaseExpire = mnuObserveReleaseExpireDate.Checked
            Else
                mnuStatus.Visible = False
                oDFM.StatusFilterPortal = 1 Or 2
                oDFM.StatusFilterProject = 1 Or 2 Or 16
                oDFM.StatusFilterFolder = 1 Or 2 Or 16
                oDFM.StatusFilterItem = 1 Or 2
                oDFM.ObserveReleaseExpire = True
            End If
            ' The cursor is restored here; the second stage sets the wait cursor again at its
            ' start.
            Me.Cursor = Cursors.Default
        End Try

        '   now we can get the lists
        Try
            m_frmConnecting.lblStatus.Text = "2 of 4: Checking Minimum Client Version"
            m_frmConnecting.Refresh()

            Me.Cursor = Cursors.WaitCursor

            '   check minimum version
            If oDFM.Remote.FunctionalityExists("GetMinimumFileSharingVersionForLANLAREL") Then
                '   retrieve value from server
                Dim sMinimum As String = ""
                sMinimum = oDFM.Remote.GetMinimumFileSharingVersionForLANLAREL
                If sMinimum <> "" Then
                    ' Both version strings go through VersionNumberForCompare, and only a client
                    ' version strictly lower than the minimum is rejected. A blank minimum from
                    ' the server means no limit.
                    If DFMcore.DFM_Core.Functions.VersionNumberForCompare(Application.ProductVersion) < DFMcore.DFM_Core.Functions.VersionNumberForCompare(sMinimum) Then
                        ' ShowAlert returns the caption of the pressed button. Whichever button is
                        ' pressed, the method then returns without loading any lists, and the
                        ' Finally closes the dialog.
                        If DFMcore.DFM_Core.Functions.ShowAlert("The server administrator has set a minimum version of the File Sharing Client of " & sMinimum & vbCrLf & _
                                "You are currently running version " & Application.ProductVersion & vbCrLf & vbCrLf & _
                                "Please visit http://www.vendor.example/dfm/fs to download the latest version.", _
                            "Connection Rejected", "OK", "Upgrade", "", 1, 0, False) = "Upgrade" Then
                            ' On Upgrade, the page opens through the shell's default handler and
                            ' End stops the whole application at once. If opening fails, the
                            ' exception is shown and the sign-in still returns early.
                            Try
                                '   go to the URL
                                System.Diagnostics.Process.Start("http://www.vendor.example/dfm/fs")
                                End
                            Catch ex As Exception
                                '   problem with opening link
                                oDFM.DFMex.ShowException(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString)
                            End Try
                        End If
                        '   get out of dodge if no go
                        Exit Sub
                    End If
                End If
            End If

            ' Get Projects
            m_frmConnecting.lblStatus.Text = "3 of 4: Retrieving Project List"
            m_frmConnecting.Refresh()
            ' The project list replaces ProjectCache whether or not it has rows. The later
            ' Medium_Functionality steps read it directly.
            oProjectList = oDFM.Remote.GetProductList("")
            oDFM.ProjectCache = oProjectList

            '   company list (Pro option)
            If oDFM.Medium_Functionality Then
                '   save this locally
                If oProjectList.Count > 0 Then
                    ' Lists are saved locally keyed by the Library_ID of Row(1)'s parent info. The
                    ' Count > 0 guard keeps an empty list from being indexed, so company and owner
                    ' lists are saved only when at least one project exists.
                    oDFM.FileOps.SaveProductList(oProjectList.Row(1).ParentInfo.Library_ID, oProjectList)
                End If

                '   get companies and owners
                If oDFM.Remote.FunctionalityExists("GetCompanyList") Then
                    '   check for admin status
                    If sLibraryID.Trim <> "" Then
                        ' Companies are fetched only when a library ID is known; otherwise
                        ' CompanyCache stays as cleared in the first stage.
                        oCompanyList = oDFM.Remote.GetCompanyList(sLibraryID)
                        oDFM.CompanyCache = oCompanyList

                        '   save this locally
                        If oCompanyList.Count > 0 AndAlso oProjectList.Count > 0 Then
                            oDFM.FileOps.SaveCompanyList(oProjectList.Row(1).ParentInfo.Library_ID, oCompanyList)
                        End If
                    End If

                    '   if there is no library ID, view of all companies, which is admin only
                    oOwnerList = oDFM.Remote.GetOwnerList("")
                    ' Owners are fetched with an empty argument whether or not a library ID
                    ' exists, and replace OwnerCache.
                    oDFM.OwnerCache = oOwnerList

                    '   save this locally
                    If oOwnerList.Count > 0 AndAlso oProjectList.Count > 0 Then
                        oDFM.FileOps.SaveOwnerList(oProjectList.Row(1).ParentInfo.Library_ID, oOwnerList)
                    End If
                End If
            End If

            ' Called while the dialog is still open, so the portal progress, and the offline check
            ' that follows it, report on the dialog.
            PopulatePortalsComboBox()

            If bAdministrator AndAlso oDFM.Medium_Functionality Then
                '   show log option
                mnuLogs.Visible = True
            Else
                ' The machine name is upper-cased and wrapped in pipes before the search, so only
                ' a whole entry in the pipe-delimited list matches, never part of a name.
                If "|DEVPC1.EXAMPLE|DEVPC2.EXAMPLE|SUPPORTPC1.EXAMPLE|SUPPORTPC2.EXAMPLE|".Contains("|" & Environment.MachineName.ToUpper & "|") Then
                    mnuLogs.Visible = True
                Else
                    mnuLogs.Visible = False
                End If
            End If

            '   check server for library settings
            If GarviTo.DFM_Settings.AllowServerOverride AndAlso sLibraryID.Trim <> "" Then
                Dim sValue As String
                Dim omyDefault As DORVODOR_LANLAREL_Defaults

                m_frmConnecting.lblStatus.Text = "Loading Settings from Server"
                m_frmConnecting.Refresh()
                omyDefault = oDFM.Remote.GetDefaults(sLibraryID, "Library", "DFM_FILESHARING")

                '   about this file
                sValue = omyDefault.NameValues.Item("CMENU_EDIT").Value
                If sValue <> "" Then
                    Select Case sValue.ToUpper
                        Case "NO"
                            cmnuEdit.Enabled = False
                            GarviTo.DFM_Settings.cMenuShowEdit = False
                        Case "YES"
                            cmnuEdit.Enabled = True
                            GarviTo.DFM_Settings.cMenuShowEdit = True
                    End Select
                End If
                sValue = omyDefault.NameValues.Item("CMENU_EXTRACT").Value
                If sValue <> "" Then
                    Select Case sValue.ToUpper
                        Case "NO"
                            cmnuExtract.Enabled = False
                            GarviTo.DFM_Settings.cMenuShowExtract = False
                        Case "YES"
                            cmnuExtract.Enabled = True
                            GarviTo.DFM_Settings.cMenuShowExtract = True
                    End Select
                End If
                sValue = omyDefault.NameValues.Item("CMENU_OPEN").Value
                If sValue <> "" Then
                    Select Case sValue.ToUpper
                        Case "NO"
                            cmnuOpen.Enabled = False
                            GarviTo.DFM_Settings.cMenuShowOpen = False
                        Case "YES"
                            cmnuOpen.Enabled = True
                            GarviTo.DFM_Settings.cMenuShowOpen = True
                    End Select
                End If
                ' CMENU_REVISE controls cmnuReplace and cMenuShowRevise.
                sValue = omyDefault.NameValues.Item("CMENU_REVISE").Value
                If sValue <> "" Then
                    Select Case sValue.ToUpper
                        Case "NO"
                            cmnuReplace.Enabled = False
                            GarviTo.DFM_Settings.cMenuShowRevise = False
                        Case "YES"
                            cmnuReplace.Enabled = True
                            GarviTo.DFM_Settings.cMenuShowRevise = True
                    End Select
                End If
                sValue = omyDefault.NameValues.Item("CMENU_SUBMIT").Value
                If sValue <> "" Then
                    Select Case sValue.ToUpper
                        Case "NO"
                            cmnuSubmit.Enabled = False
                            GarviTo.DFM_Settings.cMenuShowSubmitChanges = False
                        Case "YES"
                            cmnuSubmit.Enabled = True
                            GarviTo.DFM_Settings.cMenuShowSubmitChanges = True
                    End Select
                End If
                sValue = omyDefault.NameValues.Item("CMENU_UNDOCHECKOUT").Value
                If sValue <> "" Then
                    Select Case sValue.ToUpper
                        Case "NO"
                            cmnuUndoCheckOut.Enabled = False
                            GarviTo.DFM_Settings.cMenuShowUndoCheckOut = False
                        Case "YES"
                            cmnuUndoCheckOut.Enabled = True
                            GarviTo.DFM_Settings.cMenuShowUndoCheckOut = True
                    End Select
                End If
                ' CMENU_VIEW controls cmnuViewInLANLAREL and cMenuShowView.
                sValue = omyDefault.NameValues.Item("CMENU_VIEW").Value
                If sValue <> "" Then
                    Select Case sValue.ToUpper
                        Case "NO"
                            cmnuViewInLANLAREL.Enabled = False
                            GarviTo.DFM_Settings.cMenuShowView = False
                        Case "YES"
                            cmnuViewInLANLAREL.Enabled = True
                            GarviTo.DFM_Settings.cMenuShowView = True
                    End Select
                End If

                '   extra settings that are not exposed to customers
                sValue = omyDefault.NameValues.Item("AUTOEXPANDFOLDERS").Value
                ' This key and SHOWALLDOCUMENTS change only DFM_Settings; no menu item is touched.
                If sValue <> "" Then
                    Select Case sValue.ToUpper
                        Case "NO"
                            GarviTo.DFM_Settings.AutoExpandFolders = False
                        Case "YES"
                            GarviTo.DFM_Settings.AutoExpandFolders = True
                    End Select
                End If
                sValue = omyDefault.NameValues.Item("SHOWALLDOCUMENTS").Value
                If sValue <> "" Then
                    Select Case sValue.ToUpper
                        Case "NO"
                            GarviTo.DFM_Settings.ShowAllDocuments = False
                        Case "YES"
                            GarviTo.DFM_Settings.ShowAllDocuments = True
                    End Select
                End If
            End If

            '   form title information
            staStatus.Text = "Connected to " & oDFM.Settings.Core.LANLAREL_Display_Name & " via " & oDFM.Settings.Core.DORVODOR_Display_Name

        Catch ex As Exception
            ' Every failure in this stage, including version checking and the server overrides, is
            ' reported under the project-list caption.
            DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve the Project List", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString(), True, 0, True)
            Exit Sub
        Finally
            ' This Finally always runs, so the dialog is closed and set to Nothing on every path.
            ' Later calls to PopulatePortalsComboBox from elsewhere therefore report progress on
            ' the status bar.
            m_frmConnecting.Hide()
            m_frmConnecting.Dispose()
            m_frmConnecting = Nothing
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Fetches portals, rebuilds the combo with an "All Portals" entry first and the filtered
    ''' portals after it, selects either the portal named by sCommandPortalID or the first entry,
    ''' and then runs the offline-content check.
    ''' </summary>
    Private Sub PopulatePortalsComboBox()
        Dim bShow As Boolean
        Dim iListItem As Integer = 0
        ' Counts from 1 so the progress text reads as a position, such as "3 of 10".
        Dim iCount As Integer = 1
        Dim oPortalList As PelnoRa.DORVODOR_LANLAREL_PortalList = Nothing
        Dim oPortalInfo As New PelnoRa.DORVODOR_LANLAREL_PortalInfo

        Me.Cursor = Cursors.WaitCursor
        If Not m_frmConnecting Is Nothing Then
            m_frmConnecting.lblStatus.Text = "4 of 4: Retrieving Portal List"
            m_frmConnecting.Refresh()
        Else
            staStatus.Text = "4 of 4: Retrieving Portal List"
            staStatus.Refresh()
        End If

        '   gets a list of Portals from an DORVODOR Query (should be pulled from local file prior, if prior to August implementation)
        Try
            ' Without GetPortalList on the server an empty list is used, so the combo holds only
            ' the "All Portals" entry.
            If oDFM.Remote.FunctionalityExists("GetPortalList") Then
                oPortalList = oDFM.Remote.GetPortalList("")
            Else
                '   we are at a level prior to August implementation
                oPortalList = New DORVODOR_LANLAREL_PortalList
            End If
        Catch ex As Exception
            ' On failure the method returns before the combo is rebuilt and before
            ' ProposeOfflineContent runs, so neither happens on this path.
            Me.Cursor = Cursors.Default
            DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Can Not Connect to Server", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString(), True, 0, True)
            Me.Cursor = Cursors.Default
            Exit Sub
        End Try

        '   clear all previous entry
        cboPortals.Properties.Items.Clear()

        With cboPortals.Properties.Items
            '   prevent flickering
            .BeginUpdate()

            '   add in All Portals to the Combo box
            oPortalInfo.DisplayName = " All Portals"
            oPortalInfo.ID = ""
            ' The first entry carries a PortalInfo whose ID is blank, plus image index 0. The
            ' selection loop below compares against this ID too.
            iListItem = .Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(oPortalInfo.DisplayName, oPortalInfo, 0))
            '   format
            DFMcore.DFM_Core.Functions.UI.FormatImageComboBoxEditImage(.Item(iListItem))

            '   load each of the items into the combobox
            For Each PortalListItem As PelnoRa.DORVODOR_LANLAREL_PortalInfo In oPortalList
                '   filter values according to menu items selected by administrator.  Defaults to all items shown if user is not an administrator (hides non-active and non-draft portals)
                bShow = False

                If Not m_frmConnecting Is Nothing Then
                    ' The progress text runs from "4 of 4: Retrieving Portal List 1 of 10" to "10
                    ' of 10", counting portals examined rather than portals shown.
                    m_frmConnecting.lblStatus.Text = "4 of 4: Retrieving Portal List " & iCount.ToString & " of " & oPortalList.Count.ToString
                    m_frmConnecting.Refresh()
                Else
                    staStatus.Text = "4 of 4: Retrieving Portal List " & iCount.ToString & " of " & oPortalList.Count.ToString
                    staStatus.Refresh()
                End If
                ' mnuStatus.Visible was set from bAdminNeeded in ConnectRemote, so it decides
                ' which filter applies here. Statuses are matched exactly, and any status not
                ' listed stays hidden on both paths. Example: with only mnuDeletedPortal checked,
                ' a "Deleted" portal is listed and an "Active" one is not.
                If mnuStatus.Visible Then
                    'show all portals selected by administrator in the menu items (show deleted may be selected but not show active and draft. In this case, it will not show active and draft portals)
                    Select Case PortalListItem.Status
                        Case "Active"
                            If mnuActivePortal.Checked Then bShow = True
                        Case "Deleted"
                            If mnuDeletedPortal.Checked Then bShow = True
                        Case "Draft"
                            If mnuDraft.Checked Then bShow = True
                        Case "InActive"
                            If mnuInactivePortal.Checked Then bShow = True
                    End Select
                Else
                    'Non-administrators only see active and draft portals (including all active and draft portals)
                    Select Case PortalListItem.Status
                        Case "Active", "Draft"
                            bShow = True
                    End Select
                End If

                If bShow Then
                    ' Portal entries are added without an image index, unlike the "All Portals"
                    ' entry.
                    iListItem = .Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(PortalListItem.DisplayName, PortalListItem))
                    '   format
                    DFMcore.DFM_Core.Functions.UI.FormatImageComboBoxEditImage(.Item(iListItem))
                End If

                iCount += 1
            Next

            '   prevent flickering
            .EndUpdate()
        End With

        ' The requested ID is tested for blankness after trimming, but matched against each item's
        ' ID as it stands.
        If cboPortals.Properties.Items.Count > 0 Then
            If sCommandPortalID.Trim = "" Then
                cboPortals.SelectedIndex = 0
            Else
                For Each oItem As DevExpress.XtraEditors.Controls.ImageComboBoxItem In cboPortals.Properties.Items
                    If sCommandPortalID = DirectCast(oItem.Value, DORVODOR_LANLAREL_PortalInfo).ID Then
                        cboPortals.SelectedItem = oItem
                        Exit For
                    End If
                Next
                ' When no portal matches the requested ID, index 0, the "All Portals" entry, is
                ' selected.
                If cboPortals.SelectedIndex = -1 Then
                    cboPortals.SelectedIndex = 0
                End If
            End If
        End If

        '   offer to submit offline content
        ProposeOfflineContent()

        Me.Cursor = Cursors.Default

        ' Local references are released once the combo holds its own item objects.
        oPortalList = Nothing
        oPortalInfo = Nothing

        '   future: get list from a local file, and validate list from the server
    End Sub

    ''' <summary>
    ''' Offers to submit new offline documents for the current LANLAREL, then reports any RFI files
    ''' waiting to be submitted.
    ''' </summary>
    Private Sub ProposeOfflineContent()
        Dim oList As New DFMcore.DFM_ListDesign
        '   now check for offline
        If Not m_frmConnecting Is Nothing Then
            m_frmConnecting.lblStatus.Text = "Checking for new offline content"
            m_frmConnecting.Refresh()
        Else
            staStatus.Text = "Checking for new offline content"
            staStatus.Refresh()
        End If
        ' Offline documents are looked for only when the local design index holds any documents at
        ' all.
        If oDFM.Tables.DesignIndex.Documents.Count > 0 Then
            '   this causes (rightly) the user to be put into contractor mode
            Dim iFilter As Integer = 0
            ' The filter starts at 0 and adds flags, so with just this flag it equals
            ' IsOfflineNew.
            iFilter = iFilter + DFMdocumentList.IsOfflineNew
            ' Only documents the current user can write, for the configured LANLAREL_ID, are offered.
            oList = oDFM.Tables.DesignIndex.Documents.GetDocumentList(iFilter, _
                AccessType.WriteableByCurrentUser, "", oDFM.Settings.Core.LANLAREL_ID, "")
            ' The prompt appears only when at least one offline-new document is writeable by the
            ' current user for the configured LANLAREL_ID.
            If oList.Count > 0 Then
                If DFMcore.DFM_Core.Functions.ShowAlert("There is offline content ready to submit to the LANLAREL system for processing." & vbCrLf & _
                        "Would you like to submit " & oList.Count & " documents now?", _
                        "Submit offline content", "Submit", "Later", "", 1, 0, False) = "Submit" Then
                    For Each oRow As DFMcore.DFM_TablesDocumentsRow In oList
                        ' Each listed document is checked in one at a time with the
                        ' Submit_to_LANLAREL action. Choosing Later submits nothing here.
                        oDFM.CheckIn(oRow.Design_ID, "CheckIn", False, Nothing, Nothing, GarviTo.DFM_Loose.CheckInAction.Submit_to_LANLAREL, Nothing, Nothing)
                    Next
                End If
            End If
        End If

        ' check for RFI files
        Dim RFIdir As New IO.DirectoryInfo(oDFM.DFMStoragePath & "\RFI")
        ' A missing RFI folder under DFMStoragePath skips the count entirely.
        If RFIdir.Exists Then
            Dim RFIcount As Integer = 0
            Dim RFIstring As String = ""
            ' A file counts when its text contains "<LANLAREL_ID>" followed by the current ID. Files
            ' for other servers in the same folder are ignored.
            For Each RFIfile As System.IO.FileInfo In RFIdir.GetFiles("RFI*.XML")
                ' Each RFI*.XML file is read whole and tested with a plain substring search rather
                ' than an XML parse. The text is then dropped before the next file is read.
                RFIstring = My.Computer.FileSystem.ReadAllText(RFIfile.FullName)
                If RFIstring.Contains("<LANLAREL_ID>" & oDFM.Settings.Core.LANLAREL_ID) Then RFIcount += 1
                RFIstring = ""
            Next

            ' The user is only told how many RFIs are waiting; nothing is submitted from here.
            If RFIcount > 0 Then
                DFMcore.DFM_Core.Functions.ShowAlert("There are " & RFIcount.ToString & " RFIs to be submitted.  Use menu File | Submit RFI to submit these RFIs.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
            End If
        End If

    End Sub

#End Region

End Class
