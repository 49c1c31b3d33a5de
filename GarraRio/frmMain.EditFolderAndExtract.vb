' Finishes a submitted design edit and handles two context-menu commands on the main form.
' CleanUpAutoCADShare runs when a marker file is present in the design folder. It promotes the
' working design record to Active, copies its name and status into the design index, removes its
' tree node, then reloads the previous version to clear that record's lock and forward link.
' cmnuEditFolder_Click checks the clicked folder locally, against an administrator default and
' against server permissions, then sends each change made in dlgEditFolder to the server
' separately. cmnuGet_Click copies the selected items into a chosen folder, from the offline
' design space when mnuLocal is checked and otherwise through GetItem, with sDownloadFolder set
' for the run.
Imports Microsoft.Win32
Imports System.IO
Imports LANLAREL.UITools.Common.Functions
Imports System.Runtime.InteropServices
Imports GarviTo
Imports DFMcore
Imports GarviTo.DFM_Loose
Imports DFMcore.DFM_Core
Imports PelnoRa
Imports DevExpress

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Private Declarations "

    ''' <summary>
    ''' Runs only when the submit-complete marker file exists in the design folder; otherwise
    ''' nothing changes. The marker is deleted only after both XML files are saved, so a failure
    ''' part way leaves it in place and the cleanup runs again next time. A run after the design
    ''' save finds Previous_Version_ID already cleared and does not repeat that part.
    ''' </summary>
    Private Sub CleanUpAutoCADShare()

        Dim sSubmitCompleteFile As String = Functions.CombinePath(oDFM.Tables.Design.DesignPath, "dfmFSShare_Submit_Complete.txt", "", "", "", "", "", "")

        If IO.File.Exists(sSubmitCompleteFile) = True Then
            Dim oItemOld As DORVODOR_LANLAREL_Item_Heavy = Nothing
            ' A non-empty Previous_Version_ID is the only thing that makes this branch run, and
            ' only this branch fills oItemOld, which the final block needs.
            If oDFM.Tables.Design.Previous_Version_ID <> "" Then
                ' The old item is fetched before Previous_Version_ID is blanked two lines down,
                ' because its ID is lost after that.
                oItemOld = oDFM.Remote.GetItemDetails(oDFM.Tables.Design.Previous_Version_ID)
                ' Substring(8) drops the first eight characters of Design_Name. For example, a
                ' 12-character name keeps its last 4. The name must have at least eight characters
                ' here, or Substring throws.
                Dim sDesignFormatPath As String = Functions.CombinePath(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.Design_Name.Substring(8), "", "", "", "", "", "")
                oDFM.Tables.Design.EditGUID = ""
                oDFM.Tables.Design.Previous_Version_ID = ""
                oDFM.Tables.Design.Design_Name = oDFM.Tables.Design.Design_Name.Substring(8)
                oDFM.Tables.Design.DesignFormatFullPath = sDesignFormatPath
                ' The hash is recomputed from the file at the new path, so it describes the file
                ' the record now points to.
                oDFM.Tables.Design.DesignFormatFullPathHASH = Functions.GetFileHash(sDesignFormatPath)
                oDFM.Tables.Design.Design_Status = "Active"
                oDFM.FileOps.SaveDesignXML()
            End If

            ' A "Cancel" result ends the whole application through End. A "Delete" result loads
            ' the index a second time before the entry is updated.
            Dim sResult As String = oDFM.LoadDesignIndexHelper()
            If sResult = "Cancel" Then
                End
            ElseIf sResult = "Delete" Then
                oDFM.LoadDesignIndexHelper()
            End If
            ' The index entry is looked up by Design_ID and takes its status and name from the
            ' design table. This keeps the index in step even when the branch above did not run on
            ' this call.
            oDFM.Tables.DesignIndex.Documents.Item(oDFM.Tables.Design.Design_ID).Design_Status = oDFM.Tables.Design.Design_Status
            oDFM.Tables.DesignIndex.Documents.Item(oDFM.Tables.Design.Design_ID).Design_Name = oDFM.Tables.Design.Design_Name
            oDFM.FileOps.SaveDesignIndexXML()

            oDFM.DeleteROFile(Functions.CombinePath(oDFM.Tables.Design.DesignPath, "dfmFSShare_Submit_Complete.txt", "", "", "", "", "", ""))

            ' The tree node keyed by Design_ID is found twice: once to test that it exists, and
            ' once to remove it.
            If Not tvwItems.FindNodeByKeyID(oDFM.Tables.Design.Design_ID) Is Nothing Then
                tvwItems.Nodes.Remove(tvwItems.FindNodeByKeyID(oDFM.Tables.Design.Design_ID))
            End If

            ' From here on oDFM.Tables.Design holds the previous version, not the one just cleaned
            ' up. Its edit lock and forward link are cleared, when this run read it.
            If Not oItemOld Is Nothing Then
                oDFM.FileOps.LoadDesignXML(oItemOld.ID)
                oDFM.Tables.Design.EditGUID = ""
                oDFM.Tables.Design.Next_Version_ID = ""
                oDFM.FileOps.SaveDesignXML()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and each failure shows its own alert and leaves: folder type,
    ''' root folder, the ALLOWFOLDEREDIT default for non-administrators, then server lock and edit
    ''' permission. After OK, the rename, change style and status are sent in that order, each in
    ''' its own Try. A server error on one change therefore does not stop the later ones.
    ''' </summary>
    Private Sub cmnuEditFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuEditFolder.Click
        Try

            ' Only folder nodes carry an DORVODOR_LANLAREL_Folder; any other node falls through to the "not
            ' a folder" alert.
            If TypeOf oHitInfoFolder.Node.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then
                Dim oFolder As DORVODOR_LANLAREL_Folder = oHitInfoFolder.Node.GetValue("Folder_Object")
                Select Case oFolder.Type
                    ' Any Type other than 0 is refused, so only Type 0 folders reach the dialog.
                    Case Is <> 0
                        Functions.ShowAlert("This is a " & oFolder.TypeDisplayName & " Folder.  Edit is not allowed on a " & oFolder.TypeDisplayName & " Folder." & vbCrLf & vbCrLf & "Please select a different folder and try again.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        Exit Sub
                End Select
                ' A node with no parent is the root. Passing this check also guarantees that the
                ' ParentNode used in the rename branch below is not Nothing.
                If oHitInfoFolder.Node.ParentNode Is Nothing Then
                    Functions.ShowAlert("This is the root folder.  The root folder can not be Edited." & vbCrLf & vbCrLf & "Please select a sub-folder and try again.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Exit Sub
                End If

                If Not bAdministrator Then
                    Dim sDefault As String = ""
                    Dim sDefaultRole As String = ""
                    Try
                        ' GetFileShareDefaultYesNo fills sDefault and sDefaultRole by reference.
                        ' The alert is picked from them: both empty means the setting was never
                        ' enabled, and an empty role means disabled at the sDefault level. The
                        ' exact text "User not found in specified roles." means the user holds
                        ' none of the allowed roles; any other role value names the role that is
                        ' blocked.
                        If oDFM.GetFileShareDefaultYesNo("ALLOWFOLDEREDIT", sDefault, sDefaultRole, oFolder.ParentInfo) = False Then
                            If sDefault = "" AndAlso sDefaultRole = "" Then
                                Functions.ShowAlert("Edit Folder has not been enabled by the LANLAREL Administrator.", "Edit Folder not allowed", "OK", "", "", 1, 0, False)
                            Else
                                If sDefaultRole = "" Then
                                    Functions.ShowAlert("Edit Folder has been disabled by the LANLAREL Administrator (at the " & sDefault & " level).", "Edit Folder has been disabled", "OK", "", "", 1, 0, False)
                                Else
                                    If sDefaultRole = "User not found in specified roles." Then
                                        Functions.ShowAlert("You are not in any of the Roles that allow Edit Folder.  Allow by Role is set at the " & sDefault & " level.", "Edit Folder has been disabled", "OK", "", "", 1, 0, False)
                                    Else
                                        Functions.ShowAlert("Edit Folder has been disabled by the LANLAREL Administrator for User Role " & sDefaultRole & " (at the " & sDefault & " level).", "Edit Folder has been disabled", "OK", "", "", 1, 0, False)
                                    End If
                                End If
                            End If
                            Exit Sub
                        End If
                    Catch ex As Exception
                        Functions.ShowMessage("Server Error", "Error getting Default Value", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                        Exit Sub
                    End Try
                End If

                Dim bLoadFile As Boolean
                Dim bIsLocked As Boolean
                Try
                    ' bLoadFile and bIsLocked are filled by reference. The lock is tested first,
                    ' so a locked folder reports "Folder Locked" even to a user without edit
                    ' permission.
                    oDFM.Remote.GetFolderPermissions(oFolder.ID, False, bLoadFile, bIsLocked)
                Catch ex As Exception
                    Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                    Exit Sub
                End Try
                If bIsLocked Then
                    Functions.ShowAlert("Folder can not be Edited." & vbCrLf & " This folder has version control turned on and is no longer draft.", "Folder Locked", "OK", "", "", 1, 0, False)
                    Exit Sub
                End If
                If bLoadFile = False Then
                    Functions.ShowAlert("You do not have 'Edit' permission for this folder." & vbCrLf & "Please contact your LANLAREL administrator to set up your user account.", "No Edit Permission", "OK", "", "", 1, 0, False)
                    Exit Sub
                End If

                Dim dlgFolder As New dlgEditFolder
                ' The dialog icon is made from the same folder image the node shows, chosen by the
                ' node's ImageIndex.
                Dim bmp As Bitmap = Functions.UI.FolderImages.Images(oHitInfoFolder.Node.ImageIndex)
                dlgFolder.Icon = System.Drawing.Icon.FromHandle(bmp.GetHicon)
                dlgFolder.Text = oFolder.DisplayName & " [Edit]"
                dlgFolder.txtDisplayName.Text = oFolder.DisplayName
                dlgFolder.cmbStatus.Items.Add("Draft")
                dlgFolder.cmbStatus.Items.Add("Active")
                ' The four extra statuses are offered only while mnuStatus is visible. Otherwise
                ' the list holds just Draft and Active.
                If mnuStatus.Visible Then
                    dlgFolder.cmbStatus.Items.Add("UnderChange_Available")
                    dlgFolder.cmbStatus.Items.Add("UnderChange_Unavailable")
                    dlgFolder.cmbStatus.Items.Add("InActive")
                    dlgFolder.cmbStatus.Items.Add("Deleted")
                End If
                ' If the folder's current status is not in the list, the combo box keeps no
                ' selection. The status step below then sees Nothing and sends no status change.
                dlgFolder.cmbStatus.SelectedItem = oFolder.Status
                dlgFolder.cmbChangeStyle.Items.Add("Static")
                dlgFolder.cmbChangeStyle.Items.Add("CurrentVersion")
                dlgFolder.cmbChangeStyle.Items.Add("AllVersions")
                dlgFolder.cmbChangeStyle.SelectedItem = oFolder.ContentChangeStyle

                If dlgFolder.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    ' The comparison is case-sensitive, so a case-only edit such as "Plans" to
                    ' "PLANS" still counts as a change.
                    If Not oFolder.DisplayName = dlgFolder.txtDisplayName.Text Then
                        Try
                            If oFolder.DisplayName.ToUpper = dlgFolder.txtDisplayName.Text.ToUpper Then
                                'only changing the case
                                oDFM.Remote.RenameFolder(oFolder, dlgFolder.txtDisplayName.Text)
                                ' After the server accepts the rename, both the stored folder
                                ' object and the visible "Folder" column are updated, so the tree
                                ' matches without a reload.
                                DirectCast(oHitInfoFolder.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName = dlgFolder.txtDisplayName.Text
                                oHitInfoFolder.Node.SetValue("Folder", dlgFolder.txtDisplayName.Text)
                            Else
                                'check if new name is already used
                                If oDFM.Remote.SubFolderExists(DirectCast(oHitInfoFolder.Node.ParentNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder), dlgFolder.txtDisplayName.Text) Then
                                    Functions.ShowAlert("A folder named '" & dlgFolder.txtDisplayName.Text & "' already exists in folder " & CStr(oHitInfoFolder.Node.ParentNode.GetValue("Folder")) & "." & vbCrLf & "Please choose a different folder name and try again.", "Folder was not Renamed", "OK", "", "", 1, 0, False)
                                Else
                                    oDFM.Remote.RenameFolder(oFolder, dlgFolder.txtDisplayName.Text)
                                    DirectCast(oHitInfoFolder.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName = dlgFolder.txtDisplayName.Text
                                    oHitInfoFolder.Node.SetValue("Folder", dlgFolder.txtDisplayName.Text)
                                End If
                            End If
                        Catch ex As Exception
                            Functions.ShowMessage("Server Error", "Cannot Rename Folder", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                        End Try
                    End If
                    If oFolder.ContentChangeStyle <> dlgFolder.cmbChangeStyle.SelectedItem.ToString Then
                        ' The server is asked whether it supports the call before it is made. An
                        ' older server gets an "Incompatible Server" alert instead of a failed
                        ' request.
                        If oDFM.Remote.FunctionalityExists("UpdateFolderContentChangeStyle") Then

                            Try
                                oDFM.Remote.UpdateFolderContentChangeStyle(oFolder.ID, CType(dlgFolder.cmbChangeStyle.SelectedItem, String))

                                ' The node's folder object is updated only after the server call
                                ' returns, so a failed update leaves the old style in the tree.
                                DirectCast(oHitInfoFolder.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ContentChangeStyle = dlgFolder.cmbChangeStyle.SelectedItem.ToString
                            Catch ex As Exception
                                Functions.ShowMessage("Server Error", "Cannot change the Content Change Style", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                            End Try
                        Else
                            Functions.ShowAlert("This server does not support UpdateFolderContentChangeStyle.", "Incompatible Server", "OK", "", "", 1, 0, False)
                        End If
                    End If
                    ' This step runs only when a status is selected and it differs from the
                    ' folder's current status.
                    If dlgFolder.cmbStatus.SelectedItem IsNot Nothing AndAlso oFolder.Status <> dlgFolder.cmbStatus.SelectedItem.ToString Then
                        If oDFM.Remote.FunctionalityExists("UpdateFolderStatus") Then
                            Try
                                oDFM.Remote.UpdateFolderStatus(oFolder.ID, dlgFolder.cmbStatus.SelectedItem.ToString)
                                DirectCast(oHitInfoFolder.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).Status = dlgFolder.cmbStatus.SelectedItem.ToString
                            Catch ex As Exception
                                Functions.ShowMessage("Server Error", "Cannot change the Folder Status", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                            End Try
                        Else
                            Functions.ShowAlert("This server does not support UpdateFolderStatus.", "Incompatible Server", "OK", "", "", 1, 0, False)
                        End If
                    End If
                End If
                ' The dialog is disposed whether it closed with OK or not.
                dlgFolder.Dispose()
            Else
                'this is not a folder - folder is not allowed
                Functions.ShowAlert("This is not a folder so 'Edit' is not allowed.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
            End If
        Catch ex As Exception
            ' Any error not handled above is sent to the server exception log without an alert. If
            ' logging fails too, that second error is swallowed.
            Try
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cmnuEditFolder_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try

        End Try

    End Sub

    ''' <summary>
    ''' mnuLocal picks the source. With it checked, files are copied from the offline design space.
    ''' Otherwise each selected server item goes through GetItem. sDownloadFolder holds the chosen
    ''' target and is reset to "" when a run completes.
    ''' </summary>
    Private Sub cmnuGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuExtract.Click
        Try
            Dim bMulti As Boolean = False
            ' bMulti is set when more than one node is selected. It picks the folder prompt and
            ' the final status text, and it is passed to GetItem.
            If Not (tvwItems.Selection Is Nothing) AndAlso tvwItems.Selection.Count > 1 Then bMulti = True
            If mnuLocal.Checked AndAlso tvwItems.Selection IsNot Nothing AndAlso tvwItems.Selection.Count > 0 Then
                'From Offline Collection
                Dim sFileList As String = ""
                Dim sExtractFile As String = ""

                ' The right-clicked node supplies the design name for the single-item prompt. The
                ' loop below reuses this variable, so after the loop it holds the last item
                ' processed.
                Dim oItem As DFM_TablesDocumentsRow = oHitInfoItem.Node.GetValue("Item_Object")
                If bMulti Then
                    sDownloadFolder = GetDirectory("Select a location to put all files selected", "LastDirBrowse", True)
                    ' GetDirectory returns "" when the user cancels, and nothing is extracted.
                    If sDownloadFolder = "" Then Exit Sub
                Else
                    sDownloadFolder = GetDirectory("Select a location for design file: " & oItem.Design_Name, "LastDirBrowse", True)
                    If sDownloadFolder = "" Then Exit Sub
                End If

                ' The item objects are gathered from the selection before any design is loaded or
                ' any dialog is shown.
                Dim oItems As New ArrayList
                For Each oNode As DevExpress.XtraTreeList.Nodes.TreeListNode In tvwItems.Selection
                    oItems.Add(oNode.GetValue("Item_Object"))
                Next

                For Each oItem In oItems
                    ' The design table is cleared first, so fields left over from the previous
                    ' item cannot be read for this one.
                    oDFM.Tables.Design.ClearAll()

                    sExtractFile = ""
                    ' A Design.xml under the item's relative design path is what makes an item
                    ' count as available offline.
                    If IO.File.Exists(oDFM.FileOps.DesignSpacePath & Functions.RelativeDesignPath(oItem.Design_ID) & "\Design.xml") Then
                        oDFM.FileOps.LoadDesignXML(oItem.Design_ID)

                        ' ChooseComponent is tried on the design format first. The format chooser
                        ' appears only when this gives no path.
                        If oDFM.Tables.Design.DesignFormatFullPath.Trim <> "" Then sExtractFile = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)

                        If sExtractFile.Trim = "" Then
                            'if user has a custom form
                            If oDFM.Tables.Design.PrintableFormat <> "" Or oDFM.Tables.Design.PrintableSmall <> "" Or oDFM.Tables.Design.ViewableFormat <> "" Or oDFM.Tables.Design.DesignFormatFullPath <> "" Then
                                Dim dlgChooser As New dlgListChooser
                                dlgChooser.Text = "Offline Formats for " & oDFM.Tables.Design.Design_Name
                                dlgChooser.lblListTitle.Text = "The Design Format is not available offline.  Would you like to open one of these formats?"
                                If oDFM.Tables.Design.PrintableFormat.Trim <> "" Then dlgChooser.lstList.Items.Add("Printable Format")
                                If oDFM.Tables.Design.PrintableSmall.Trim <> "" Then dlgChooser.lstList.Items.Add("Printable Small")
                                If oDFM.Tables.Design.ViewableFormat.Trim <> "" Then dlgChooser.lstList.Items.Add("Viewable Format")
                                If oDFM.Tables.Design.DesignFormatFullPath.Trim <> "" Then dlgChooser.lstList.Items.Add("Design Format")
                                If dlgChooser.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    Select Case dlgChooser.lstList.SelectedItem.ToString
                                        Case "Printable Format"
                                            sExtractFile = ChooseComponent(oDFM.Tables.Design.PrintableFormat)
                                        Case "Printable Small"
                                            sExtractFile = ChooseComponent(oDFM.Tables.Design.PrintableSmall)
                                        Case "Viewable Format"
                                            sExtractFile = ChooseComponent(oDFM.Tables.Design.ViewableFormat)
                                        Case "Design Format"
                                            sExtractFile = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                                    End Select
                                Else
                                    ' Cancelling the chooser records the item as canceled and ends
                                    ' the loop, so no later items are extracted. The recorded line
                                    ' makes the problem alert appear.
                                    sExtractFile = "CANCEL"
                                    sFileList = sFileList & oItem.Design_Name & " was Canceled" & vbCrLf
                                    dlgChooser.Dispose()
                                    Exit For
                                End If
                                dlgChooser.Dispose()
                            End If
                        End If

                        Dim foFile As FileInfo = Nothing
                        If sExtractFile.Trim <> "" Then foFile = New FileInfo(sExtractFile)

                        If foFile IsNot Nothing AndAlso foFile.Exists Then

                            ' CopyTo is called without overwrite. If a file of the same name is
                            ' already in the target folder, it throws, and the outer handler logs
                            ' the error and ends the extract.
                            foFile.CopyTo(IO.Path.Combine(sDownloadFolder, foFile.Name))
                            foFile = New FileInfo(IO.Path.Combine(sDownloadFolder, foFile.Name))
                            If foFile.Exists Then
                                ' ReadOnly is cleared on the copy and every other attribute is
                                ' kept. For example, ReadOnly plus Archive becomes Archive alone.
                                foFile.Attributes = foFile.Attributes And Not FileAttributes.ReadOnly
                            Else
                                sFileList = sFileList & oItem.Design_Name & " copy failed." & vbCrLf
                            End If
                        Else
                            ' This message is built from the chosen path rather than the design
                            ' name, so the line has no name when no path was chosen.
                            sFileList = sFileList & sExtractFile & " is missing." & vbCrLf
                        End If
                    Else
                        sFileList = sFileList & oItem.Design_Name & " is not available offline." & vbCrLf
                    End If
                Next

                sDownloadFolder = ""
                ' Any problem line replaces the completion status with an alert, and the method
                ' leaves before the status bar is updated.
                If sFileList.Trim <> "" Then
                    Functions.ShowAlert("There were extract problems with the following files:" & vbCrLf & vbCrLf & sFileList, oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Exit Sub
                End If
                If bMulti Then
                    staStatus.Text = "Extract Selection Complete"
                Else
                    ' With one item selected, oItem here is the item the loop just processed.
                    staStatus.Text = "Extract " & oItem.Design_Name & " Complete"
                End If
            ElseIf Not (tvwItems.Selection Is Nothing) AndAlso tvwItems.Selection.Count > 0 Then
                'From Server
                If bMulti Then
                    Dim oSelectedItems As New ArrayList
                    For Each oNode As DevExpress.XtraTreeList.Nodes.TreeListNode In tvwItems.Selection
                        oSelectedItems.Add(oNode.GetValue("Item_Object"))
                    Next
                    ' i is the number of the next item to show, and it advances only when GetItem
                    ' succeeds. Items that are Nothing are skipped without counting.
                    Dim i As Int32 = 1
                    sDownloadFolder = GetDirectory("Select a location to put all files selected", "LastDirBrowse", True)
                    If sDownloadFolder = "" Then Exit Sub
                    For Each oItem As DORVODOR_LANLAREL_FolderItem3 In oSelectedItems
                        If Not oItem Is Nothing Then
                            staStatus.Text = i.ToString & " of " & oSelectedItems.Count.ToString & "  Get " & oItem.DisplayName
                            staStatus.Refresh()
                            If GetItem(oItem, bMulti) Then
                                i += 1
                            Else
                                ' The loop stops at the first failed GetItem. With 3 items and a
                                ' failure on the second, i ends at 2 and the alert reports 1
                                ' document extracted.
                                Exit For
                            End If
                        End If
                    Next
                    sDownloadFolder = ""
                    ' i starts at 1, so i - 1 is the number of items GetItem completed.
                    staStatus.Text = "Extract " & (i - 1).ToString & " Documents Complete"
                    Functions.ShowAlert("Extracted " & (i - 1).ToString & " Documents", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                Else
                    ' A single server extract uses the right-clicked node, not the selection, and
                    ' does nothing unless that node holds an DORVODOR_LANLAREL_FolderItem3.
                    If Not (oHitInfoItem Is Nothing) AndAlso Not (oHitInfoItem.Node Is Nothing) AndAlso TypeOf oHitInfoItem.Node.GetValue("Item_Object") Is DORVODOR_LANLAREL_FolderItem3 Then
                        Dim oItem As DORVODOR_LANLAREL_FolderItem3 = oHitInfoItem.Node.GetValue("Item_Object")
                        ' A single server item gets its own folder prompt naming that item.
                        ' Cancelling it leaves without changing the status bar.
                        sDownloadFolder = GetDirectory("Select a location for design file: " & oItem.DisplayName, "LastDirBrowse", True)
                        If sDownloadFolder = "" Then Exit Sub
                        staStatus.Text = "Get " & oItem.DisplayName
                        staStatus.Refresh()
                        If GetItem(oItem, bMulti) Then
                            staStatus.Text = "Get '" & oItem.DisplayName & "' Complete"
                        Else
                            staStatus.Text = "Get '" & oItem.DisplayName & "' Failed"
                        End If
                        sDownloadFolder = ""
                    End If
                End If
            End If
        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cmnuGet_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try

        End Try

    End Sub

#End Region

End Class
