' Handles the main form's synchronization commands: caching the documents of a project or folder
' locally, editing saved synchronizations, and running every saved synchronization again. Both
' sync handlers follow the same order. They check online mode, cache the item type list, load the
' design index and fill three Hashtables through PrepareSyncInfo. Then they call
' CleanUpOldVersions, save the design index XML and download each Active or Draft item through
' ReferenceOutHelper, with actions chosen from DFM_Settings. The design index on oDFM is the
' shared state: the ad hoc sync and the dialog write its Synchronizations rows, and the full sync
' walks that list.
Imports DFMcore

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private m_sHiddenValue As String


#Region "Toolbar, Menu & Form BarItem Events"


    ''' <summary>
    ''' Synchronizes either the whole current project or the right-clicked folder, depending on
    ''' which context menu item raised the event. The sender is compared at each step to pick the
    ''' branch, and a sender matching neither item exits after the item types and design index have
    ''' been loaded.
    ''' </summary>
    Private Sub cmnuSyncOffline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuSyncProjectOffline.Click, cmnuSyncFolderOffline.Click

        ' PrepareSyncInfo fills all three tables; oListOfHashItems ends up holding the folder
        ' items to download, and CleanUpOldVersions reads it together with oSortHashTable.
        Dim oListOfHashItems As New Hashtable
        Dim oSortHashTable As New Hashtable
        Dim oItemsInfoForReference As New Hashtable
        ' Despite its name, this holds the Environment.TickCount at the start of the run, and the
        ' elapsed time in the final status is measured from it.
        Dim iCountOfItemsInList As Int32 = 0
        ' Starts at 1 so it can serve as the 1-based position in the status bar; the final report
        ' subtracts 1 to get the number of items processed.
        Dim iCountTotal As Int32 = 1

        Dim oReferenceOutResult As GarviTo.DFM_ReferenceOutResult
        Dim oActionsGet As GarviTo.DFM_Loose.GetAction
        ' Set only when prompting is enabled and the target is not yet among the saved
        ' synchronizations.
        Dim AskSaveSync As Boolean = False
        Dim sDoForAllResult As String = ""
        ' Once the user picks Continue All, later interrupted transfers are counted as skipped
        ' without asking again.
        Dim bRepeatForAll As Boolean = False
        Dim iCountSkipUser As Int32 = 0

        Dim sAccumulatedErrorMessage As String = String.Empty
        Dim iAccumulatedErrors As Int32 = 0

        Try
            ' The offline check comes before the wait cursor is set; Exit Sub here still passes
            ' through Finally, which sets the default cursor.
            If oDFM.Online = False Then
                DFM_Core.Functions.ShowAlert("Can not synchronize at this time because your mode is set to Local.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor

            iCountOfItemsInList = Environment.TickCount
            Dim oItemTypeList As PelnoRa.DORVODOR_LANLAREL_ItemTypeList
            ' The item type list is fetched only when the combo box holds a project, and it is
            ' saved locally only when Best_Functionality is True.
            If TypeOf cboProjects.EditValue Is PelnoRa.DORVODOR_LANLAREL_ProductInfo Then
                staStatus.Text = "Caching Document Types"
                staStatus.Refresh()
                oItemTypeList = oDFM.Remote.GetItemTypes(DirectCast(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).ParentInfo.Owner_ID, 4, 2, "")
                If oDFM.Best_Functionality = True Then
                    oDFM.FileOps.SaveItemTypeList(DirectCast(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).ParentInfo.Library_ID, oItemTypeList)
                End If
            End If

            staStatus.Text = "Loading Design Index"
            staStatus.Refresh()

            ' The helper's answer selects one of three paths. "Cancel" ends the whole application
            ' through End, "Delete" loads again and ignores the second result, and any other
            ' answer continues with the loaded index.
            Dim sResult As String = oDFM.LoadDesignIndexHelper()
            If sResult = "Cancel" Then
                End
            ElseIf sResult = "Delete" Then
                oDFM.LoadDesignIndexHelper()
            End If

            If sender Is cmnuSyncProjectOffline Then

                ' The save prompt appears only when PromptSaveSync is on and Synchronizations has
                ' no entry for this project's folder ID.
                If GarviTo.DFM_Settings.PromptSaveSync Then
                    If oDFM.Tables.DesignIndex.Synchronizations.Contains(DirectCast(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).FolderId) = False Then
                        AskSaveSync = True
                    End If
                End If

            ElseIf sender Is cmnuSyncFolderOffline Then

                If GarviTo.DFM_Settings.PromptSaveSync Then
                    ' AndAlso short-circuits, so the DirectCast runs only after the TypeOf test
                    ' has confirmed the node holds a folder.
                    If TypeOf oHitInfoFolder.Node.GetValue("Folder_Object") Is PelnoRa.DORVODOR_LANLAREL_Folder AndAlso oDFM.Tables.DesignIndex.Synchronizations.Contains(DirectCast(oHitInfoFolder.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ID) = False Then
                        AskSaveSync = True
                    End If
                End If

            End If

            Dim sAnswer As String
            If AskSaveSync Then

                ' Yes adds a saved row, "No & Stop Asking" turns PromptSaveSync off for later
                ' runs, and No leaves everything unchanged.
                sAnswer = DFM_Core.Functions.ShowAlert("Would you like to add this to your list of saved synchronizations?", oDFM.ApplicationName, "Yes", "No", "No & Stop Asking", 1, 0, False)
                If sAnswer = "Yes" Then
                    ' The row records what mnuSynchronize_Click replays. A project sync is saved
                    ' on the project's FolderId as SyncType "Project", a folder sync on the
                    ' folder's ID as "Recursive Folder", and both map to a recursive
                    ' PrepareSyncInfo there.
                    Dim oDesignIndexTableRowSync As New DFMcore.DFM_TablesSynchronizationsRow

                    Dim oProjectInfo As PelnoRa.DORVODOR_LANLAREL_ProductInfo = DirectCast(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo)

                    oDesignIndexTableRowSync.LANLAREL_ID = oDFM.Settings.Core.LANLAREL_ID
                    oDesignIndexTableRowSync.ProjectID = oProjectInfo.Id
                    oDesignIndexTableRowSync.ProjectDisplayName = oProjectInfo.DisplayName
                    If sender Is cmnuSyncProjectOffline Then
                        oDesignIndexTableRowSync.ObjectID = oProjectInfo.FolderId
                        oDesignIndexTableRowSync.ObjectDisplayName = "Project Folders"
                        oDesignIndexTableRowSync.ObjectType = "Folder"
                        oDesignIndexTableRowSync.SyncType = "Project"
                    ElseIf sender Is cmnuSyncFolderOffline Then
                        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = DirectCast(oHitInfoFolder.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)
                        oDesignIndexTableRowSync.ObjectID = oFolder.ID
                        oDesignIndexTableRowSync.ObjectDisplayName = oFolder.DisplayName
                        oDesignIndexTableRowSync.ObjectType = "Folder"
                        oDesignIndexTableRowSync.SyncType = "Recursive Folder"
                    End If

                    ' The new row reaches disk when SaveDesignIndexXML runs after the items have
                    ' been gathered below.
                    oDFM.Tables.DesignIndex.Synchronizations.Add(oDesignIndexTableRowSync)

                ElseIf sAnswer = "No & Stop Asking" Then
                    GarviTo.DFM_Settings.PromptSaveSync = False
                End If

            End If

            If sender Is cmnuSyncProjectOffline Then
                oDFM.LogLocal("Begin Project Synchronize [" & cmnuSyncProjectOffline.Text & "]")
                ' Project synchronization starts from the first root node of the folder tree and
                ' recurses into subfolders (last argument True).
                PrepareSyncInfo(oListOfHashItems, oSortHashTable, oItemsInfoForReference, DirectCast(tvwFolders.Nodes(0).GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder), True)

            ElseIf sender Is cmnuSyncFolderOffline Then

                If TypeOf oHitInfoFolder.Node.GetValue("Folder_Object") Is PelnoRa.DORVODOR_LANLAREL_Folder Then
                    Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = DirectCast(oHitInfoFolder.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)
                    ' Folder types 0 through 3 are gathered recursively. Any other type shows a
                    ' message naming the type and exits before anything is gathered or saved.
                    Select Case oFolder.Type
                        Case 0, 1, 2, 3
                            oDFM.LogLocal("Begin Folder Synchronize [" & cmnuSyncFolderOffline.Text & "]")
                            PrepareSyncInfo(oListOfHashItems, oSortHashTable, oItemsInfoForReference, DirectCast(oHitInfoFolder.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder), True)
                        Case Else
                            DFM_Core.Functions.ShowAlert(oFolder.DisplayName & " is a " & oFolder.TypeDisplayName & " Folder.  Synchronize is currently not possible for a " & oFolder.TypeDisplayName & " Folder." & vbCrLf & vbCrLf & "Please select a different folder and try again.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                            Exit Sub
                    End Select
                Else
                    ' Reached when the clicked node's Folder_Object is not a folder.
                    DFM_Core.Functions.ShowAlert("This is not a folder.  Synchronize is not a valid command here.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            ' Runs only after the item tables are complete. The design index is saved straight
            ' after, so the in-memory index, including any sync row added above, is on disk before
            ' downloads begin.
            CleanUpOldVersions(oListOfHashItems, oSortHashTable)
            oDFM.FileOps.SaveDesignIndexXML()

            ' If none of the three Sync settings is on, no files are requested and the status
            ' reports a data-only run.
            If GarviTo.DFM_Settings.SyncDesign OrElse GarviTo.DFM_Settings.SyncPrintable OrElse GarviTo.DFM_Settings.SyncViewable Then

                ' Items are visited in Hashtable enumeration order, which is unspecified and not
                ' the order in which they were gathered.
                For Each oEntry As DictionaryEntry In oListOfHashItems
                    Dim oFolderItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = DirectCast(oEntry.Value, PelnoRa.DORVODOR_LANLAREL_FolderItem3)
                    staStatus.Text = CStr(iCountTotal) & " of " & CStr(oListOfHashItems.Count) & " Processing '" & oFolderItem.DisplayName & "'"
                    staStatus.Refresh()

                    'Skip any deleted items
                    If oFolderItem.Status = "Active" OrElse oFolderItem.Status = "Draft" Then
                        ' The action set always includes ciAct_Retr_Cache, and each enabled
                        ' setting ORs in one more flag. For example, SyncViewable and SyncDesign
                        ' on gives Cache Or App_Read Or App_Edit.
                        oActionsGet = GarviTo.DFM_Loose.GetAction.ciAct_Retr_Cache
                        If GarviTo.DFM_Settings.SyncViewable Then
                            oActionsGet = oActionsGet Or GarviTo.DFM_Loose.GetAction.ciAct_Retr_App_Read
                        End If
                        If GarviTo.DFM_Settings.SyncPrintable Then
                            oActionsGet = oActionsGet Or GarviTo.DFM_Loose.GetAction.ciAct_Retr_App_Print
                        End If
                        If GarviTo.DFM_Settings.SyncDesign Then
                            oActionsGet = oActionsGet Or GarviTo.DFM_Loose.GetAction.ciAct_Retr_App_Edit
                        End If
                        ' Catching per item lets a failure be recorded while the loop carries on,
                        ' as long as AccumulateErrors is on.
                        Try
                            oReferenceOutResult = ReferenceOutHelper(oFolderItem, oActionsGet, True, Nothing)

                        Catch ex As System.Exception
                            If GarviTo.DFM_Settings.AccumulateErrors Then

                                ' The counter rises before the comparison, so with MaxErrors = 5
                                ' the sixth failure stops the run and all six messages go into the
                                ' exception text. Clearing the result keeps the CANCEL check below
                                ' from acting on the previous item's result.
                                iAccumulatedErrors = iAccumulatedErrors + 1
                                oReferenceOutResult = Nothing
                                sAccumulatedErrorMessage &= DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf) & vbCrLf & StrDup(40, "-") & vbCrLf
                                If iAccumulatedErrors > GarviTo.DFM_Settings.MaxErrors Then
                                    Throw New System.ApplicationException("The maximum number of ignored errors has been exceeded." & vbCrLf & sAccumulatedErrorMessage, ex)
                                End If
                            Else
                                ' Without AccumulateErrors the first failure ends the loop. The
                                ' wrap as ApplicationException routes it to the first outer Catch,
                                ' which uses the "Synchronize Error" title.
                                Throw New System.ApplicationException("An error occurred downloading files." & vbCrLf, ex)
                            End If
                        End Try

                        If oReferenceOutResult IsNot Nothing Then
                            ' A CachedPath of "CANCEL" marks an interrupted transfer. Continue and
                            ' Continue All both count the item as skipped, while Cancel All leaves
                            ' the loop before the skip and total counters change.
                            If oReferenceOutResult.CachedPath = "CANCEL" Then
                                If bRepeatForAll = False Then
                                    sDoForAllResult = DFM_Core.Functions.ShowAlert("The synchronization operation has been interrupted.  There may have been an error or you may have canceled a transfer.  Continue with synchronization?", "Continue and ignore interruption?", "Continue", "Continue All", "Cancel All", 1, 0, False)
                                    Select Case sDoForAllResult
                                        Case "Continue"
                                            ' will results in things continued on below
                                        Case "Continue All"
                                            bRepeatForAll = True
                                        Case "Cancel All"
                                            Exit For
                                    End Select
                                End If
                                iCountSkipUser = iCountSkipUser + 1
                            End If
                        End If
                    Else
                        iCountSkipUser = iCountSkipUser + 1
                    End If
                    iCountTotal = iCountTotal + 1
                Next

                ' With 3 items all processed, iCountTotal ends at 4 and shows "3 of 3"; with
                ' Cancel All on item 2 it stays at 2 and shows "1 of 3". The division by 1000 is
                ' floating point, so 2500 ms shows as 2.5s.
                staStatus.Text = "Completed synchronize of " & CStr(iCountTotal - 1) & " of " & CStr(oListOfHashItems.Count) & " documents in " & CStr((Environment.TickCount - iCountOfItemsInList) / 1000) & "s"
                If iCountSkipUser > 0 Then
                    staStatus.Text += " (" & iCountSkipUser.ToString & " Skipped)"
                End If

                ' Errors that stayed under MaxErrors are still raised once after the loop, after
                ' the status text has been set, so the run is reported as failed with every
                ' collected message.
                If sAccumulatedErrorMessage.Length > 0 Then
                    Throw New System.ApplicationException("The synchronization completed with " & iAccumulatedErrors & " errors." & vbCrLf & sAccumulatedErrorMessage)
                End If

            Else
                staStatus.Text = "Completed synchronization of data only"
            End If

            oDFM.LogLocal(" [End Synchronize]")

            staStatus.Refresh()

        Catch se As System.ApplicationException 'The Remote Exception (webservice) will be caught here
            ' ApplicationException is matched before the general clause, so wrapped download
            ' errors are logged as "Synchronize Error". The remote logging is wrapped so that a
            ' logging failure is swallowed and the message box still appears.
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(se, vbCrLf), se.ToString, "Synchronize Error", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex As System.Exception
            End Try
            DFM_Core.Functions.ShowMessage(oDFM.ApplicationName, "Synchronize Error", DFM_Core.Functions.BuildExceptionMessage(se, vbCrLf), se.ToString, True, 0, False)

        Catch ex As System.Exception
            Try
                ' Any exception that is not an ApplicationException lands here and is logged under
                ' the handler's name.
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cmnuSyncOffline_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch exLog As System.Exception
            End Try
            DFM_Core.Functions.ShowMessage(oDFM.ApplicationName, "Synchronize Error", DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, True, 0, False)
        Finally
            ' Runs on every exit path, including the early Exit Sub returns, so the wait cursor
            ' never stays set.
            Cursor = Cursors.Default
        End Try

    End Sub


    ''' <summary>
    ''' Opens the saved-synchronizations dialog for the current project and the focused tree folder.
    ''' This is allowed only online, and the design index is loaded before the dialog is shown.
    ''' </summary>
    Private Sub mnuSynchronizations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchronizations.Click
        If oDFM.Online Then
            ' The dialog's constructor arguments are evaluated outside the inner Try, so an
            ' exception from them is not handled by its Catch.
            Using ManageSynchronizations As New GarviTo.dlgManageSynchronizations(oDFM, DirectCast(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).Id, DirectCast(tvwFolders.FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ID)
                Try

                    ' Same answer handling as in the sync handlers: "Cancel" ends the application,
                    ' and "Delete" loads the index again.
                    Dim sResult As String = oDFM.LoadDesignIndexHelper()
                    If sResult = "Cancel" Then
                        End
                    ElseIf sResult = "Delete" Then
                        oDFM.LoadDesignIndexHelper()
                    End If

                    ManageSynchronizations.Icon = Me.Icon
                    ManageSynchronizations.Text = "Synchronizations for " & oDFM.Settings.Core.LANLAREL_Display_Name
                    ManageSynchronizations.ShowDialog()
                    ' Edits are written to disk only when the dialog returns OK. Any exception in
                    ' this block is shown to the user, and Using disposes the dialog either way.
                    If ManageSynchronizations.DialogResult = System.Windows.Forms.DialogResult.OK Then
                        oDFM.FileOps.SaveDesignIndexXML()
                    End If

                Catch ex As System.Exception
                    DFM_Core.Functions.ShowMessage(oDFM.ApplicationName, "Synchronizations Error", DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, True, 0, False)
                End Try
            End Using
        Else
            DFM_Core.Functions.ShowAlert("Can not edit syncronizations at this time because your mode is set to Local.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
        End If
    End Sub


    ''' <summary>
    ''' Runs every saved synchronization for the current LANLAREL_ID, collects all their items first, and
    ''' then downloads them in one pass.
    ''' </summary>
    Private Sub mnuSynchronize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchronize.Click

        ' These are the same three tables as in the ad hoc sync, but every saved row for this
        ' LANLAREL_ID adds into them. Cleanup and downloads then run once over the combined set.
        Dim oListOfHashItems As New Hashtable
        Dim oSortHashTable As New Hashtable
        Dim oItemsInfoForReference As New Hashtable
        Dim iCountOfItemsInList As Int32 = 0
        Dim iCountTotal As Int32 = 1
        Dim oFolderItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3

        Dim oProjectInfo As PelnoRa.DORVODOR_LANLAREL_ProductInfo
        Dim oReferenceOutResult As GarviTo.DFM_ReferenceOutResult = Nothing
        Dim oActionsGet As GarviTo.DFM_Loose.GetAction
        Dim sDoForAllResult As String = ""
        Dim bRepeatForAll As Boolean = False
        Dim iCountSkipUser As Int32 = 0
        Dim sAccumulatedErrorMessage As String = String.Empty
        Dim iAccumulatedErrors As Int32 = 0

        Try

            ' Exit Try jumps past the rest of the block; Finally still resets the cursor even
            ' though it was never changed.
            If oDFM.Online = False Then
                DFM_Core.Functions.ShowAlert("Can not synchronize at this time because your mode is set to Local.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                Exit Try  'again hit the finally
            End If

            Cursor = Cursors.WaitCursor
            iCountOfItemsInList = Environment.TickCount

            Dim oItemTypeList As PelnoRa.DORVODOR_LANLAREL_ItemTypeList
            If TypeOf cboProjects.EditValue Is PelnoRa.DORVODOR_LANLAREL_ProductInfo Then
                staStatus.Text = "Caching Document Types"
                staStatus.Refresh()
                oItemTypeList = oDFM.Remote.GetItemTypes(DirectCast(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).ParentInfo.Owner_ID, 4, 2, "")
                If oDFM.Best_Functionality = True Then
                    oDFM.FileOps.SaveItemTypeList(DirectCast(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).ParentInfo.Library_ID, oItemTypeList)
                End If
            End If

            staStatus.Text = "Loading Design Index"
            staStatus.Refresh()

            Dim sResult As String = oDFM.LoadDesignIndexHelper()
            If sResult = "Cancel" Then
                End
            ElseIf sResult = "Delete" Then
                oDFM.LoadDesignIndexHelper()
            End If

            oDFM.LogLocal("Begin Full Synchronize [" & mnuSynchronize.Text & "]")

            ' Rows are read from 1 through Count, so Row is indexed from 1.
            For iRowIndex As Int32 = 1 To oDFM.Tables.DesignIndex.Synchronizations.Count

                Dim oDesignIndexTableRowSync As DFMcore.DFM_TablesSynchronizationsRow = oDFM.Tables.DesignIndex.Synchronizations.Row(iRowIndex)
                ' Rows saved for a different LANLAREL_ID are skipped without being counted.
                If oDFM.Settings.Core.LANLAREL_ID = oDesignIndexTableRowSync.LANLAREL_ID Then
                    ' Only ObjectType "Folder" is handled. Any other value throws an
                    ' ArgumentException, which stops the whole run before anything is downloaded.
                    Select Case oDesignIndexTableRowSync.ObjectType
                        Case "Folder"

                            ' The folder is rebuilt from the saved row and the project's
                            ' ParentInfo from the combo box, so a saved sync runs without that
                            ' folder being selected in the tree. ParentInfo's folder ID and
                            ' display name are then set to the saved object.
                            Dim oFolderWithInfo As New PelnoRa.DORVODOR_LANLAREL_Folder
                            oProjectInfo = GetProjectOutOfCombobox(oDesignIndexTableRowSync.ProjectID)
                            oFolderWithInfo.ParentInfo = oProjectInfo.ParentInfo
                            oFolderWithInfo.ParentInfo.LANLAREL_ID = oDesignIndexTableRowSync.LANLAREL_ID
                            oFolderWithInfo.ID = oDesignIndexTableRowSync.ObjectID
                            oFolderWithInfo.DisplayName = oDesignIndexTableRowSync.ObjectDisplayName
                            oFolderWithInfo.ParentInfo.Folder_ID = oDesignIndexTableRowSync.ObjectID
                            oFolderWithInfo.ParentInfo.Folder_DisplayName = oDesignIndexTableRowSync.ObjectDisplayName
                            'we are going to enumerate all the items in the entire project
                            'But if the original pulp doesn't get into the main items we have to make sure it
                            'does not exist as the root folder otherwise it would include the project below
                            If oDesignIndexTableRowSync.SyncType <> "Project" Then
                                ' A "Project" row keeps its default ParentFolderId; every other
                                ' sync type gets this non-empty value.
                                oFolderWithInfo.ParentFolderId = "SomethingNotQuoteQuote"
                            End If

                            ' "Project" and "Recursive Folder" include subfolders (last argument
                            ' True), while "Folder" gathers only that folder's own items (False).
                            Select Case oDesignIndexTableRowSync.SyncType
                                Case "Project", "Recursive Folder"
                                    PrepareSyncInfo(oListOfHashItems, oSortHashTable, oItemsInfoForReference, oFolderWithInfo, True)
                                Case "Folder"
                                    PrepareSyncInfo(oListOfHashItems, oSortHashTable, oItemsInfoForReference, oFolderWithInfo, False)
                                Case Else
                                    ' An unknown type is an ArgumentException, not an
                                    ' ApplicationException. The whole run stops before any
                                    ' download, and the error is logged and shown.
                                    Throw New System.ArgumentException("Unknown Sync Type: " & oDesignIndexTableRowSync.SyncType)
                            End Select

                        Case Else
                            Throw New System.ArgumentException("Unknown Object Type: " & oDesignIndexTableRowSync.ObjectType)
                    End Select

                End If
                oDesignIndexTableRowSync = Nothing
            Next

            ' This runs once, after every saved row has added to the tables, and the index is
            ' saved before any download begins.
            CleanUpOldVersions(oListOfHashItems, oSortHashTable)
            oDFM.FileOps.SaveDesignIndexXML()

            ' This download loop works like the one in cmnuSyncOffline_Click, except that skipped
            ' items also clear the result, because the CANCEL check here sits outside the status
            ' test.
            If GarviTo.DFM_Settings.SyncDesign OrElse GarviTo.DFM_Settings.SyncPrintable OrElse GarviTo.DFM_Settings.SyncViewable Then

                For Each oEntry As DictionaryEntry In oListOfHashItems
                    oFolderItem = DirectCast(oEntry.Value, PelnoRa.DORVODOR_LANLAREL_FolderItem3)
                    staStatus.Text = CStr(iCountTotal) & " of " & CStr(oListOfHashItems.Count) & " Processing '" & oFolderItem.DisplayName & "'"
                    staStatus.Refresh()

                    'Skip any deleted items
                    If oFolderItem.Status = "Active" OrElse oFolderItem.Status = "Draft" Then
                        ' Same flag building as the ad hoc sync: Cache always, plus one retrieval
                        ' flag per enabled setting.
                        oActionsGet = GarviTo.DFM_Loose.GetAction.ciAct_Retr_Cache
                        If GarviTo.DFM_Settings.SyncViewable Then
                            oActionsGet = oActionsGet Or GarviTo.DFM_Loose.GetAction.ciAct_Retr_App_Read
                        End If
                        If GarviTo.DFM_Settings.SyncPrintable Then
                            oActionsGet = oActionsGet Or GarviTo.DFM_Loose.GetAction.ciAct_Retr_App_Print
                        End If
                        If GarviTo.DFM_Settings.SyncDesign Then
                            oActionsGet = oActionsGet Or GarviTo.DFM_Loose.GetAction.ciAct_Retr_App_Edit
                        End If
                        Try
                            oReferenceOutResult = ReferenceOutHelper(oFolderItem, oActionsGet, True, Nothing)

                        Catch ex As System.Exception
                            ' Errors are counted before the comparison, so the run stops once the
                            ' count exceeds MaxErrors. The cleared result keeps this item out of
                            ' the CANCEL check.
                            If GarviTo.DFM_Settings.AccumulateErrors Then

                                iAccumulatedErrors = iAccumulatedErrors + 1
                                oReferenceOutResult = Nothing
                                sAccumulatedErrorMessage &= DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf) & vbCrLf & StrDup(40, "-") & vbCrLf
                                If iAccumulatedErrors > GarviTo.DFM_Settings.MaxErrors Then
                                    Throw New System.ApplicationException("The maximum number of ignored errors has been exceeded." & vbCrLf & sAccumulatedErrorMessage, ex)
                                End If
                            Else
                                Throw New System.ApplicationException("An error occurred downloading files." & vbCrLf, ex)
                            End If
                        End Try

                    Else
                        ' Without this reset, an inactive item that follows an interrupted one
                        ' would pass the CANCEL check below with the old result and be counted and
                        ' prompted for twice.
                        iCountSkipUser = iCountSkipUser + 1
                        oReferenceOutResult = Nothing
                    End If

                    If oReferenceOutResult IsNot Nothing Then
                        ' "CANCEL" prompts unless Continue All was chosen earlier. Cancel All
                        ' exits before the counters change, so the final "x of y" shows only the
                        ' items passed before it.
                        If oReferenceOutResult.CachedPath = "CANCEL" Then
                            If bRepeatForAll = False Then
                                sDoForAllResult = DFM_Core.Functions.ShowAlert("The synchronization operation had been interrupted.  There may have been an error or you may have canceled a transfer.  Continue with synchronization?", "Continue and ignore interruption?", "Continue", "Continue All", "Cancel All", 1, 0, False)
                                Select Case sDoForAllResult
                                    Case "Continue"
                                        ' will results in things continued on below
                                    Case "Continue All"
                                        bRepeatForAll = True
                                    Case "Cancel All"
                                        Exit For
                                End Select
                            End If
                            iCountSkipUser = iCountSkipUser + 1
                        End If
                    End If

                    iCountTotal = iCountTotal + 1

                Next

                ' The count shown is iCountTotal - 1, because the counter starts at 1 and rises
                ' after each visited item.
                staStatus.Text = "Completed synchronize of " & CStr(iCountTotal - 1) & " of " & CStr(oListOfHashItems.Count) & " documents in " & CStr((Environment.TickCount - iCountOfItemsInList) / 1000) & "s"
                If iCountSkipUser > 0 Then
                    staStatus.Text += " (" & iCountSkipUser.ToString & " Skipped)"
                End If

                ' Collected errors under the limit are raised here as one ApplicationException,
                ' after the status text is set.
                If sAccumulatedErrorMessage.Length > 0 Then
                    Throw New System.ApplicationException("The synchronization completed with " & iAccumulatedErrors & " errors." & vbCrLf & sAccumulatedErrorMessage)
                End If

            Else
                staStatus.Text = "Completed synchronization of data only"
            End If

            oDFM.LogLocal("End Full Synchronize [" & mnuSynchronize.Text & "]")

            staStatus.Refresh()


        Catch se As System.ApplicationException 'The Remote Exception (webservice) will be caught here
            Try
                ' The "Full Synchronize Error" category and title tell these failures apart from
                ' ad hoc syncs. A failed remote log is swallowed so the message still shows.
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(se, vbCrLf), se.ToString, "Full Synchronize Error", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex As System.Exception
            End Try
            DFM_Core.Functions.ShowMessage(oDFM.ApplicationName, "Full Synchronize Error", DFM_Core.Functions.BuildExceptionMessage(se, vbCrLf), se.ToString, True, 0, False)

        Catch ex As System.Exception
            Try
                ' Any exception that is not an ApplicationException lands here, including the
                ' ArgumentException for an unknown object or sync type.
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in mnuSynchronize_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch exLog As System.Exception
            End Try
            DFM_Core.Functions.ShowMessage(oDFM.ApplicationName, "Full Synchronize Error", DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, True, 0, False)
        Finally
            ' Resets the cursor on every path, including the offline Exit Try.
            Cursor = Cursors.Default
        End Try

    End Sub

#End Region

End Class
