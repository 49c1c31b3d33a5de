' Menu handlers and modal prompts for the main form: choosing folders and document statuses,
' getting a document to disk, the About box, switching between offline and online mode, searching
' documents, and toggling status filters. Most of them share the oDFM object, reading or changing
' its Online flag, Tables data, Remote calls and status filters. GetDirectory, mnuStatusToggle and
' the GetSetting/SaveSetting calls all read and write the same per-user settings area under
' HKCU\Software\VB and VBA Program Settings. Several members log unexpected exceptions through
' oDFM.Remote.CreateExceptionLogEntry, ignore any failure of that logging call, and then return an
' empty string or False instead of throwing.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32
Imports System.Collections.Generic
Imports System.Web.Mail
Imports System.Runtime.InteropServices
Imports DFMcore
Imports GarviTo

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows a folder picker that opens at the last folder chosen for RegTopic and remembers the
    ''' new choice under that value name. Returns the chosen path, or an empty string on cancel or
    ''' on any exception.
    ''' </summary>
    Private Function GetDirectory(ByVal sPrompt As String, ByVal RegTopic As String, ByVal bShowNewFolderButton As Boolean) As String
        Dim oDialog As FolderBrowserDialog = Nothing
        Dim RegKey As Microsoft.Win32.RegistryKey
        Try
            Dim sReturn As String = ""

            oDialog = New FolderBrowserDialog
            RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")
            If Not IsNothing(RegKey) Then
                ' GetValue returns Nothing when RegTopic was never saved, and CStr(Nothing) gives
                ' an empty string, so a first-time call opens at the user's Personal (My
                ' Documents) folder.
                sReturn = CStr(RegKey.GetValue(RegTopic))
                RegKey.Close()
            End If
            RegKey = Nothing

            If sReturn <> "" Then
                oDialog.SelectedPath = sReturn
            Else
                oDialog.SelectedPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            End If

            oDialog.Description = sPrompt
            If bShowNewFolderButton Then
                oDialog.ShowNewFolderButton = True
            Else
                oDialog.ShowNewFolderButton = False
            End If

            If oDialog.ShowDialog(Me) = DialogResult.OK Then
                GetDirectory = oDialog.SelectedPath

                ' CreateSubKey opens the key if it exists or creates it, so the first successful
                ' pick also creates the settings key.
                RegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")
                RegKey.SetValue(RegTopic, oDialog.SelectedPath)
                RegKey.Close()
                RegKey = Nothing
            Else
                GetDirectory = ""
            End If
        Catch ex As Exception
            Try
                ' Logging is itself wrapped in Try, so a failing remote log does not hide the
                ' original error; the caller still gets an empty string.
                oDFM.Remote.CreateExceptionLogEntry(DfmCore.DFM_Core.Functions.BuildExceptionMessage(ex, ControlChars.NewLine), _
                   ex.ToString, "Unhandled exception in GetDirectory", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try
            Return ""
        Finally
            ' The dialog is disposed in Finally so its window handle is released on every path,
            ' including cancel and error.
            If Not oDialog Is Nothing Then
                oDialog.Dispose()
                oDialog = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Gets one document to the user's disk after a chain of checks, in this order: source
    ''' application and share type, pending status, the Edit special case, the server's ALLOWGET
    ''' permission, item details, and the under-change lock. Only then is the file fetched through
    ''' ReferenceOutHelper and placed by PutFileWhereUserWants. Each refusal shows its own alert and
    ''' returns False; bMultiMode is only passed on to PutFileWhereUserWants.
    ''' </summary>
    Private Function GetItem(ByVal oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3, ByVal bMultiMode As Boolean) As Boolean
        Dim oItemDetail As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = New PelnoRa.DORVODOR_LANLAREL_Item_Heavy
        Dim oDFMref As New DFM_ReferenceOutResult
        Dim sDefaultValue As String = ""
        Dim sDefaultRole As String = ""
        Dim oFile As FileInfo

        Try
            ' Items with this source application are refused before any server call, since their
            ' compressed form is not usable once retrieved.
            If oItem.SourceApplication = "AutoCAD" Then
                'I'm managed AutoCAD and can not get with Share DWG, Share Folder, etc
                DfmCore.DFM_Core.Functions.ShowAlert("Can not Get " & oItem.DisplayName & " because it is a Managed AutoCAD Document." & ControlChars.NewLine & _
                "Managed AutoCAD Formats are encrypted and password protected, so retrieving the Compressed Document would not be useful.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                Return False
            End If

            If oItem.SourceApplication = "File Sharing" Then
                ' For file-sharing items, the five listed share types fall through and continue;
                ' any other SourceType is rejected as unknown.
                Select Case oItem.SourceType
                    Case Is = "Share File"
                        'Portal objects can be local (Same Machine, Network, or Internet)
                    Case Is = "Share Folder"
                        'Portal objects can be local (Same Machine, Network, or Internet)
                    Case Is = "Publish Sheet"
                        'Portal objects can be local (Same Machine, Network, or Internet)
                    Case Is = "Publish & Share DWG"
                        'Portal objects can be local (Same Machine, Network, or Internet)
                    Case Is = "Share DWG"
                        'Portal objects can be local (Same Machine, Network, or Internet)
                    Case Else
                        'DraftObservers, Portal Objects, Host or License Level Check Outs
                        DfmCore.DFM_Core.Functions.ShowAlert("Can not Get " & oItem.DisplayName & " because '" & oItem.SourceType & "' is not one of the known file types." & ControlChars.NewLine & ControlChars.NewLine & _
                        "This is version " & Application.ProductVersion & "  Please download and install the latest version of GarraRio", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        Return False
                End Select
            End If

            If oItem.Status = "Pending" Then
                'I'm pending in LANLAREL
                DfmCore.DFM_Core.Functions.ShowAlert("This document cannot be retrieved because it is pending." & ControlChars.NewLine & "Pending items are on the design server waiting to be processed into the LANLAREL system.", _
                            "Cannot get " & oItem.DisplayName, "OK", "", "", 1, 0, False)
                Return False
            End If

            ' Edit items skip the permission and reference-out path entirely and copy the
            ' design-format file straight from the local design path.
            If oItem.Status = "Edit" Then
                'Special case for edit files where the user did an upload design file manager and overwrote another users files
                'Media ID = handle edit case (having loaded a .lanlarel file from a users machine and then saving it, then clicking
                'Check in.  The end result is both .lanlarel and .dwg exist in LANLAREL with a single design record and the design record
                'is set to edit (because it has not yet been chekced in).  In this case, get must ALWAYs bring down the DWG file, not
                'the serialized LANLAREL file which is what happens when you get normally.
                If oDFM.Tables.Design.Design_ID <> oItem.ID Then
                    oDFM.FileOps.LoadDesignXML(oItem.ID)
                End If
                oFile = New FileInfo(oDFM.Tables.Design.DesignFormatFullPath)
                If oFile.Exists Then
                    ' CopyTo without the overwrite flag throws if a file with that name is already
                    ' in sDownloadFolder; the outer Catch then logs the error and returns False.
                    oFile.CopyTo(Me.sDownloadFolder & "\" & oFile.Name)
                    Return True
                Else
                    DFMcore.DFM_Core.Functions.ShowAlert("This is an Edit document that does not exist in LANLAREL yet.  Additionally the Edit document is missing.  Undo Check Out of this item and extract the original.  You can also manually check directory " & oDFM.Tables.Design.DesignPath & " for the file you are looking for.", "Edit Design File Missing", "OK", "", "", 1, 0, False)
                    Return False
                End If
            End If

            Try
                ' GetFileShareDefaultYesNo fills sDefaultValue (the level where the setting
                ' applies) and sDefaultRole through ByRef. The pair chooses the message: both
                ' empty means Get was never enabled; only a level means it is disabled at that
                ' level; the literal "User not found in specified roles." means role-based
                ' permission excludes the user; any other role text names the blocked role.
                If Not oDFM.GetFileShareDefaultYesNo("ALLOWGET", sDefaultValue, sDefaultRole, oItem.ParentInfo) Then
                    If sDefaultValue = "" AndAlso sDefaultRole = "" Then
                        DfmCore.DFM_Core.Functions.ShowAlert("Get has not been enabled by the LANLAREL Administrator.", "Get not allowed", _
                                                             "OK", "", "", 1, 0, False)
                    Else
                        If sDefaultRole = "" Then
                            DfmCore.DFM_Core.Functions.ShowAlert("Get has been disabled by the LANLAREL Administrator (at the " & _
                                sDefaultValue & " level).", "Get has been disabled", "OK", "", "", 1, 0, False)
                        ElseIf sDefaultRole = "User not found in specified roles." Then
                            DfmCore.DFM_Core.Functions.ShowAlert("You are not in any of the Roles that allow Get.  Allow by Role is set at the " & sDefaultValue & " level.", _
                                "Get has been disabled", "OK", "", "", 1, 0, False)
                        Else
                            DfmCore.DFM_Core.Functions.ShowAlert("Get has been disabled by the LANLAREL Administrator for User Role " & sDefaultRole & _
                                " (at the " & sDefaultValue & " level).", "Get has been disabled", _
                                                             "OK", "", "", 1, 0, False)
                        End If

                    End If
                    Return False
                End If
            Catch ex As Exception
                DfmCore.DFM_Core.Functions.ShowMessage("Server Error", "Error getting Default Value", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.NewLine & ex.ToString, True, 0, True)
                Return False
            End Try

            'need to get file from root folder
            Try
                ' Item details are needed both for the under-change test below and as the detail
                ' argument to ReferenceOutHelper.
                oItemDetail = oDFM.Remote.GetItemDetails(oItem.ID)
            Catch ex As Exception
                DfmCore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Full Item Load " & oItem.DisplayName, oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.NewLine & ex.ToString, True, 0, True)
                Return False
            End Try

            ' Administrators bypass the under-change lock. Other users are blocked only when the
            ' item is UnderChangeUnavailable and the lock belongs to a different entity.
            If Not bAdministrator Then
                If oItemDetail.UnderChangeStatus = "UnderChangeUnavailable" Then
                    Dim sUnderChangeEntityName As String = "''"
                    Dim sNULL As String = ""
                    Dim sUserEntity_ID As String = ""

                    sUnderChangeEntityName = "'" & oItemDetail.UnderChangeEntityName & "'"

                    Try
                        ' Only the third ByRef argument is used here. It returns the current
                        ' user's entity ID, which is compared with the lock owner's
                        ' UnderChangeEntityId.
                        oDFM.Remote.GetLANLARELCreationInfo(sNULL, Nothing, sUserEntity_ID)
                    Catch ex As Exception
                        DfmCore.DFM_Core.Functions.ShowMessage("Server Error", "Can not locate Username", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.NewLine & ex.ToString, True, 0, True)
                        Return False
                    End Try

                    If Not bAdministrator Then
                        If oItemDetail.UnderChangeEntityId <> sUserEntity_ID Then
                            DfmCore.DFM_Core.Functions.ShowAlert("Cannot get this document because it is under change by " & sUnderChangeEntityName & "." & ControlChars.NewLine & _
                                sUnderChangeEntityName & " made the document unavailable while working on the change." & ControlChars.NewLine & ControlChars.NewLine & _
                                oItemDetail.UnderChangeComment, "Cannot get " & oItemDetail.DisplayName, "OK", "", "", 1, 0, False)
                            Return False
                        End If
                    End If
                End If
            End If


            Try
                ' Best_Functionality selects the GetSimple action; otherwise GetSheet is
                ' requested.
                If oDFM.Best_Functionality Then
                    oDFMref = ReferenceOutHelper(oItem, DFM_Loose.GetAction.GetSimple, False, oItemDetail)
                Else
                    oDFMref = ReferenceOutHelper(oItem, DFM_Loose.GetAction.GetSheet, False, oItemDetail)
                End If
            Catch ex As Exception
                ' A failure here is reported but not returned, so execution goes on to the oDFMref
                ' test below.
                DfmCore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Get Document " & oItem.DisplayName, oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.NewLine & ex.ToString, True, 0, True)
            End Try

            ' If ReferenceOutHelper threw, oDFMref is still the object created at declaration. A
            ' CachedPath of "CANCEL" or an empty string means nothing was fetched, and the method
            ' returns False.
            If Not oDFMref Is Nothing Then
                If oDFMref.CachedPath <> "CANCEL" AndAlso oDFMref.CachedPath <> "" Then
                    Return PutFileWhereUserWants(oDFMref, bMultiMode)
                End If
            End If
            Return False
        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DfmCore.DFM_Core.Functions.BuildExceptionMessage(ex, ControlChars.NewLine), _
                   ex.ToString, "Unhandled exception in GetItem", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Asks for a document status from a list dialog, with sSelectedItem preselected. Returns the
    ''' chosen text, or an empty string on cancel or on any exception.
    ''' </summary>
    Private Function GetStatus(ByVal sPrompt As String, ByVal sSelectedItem As String) As String
        Dim ofrmListChooser As DfmCore.dlgListChooser = Nothing
        Dim oIcon As Bitmap

        Try
            ofrmListChooser = New DfmCore.dlgListChooser
            ofrmListChooser.Text = "Modify Document Status"

            ofrmListChooser.lblListTitle.Text = sPrompt
            ' The dialog icon comes from the image of oHitInfoItem's node, so this must run after
            ' oHitInfoItem has been set to the clicked node.
            oIcon = CType(DFMcore.DFM_Core.Functions.UI.ItemImages.Images(oHitInfoItem.Node.ImageIndex), Bitmap)

            ofrmListChooser.Icon = System.Drawing.Icon.FromHandle(oIcon.GetHicon)
            ' The bitmap can be disposed once GetHicon has produced a separate icon handle, and
            ' Icon.FromHandle wraps that handle.
            oIcon.Dispose()
            ofrmListChooser.lstList.Items.Add("Draft")
            ofrmListChooser.lstList.Items.Add("Active")

            ' InActive and Deleted are offered only when mnuStatus is visible, or when the item
            ' already has that status so its current value can appear. For example, with mnuStatus
            ' hidden and sSelectedItem "Deleted", the list is Draft, Active, Deleted.
            If mnuStatus.Visible OrElse sSelectedItem = "InActive" Then
                ofrmListChooser.lstList.Items.Add("InActive")
            End If

            If mnuStatus.Visible OrElse sSelectedItem = "Deleted" Then
                ofrmListChooser.lstList.Items.Add("Deleted")
            End If

            Select Case sSelectedItem
                Case "Draft"
                    ofrmListChooser.lstList.SelectedItem = "Draft"
                Case "Active"
                    ofrmListChooser.lstList.SelectedItem = "Active"
                Case "InActive"
                    ' When mnuStatus is hidden, an InActive or Deleted item is listed but not
                    ' preselected, so the user must pick a value before OK.
                    If mnuStatus.Visible Then
                        ofrmListChooser.lstList.SelectedItem = "InActive"
                    End If
                Case "Deleted"
                    If mnuStatus.Visible Then
                        ofrmListChooser.lstList.SelectedItem = "Deleted"
                    End If
            End Select

            If ofrmListChooser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' If SelectedItem is Nothing, ToString throws, and the Catch below returns an
                ' empty string, the same result as cancel.
                GetStatus = ofrmListChooser.lstList.SelectedItem.ToString
            Else
                GetStatus = ""
            End If
        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DfmCore.DFM_Core.Functions.BuildExceptionMessage(ex, ControlChars.NewLine), _
                   ex.ToString, "Unhandled exception in GetStatus", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try
            Return ""
        Finally
            If Not ofrmListChooser Is Nothing Then
                ofrmListChooser.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds the About text from this assembly's file version plus optional gateway and database
    ''' versions. Each remote call is allowed to fail silently and only leaves its part out.
    ''' </summary>
    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim oComponent As System.Diagnostics.FileVersionInfo
        Dim sString As String = ""
        Dim sDatabaseVersion As String = ""

        oComponent = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Try
            sString = oDFM.Remote.DORVODORCoreVersion()
        Catch ex As Exception

        End Try

        Try
            ' FunctionalityExists is checked first, so servers that do not report this function
            ' are never asked for the database version.
            If oDFM.Remote.FunctionalityExists("GetLANLARELDatabaseVersion") Then
                sDatabaseVersion = oDFM.Remote.GetLANLARELDatabaseVersion
            End If
        Catch ex As Exception
        End Try

        ' With both versions present, the text reads: product version, a blank line, "Gateway
        ' Version <v>", the display name, then "LANLAREL Database Version <v>". Without a gateway
        ' version, only the product version and any database line remain.
        If sString <> "" Then
            sString = oComponent.ProductVersion & ControlChars.NewLine & ControlChars.NewLine & _
                      "Gateway Version " & sString & ControlChars.NewLine & oDFM.Settings.Core.LANLAREL_Display_Name
        Else
            sString = oComponent.ProductVersion
        End If

        If sDatabaseVersion <> "" Then
            sString = sString & ControlChars.NewLine & "LANLAREL Database Version " & sDatabaseVersion
        End If
        DfmCore.DFM_Core.Functions.ShowAbout(oDFM.ApplicationName, sString, oComponent.LegalCopyright & ControlChars.NewLine & "All rights reserved.")
    End Sub
    ''' <summary>
    ''' Switches to offline mode. It loads the local design index, fills the project combo from it
    ''' (reselecting the last used project), and resets the portal combo to a single entry.
    ''' </summary>
    Private Sub mnuLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLocal.Click
        mnuLocal.Checked = True
        mnuRemote.Checked = False

        Dim i As Integer
        Dim iEx As Integer
        Dim iPortalEx As Integer
        Dim iPortalIndex As Integer
        Dim sLastProjectGUID As String = ""
        Dim iLastProject As Integer = -1
        Dim oPortal As PelnoRa.DORVODOR_LANLAREL_PortalInfo
        Dim oList As DFM_List
        Dim oNewItem As DFM_ListItem

        oDFM.Online = False
        i = 0
        iPortalEx = 0

        Me.Cursor = Cursors.WaitCursor

        ' The helper's return value controls what happens next: "Cancel" ends the application,
        ' "Delete" calls the helper a second time, and any other value continues.
        Dim sYesNoAll As String = oDFM.LoadDesignIndexHelper()

        If sYesNoAll = "Cancel" Then
            End
        ElseIf sYesNoAll = "Delete" Then
            oDFM.LoadDesignIndexHelper()
        End If

        If Not m_frmConnecting Is Nothing Then
            m_frmConnecting.lblStatus.Text = "Opening Local Project & Folder Tree"
            m_frmConnecting.Refresh()
        Else
            staStatus.Text = "Opening Local Project & Folder Tree"
            staStatus.Refresh()
        End If

        ' This reads the same registry area as GetDirectory, through the VB GetSetting helper,
        ' under the value LastProjectGUID.
        sLastProjectGUID = GetSetting("Garvador DFM", "DFM_LooseFileClient", "LastProjectGUID", "")

        cboProjects.Properties.Items.Clear()
        tvwFolders.ClearNodes()
        tvwItems.ClearNodes()

        ' i is still zero here, so the flag passed to GetProjectList is 0 when all documents are
        ' shown and 256 otherwise; iPortalEx stays 0.
        If DFM_Settings.ShowAllDocuments Then
            i = 0
        Else
            i = i + 256
        End If

        If oDFM.Tables.DesignIndex.Documents.Count > 0 Then
            oList = oDFM.Tables.DesignIndex.Documents.GetProjectList(i, iPortalEx)

            cboProjects.Properties.Items.BeginUpdate()
            ' Add returns each item's index, and the index whose ID matches the saved GUID is
            ' remembered. If the GUID is not in the list, iLastProject stays -1 and the first
            ' project is selected.
            For Each oNewItem In oList
                iEx = cboProjects.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(oNewItem.DisplayName, oNewItem, 0))
                If sLastProjectGUID <> "" AndAlso oNewItem.ID = sLastProjectGUID Then
                    iLastProject = iEx
                End If
            Next
            cboProjects.Properties.Items.EndUpdate()
        End If

        If cboProjects.Properties.Items.Count > 0 Then
            If iLastProject > -1 Then
                cboProjects.SelectedIndex = iLastProject
            Else
                cboProjects.SelectedIndex = 0
            End If
        End If

        oPortal = New PelnoRa.DORVODOR_LANLAREL_PortalInfo()
        iPortalIndex = 0

        cboPortals.Properties.Items.Clear()
        ' Offline there is only one portal entry, " All Portals", with an empty ID, and it is
        ' always selected.
        oPortal.DisplayName = " All Portals"
        oPortal.ID = ""


        iPortalIndex = cboPortals.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(oPortal.DisplayName, oPortal, 0))
        DfmCore.DFM_Core.Functions.UI.FormatImageComboBoxEditImage(cboPortals.Properties.Items(iPortalIndex))
        cboPortals.SelectedIndex = 0

        ' The connecting form is closed only after the combos are filled. Status text went to it
        ' while it existed, and to the status bar otherwise.
        If Not m_frmConnecting Is Nothing Then
            m_frmConnecting.Hide()
            m_frmConnecting.Dispose()
            m_frmConnecting = Nothing
        End If

        oList = Nothing
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Switches to online mode and connects. If no server display name is configured, the settings
    ''' dialog is shown first. If that dialog returns False, no connection is made, but Online stays
    ''' True and the Remote menu stays checked.
    ''' </summary>
    Private Sub mnuRemote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemote.Click
        mnuLocal.Checked = False
        mnuRemote.Checked = True

        oDFM.Online = True

        If oDFM.Settings.Core.DORVODOR_Display_Name.Trim <> "" Then
            ConnectRemote()
        Else
            If oDFM.ManageSettings(False, "", "", "", "", "") Then
                ConnectRemote()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the document search dialog scoped to the current project. When a document is returned,
    ''' the handler selects its project, then focuses the first folder that contains it and the item
    ''' inside that folder.
    ''' </summary>
    Private Sub mnuSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSearch.Click
        Dim ofrmLocalDocuments As dlgFindOfflineDocument

        If oDFM.Online Then
            ' Online the combo items hold DORVODOR_LANLAREL_ProductInfo and offline they hold DFM_ListItem.
            ' The casts here and in the loop below must match oDFM.Online.
            ofrmLocalDocuments = New dlgFindOfflineDocument(oDFM, CType(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).Id, Me.Size, Me.Location)
            ofrmLocalDocuments.Text = "Search for Documents (in " & oDFM.Settings.Core.LANLAREL_Display_Name & ")"
        Else
            If cboProjects.SelectedItem Is Nothing Then Exit Sub
            ofrmLocalDocuments = New dlgFindOfflineDocument(oDFM, CType(CType(cboProjects.SelectedItem, DevExpress.XtraEditors.Controls.ImageComboBoxItem).Value, DFM_ListItem).ID, Me.Size, Me.Location)
            ofrmLocalDocuments.Text = "Search for Documents (all Offline)"
        End If

        Try
            ofrmLocalDocuments.Icon = Me.Icon
            ofrmLocalDocuments.ShowDialog()

            If ofrmLocalDocuments.DialogResult = Windows.Forms.DialogResult.OK Then
                If Not ofrmLocalDocuments.ReturnDocument Is Nothing Then
                    Dim oCurrentDocument As DFMcore.DFM_TablesDocumentsRow = ofrmLocalDocuments.ReturnDocument
                    Dim bFoundProject As Boolean = False
                    Dim oFolderContents As DfmCore.DFM_TablesFolderContents

                    ' Projects are matched by ID against the document's Parent_Product_ID, with
                    ' the same online/offline cast rule as above. Setting SelectedIndex switches
                    ' the combo before the folder and item trees are searched.
                    For i As Integer = 0 To cboProjects.Properties.Items.Count - 1
                        If oDFM.Online Then
                            If CType(CType(cboProjects.Properties.Items(i), DevExpress.XtraEditors.Controls.ComboBoxItem).Value, PelnoRa.DORVODOR_LANLAREL_ProductInfo).Id = oCurrentDocument.Parent_Product_ID Then
                                cboProjects.SelectedIndex = i
                                bFoundProject = True
                                Exit For
                            End If
                        Else
                            If (CType(CType(cboProjects.Properties.Items(i), DevExpress.XtraEditors.Controls.ComboBoxItem).Value, DfmCore.DFM_ListItem).ID = oCurrentDocument.Parent_Product_ID) Then
                                cboProjects.SelectedIndex = i
                                bFoundProject = True
                                Exit For
                            End If

                        End If
                    Next

                    If Not bFoundProject Then
                        DfmCore.DFM_Core.Functions.ShowAlert("Project '" & oCurrentDocument.Parent_Product_Name & "' was not found.  You may need to purge this Project from your offline content.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        Exit Sub
                    End If

                    ' GetItemWhereUsed can return several folders for one design. Rows are read
                    ' from 1 to Count, and the loop stops at the first folder whose tree node
                    ' exists and whose item node is found.
                    oFolderContents = oDFM.Tables.DesignIndex.FolderContents.GetItemWhereUsed(oCurrentDocument.Design_ID, oCurrentDocument.Parent_Product_ID)

                    If oFolderContents.Count > 0 Then
                        For i As Integer = 1 To oFolderContents.Count
                            If Not tvwFolders.FindNodeByKeyID(oFolderContents.Row(i).FolderID) Is Nothing Then
                                tvwFolders.Selection.Clear()
                                ' The item lookup runs after the folder is focused, so it searches
                                ' whatever tvwItems holds once that folder is focused. If the item
                                ' is missing, the loop tries the next folder that uses it.
                                tvwFolders.FocusedNode = tvwFolders.FindNodeByKeyID(oFolderContents.Row(i).FolderID)

                                If Not tvwItems.FindNodeByKeyID(oFolderContents.Row(i).ItemID) Is Nothing Then
                                    tvwItems.Selection.Clear()
                                    tvwItems.FocusedNode = tvwItems.FindNodeByKeyID(oFolderContents.Row(i).ItemID)
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                End If
            End If
        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, ControlChars.NewLine), _
                   ex.ToString, "Unhandled exception in mnuSearch_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try
        Finally
            ' The dialog is disposed in Finally, so its window handle is released whether or not a
            ' document was returned.
            ofrmLocalDocuments.Dispose()
            ofrmLocalDocuments = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' One handler for every status filter menu item at the item, folder, project and portal
    ''' levels. It flips the clicked item's check, saves it, and recomputes all four oDFM filters.
    ''' </summary>
    Private Sub mnuStatusToggle(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            mnuActive.Click, mnuInactive.Click, mnuDraft.Click, mnuDeleted.Click, _
            mnuUnderChangeAvailableFolder.Click, mnuUnderChangeUnAvailableFolder.Click, _
            mnuActiveFolder.Click, mnuInactiveFolder.Click, mnuDraftFolder.Click, mnuDeletedFolder.Click, _
            mnuActiveProject.Click, mnuInactiveProject.Click, mnuDraftProject.Click, mnuDeletedProject.Click, _
            mnuUnderChangeAvailableProject.Click, mnuUnderChangeUnAvailableProject.Click, _
            mnuActivePortal.Click, mnuInactivePortal.Click, mnuDraftPortal.Click, mnuDeletedPortal.Click

        ' The check state is flipped here in code, and the new state is what gets saved.
        Dim oMenuItem As System.Windows.Forms.ToolStripMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)
        Dim RegKey As Microsoft.Win32.RegistryKey

        'Store this setting
        RegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")

        'Toggle the visible
        oMenuItem.Checked = Not oMenuItem.Checked
        ' The value name is the menu item's Text, so renaming a menu caption loses its saved
        ' state. The Boolean is written as its string form, which matches what
        ' SaveSetting(CStr(...)) writes elsewhere.
        RegKey.SetValue(oMenuItem.Text, oMenuItem.Checked)
        RegKey.Close()
        RegKey = Nothing

        ' All four filters are rebuilt on every click, whichever level the clicked menu belongs
        ' to, so they always reflect every menu's current state.
        oDFM.StatusFilterPortal = StatusInteger(StatusMenu.Portals)
        oDFM.StatusFilterProject = StatusInteger(StatusMenu.Projects)
        oDFM.StatusFilterFolder = StatusInteger(StatusMenu.Folders)
        oDFM.StatusFilterItem = StatusInteger(StatusMenu.Items)


    End Sub

    ''' <summary>
    ''' Toggles whether release and expire dates are observed, and stores the choice under the
    ''' menu's Text in the same settings area as the status filters.
    ''' </summary>
    Private Sub mnuObserveReleaseExpireDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuObserveReleaseExpireDate.Click
        mnuObserveReleaseExpireDate.Checked = Not mnuObserveReleaseExpireDate.Checked
        oDFM.ObserveReleaseExpire = mnuObserveReleaseExpireDate.Checked
        SaveSetting("Garvador DFM", "DFM_LooseFileClient", mnuObserveReleaseExpireDate.Text, CStr(mnuObserveReleaseExpireDate.Checked))
    End Sub
End Class
