' Uploads local folders and files into a remote folder chosen in the folder tree: each local
' directory becomes a server folder and each file is checked in as a document. Control runs as a
' gated sequence. The program state must be idle or waiting; then the target folder's type,
' permissions and owner are checked and the selected paths are vetted. FileCopy then builds the
' directory and file lists, extension rules and a confirmation follow, folders are created, a
' document type and status are chosen, and the files are checked in. Created folders are tied to
' their server objects through tree nodes keyed by ID. Checked-in items join a form-level pending
' collection, and a timer is started when that collection has items. Each early Return calls
' ReleaseTimerLock first.
Imports DFMcore
Imports GarviTo.DFM_Loose
Imports System.ComponentModel
Imports System.IO
Imports System.Web
Imports DFMcore.DFM_Core
Imports DFMcore.DFM_Functions
Imports DevExpress
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Folder Tree Context Menu "

    ''' <summary>
    ''' Validates the target folder and the chosen paths, creates the remote folder tree, then
    ''' checks every file in. FileList may be Nothing, in which case the user picks a single folder.
    ''' Target must carry a DORVODOR_LANLAREL_Folder in its Folder_Object column.
    ''' </summary>
    Private Sub UploadFiles(ByVal FileList() As String, ByVal Target As TreeListNode)
        ' Chosen document type for every checked-in file; it stays Nothing until the folders
        ' exist, and a blank ID from the chooser ends the upload.
        Dim FolderDesired_DocAttributes As PelnoRa.DORVODOR_LANLAREL_ItemType = Nothing
        ' Active item types for the owner, used both to pick the document type and to pass lookup
        ' lists to each check-in.
        Dim FolderDesired_DocAttributes_LL As PelnoRa.DORVODOR_LANLAREL_ItemTypeList = Nothing
        Dim newfile As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = Nothing
        ' Defaults used when the STATUS setting is PROMPT or unrecognised and the document type
        ' has required attributes: "Draft" with the init-active flag left False.
        Dim DefaultStatus As String = "Draft", DefaultInitStatusActive As Boolean = False
        ' UploadFailed is reused twice: first for the STATUS setting value, later for
        ' extension-restriction messages. UploadFailedFinal receives the level of the STATUS
        ' setting.
        Dim UploadFailed As String, UploadFailedFinal As String = ""

        ' FC collects the files to upload, while the directories to create are read through the
        ' FileCopy type itself (FileCopy.Directories) rather than through FC.
        Dim FC As New FileCopy, i As Integer, DirParent As PelnoRa.DORVODOR_LANLAREL_Folder, NewDir As PelnoRa.DORVODOR_LANLAREL_Folder, NewTreeList As TreeListNode
        Dim ContinueAnswer As String = ""
        ' Set once the user answers "Continue All", so later failed check-ins are skipped without
        ' asking again.
        Dim ContinueAllIfFail As Boolean = False
        Dim AllowByExtension As String = String.Empty, StrAllowByExtMsgLevel As String = String.Empty
        Dim BlockByExtension As String = String.Empty, StrBlockByExtMsgLevel As String = String.Empty
        ' Both flags are filled by reference from GetFolderPermissions and decide whether the
        ' upload may go on.
        Dim CanSetApprovalStatus As Boolean, CanEditPreApproval As Boolean
        Try
            ' In any other program state the whole method does nothing and leaves the state
            ' unchanged, so an upload cannot start in the middle of other processing.
            If TimerState = ProgramState.Idle OrElse TimerState = ProgramState.WaitingPendingToActive Then
                If Target Is Nothing Then
                    ' This exit comes before the state is changed to ProcessingBatchUpload, but
                    ' the lock is still released.
                    DFM_Core.Functions.ShowAlert("Please click on a folder to select it then try this operation again.", oDFM.ApplicationName)
                    ReleaseTimerLock()
                    Return
                End If
                ' From here on the state marks a batch upload in progress, and each exit path must
                ' release it again.
                TimerState = ProgramState.ProcessingBatchUpload

                ' The node's Folder_Object value must be a folder object; any other value, or
                ' Nothing, fails the TypeOf test and is refused.
                If TypeOf Target.GetValue("Folder_Object") Is PelnoRa.DORVODOR_LANLAREL_Folder Then
                    DirParent = Target.GetValue("Folder_Object")
                    ' Static folders accept both files and folders, so this branch deliberately
                    ' does nothing.
                    If DirParent.Type = PelnoRa.DORVODOR_LANLAREL_FolderType.StaticFolder Then

                    ElseIf DirParent.Type = PelnoRa.DORVODOR_LANLAREL_FolderType.DynamicFolder Then
                        'check if is files, and all are dirs
                        If FileList IsNot Nothing Then
                            ' For a dynamic folder, every given path must be an existing
                            ' directory, because only sub-folders may be created there. When
                            ' FileList is Nothing, the check is skipped, since the user will then
                            ' pick a folder.
                            Dim FileListIsOK As Boolean = True
                            For Each strPath As String In FileList
                                If Not System.IO.Directory.Exists(strPath) Then
                                    FileListIsOK = False
                                    Exit For
                                End If
                            Next
                            If Not FileListIsOK Then
                                DFM_Core.Functions.ShowAlert("This is a " & (DirParent.TypeDisplayName & " Folder.  Documents cannot be added directly to a " & DirParent.TypeDisplayName & " Folder." & vbCrLf & vbCrLf & "Please select a sub-folder or make sure you are only adding folders and try again."), oDFM.ApplicationName)
                                ReleaseTimerLock()
                                Return
                            End If
                        End If
                    Else
                        ' Any folder type other than static or dynamic refuses both files and
                        ' folders.
                        DFM_Core.Functions.ShowAlert(DirParent.DisplayName & " is a " & (DirParent.TypeDisplayName & " Folder.  Documents cannot be added directly to a " & DirParent.TypeDisplayName & " Folder." & vbCrLf & vbCrLf & "Please select a sub-folder and try again."), oDFM.ApplicationName)
                        ReleaseTimerLock()
                        Return
                    End If
                Else
                    DFM_Core.Functions.ShowAlert("A valid target folder was not found.", oDFM.ApplicationName)
                    ReleaseTimerLock()
                    Return
                End If


#Region "  Get permissions on Target Folder and check for version control "
                ' Permissions are read from the server before the user is asked for anything, so a
                ' refused folder never opens the folder picker.
                Try
                    'check permission for edit
                    oDFM.Remote.GetFolderPermissions(DirParent.ID, False, CanSetApprovalStatus, CanEditPreApproval)
                Catch ex As Exception
                    DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", oDFM.DFMex.FormatMessage(ex.Message), (Now.ToString & vbCrLf & ex.ToString), True)
                    ReleaseTimerLock()
                    Return
                End Try


                ' The pre-approval flag being set means the folder is past draft under version
                ' control, so nothing may be added even by users with edit rights.
                If CanEditPreApproval = True Then
                    DFM_Core.Functions.ShowAlert("Documents cannot be added to this folder." & vbCrLf & " This folder has version control turned on and is no longer draft.", "Folder Locked", "OK")
                    ReleaseTimerLock()
                    Return
                End If

                If CanSetApprovalStatus = False Then
                    DFM_Core.Functions.ShowAlert("You do not have 'Edit' permission for this folder, so you can not add documents." & vbCrLf & "Please contact your LANLAREL administrator to set up your user account.", "No Edit Permission", "OK")
                    ReleaseTimerLock()
                    Return
                End If

#End Region

                ' With no list given, a one-element list is built from a folder picker. A blank or
                ' all-space answer is treated as a cancel.
                If FileList Is Nothing Then
                    ReDim FileList(0)
                    FileList(0) = GetDirectory("Select Folder for Root of Upload", "LastDirUpload", False)
                    If FileList(0).Trim = "" Then
                        ReleaseTimerLock()
                        Return
                    End If
                End If


#Region "Check owner on DirParent "

                ' The owner block only runs when the owner ID or the company ID is blank. It then
                ' fills these values on DirParent so later calls such as GetItemTypes get a full
                ' owner and company.
                If DirParent.ParentInfo.Owner_ID = "" OrElse DirParent.ParentInfo.Company_ID = "" Then
                    ' Owner known but company blank: the owner is looked up in the cache, and its
                    ' company details fill only the fields that are still blank.
                    If DirParent.ParentInfo.Owner_ID <> "" Then
                        If oDFM.OwnerCache Is Nothing = False Then
                            Dim oldOwner As PelnoRa.DORVODOR_LANLAREL_OwnerInfo = oDFM.OwnerCache.Item(DirParent.ParentInfo.Owner_ID)
                            ' A cache entry with a blank ID is treated as no match, meaning the
                            ' user has no access to that owner.
                            If oldOwner.ID = "" Then
                                Dim strOwner As String
                                If DirParent.ParentInfo.Owner_DisplayName = "" Then
                                    strOwner = (DirParent.ParentInfo.Owner_ID & ".")
                                Else
                                    strOwner = (DirParent.ParentInfo.Owner_DisplayName & " (" & DirParent.ParentInfo.Owner_ID & ").")
                                End If
                                DFM_Core.Functions.ShowAlert("You do not permission to the company and owner " & strOwner & vbCrLf & "Please contact your LANLAREL administrator to set up your user account.", oDFM.ApplicationName, "OK", "", "", 1)
                                ReleaseTimerLock()
                                Return
                            Else
                                If DirParent.OwnerId = "" Then
                                    DirParent.OwnerId = oldOwner.ID
                                End If
                                If DirParent.ParentInfo.Owner_DisplayName = "" Then
                                    DirParent.ParentInfo.Owner_DisplayName = oldOwner.DisplayName
                                End If
                                If DirParent.ParentInfo.Company_ID = "" Then
                                    DirParent.ParentInfo.Company_ID = oldOwner.CompanyID
                                End If
                                If DirParent.ParentInfo.Company_DisplayName = "" Then
                                    DirParent.ParentInfo.Company_DisplayName = oldOwner.CompanyDisplayName
                                End If
                            End If
                            oldOwner = Nothing
                        Else
                            Dim strOwner As String
                            If DirParent.ParentInfo.Owner_DisplayName = "" Then
                                strOwner = (DirParent.ParentInfo.Owner_ID & ".")
                            Else
                                strOwner = (DirParent.ParentInfo.Owner_DisplayName & " (" & DirParent.ParentInfo.Owner_ID & ").")
                            End If
                            DFM_Core.Functions.ShowAlert("You do not permission to the company and owner " & strOwner & vbCrLf & "Please contact your LANLAREL administrator to set up your user account. (OwnerCache is Nothing)", oDFM.ApplicationName, "OK", "", "", 1)
                            ReleaseTimerLock()
                            Return
                        End If
                    Else
                        If oDFM.OwnerCache Is Nothing = False AndAlso oDFM.OwnerCache.Count > 0 Then
                            Dim dlgCC As New dlgListChooser
                            Try
                                dlgCC.Text = "Owner"
                                dlgCC.lblListTitle.Text = "Choose an Owner"
                                For Each ownerInfo As PelnoRa.DORVODOR_LANLAREL_OwnerInfo In oDFM.OwnerCache
                                    'only include the owners from the same company
                                    If DirParent.ParentInfo.Company_ID = "" Then
                                        dlgCC.lstList.Items.Add(ownerInfo)
                                    ElseIf DirParent.ParentInfo.Company_ID = ownerInfo.CompanyID Then
                                        dlgCC.lstList.Items.Add(ownerInfo)
                                    End If
                                Next
                                ' No owner left after filtering ends the upload. Exactly one owner
                                ' is applied without a dialog, and two or more open the chooser.
                                If dlgCC.lstList.Items.Count = 0 Then
                                    DFM_Core.Functions.ShowAlert("The OwnerId is blank for folder '" & DirParent.DisplayName & "'. Additionally you do not have permission to any owners." & vbCrLf & "Please contact your LANLAREL administrator to set up your user account.", oDFM.ApplicationName, "OK", "", "", 1)
                                    ReleaseTimerLock()
                                    Return
                                ElseIf dlgCC.lstList.Items.Count = 1 Then
                                    Dim oldOwner As PelnoRa.DORVODOR_LANLAREL_OwnerInfo = dlgCC.lstList.Items(0)
                                    DirParent.ParentInfo.Owner_ID = oldOwner.ID
                                    DirParent.OwnerId = oldOwner.ID
                                    DirParent.ParentInfo.Owner_DisplayName = oldOwner.DisplayName
                                    DirParent.ParentInfo.Company_ID = oldOwner.CompanyID
                                    DirParent.ParentInfo.Company_DisplayName = oldOwner.CompanyDisplayName
                                    oldOwner = Nothing
                                Else
                                    ' Any result other than OK cancels the whole upload. The
                                    ' dialog is disposed in the Finally, whichever path is taken.
                                    If dlgCC.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                        Dim newowner As PelnoRa.DORVODOR_LANLAREL_OwnerInfo = dlgCC.lstList.SelectedItem
                                        DirParent.ParentInfo.Owner_ID = newowner.ID
                                        DirParent.OwnerId = newowner.ID
                                        DirParent.ParentInfo.Owner_DisplayName = newowner.DisplayName
                                        DirParent.ParentInfo.Company_ID = newowner.CompanyID
                                        DirParent.ParentInfo.Company_DisplayName = newowner.CompanyDisplayName
                                        newowner = Nothing
                                    Else
                                        ReleaseTimerLock()
                                        Return
                                    End If
                                End If
                            Finally
                                dlgCC.Dispose()
                            End Try
                        Else
                            DFM_Core.Functions.ShowAlert("The OwnerId is blank for folder '" & DirParent.DisplayName & "'. Additionally you do not have permission to any owners." & vbCrLf & "Please contact your LANLAREL administrator to set up your user account. (OwnerCache is Nothing or .Count =0)", oDFM.ApplicationName)
                            ReleaseTimerLock()
                            Return
                        End If
                    End If
                End If
#End Region

                ' First pass, validation only. Every path is checked before any folder or file is
                ' touched, so one bad entry cancels the whole batch.
                For i = 0 To UBound(FileList)
                    If System.IO.Directory.Exists(FileList(i)) Then
                        ' Directory paths shorter than four characters, such as "C:\" (3
                        ' characters), skip the location tests and fall through to the rejection
                        ' below.
                        If FileList(i).Length >= 4 Then
                            ' Location tests are uppercase prefix matches. With %WINDIR% as
                            ' C:\Windows, "c:\windows\temp" matches and is rejected, while
                            ' "D:\Work" matches none of the four prefixes and jumps to goodExit.
                            If FileList(i).ToUpper.StartsWith(Environment.ExpandEnvironmentVariables("%WINDIR%").ToUpper) Then
                            ElseIf Environment.SystemDirectory <> "" AndAlso FileList(i).ToUpper.StartsWith(Environment.SystemDirectory.ToUpper) Then
                            ElseIf Environment.GetFolderPath(Environment.SpecialFolder.System) <> "" AndAlso FileList(i).ToUpper.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.System).ToUpper) Then
                            ElseIf Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) <> "" AndAlso FileList(i).ToUpper.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles).ToUpper) Then
                            Else
                                GoTo goodExit
                            End If
                        End If
                        'contains path to windows, program files or system folder
                        If FileList(i) <> "" Then DFM_Core.Functions.ShowAlert(FileList(i) & " is not a valid selection for batch upload.", oDFM.ApplicationName)
                        ReleaseTimerLock()
                        Return
goodExit:
                        ' Only the last path segment becomes the new folder's name. An existing
                        ' sub-folder of that name in DirParent cancels the batch rather than
                        ' merging.
                        If oDFM.Remote.SubFolderExists(DirParent, Path.GetFileName(FileList(i))) Then
                            DFM_Core.Functions.ShowAlert("A folder named '" & Path.GetFileName(FileList(i)) & "' already exists in folder " & DirParent.DisplayName & "." & vbCrLf & "Please choose a different folder name and try again.", "Batch upload canceled", "OK", "", "", 1)
                            ReleaseTimerLock()
                            Return
                        End If
                    ElseIf System.IO.File.Exists(FileList(i)) Then
                        ' A target with no parent folder ID is a root. Single files may not go
                        ' there, though folders may.
                        If DirParent.ParentFolderId = "" Then
                            DFM_Core.Functions.ShowAlert("This is a root folder.  '" & FileList(i) + "' cannot be added directly to a root folder." & vbCrLf & vbCrLf & "Please select a sub-folder and try again.", oDFM.ApplicationName)
                            ReleaseTimerLock()
                            Return
                        End If
                    Else
                        DFM_Core.Functions.ShowAlert(("'" & (FileList(i) & "' is not a valid directory or file.")), oDFM.ApplicationName)
                        ReleaseTimerLock()
                        Return
                    End If
                Next

#Region "Check over selected folders to create and files to upload"
                ' Second pass: FileCopy walks each selected directory to collect folders to create
                ' and files to upload, and each selected file is added on its own.
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                For i = 0 To UBound(FileList)
                    staStatus.Text = ("Building file list: " & FileList(i).ToString)
                    staStatus.Refresh()
                    If System.IO.Directory.Exists(FileList(i)) Then
                        FC.PrepareInfo(FileList(i), FileList(i))
                    Else
                        FC.PrepareInfoAddFile(FileList(i), FileList(i))
                    End If
                Next
                Cursor.Current = System.Windows.Forms.Cursors.Default
                ' The extension rules are only fetched and applied when there is at least one file
                ' to upload.
                If FC.Files.Count > 0 Then

                    Try
                        ' Both settings are uppercased so that extension comparisons, done in
                        ' uppercase, ignore case. The level of each setting comes back by
                        ' reference.
                        AllowByExtension = oDFM.GetFileShareDefaultString("ALLOWUPLOADBYEXTENSION", StrAllowByExtMsgLevel, DirParent.ParentInfo).ToUpper
                        BlockByExtension = oDFM.GetFileShareDefaultString("BLOCKUPLOADBYEXTENSION", StrBlockByExtMsgLevel, DirParent.ParentInfo).ToUpper
                    Catch ex As Exception
                        DFM_Core.Functions.ShowMessage("Server Error", "Error getting Default Values", oDFM.DFMex.FormatMessage(ex.Message), (Now.ToString & vbCrLf & ex.ToString), True)
                        ReleaseTimerLock()
                        Return
                    End Try

                    ' When the allow setting is not "ALL" and its ScopeLevel is at least that of
                    ' the block setting, the block list is dropped and only the allow list
                    ' governs.
                    If AllowByExtension.Trim <> "ALL" AndAlso ScopeLevel(StrAllowByExtMsgLevel) >= ScopeLevel(StrBlockByExtMsgLevel) Then
                        BlockByExtension = ""
                    End If

                    If AllowByExtension.Length > 0 OrElse BlockByExtension.Length > 0 Then
                        Dim strAllOK As String = String.Empty
                        Dim StrExtNotOK As String = String.Empty
                        Dim objFileInfo As System.IO.FileInfo
                        ' Every collected file is tested, and the offending names are gathered
                        ' into two lists so the user sees all of them at once.
                        For i = 0 To FC.Files.Count - 1
                            staStatus.Text = (i + 1).ToString & " of " & FC.Files.Count & " Check Allow/Block"
                            objFileInfo = New System.IO.FileInfo(DirectCast(FC.Files(i), FileCopy.CopyFile).Source)
                            ' A collected file no longer present on disk is not tested here.
                            If objFileInfo.Exists Then
                                staStatus.Text += " - " & objFileInfo.Name
                                staStatus.Refresh()
                                ' The extension, without its dot, is compared with each entry of
                                ' the uppercase setting. A file with no extension matches no
                                ' entry. Because of the ElseIf, a file rejected by the allow list
                                ' is never tested against the block list.
                                If AllowByExtension.Trim <> "" AndAlso AllowByExtension.ToUpper <> "ALL" AndAlso Not ExtensionInList(AllowByExtension, objFileInfo.Extension.ToUpper().Replace(".", "")) Then
                                    strAllOK &= objFileInfo.Name & vbCrLf
                                ElseIf BlockByExtension.Trim <> "" Then
                                    If ExtensionInList(BlockByExtension, objFileInfo.Extension.ToUpper().Replace(".", "")) OrElse BlockByExtension.ToUpper = "ALL" Then
                                        StrExtNotOK &= objFileInfo.Name & vbCrLf
                                    End If
                                End If
                            End If
                        Next
                        ' The list is shown with bars turned into " .", so "DOC|PDF" reads "DOC
                        ' .PDF". Both alerts can appear in turn before the upload is cancelled.
                        If strAllOK.Length > 0 Then
                            UploadFailed = "Uploading documents has been restricted by the LANLAREL Administrator"
                            If StrAllowByExtMsgLevel <> "" Then
                                UploadFailed &= " (at the " & StrAllowByExtMsgLevel & " level)."
                            End If
                            DFM_Core.Functions.ShowAlert((UploadFailed & (vbCrLf & "Only files with these extensions may be uploaded:" & AllowByExtension.Replace("|", " .") & vbCrLf & vbCrLf & strAllOK)), "Uploads limited by extension", "Cancel")
                        End If
                        If StrExtNotOK.Length > 0 Then
                            UploadFailed = "Uploading documents has been restricted by the LANLAREL Administrator"
                            If StrBlockByExtMsgLevel <> "" Then
                                UploadFailed &= " (at the " & StrBlockByExtMsgLevel & " level)."
                            End If
                            DFM_Core.Functions.ShowAlert((UploadFailed & (vbCrLf & "Files with these extensions are not allowed:" & BlockByExtension.Replace("|", " .") & vbCrLf & vbCrLf & StrExtNotOK)), "Uploads limited by extension", "Cancel")
                        End If
                        If strAllOK.Length > 0 OrElse StrExtNotOK.Length > 0 Then
                            ReleaseTimerLock()
                            Return
                        End If
                    End If
                End If

                ' Directories is read through the FileCopy type, so the folder count here is
                ' whatever that collection holds after PrepareInfo. ShowAlert returns the caption
                ' of the chosen button.
                If FileCopy.Directories.Count > 0 Then
                    If DFM_Core.Functions.ShowAlert("You are about to Create " & FileCopy.Directories.Count & " folders," & vbCrLf & "and Upload " & FC.Files.Count & " files" & vbCrLf & "to folder " & DirParent.DisplayName & "." & vbCrLf & vbCrLf & "Do you want to continue?", "Batch Upload", "Continue", "Cancel", "", 1, 0, True) = "Cancel" Then
                        ReleaseTimerLock()
                        Return
                    End If
                Else
                    If DFM_Core.Functions.ShowAlert("You are about to Upload " & FC.Files.Count & " files" & vbCrLf & "to folder " & DirParent.DisplayName & "." & vbCrLf & vbCrLf & "Do you want to continue?", "Batch Upload", "Continue", "Cancel", "", 1, 0, True) = "Cancel" Then
                        ReleaseTimerLock()
                        Return
                    End If
                End If

#End Region

                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                ' Folders are created in list order, and a child finds its parent's server folder
                ' through the tree node keyed by the parent's LANLAREL_GUID, which is only set at the
                ' end of this loop. Each parent must therefore come before its children in
                ' Directories. An exception here ends the method through the outer handler, and
                ' any folders already created stay on the server.
                For i = 0 To FileCopy.Directories.Count - 1
                    ' Each entry's ParentCreateDir says where to create the folder. A blank
                    ' DirectoryName marks a top-level selected folder that goes straight under
                    ' DirParent and the Target node.
                    Dim DirNew As FileCopy.CreateDir = FileCopy.Directories(i)
                    staStatus.Text = ("Creating folder " & DirNew.NewFolderName)
                    staStatus.Refresh()
                    NewDir = Nothing
                    If DirNew.ParentCreateDir.DirectoryName = "" Then
                        NewDir = oDFM.Remote.CreateSubFolder(DirParent, DirNew.NewFolderName)
                        NewTreeList = tvwFolders.AppendNode(New Object() {NewDir, NewDir.ID, NewDir.DisplayName}, Target)
                    Else
                        ' The parent's server folder is read back from the tree node just appended
                        ' for it. This is why the tree, and not a separate map, links each local
                        ' directory to its server folder.
                        NewDir = oDFM.Remote.CreateSubFolder(tvwFolders.FindNodeByKeyID(DirNew.ParentCreateDir.LANLAREL_GUID).GetValue("Folder_Object"), DirNew.NewFolderName)
                        NewTreeList = tvwFolders.AppendNode(New Object() {NewDir, NewDir.ID, NewDir.DisplayName}, tvwFolders.FindNodeByKeyID(DirNew.ParentCreateDir.LANLAREL_GUID).Id)
                    End If
                    DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Folder(NewTreeList)
                    ' This recorded ID is also how the check-in loop later finds the server folder
                    ' for each file.
                    DirNew.LANLAREL_GUID = NewDir.ID
                Next
                staStatus.Text = ("Finished Creating Folders")
                staStatus.Refresh()
                ' A folders-only upload ends here, after the folders exist and before any document
                ' type is asked for.
                If FC.Files.Count = 0 Then
                    ReleaseTimerLock()
                    Return
                End If

#Region "Check more permissions on Target Folder"

                ' Only active item types for the folder's owner are fetched. The owner ID is
                ' filled by the owner block above when it was blank.
                FolderDesired_DocAttributes_LL = oDFM.Remote.GetItemTypes(DirParent.ParentInfo.Owner_ID, 4, PelnoRa.DORVODOR_Proxy_Constants.ItemType_Status_Active, "")
                ' When Best_Functionality is on, the fetched list is also saved locally under the
                ' folder's library ID.
                If oDFM.Best_Functionality Then
                    oDFM.FileOps.SaveItemTypeList(DirParent.ParentInfo.Library_ID, FolderDesired_DocAttributes_LL)
                End If
                ' A blank ID from the chooser ends the method, and folders created above stay on
                ' the server.
                FolderDesired_DocAttributes = oDFM.Remote.SelectDocumentType("DFM_FILESHARING", DirParent.ParentInfo, FolderDesired_DocAttributes_LL, "")
                If FolderDesired_DocAttributes.ID = "" Then
                    ReleaseTimerLock()
                    Return
                End If


                Try
                    UploadFailed = oDFM.GetFileShareDefaultString("STATUS", UploadFailedFinal, DirParent.ParentInfo)
                    ' Explicit ACTIVE, DRAFT, DELETED or INACTIVE values set the status without
                    ' asking. PROMPT and any other value ask the user only when the type has no
                    ' required attributes; otherwise the "Draft" default and a False init-active
                    ' flag stay.
                    Select Case UploadFailed.ToUpper
                        Case "PROMPT"
                            If FolderDesired_DocAttributes.HasRequiredAttributes = False Then
                                ' The button caption returned, "Draft" or "Active", becomes the
                                ' status passed to every check-in.
                                DefaultStatus = DFM_Core.Functions.ShowAlert("What status would you like these Documents to have?", oDFM.ApplicationName, "Draft", "Active")
                                DefaultInitStatusActive = True
                            End If
                        Case "ACTIVE"
                            DefaultStatus = "Active"
                            DefaultInitStatusActive = True
                        Case "DRAFT"
                            DefaultStatus = "Draft"
                            DefaultInitStatusActive = True
                        Case "DELETED"
                            DefaultStatus = "Deleted"
                            DefaultInitStatusActive = True
                        Case "INACTIVE"
                            DefaultStatus = "InActive"
                            DefaultInitStatusActive = True
                        Case Else
                            If FolderDesired_DocAttributes.HasRequiredAttributes = False Then
                                DefaultStatus = DFM_Core.Functions.ShowAlert("What status would you like these Documents to have?", oDFM.ApplicationName, "Draft", "Active")
                                DefaultInitStatusActive = True
                            End If
                    End Select
                Catch ex As Exception
                    DFM_Core.Functions.ShowMessage("Server Error", "Error getting Default Values", oDFM.DFMex.FormatMessage(ex.Message), (Now.ToString & vbCrLf & ex.ToString), True)
                    ReleaseTimerLock()
                    Return
                End Try

#End Region


                ' Each file is checked in one at a time. An exception shows the error and stops
                ' the remaining files, but the code after the loop still runs, so the state and
                ' timer are updated for what did succeed.
                For i = 0 To FC.Files.Count - 1
                    Dim newFile2 As FileCopy.CopyFile = FC.Files(i)

                    staStatus.Text = "(" & (i + 1).ToString & " of " & FC.Files.Count.ToString & ") " & "Upload " & newFile2.NewFileName & " to " & Chr(9) & newFile2.NewFolderName
                    staStatus.Refresh()
                    Try
                        ' A blank DirectoryName means the file was chosen directly, so it goes
                        ' into DirParent. Otherwise its folder is found through the LANLAREL_GUID
                        ' recorded when that folder was created.
                        If FC.GetDirectoryFromName(newFile2.NewFolderName).DirectoryName = "" Then
                            newfile = oDFM.CheckIn(newFile2.Source, DefaultStatus, DefaultInitStatusActive, FolderDesired_DocAttributes, FolderDesired_DocAttributes_LL.LookupLists, CheckInAction.check_in, DirParent, Nothing)
                        Else
                            Dim dir As PelnoRa.DORVODOR_LANLAREL_Folder = tvwFolders.FindNodeByKeyID(FC.GetDirectoryFromName(newFile2.NewFolderName).LANLAREL_GUID).GetValue("Folder_Object")
                            newfile = oDFM.CheckIn(newFile2.Source, DefaultStatus, DefaultInitStatusActive, FolderDesired_DocAttributes, FolderDesired_DocAttributes_LL.LookupLists, CheckInAction.check_in, dir, Nothing)
                        End If
                    Catch ex As Exception
                        DFM_Core.Functions.ShowMessage("Server Error", "GarraRio - Batch Check In Error", oDFM.DFMex.FormatMessage(ex.Message), (Now.ToString & vbCrLf & ex.ToString), True)
                        Exit For
                    End Try
                    ' A blank ID on the returned item means the check-in failed or was cancelled.
                    ' The item is not added to the pending collection.
                    If newfile.ID = "" Then
                        If ContinueAllIfFail = False Then
                            ContinueAnswer = DFM_Core.Functions.ShowAlert("The Batch Check In has been interrupted.  There may have been an error or you may have canceled a transfer.  Continue with Check In?" & vbCrLf & vbCrLf & "Choose 'Continue' to ignore only " & newFile2.NewFileName & "." & vbCrLf & "Choose 'Contine All' to ignore this and all future failures." & vbCrLf & "Choose 'Cancel All' to stop the Batch Upload", "Continue and ignore interruption?", "Continue", "Continue All", "Cancel All")
                            ' Only "Cancel All" stops the loop; any other answer goes on to the
                            ' next file.
                            Select Case ContinueAnswer
                                Case "Continue"
                                    'nothing
                                Case "Continue All"
                                    ContinueAllIfFail = True
                                Case "Cancel All"
                                    Exit For
                            End Select
                        End If
                    Else
                        ' Only items that landed directly in DirParent are added to the item list,
                        ' appended at the root (-1). Files placed in newly created sub-folders are
                        ' not shown there.
                        If newfile.ParentInfo.Folder_ID = DirParent.ID Then
                            'add new item to the treelist view as well
                            NewTreeList = tvwItems.AppendNode(New Object() {newfile, newfile.ID, newfile.DisplayName, newfile.StatusDisplayName, newfile.Version, newfile.Revision, newfile.SourceApplication, newfile.SourceType, DFM_Core.Functions.UI.ItemHasImages.Images(0), bmpUnknownFile}, -1)
                            DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Item(NewTreeList)
                        End If
                        ' The pending collection is a form-level field created on first use and
                        ' only added to here. Items from an earlier upload that are still pending
                        ' stay in it, since uploads may also start in the WaitingPendingToActive
                        ' state.
                        If oPendingItemCollection Is Nothing Then
                            oPendingItemCollection = New PelnoRa.DORVODOR_LANLAREL_FolderItemCollection3
                        End If
                        oPendingItemCollection.Add(newfile)
                    End If
                Next
                staStatus.Text = ("Finished Batch Uploading Files")
                staStatus.Refresh()
                Cursor.Current = System.Windows.Forms.Cursors.Default
                ' Success ends in WaitingPendingToActive, not Idle, and ReleaseTimerLock is not
                ' called on this path.
                TimerState = ProgramState.WaitingPendingToActive

                If Not oPendingItemCollection Is Nothing AndAlso oPendingItemCollection.Count > 0 Then
                    ' The interval is 15000 ms, so the timer first fires 15 seconds after the
                    ' batch. It is only started when something is pending.
                    tmrNewItems.Interval = 15000
                    tmrNewItems.Start()
                End If

            End If
        Catch ex As Exception
            ' The cursor is reset and the lock released before logging, so a failure while logging
            ' cannot leave the form busy. A failure to write the server log entry is ignored.
            Cursor.Current = System.Windows.Forms.Cursors.Default
            ReleaseTimerLock()
            Try 'try to catch and fail gracefully
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex), ex.ToString, "Unhandled exception in cmnuUploadFiles_Click", Application.ProductName, Application.ProductVersion)
            Catch Exx As Exception

            End Try
            DFM_Core.Functions.ShowMessage("Server Error", "Batch Upload Error", oDFM.DFMex.FormatMessage(ex.Message), (Now.ToString & vbCrLf & ex.ToString), True)
            Return
        Finally
            ' Locals are cleared on every exit path, including the early Returns inside the Try.
            If FolderDesired_DocAttributes Is Nothing = False Then
                FolderDesired_DocAttributes = Nothing
            End If
            If FolderDesired_DocAttributes_LL Is Nothing = False Then
                FolderDesired_DocAttributes_LL = Nothing
            End If
            If newfile Is Nothing = False Then
                newfile = Nothing
            End If

            If FC Is Nothing = False Then
                FC = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Splits the list on bar, comma, semicolon and space, trims each entry and removes its leading
    ''' dots, then compares it with Ext case-sensitively. Callers pass both sides in uppercase. For
    ''' example, the list "DOC|.PDF, TXT" with Ext "PDF" matches on ".PDF".
    ''' </summary>
    Private Function ExtensionInList(ByVal ExtList As String, ByVal Ext As String) As Boolean
        ' A file with no extension gives an empty Ext, which never matches. This also stops the
        ' empty entries produced by back-to-back separators from counting as matches.
        If Ext = "" Then Return False
        For Each strItem As String In ExtList.Split(New Char() {"|"c, ","c, ";"c, " "c})
            If strItem.Trim.TrimStart("."c) = Ext Then Return True
        Next
        Return False
    End Function

#End Region

End Class
