' Context-menu commands on the main form that act on a tree node: showing item properties,
' refreshing the folder and item trees, removing items from a folder, renaming a folder and
' revising an item with a new file. Each handler reads its target from the node's "Item_Object" or
' "Folder_Object" cell. That node is taken from oHitInfoItem or oHitInfoFolder, or from the
' focused node, and the handler talks to the server through oDFM.Remote. Rename and revise run
' their checks in a fixed order: the item status or folder type first, then the file-share default
' read by GetFileShareDefaultYesNo, then folder permissions (rename only), and only then the user
' prompt and the server call. Any exception that escapes a handler is sent to
' CreateExceptionLogEntry with the handler's name, and a failure of that logging call is caught
' and dropped, so no handler rethrows.
#Region " Imports "

Imports System
Imports System.Drawing
Imports System.IO
Imports System.IO.Path
Imports System.Resources

Imports System.Collections
Imports System.ComponentModel
Imports System.Data
Imports System.Windows.Forms
Imports System.Web.Mail.SmtpMail
Imports System.Web.Mail.MailMessage

Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Imports Microsoft.Win32
Imports System.Web.Mail

Imports DFMcore.DFM_Core
Imports GarviTo.DFM_Loose

Imports PelnoRa

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Private sValue As String

#Region " Item Menu Commands "

    ''' <summary>
    ''' Shows the simple properties dialog for the hit item. The folder item from the tree supplies
    ''' most values. A heavy item is fetched from the server only when the status is not "Pending",
    ''' and if that fetch fails the error is shown and the dialog still opens. Settings are added
    ''' group by group (description, dates, statuses, versioning, type), with a "-" value under keys
    ''' Sep1 to Sep3 between groups.
    ''' </summary>
    Private Sub cmnuProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Created before the Try so the Finally block can dispose it on every path.
        Dim frmProperties As New GarviTo.dlgProperties
        ' Starts as an empty instance so the later AddSetting calls that read oItem still have an
        ' object when the server fetch is skipped or throws.
        Dim oItem As DORVODOR_LANLAREL_Item_Heavy = New DORVODOR_LANLAREL_Item_Heavy
        Dim oFolderItem As DORVODOR_LANLAREL_FolderItem3

        Try
            Me.Cursor = Cursors.WaitCursor

            oFolderItem = oHitInfoItem.Node.GetValue("Item_Object")

            ' For Pending items oItem keeps its empty instance, so "Add Date", "Under Change By"
            ' and "Document Type" are read from that instance.
            If Not oFolderItem.Status = "Pending" Then
                Try
                    oItem = oDFM.Remote.GetItemDetails(oFolderItem.ID)
                Catch ex As Exception
                    Functions.ShowMessage("Server Error", _
                                            "Cannot Heavy Load Item " & oFolderItem.DisplayName, _
                                            oDFM.DFMex.FormatMessage(ex.Message), _
                                            Now.ToString & ControlChars.NewLine & ex.ToString, _
                                            True)
                End Try
            End If

            frmProperties.Text = "Properties of " & oFolderItem.DisplayName
            frmProperties.AddSetting("Description", oFolderItem.Description)
            frmProperties.AddSetting("Sep1", "-")

            'Dates
            If oFolderItem.CreateDate.Trim <> "" Or oFolderItem.ReleaseDate.Trim <> "" Or oFolderItem.ExpireDate <> "" Then
                frmProperties.AddSetting("Create Date", oFolderItem.CreateDate)
                frmProperties.AddSetting("Release Date", oFolderItem.ReleaseDate)
                frmProperties.AddSetting("Expire Date", oFolderItem.ExpireDate)
            Else
                frmProperties.AddSetting("Add Date", oItem.EnterDateTime)
                frmProperties.AddSetting("Last Edit Date", oItem.LastEditDateTime)
            End If

            frmProperties.AddSetting("Sep2", "-")

            'Statuses
            frmProperties.AddSetting("Status", oFolderItem.Status)
            frmProperties.AddSetting("Under Change Status", oFolderItem.UnderChangeStatusDisplayName)
            frmProperties.AddSetting("Under Change By", oItem.UnderChangeEntityName)

            frmProperties.AddSetting("Sep3", "-")

            'Versioning
            frmProperties.AddSetting("Version", oFolderItem.Version)
            frmProperties.AddSetting("Previous Vesion", oFolderItem.PreviousVersionId)
            frmProperties.AddSetting("Next Version", oFolderItem.NextVersionId)
            frmProperties.AddSetting("Version Control Type", oFolderItem.VersionControlType)
            frmProperties.AddSetting("Revision", oFolderItem.Revision)

            'Item Type
            frmProperties.AddSetting("Document Type", oItem.ItemTypeName)

            ' Modal. The Finally block disposes the dialog once it closes.
            frmProperties.ShowDialog()


        Catch ex As Exception
            ' The failure is only logged at the server. If logging also fails, the inner exception
            ' is discarded and the user sees no message.
            Try
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, ControlChars.NewLine), _
                                                ex.ToString, _
                                                "Unhandled exception in cmnuProperties_Click", _
                                                Application.ProductName, _
                                                Application.ProductVersion, _
                                                "", "")
            Catch inEx As Exception


            End Try

        Finally

            If Not frmProperties Is Nothing Then
                frmProperties.Dispose()
            End If

            ' Restores the cursor on every path, including failures after the wait cursor was set.
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Shows the detailed properties dialog. Online, the node's Item_Object is a folder item, and
    ''' the heavy item and its full version list are fetched only when the status is neither
    ''' "Pending" nor "Edit". Offline, the same cell holds a local documents table row, which is
    ''' passed as OfflineItem instead. Item and ItemList are always assigned, so for offline,
    ''' Pending or Edit items the dialog receives the empty instances created here.
    ''' </summary>
    Private Sub cmnuPropertiesHeavy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuPropertiesHeavy.Click

        Dim frmProperties As New GarviTo.dlgItemProperties
        Dim oItemVersions As DORVODOR_LANLAREL_ItemList = New DORVODOR_LANLAREL_ItemList
        Dim oItem As DORVODOR_LANLAREL_Item_Heavy = New DORVODOR_LANLAREL_Item_Heavy
        Dim oFolderItem As DORVODOR_LANLAREL_FolderItem3
        Dim oOfflineItem As DFMcore.DFM_TablesDocumentsRow

        Try
            Me.Cursor = Cursors.WaitCursor

            ' oDFM.Online decides which type the node's Item_Object cell is read as. A value of
            ' the other type fails the conversion and lands in the outer Catch.
            If oDFM.Online Then
                oFolderItem = oHitInfoItem.Node.GetValue("Item_Object")

                frmProperties.FolderItem = oFolderItem

                If Not oFolderItem.Status = "Pending" Then
                    Try
                        ' Edit items skip both server calls. Together with the Pending check, this
                        ' means only items in any other status are heavy-loaded.
                        If Not oFolderItem.Status = "Edit" Then
                            oItem = oDFM.Remote.GetItemDetails(oFolderItem.ID)
                            oItemVersions = oDFM.Remote.GetAllItemVersions(oFolderItem.ID)
                        End If
                    Catch ex As Exception
                        Functions.ShowMessage("Server Error", _
                                                "Cannot Heavy Load Item " & oFolderItem.DisplayName, _
                                                oDFM.DFMex.FormatMessage(ex.Message), _
                                                Now.ToString & ControlChars.NewLine & ex.ToString, _
                                                True)
                    End Try
                End If
            Else
                oOfflineItem = oHitInfoItem.Node.GetValue("Item_Object")
                frmProperties.OfflineItem = oOfflineItem
            End If

            frmProperties.Item = oItem
            frmProperties.ItemList = oItemVersions
            frmProperties.ParentClass = oDFM
            frmProperties.Icon = Me.Icon

            ' Reset before ShowDialog so the wait cursor is not left showing while the modal
            ' dialog is open. The Finally block resets it again for the error path.
            Me.Cursor = Cursors.Default

            frmProperties.ShowDialog()

        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, ControlChars.NewLine), _
                                                    ex.ToString, _
                                                    "Unhandled exception in cmnuPropertiesHeavy_Click", _
                                                    Application.ProductName, _
                                                    Application.ProductVersion, _
                                                    "", "")
            Catch inEx As Exception

            End Try

        Finally
            If Not frmProperties Is Nothing Then
                frmProperties.Dispose()
            End If

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Reloads the folder tree by rerunning the project selector's change handler, passing Nothing
    ''' for both sender and args.
    ''' </summary>
    Private Sub cmnuRefreshFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRefreshFolders.Click

        cboProjects_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Reloads the item list for the focused folder. It calls the folder tree's focus-changed
    ''' handler directly, with event args whose old and new node are both the currently focused
    ''' node.
    ''' </summary>
    Private Sub cmnuRefreshItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRefreshItems.Click

        Try
            Dim args As FocusedNodeChangedEventArgs = New FocusedNodeChangedEventArgs(tvwFolders.FocusedNode, tvwFolders.FocusedNode)

            tvwFolders_FocusedNodeChanged(Nothing, args)

        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, ControlChars.NewLine), _
                                                ex.ToString, _
                                                "Unhandled exception in cmnuRefreshItems_Click", _
                                                Application.ProductName, _
                                                Application.ProductVersion, _
                                                "", "")
            Catch inEx As Exception

            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Asks for confirmation, then removes one or several items from their folder through
    ''' RemoveItemFromFolder. More than one selected node makes this a multi-remove; otherwise only
    ''' the hit node is removed. In both prompts the folder name comes from the hit node's
    ''' ParentInfo. ShowAlert's result is compared with the "Cancel" caption, so cancelling exits
    ''' before anything changes.
    ''' </summary>
    Private Sub cmnuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRemove.Click

        Dim bMulti As Boolean = False
        Dim nSelListSub As ArrayList = New ArrayList
        Dim oSelNode As TreeListNode

        Try
            'Determine if multiple selected
            If tvwItems.Selection.Count > 1 Then bMulti = True

            If bMulti Then
                If Functions.ShowAlert("Are you sure you want to remove the selected documents from folder:" & ControlChars.NewLine & _
                        CType(oHitInfoItem.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3).ParentInfo.Folder_DisplayName() & "?", _
                        "Confirm Remove Documents", "Remove", "Cancel") = "Cancel" Then Exit Sub
            Else
                If Functions.ShowAlert("Are you sure you want to remove '" & oHitInfoItem.Node.GetValue("Document") & "' from folder:" & ControlChars.NewLine & _
                        CType(oHitInfoItem.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3).ParentInfo.Folder_DisplayName() & "?", _
                        "Confirm Remove Document", "Remove", "Cancel") = "Cancel" Then Exit Sub
            End If

            If bMulti Then
                'Get the nodes selected
                For Each oSelNode In tvwItems.Selection
                    ' The selection is copied first, so that nodes removed from the tree during
                    ' the loop do not alter the collection being enumerated.
                    nSelListSub.Add(oSelNode)
                Next

                ' BeginUpdate and EndUpdate hold the item tree's redraw until all removals are
                ' done.
                tvwItems.BeginUpdate()

                For Each oSelNode In nSelListSub
                    ' A False result stops the loop and leaves the remaining selected nodes in
                    ' place.
                    If Not Me.RemoveItemFromFolder(oSelNode) Then Exit For  'This function will remove the items from the tree and the DFM db
                Next

                tvwItems.EndUpdate()

            Else
                staStatus.Text = "Remove " & oHitInfoItem.Node.GetValue("Document") & " from " & _
                        CType(oHitInfoItem.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3).ParentInfo.Folder_DisplayName()
                ' Here the result is not tested, and the completion text below is set in both
                ' paths, including after an early loop exit.
                Me.RemoveItemFromFolder(oHitInfoItem.Node)         'This function will remove the items from the tree and the DFM db
            End If

            staStatus.Text = "Remove from Folder Complete"
        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, ControlChars.NewLine), _
                                                ex.ToString, _
                                                "Unhandled exception in cmnuRemove_Click", _
                                                Application.ProductName, _
                                                Application.ProductVersion, _
                                                "", "")
            Catch inEx As Exception

            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Renames a folder after a chain of checks. With a Nothing sender, the focused folder node is
    ''' used, and the method returns if no node is focused; a menu click uses the hit folder node.
    ''' Only Type 0 folders that have a parent node can be renamed. Other types, the root folder and
    ''' non-folder nodes each get an explanatory alert instead.
    ''' </summary>
    Private Sub cmnuRenameFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRenameFolder.Click

        Dim sNewFolderName As String
        Dim bRights As Boolean
        Dim bLocked As Boolean
        Dim oSendingHitInfo As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim oFolder As DORVODOR_LANLAREL_Folder
        Dim sDefBy As String = ""
        Dim sDefVal As String = ""

        Try
            If sender Is Nothing Then
                If tvwFolders.FocusedNode Is Nothing Then Exit Sub
                oSendingHitInfo = tvwFolders.FocusedNode
            Else
                oSendingHitInfo = oHitInfoFolder.Node
            End If

            ' Folder_Object may hold something other than a folder. Only DORVODOR_LANLAREL_Folder values can
            ' be renamed.
            If TypeOf oSendingHitInfo.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then
                oFolder = oSendingHitInfo.GetValue("Folder_Object")

                ' Type 0 is the only renamable kind. Every other value goes to Case Else, which
                ' names the type through TypeDisplayName.
                Select Case oFolder.Type
                    Case 0  'LANLAREL Folder
                        ' A node with no ParentNode is the tree root.
                        If oSendingHitInfo.ParentNode Is Nothing Then
                            Functions.ShowAlert("This is the root folder.  The root folder can not be renamed." & ControlChars.NewLine & _
                                       ControlChars.NewLine & "Please select a sub-folder and try again.", oDFM.ApplicationName, "OK", "", "")
                            Exit Sub
                        Else
                            Try
                                ' A False return blocks the rename, and sDefBy (the level named in
                                ' the messages) and sDefVal explain why. Both empty means the
                                ' setting was never enabled. An empty sDefVal alone means it is
                                ' disabled at level sDefBy. The exact text "User not found in
                                ' specified roles." means role-based allow excludes this user. Any
                                ' other sDefVal names the blocked role: sDefBy "Folder" with
                                ' sDefVal "Guest" yields "...for User Role Guest (at the Folder
                                ' level)."
                                If Not oDFM.GetFileShareDefaultYesNo("ALLOWFOLDERRENAME", sDefBy, sDefVal, oFolder.ParentInfo) Then
                                    If sDefBy = "" AndAlso sDefVal = "" Then
                                        Functions.ShowAlert("Rename Folders has not been enabled by the LANLAREL Administrator.", _
                                                    "Rename not allowed", _
                                                    "OK", "", "")
                                        Exit Sub
                                    ElseIf sDefVal = "" Then
                                        Functions.ShowAlert("Rename Folders has been disabled by the LANLAREL Administrator (at the " & sDefBy & " level).", _
                                                    "Rename has been disabled", _
                                                    "OK", "", "")
                                        Exit Sub
                                    ElseIf sDefVal = "User not found in specified roles." Then
                                        Functions.ShowAlert("You are not in any of the Roles that allow Rename Folders.  Allow by Role is set at the " & sDefBy & " level.", _
                                                    "Rename has been disabled", _
                                                    "OK", "", "")
                                        Exit Sub
                                    Else
                                        Functions.ShowAlert("Rename Folders has been disabled by the LANLAREL Administrator for User Role " & _
                                                    sDefVal & " (at the " & sDefBy & " level).", _
                                                    "Rename has been disabled", _
                                                    "OK", "", "")
                                        Exit Sub
                                    End If
                                End If
                            Catch ex As Exception
                                Functions.ShowMessage("Server Error", _
                                                "Error getting Default Value", _
                                                oDFM.DFMex.FormatMessage(ex.Message), _
                                                Now.ToString & ControlChars.NewLine & ex.ToString, _
                                                True)
                                ' Any failure reading the default also blocks the rename.
                                Exit Sub
                            End Try
                            Try
                                ' This call fills bRights and bLocked. If it throws, both keep
                                ' their False defaults, so after the error message the user also
                                ' sees the no-edit-permission alert.
                                oDFM.Remote.GetFolderPermissions(oFolder.ID, False, bRights, bLocked)
                            Catch ex As Exception
                                Functions.ShowMessage("Server Error", _
                                                        "Cannot Retrieve the Folder Permissions", _
                                                        oDFM.DFMex.FormatMessage(ex.Message), _
                                                        Now.ToString & ControlChars.NewLine & ex.ToString, _
                                                        True)
                            End Try
                            ' Lock is tested before rights, so a locked folder reports the lock
                            ' even when the user has edit rights.
                            If bLocked Then
                                Functions.ShowAlert("Folder can not be renamed." & ControlChars.NewLine & " This folder has version control turned on and is no longer draft.", _
                                            "Folder Locked", _
                                            "OK", "", "")
                                Exit Sub
                            ElseIf Not bRights Then
                                Functions.ShowAlert("You do not have 'Edit' permission for this folder." & ControlChars.NewLine & "Please contact your LANLAREL administrator to set up your user account.", _
                                            "No Edit Permission", _
                                             "OK", "", "")
                                Exit Sub
                            End If

                            sNewFolderName = Functions.ShowInputBox("Folder Name:", "Rename Folder : " & oFolder.DisplayName, oFolder.DisplayName, True, False)

                            ' An empty result, or the exact current name, ends the command with no
                            ' server call.
                            If sNewFolderName = "" OrElse sNewFolderName = oFolder.DisplayName Then
                                Exit Sub
                            Else
                                Try
                                    ' A change of letter case only, such as "reports" to
                                    ' "Reports", skips the sibling-name check and renames
                                    ' directly. Any other new name is first checked against the
                                    ' parent folder's subfolders.
                                    If sNewFolderName.ToUpper = oFolder.DisplayName.ToUpper Then
                                        oDFM.Remote.RenameFolder(oFolder, sNewFolderName)
                                        ' After the server rename, the cached folder object and
                                        ' the node's "Folder" column are updated in place, so the
                                        ' tree shows the new name without a reload.
                                        CType(oSendingHitInfo.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName = sNewFolderName
                                        oSendingHitInfo.SetValue("Folder", sNewFolderName)
                                    Else
                                        ' Asks the server whether the parent folder, read from the
                                        ' parent node's Folder_Object, already has a subfolder
                                        ' with the new name; if it does, the rename is refused.
                                        If oDFM.Remote.SubFolderExists(CType(oSendingHitInfo.ParentNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder), sNewFolderName) Then
                                            Functions.ShowAlert("A folder named '" & sNewFolderName & "' already exists in folder " & _
                                            oSendingHitInfo.ParentNode.GetValue("Folder") & "." & ControlChars.NewLine & _
                                            "Please choose a different folder name and try again.", _
                                            "Folder was not created", "OK", "", "")
                                        Else
                                            oDFM.Remote.RenameFolder(oFolder, sNewFolderName)
                                            CType(oSendingHitInfo.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName = sNewFolderName
                                            oSendingHitInfo.SetValue("Folder", sNewFolderName)
                                        End If
                                    End If

                                Catch ex As Exception
                                    Functions.ShowMessage("Server Error", _
                                                    "Cannot Rename Folder", _
                                                    oDFM.DFMex.FormatMessage(ex.Message), _
                                                    Now.ToString & ControlChars.NewLine & ex.ToString, _
                                                    True)
                                End Try
                            End If
                        End If
                    Case Else
                        Functions.ShowAlert("This is a " & oFolder.TypeDisplayName & " Folder.  Rename is not allowed on a " & _
                                oFolder.TypeDisplayName & " Folder." & ControlChars.NewLine & ControlChars.NewLine & _
                                "Please select a different folder and try again.", _
                                oDFM.ApplicationName, "OK", "", "")
                End Select
            Else
                ' Reached when Folder_Object holds anything that is not a
                ' DORVODOR_LANLAREL_Folder, including Nothing.
                Functions.ShowAlert("This is not a folder so it cannot be renamed.", oDFM.ApplicationName, "OK", "", "")
            End If

        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, ControlChars.NewLine), _
                                                ex.ToString, _
                                                "Unhandled exception in cmnuRenameFolder_Click", _
                                                Application.ProductName, _
                                                Application.ProductVersion, _
                                                "", "")
            Catch ex2 As Exception

            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Revises the hit item by handing a user-chosen replacement file to PasteOrDrop. Pending and
    ''' Edit items are refused first. Then the ALLOWITEMREVISE file-share default is checked, with
    ''' the same four-way message decoding as folder rename. The file picker starts in the last
    ''' folder used for a replace, which is kept per user in the registry and saved again after the
    ''' hand-off.
    ''' </summary>
    Private Sub cmnuReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuReplace.Click

        ' arrFiles has one slot because PasteOrDrop is given an array of paths; only index 0 is
        ' used.
        Dim arrFiles(0) As String, oReg As RegistryKey, sLastPath As String = ""
        Dim sDefBy As String = ""
        Dim sDefVal As String = ""
        Dim oFolderItem3 As DORVODOR_LANLAREL_FolderItem3

        Try
            oFolderItem3 = oHitInfoItem.Node.GetValue("Item_Object")
            If oFolderItem3.Status = "Pending" Then
                Functions.ShowAlert("This document cannot be revised because it is pending." & ControlChars.NewLine & _
                            "Pending items are on the design server waiting to be processed into the LANLAREL system.", _
                            "Cannot revise " & oFolderItem3.DisplayName, _
                            "OK", "", "")
                Exit Sub
            ElseIf oFolderItem3.Status = "Edit" Then
                Functions.ShowAlert("This document cannot be revised because it is an Edit document." & ControlChars.NewLine & _
                            "Edit documents do not exist yet in the LANLAREL system.", _
                            "Cannot revise " & oFolderItem3.DisplayName, _
                            "OK", "", "")
                Exit Sub
            End If

            Try
                If Not oDFM.GetFileShareDefaultYesNo("ALLOWITEMREVISE", sDefBy, sDefVal, oFolderItem3.ParentInfo) Then
                    If sDefBy = "" AndAlso sDefVal = "" Then
                        Functions.ShowAlert("Revise has not been enabled by the LANLAREL Administrator.", _
                                    "Revise not allowed", _
                                    "OK", "", "")
                        Exit Sub
                    ElseIf sDefVal = "" Then
                        Functions.ShowAlert("Revise has been disabled by the LANLAREL Administrator (at the " & sDefBy & " level).", _
                                    "Revise has been disabled", _
                                    "OK", "", "")
                        Exit Sub
                    ElseIf sDefVal = "User not found in specified roles." Then
                        Functions.ShowAlert("You are not in any of the Roles that allow Revise.  Allow by Role is set at the " & sDefBy & " level.", _
                                    "Revise has been disabled", _
                                    "OK", "", "")
                        Exit Sub
                    Else
                        Functions.ShowAlert("Revise has been disabled by the LANLAREL Administrator for User Role " & _
                                    sDefVal & " (at the " & sDefBy & " level).", _
                                    "Revise has been disabled", _
                                    "OK", "", "")
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
                Functions.ShowMessage("Server Error", _
                                "Error getting Default Value", _
                                oDFM.DFMex.FormatMessage(ex.Message), _
                                Now.ToString & ControlChars.NewLine & ex.ToString, _
                                True)
                ' Any failure reading the default aborts the revise.
                Exit Sub
            End Try

            'Get the source file address
            oReg = Registry.CurrentUser.OpenSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")
            If Not oReg Is Nothing Then
                sLastPath = CType(oReg.GetValue("LastReplaceLocation"), String)
                oReg.Close()
                oReg = Nothing
            End If

            ' An empty return means no file was chosen, and the next check treats it as a cancel.
            arrFiles(0) = Functions.GetFile(sLastPath, "Pick a file to replace " & oFolderItem3.DisplayName, "File (*.*)|*.*", False)

            ' The replace runs only while TimerState is Idle or WaitingPendingToActive. In any
            ' other state the chosen file is dropped without a message. Or evaluates both state
            ' tests, and AndAlso then also requires a chosen file.
            If (TimerState = ProgramState.Idle Or TimerState = ProgramState.WaitingPendingToActive) AndAlso arrFiles(0) <> "" Then

                PasteOrDrop(arrFiles, oFolderItem3)         'Do the paste

                ' Afterwards TimerState is WaitingPendingToActive, a state in which the check
                ' above still allows a further replace.
                TimerState = ProgramState.WaitingPendingToActive

                ' CreateSubKey opens the key, creating it if missing. Only the directory of the
                ' chosen file is stored, so the next replace picker starts in that folder.
                oReg = Registry.CurrentUser.CreateSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")
                oReg.SetValue("LastReplaceLocation", Path.GetDirectoryName(arrFiles(0)))
                oReg.Close()
                oReg = Nothing
            End If

        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, ControlChars.NewLine), _
                                                ex.ToString, _
                                                "Unhandled exception in cmnuReplace_Click", _
                                                Application.ProductName, _
                                                Application.ProductVersion, _
                                                "", "")
            Catch inEx As Exception

            End Try

        End Try

    End Sub

#End Region

End Class
