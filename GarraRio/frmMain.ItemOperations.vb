' Handles the main form's item operations: copying a referenced-out file or folder to a folder the
' user picks, queuing dropped files for check-in while offline, removing items from a folder after
' permission checks, and a timer state machine that handles drag-drop lists and polls the focused
' folder for new items. These routines coordinate through the shared TimerState field.
' ReferenceOutHelper sets it to ProcessingDownload while a download runs, tmrNewItems_Tick moves
' it between the waiting and processing states, and ReleaseTimerLock returns it to Idle or
' WaitingPendingToActive. Other shared state includes sDownloadFolder, which carries the chosen
' folder across a batch of downloads, sDragDropList, which the tick consumes and clears, and
' iFolderItemCount, which the poll compares against the server count.
Imports System.Threading
Imports System.Web
Imports System.Security.Cryptography
Imports System.IO
Imports System.Linq
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports PelnoRa

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'DFM Shell

#Region "DFM ItemOps"

    ''' <summary>
    ''' Returns False when there is no cached path, the cached file is missing, no target folder is
    ''' obtained, or a delete or copy fails. It returns True once the copy finishes. Any exception
    ''' not handled inside is logged remotely and also yields False.
    ''' </summary>
    Private Function PutFileWhereUserWants(ByVal ReferenceResult As GarviTo.DFM_ReferenceOutResult, ByVal MultiMode As Boolean) As Boolean

        Try

            ' An empty CachedPath means nothing is cached, so nothing is copied.
            If ReferenceResult.CachedPath = "" Then
                Return False
            Else
                Dim fiCache As New IO.FileInfo(ChooseComponent(ReferenceResult.CachedPath))

                If fiCache.Exists Then

                    Dim sDirectory As String = ""
                    Dim fiTarget As IO.FileInfo
                    Dim bCopySuccessful As Boolean = False
                    ' This is set to "Browse..." and never changed, so the Browse branch always
                    ' runs and the open step always builds its path from sDirectory.
                    Dim sDirectoryResult As String = "Browse..."

                    If sDirectoryResult = "Browse..." Then

                        If MultiMode Then
                            ' In multi mode the chosen folder stays in sDownloadFolder, so every
                            ' later call in the batch reuses it without prompting again.
                            If sDownloadFolder = "" Then
                                sDownloadFolder = GetDirectory("Select a location to put all files selected", "LastDirBrowse", True)
                            End If
                            sDirectory = sDownloadFolder
                        Else
                            If sDownloadFolder = "" Then
                                sDownloadFolder = GetDirectory("Select a location for design file: " & fiCache.Name, "LastDirBrowse", True)
                            End If
                            sDirectory = sDownloadFolder
                            ' In single mode the field is cleared after it is read, so the next
                            ' single download prompts again. A folder left over from a batch is
                            ' used once and then cleared.
                            sDownloadFolder = ""
                        End If

                        ' An empty directory returns False with nothing copied and no open prompt.
                        If sDirectory <> "" Then
                            Select Case ReferenceResult.ItemHeavy.SourceType

                                Case "Share File", "Publish Sheet"

                                    fiTarget = New System.IO.FileInfo(sDirectory & "\" & fiCache.Name)
                                    ' FileInfo.CopyTo without an overwrite flag throws if the
                                    ' destination exists, so an existing target is deleted first.
                                    ' The read-only flag is cleared before that because Delete
                                    ' fails on read-only files.
                                    If fiTarget.Exists Then
                                        'make sure not readonly.
                                        Try
                                            fiTarget.Attributes = fiTarget.Attributes And Not IO.FileAttributes.ReadOnly
                                            fiTarget.Delete()
                                        Catch ex As System.IO.IOException
                                            DFMcore.DFM_Core.Functions.ShowAlert("Unable to delete file at the target location specified." & vbNewLine & vbNewLine & DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), oDFM.ApplicationName, "OK")
                                            Return False
                                        Catch ex As Exception
                                            ' Only IOException is reported here. Any other
                                            ' exception propagates to the outer handler, which
                                            ' logs it and returns False.
                                            Throw
                                        End Try

                                    End If

                                    'copy file to permissions directory
                                    Try
                                        ' Each failure path below shows an alert, warns that no
                                        ' further extracts will be attempted, and returns False.
                                        fiCache.CopyTo(sDirectory & "\" & fiCache.Name)

                                    Catch ex As System.IO.IOException
                                        DFMcore.DFM_Core.Functions.ShowAlert("Unable to copy the file to the target location specified." & vbNewLine & vbNewLine & DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine) & vbNewLine & vbNewLine & "No futher extracts will be attempted.", oDFM.ApplicationName, "OK")
                                        Return False
                                    Catch ex As UnauthorizedAccessException
                                        DFMcore.DFM_Core.Functions.ShowAlert("Unable to copy the file to the target location specified.  Make sure there is not directory with this filename and also make sure the directory is not read only." & vbNewLine & vbNewLine & DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine) & vbNewLine & vbNewLine & "No futher extracts will be attempted.", oDFM.ApplicationName, "OK")
                                        Return False
                                    Catch ex As System.Security.SecurityException
                                        DFMcore.DFM_Core.Functions.ShowAlert("Unable to copy the file to the target location specified.  Make sure you have permission to write files in this directory." & vbNewLine & vbNewLine & DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine) & vbNewLine & vbNewLine & "No futher extracts will be attempted.", oDFM.ApplicationName, "OK")
                                        Return False
                                    Catch ex As Exception
                                        Throw
                                    End Try

                                    ' Marks that the file now sits directly in sDirectory. The
                                    ' open step uses this flag to choose the path.
                                    bCopySuccessful = True

                                ' Folder-type sources are copied from CachedPath into a subfolder
                                ' named after DisplayName. bCopySuccessful stays False, so the
                                ' open step looks inside that subfolder.
                                Case "Share Folder", "Share DWG", "Publish & Share DWG"

                                    If Not Directory.Exists(sDirectory & "\" & ReferenceResult.ItemHeavy.DisplayName) Then
                                        Directory.CreateDirectory(sDirectory & "\" & ReferenceResult.ItemHeavy.DisplayName)
                                    End If

                                    Dim fcCopyManager As New FileCopy

                                    fcCopyManager.Copy(ReferenceResult.CachedPath, sDirectory & "\" & ReferenceResult.ItemHeavy.DisplayName)
                                    ' CleanUpDirectory runs on the new subfolder only after the
                                    ' copy has finished.
                                    oDFM.CleanUpDirectory(sDirectory & "\" & ReferenceResult.ItemHeavy.DisplayName)

                                ' Other source types use the same delete-then-copy as single
                                ' files. However, only an IOException from the copy is reported;
                                ' other exception types go to the outer handler.
                                Case Else

                                    fiTarget = New System.IO.FileInfo(sDirectory & "\" & fiCache.Name)
                                    If fiTarget.Exists Then
                                        'make sure not readonly.
                                        Try
                                            fiTarget.Attributes = fiTarget.Attributes And Not IO.FileAttributes.ReadOnly
                                            fiTarget.Delete()
                                        Catch ex As System.IO.IOException
                                            DFMcore.DFM_Core.Functions.ShowAlert("Unable to delete file at the target location specified." & vbNewLine & vbNewLine & DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), oDFM.ApplicationName, "OK")
                                            Return False
                                        Catch ex As Exception
                                            Throw
                                        End Try
                                    End If

                                    'copy file to permissions directory
                                    Try
                                        fiCache.CopyTo(sDirectory & "\" & fiCache.Name)

                                    Catch ex As System.IO.IOException
                                        DFMcore.DFM_Core.Functions.ShowAlert("Unable to copy the file to the target location specified." & vbNewLine & vbNewLine & DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), oDFM.ApplicationName, "OK")
                                        Return False
                                    Catch ex As Exception
                                        Throw
                                    End Try

                                    bCopySuccessful = True

                            End Select

                            ' Assigning to the function name sets the result without returning, so
                            ' the open prompt below still runs.
                            PutFileWhereUserWants = True
                        Else
                            Return False
                        End If

                    End If

                    ' Multi mode skips the open prompt so a batch does not ask once per file.
                    If MultiMode = True Then

                    Else
                        Dim MessageBoxResult As String = DFMcore.DFM_Core.Functions.ShowAlert("Do you want to open " & fiCache.Name & "?", oDFM.ApplicationName, "Yes", "No")

                        If MessageBoxResult = "Yes" Then
                            Try
                                'open
                                Using ProcessInformation As New System.Diagnostics.Process

                                ' Example: with sDirectory "C:\Out" and file "a.dwg", a
                                ' single-file copy opens "C:\Out\a.dwg". A folder source with
                                ' DisplayName "Job1" opens "C:\Out\Job1\a.dwg".
                                If sDirectoryResult = "Browse..." Then

                                    If bCopySuccessful Then
                                        ProcessInformation.StartInfo.FileName = sDirectory & "\" & fiCache.Name
                                    Else
                                        ProcessInformation.StartInfo.FileName = sDirectory & "\" & ReferenceResult.ItemHeavy.DisplayName & "\" & fiCache.Name
                                    End If

                                Else
                                    ProcessInformation.StartInfo.FileName = fiCache.FullName
                                End If

                                ' ErrorDialog is enabled only when the start info has no verbs.
                                If ProcessInformation.StartInfo.Verbs.Length = 0 Then
                                    ProcessInformation.StartInfo.ErrorDialog = True
                                End If
                                ProcessInformation.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                                ' A failure to open is swallowed by the empty catch below, and the
                                ' function still returns True for the completed copy.
                                ProcessInformation.Start()
                                End Using
                            Catch ex As Exception

                            End Try

                        End If
                    End If

                Else

                    ' A missing cache file is reported with its full path, and the function
                    ' returns False.
                    DFMcore.DFM_Core.Functions.ShowMessage(oDFM.ApplicationName, fiCache.Name, "The Design File Name '" & fiCache.Name & "' was not Found.", "The design format was extracted to directory" & vbNewLine & fiCache.FullName, True, 0)
                    Return False
                End If
            End If

        Catch ex As Exception
            Try
                ' A failure while logging is itself ignored, so this handler never throws.
                oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, "Unhandled exception in PutFileWhereUserWants", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Works offline: it requires a focused non-root folder and finds the product for that folder
    ''' by scanning the cached library lists. It then loads that library's document types, lets the
    ''' user pick one, and queues each existing file for online check-in under that type and folder.
    ''' Directories are reported and skipped, while paths that are neither files nor directories are
    ''' skipped silently.
    ''' </summary>
    Private Sub QueueFilesForUpload(ByVal FileList As String())

        Dim cursor_backup As Cursor = Cursor.Current
        Dim cSA As PelnoRa.DORVODOR_LANLAREL_ItemTypeList
        Dim oSA As PelnoRa.DORVODOR_LANLAREL_ItemType
        Dim fFolder As PelnoRa.DORVODOR_LANLAREL_Folder
        Dim cpProject As PelnoRa.DORVODOR_LANLAREL_ProductInfo = Nothing
        Dim drLibrary As GarviTo.LANLAREL_LibraryRow = Nothing

        Try
            Cursor.Current = Cursors.WaitCursor

            ' A node with no parent is a root folder, and documents are not accepted there.
            If tvwFolders.FocusedNode.ParentNode Is Nothing Then
                DFMcore.DFM_Core.Functions.ShowAlert("This is a root folder.  Documents cannot be added directly to a root folder.", oDFM.ApplicationName, "OK")
                Exit Sub
            End If

            Dim fFDT As DFMcore.DFM_TablesFolderTreeRow = DirectCast(tvwFolders.FocusedNode.GetValue("Folder_Object"), DFMcore.DFM_TablesFolderTreeRow)

            'find the product that matches the project folder selected in the treelist
            For Each drLibraryCandidate As GarviTo.LANLAREL_LibraryRow In oDFM.LibraryCache
                ' Only libraries with a ProductList.xml on disk are searched. The first product
                ' whose Id equals the folder row's ProductID wins.
                If System.IO.File.Exists(oDFM.FileOps.DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(drLibraryCandidate.LibraryID) & "\ProductList.xml") Then

                    For Each ProdInfo As DORVODOR_LANLAREL_ProductInfo In oDFM.FileOps.LoadProductList(drLibraryCandidate.LibraryID)
                        If ProdInfo.Id = fFDT.ProductID Then
                            cpProject = ProdInfo
                            drLibrary = drLibraryCandidate

                            ' Exit For leaves only the inner loop; the check below then breaks the
                            ' outer loop once a match is found.
                            Exit For
                        End If
                    Next
                End If

                If cpProject IsNot Nothing Then
                    Exit For
                End If
            Next

            If cpProject Is Nothing Then
                DFMcore.DFM_Core.Functions.ShowAlert("There is not enough information about this project stored offline to submit documents while offline.  Try this operation again when connected to the server.", oDFM.ApplicationName, "OK")
                Exit Sub
            End If

            'load document types for the project from the offline store
            If System.IO.File.Exists(oDFM.FileOps.DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(drLibrary.LibraryID) & "\ItemTypeList.xml") Then

                ' The item types come from the same library that supplied the product, so the list
                ' matches the project.
                cSA = oDFM.FileOps.LoadItemTypeList(drLibrary.LibraryID)
                oSA = oDFM.SelectDocumentType(cSA, "")

                ' An empty ID on the selected type ends the method with nothing queued.
                If oSA.ID = "" Then Exit Sub

            Else
                DFMcore.DFM_Core.Functions.ShowAlert("Document Types for project '" & cpProject.DisplayName & "' are not stored offline.  Unable to submit documents while offline.  Try this operation again when connected to the server.", oDFM.ApplicationName, "OK")
                Exit Sub
            End If

            fFolder = fFDT.ToFolder()

            ' The folder takes the product's ParentInfo, then its folder ID and display name are
            ' overwritten with the tree row's child-folder values.
            fFolder.ParentInfo = cpProject.ParentInfo
            fFolder.ParentInfo.Folder_ID = fFDT.ChildFolderID
            fFolder.ParentInfo.Folder_DisplayName = fFDT.ChildFolderDisplayName

            For iCount As Integer = 0 To FileList.Length - 1

                Dim fiTemp As New System.IO.FileInfo(FileList(iCount))

                If fiTemp.Exists Then

                    ' Every file is queued with status "Active" and with the same type, lookup
                    ' lists and folder. The QueueDocumentForOnlineCheckIn action defers the
                    ' check-in until the client is online.
                    oDFM.CheckIn(fiTemp.FullName, "Active", False, oSA, cSA.LookupLists, GarviTo.DFM_Loose.CheckInAction.QueueDocumentForOnlineCheckIn, fFolder, Nothing)

                Else

                    ' A path that is neither a file nor a directory falls through here with no
                    ' message.
                    If System.IO.Directory.Exists(FileList(iCount)) Then
                        DFMcore.DFM_Core.Functions.ShowAlert("Directory " & FileList(iCount) & " was detected in the list of files submitted.  Only files can be processed while offline, so this directory will be ignored.  Please connect to the LANLAREL system and try again.", oDFM.ApplicationName, "OK")
                    End If

                End If
            Next

            Exit Sub
        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, "Unhandled exception in QueueFilesForUpload", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try
            Exit Sub
        Finally
            ' The cursor is restored whether the method finishes, exits early or fails.
            Cursor.Current = cursor_backup

        End Try

    End Sub

    ''' <summary>
    ''' The DFMmessage event can arrive off the UI thread. When InvokeRequired is true, the method
    ''' re-invokes itself on the UI thread through SetTextCallback, and that second pass sets the
    ''' status text. Invoke blocks the raising thread until the text is set.
    ''' </summary>
    Private Sub ReceiveMessage(ByVal sMessage As String) Handles oDFM.DFMmessage

        If Me.staStatus.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf ReceiveMessage)
            Me.Invoke(d, New Object() {sMessage})
        Else
            Me.staStatus.Text = sMessage
        End If

    End Sub
#End Region

#Region "ReferenceOut"
    ''' <summary>
    ''' Returns Nothing without downloading unless TimerState is Idle or WaitingPendingToActive.
    ''' During oDFM.ReferenceOut it holds ProcessingDownload, so timer ticks do nothing. The inner
    ''' Finally restores the previous state even if ReferenceOut throws, and that exception reaches
    ''' the caller.
    ''' </summary>
    Private Function ReferenceOutHelper(ByVal LANLAREL_Item As PelnoRa.DORVODOR_LANLAREL_FolderItem3, ByVal Action As GarviTo.DFM_Loose.GetAction, ByVal BatchMode As Boolean, Optional ByVal HeavyItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = Nothing) As GarviTo.DFM_ReferenceOutResult

        Try

            If TimerState <> ProgramState.Idle AndAlso TimerState <> ProgramState.WaitingPendingToActive Then
                'not a good idea to reference out during these times
                Return Nothing
            End If

            ' Keeping the prior state means an active poll resumes in WaitingPendingToActive
            ' rather than dropping to Idle.
            Dim PrevTimerState As ProgramState = TimerState

            TimerState = ProgramState.ProcessingDownload

            Try
                Cursor.Current = Cursors.WaitCursor

                Dim RefOutResult As GarviTo.DFM_ReferenceOutResult = oDFM.ReferenceOut(LANLAREL_Item, Action, BatchMode, HeavyItem)

                Return RefOutResult
            Finally
                TimerState = PrevTimerState
            End Try

        Finally
            ' This outer Finally also runs on the early Return Nothing, so the cursor is always
            ' left at Default.
            Cursor.Current = Cursors.Default
        End Try

    End Function

#End Region

    'lock things until the queue is drained.
    Private Sub ReleaseTimerLock()

        ' If pending items remain, the form waits in WaitingPendingToActive and restarts the timer
        ' at 30 seconds so ticks keep polling the folder. Otherwise it goes Idle, and the next
        ' tick stops the timer.
        If oPendingItemCollection IsNot Nothing AndAlso oPendingItemCollection.Count > 0 Then
            TimerState = ProgramState.WaitingPendingToActive
            tmrNewItems.Interval = 30000
            tmrNewItems.Start()
        Else
            TimerState = ProgramState.Idle
        End If

    End Sub

    ''' <summary>
    ''' Checks run in order: Pending or Edit status, the ALLOWITEMREMOVE setting, then folder
    ''' permissions. Only after all pass does it remove the item on the server, drop the tree node
    ''' and decrement the local count. Each refusal or server error shows a message and returns
    ''' False.
    ''' </summary>
    Private Function RemoveItemFromFolder(ByRef Node As TreeListNode) As Boolean

        Try

            Dim CurrentItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = DirectCast(Node.GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3)

            If CurrentItem.Status = "Pending" Then
                DFMcore.DFM_Core.Functions.ShowAlert("This document cannot be removed from this folder because it is pending." & vbNewLine & "Pending items are on the design server waiting to be processed into the LANLAREL system.", "Cannot remove " & CurrentItem.DisplayName, "OK")
                Return False
            End If

            If CurrentItem.Status = "Edit" Then
                DFMcore.DFM_Core.Functions.ShowAlert("This document cannot be removed from this folder because it is an Edit document." & vbNewLine & "Edit documents do not exist yet in the LANLAREL system.", "Cannot remove " & CurrentItem.DisplayName, "OK")
                Return False
            End If

            Dim sPermission As String = ""

            Dim bEntryFound As Boolean = False
            Dim sEntryUserRole As String = ""

            Try

                ' Returns whether removal is allowed and fills sPermission (the level) and
                ' sEntryUserRole by reference. Those two values choose the message below.
                bEntryFound = oDFM.GetFileShareDefaultYesNo("ALLOWITEMREMOVE", sPermission, sEntryUserRole, CurrentItem.ParentInfo)

                If Not bEntryFound Then
                    ' Both empty means the setting was never enabled. An empty role means it was
                    ' disabled at a level. The "not found" text means the user is in none of the
                    ' allowed roles. Any other role means it was disabled for that role.
                    If sPermission = "" AndAlso sEntryUserRole = "" Then
                        DFMcore.DFM_Core.Functions.ShowAlert("Remove Documents from Folder has not been enabled by the LANLAREL Administrator.", "Remove not allowed", "OK")
                    ElseIf sEntryUserRole = "" Then
                        DFMcore.DFM_Core.Functions.ShowAlert("Remove Documents from Folder has been disabled by the LANLAREL Administrator (at the " & sPermission & " level).", "Remove has been disabled", "OK")
                    ElseIf sEntryUserRole = "User not found in specified roles." Then
                        DFMcore.DFM_Core.Functions.ShowAlert("You are not in any of the Roles that allow Remove Documents from Folder.  Allow by Role is set at the " & sPermission & " level.", "Remove has been disabled", "OK")
                    Else
                        DFMcore.DFM_Core.Functions.ShowAlert("Remove Documents from Folder has been disabled by the LANLAREL Administrator for User Role " & sEntryUserRole & " (at the " & sPermission & " level).", "Remove has been disabled", "OK")
                    End If
                    Return False
                End If
            Catch ex As Exception
                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Error getting Default Value", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbNewLine & ex.ToString, True, 0, True)
                Return False
            End Try

            Dim bFolderAdmin As Boolean
            Dim bReadOnly As Boolean

            Try
                oDFM.Remote.GetFolderPermissions(CurrentItem.ParentInfo.Folder_ID, False, bFolderAdmin, bReadOnly)
            Catch ex As Exception
                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbNewLine & ex.ToString, True, 0, True)
                Return False
            End Try

            ' The read-only check comes before the admin check, so folder admins also get the
            ' read-only message.
            If bReadOnly Then
                DFMcore.DFM_Core.Functions.ShowAlert("Documents can not be removed from this folder.  This folder has version control turned on and is no longer draft.", oDFM.ApplicationName, "OK")
                Return False
            End If

            If bFolderAdmin = False Then
                DFMcore.DFM_Core.Functions.ShowAlert("You do not have permission to remove documents from this folder." & vbCrLf & "Please contact your LANLAREL administrator to set up your user account.", oDFM.ApplicationName, "OK")
                Return False
            End If

            Try
                oDFM.Remote.RemoveItemFromFolder(CurrentItem)
                ' The node is removed from tvwItems only when its Id falls in this range. The
                ' count below is decremented whenever the server removal succeeds.
                If Node.Id > -1 AndAlso Node.Id <= Me.tvwItems.Nodes.Count Then
                    tvwItems.Nodes.Remove(Node)
                End If

                ' This keeps the local count equal to the server's. For example, 10 items minus
                ' one gives 9 on both sides, so a later new item makes the server report 10, which
                ' exceeds 9 and triggers a refresh in the tick.
                iFolderItemCount -= 1
            Catch ex As Exception
                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Remove Document From Folder", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbNewLine & ex.ToString, True, 0, True)
                Return False
            End Try

            Return True
        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, "Unhandled exception in RemoveItemFromFolder", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try

            Return False
        End Try

    End Function

    Private Sub Splitter1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        ' Only the Normal-state split position is remembered, so maximized or minimized layouts do
        ' not overwrite it.
        If Me.WindowState = FormWindowState.Normal Then iNormalSplit = Me.Splitter1.SplitPosition
    End Sub

    ''' <summary>
    ''' Acts as a state machine on TimerState. It hands a pending drop list to the upload or paste
    ''' routines, polls the focused folder for new items while waiting, and stops the timer in the
    ''' busy states.
    ''' </summary>
    Private Sub tmrNewItems_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Select Case TimerState
                Case ProgramState.Idle
                    'reset
                    tmrNewItems.Stop()
                    ' Idle stops the timer and resets the interval to 30 seconds for its next
                    ' start.
                    tmrNewItems.Interval = 30000
                    Exit Sub

                Case ProgramState.WaitingForTimer

                    tmrNewItems.Stop()
                    ' The timer is stopped and the state set to ProcessingDragDrop before the list
                    ' is handled, so a tick arriving meanwhile only stops the timer.
                    tmrNewItems.Interval = 5000

                    TimerState = ProgramState.ProcessingDragDrop

                    If sDragDropList IsNot Nothing Then

                        Me.Focus()
                        If oDFM.Online = True Then

                            ' Exactly two existing files go to PasteOrDrop. Any other list of two
                            ' or more, or a single directory, goes to UploadFiles. Anything else
                            ' goes to PasteOrDrop. For example, three files go to UploadFiles, and
                            ' one file goes to PasteOrDrop.
                            If sDragDropList.Length = 2 AndAlso System.IO.File.Exists(sDragDropList(0)) AndAlso System.IO.File.Exists(sDragDropList(1)) Then
                                PasteOrDrop(sDragDropList, Nothing)
                            ElseIf sDragDropList.Length > 1 Then
                                TimerState = ProgramState.WaitingPendingToActive
                                UploadFiles(sDragDropList, tvwFolders.FocusedNode)
                            ElseIf sDragDropList.Length = 1 AndAlso System.IO.Directory.Exists(sDragDropList(0)) Then
                                TimerState = ProgramState.WaitingPendingToActive
                                UploadFiles(sDragDropList, tvwFolders.FocusedNode)
                            Else
                                PasteOrDrop(sDragDropList, Nothing)
                            End If

                        Else
                            'offline: queue the files for later check-in
                            QueueFilesForUpload(sDragDropList)

                        End If
                    End If

                    ' Every path ends in WaitingPendingToActive with the list cleared, so a new
                    ' drop starts fresh. The timer stays stopped until something restarts it.
                    TimerState = ProgramState.WaitingPendingToActive

                    sDragDropList = Nothing
                    Exit Sub

                Case ProgramState.ProcessingDragDrop

                    tmrNewItems.Stop()
                    Exit Sub

                Case ProgramState.ProcessingBatchUpload

                    tmrNewItems.Stop()
                    Exit Sub

                Case ProgramState.WaitingPendingToActive

                    ' The timer stops when nothing is pending, but this tick still polls once.
                    If oPendingItemCollection Is Nothing OrElse oPendingItemCollection.Count < 1 Then
                        tmrNewItems.Stop()
                    End If

                    If oDFM.Online = False Then
                        ' Offline, the tick jumps to DoNothing and skips the server poll.
                        GoTo DoNothing
                    End If

                    Dim iCount As Integer

                    Try
                        ' If the call throws, iCount stays 0, so no refresh happens this tick.
                        iCount = oDFM.Remote.NumberOfItemsInFolder(DirectCast(tvwFolders.FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder))

                    Catch ex As Exception

                    End Try

                    ' When the server holds more items than the local count, the focused folder is
                    ' reloaded by calling the focus-change handler with the same node as both old
                    ' and new. The poll interval then becomes 20 seconds.
                    If iCount > iFolderItemCount Then
                        Dim e2 As New DevExpress.XtraTreeList.FocusedNodeChangedEventArgs(Me.tvwFolders.FocusedNode, Me.tvwFolders.FocusedNode)

                        tvwFolders_FocusedNodeChanged(Nothing, e2)

                        If tmrNewItems.Interval <> 20000 Then
                            tmrNewItems.Interval = 20000
                        End If

                    End If

                ' ReferenceOutHelper holds this state during a download, so the tick does nothing.
                Case ProgramState.ProcessingDownload
DoNothing:

                Case Else

                    'this state shouldn't occur. should be global.
            End Select
        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, "Unhandled exception in tmrNewItems_Tick", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try
            Exit Sub
        End Try

    End Sub

    'disable node dragging in the treeview
    Private Sub tvwFolders_BeforeDragNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.BeforeDragNodeEventArgs) Handles tvwFolders.BeforeDragNode
        e.CanDrag = False
    End Sub

    ''' <summary>
    ''' Non-focused nodes are colored with the remote scheme when online and the local scheme when
    ''' offline. The focused node keeps its default drawing.
    ''' </summary>
    Private Sub tvwFolders_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tvwFolders.CustomDrawNodeCell
        If oDFM.Online Then
            If e.Node.Id <> DirectCast(sender, TreeList).FocusedNode.Id Then
                DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Folder(e)
            End If
        Else
            If e.Node.Id <> DirectCast(sender, TreeList).FocusedNode.Id Then
                DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Local_Folder(e)
            End If
        End If

    End Sub

End Class
