' Submits a locally edited document to the server as a new version, and shows a document's
' transaction log from a context menu. SubmitEdit loads the design record for the GUID and claims
' the shared TimerState so the batch-upload timer cannot run at the same time. It then checks the
' edit file, strips its "Edit of " prefix and checks it in. Afterwards it rewrites the local
' design XML and design index, removes the old list node and queues the new item in
' oPendingItemCollection for tmrNewItems. The early returns after the claim call ReleaseTimerLock,
' unless the pending branch has handed the state to the timer.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports DFMcore
Imports Core = DFMcore.DFM_Core
Imports PelnoRa
Imports System.Threading
Imports System.Collections.ObjectModel
Imports DevExpress
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports System.Windows.Forms
Imports LANLAREL.UITools.Common
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Global Vars "

#Region " Global Variables "

    Private a As String

#End Region

#End Region

    ''' <summary>
    ''' Submits the edit copy of the design identified by ItemGUID. Each refusal is reported with an
    ''' alert and a plain return. Any exception ends in the outer Catch, which logs it to the server
    ''' and shows a failure alert, so nothing reaches the caller.
    ''' </summary>
    Private Sub SubmitEdit(ByVal ItemGUID As String)
        Dim oItem As New DORVODOR_LANLAREL_FolderItem3()
        Dim FileToCheckIn As String = ""
        Dim EditChangedFilename As String = ""
        ' Set only once TimerState has been claimed, so the outer Catch releases the state only
        ' when this call took it. A call refused at the state check leaves an upload that is
        ' already running untouched.
        Dim LockClaimed As Boolean = False
        Try

            ' Checked first because every later step depends on the remote server.
            If Not oDFM.Online Then
                Core.Functions.ShowAlert("This document cannot be Submitted because you are offline." & ControlChars.NewLine & _
                                         "Please try again later after you are connected to the network.", "Cannot Submit", "OK")
                Exit Sub
            End If

            FileToCheckIn = ""
            ' Clearing before assigning Design_ID makes DesignPath resolve for this GUID and
            ' leaves no fields from a previously loaded design.
            oDFM.Tables.Design.ClearAll()
            oDFM.Tables.Design.Design_ID = ItemGUID
            If File.Exists(oDFM.Tables.Design.DesignPath & "\Design.xml") Then
                oDFM.FileOps.LoadDesignXML(ItemGUID)
            Else
                Core.Functions.ShowAlert("An error has occured.  The design.xml information file was not found.  Please contact your LANLAREL Administrator.", "File not Found.", "OK")
                Exit Sub
            End If
            ' Submit runs only when no batch upload is in progress. Returning here happens before
            ' the claim, so no ReleaseTimerLock is needed. The design XML is already loaded into
            ' the shared Tables.Design at this point.
            If TimerState <> ProgramState.Idle AndAlso _
               TimerState <> ProgramState.WaitingPendingToActive Then
                Exit Sub
            End If
            TimerState = ProgramState.ProcessingBatchUpload
            LockClaimed = True
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' Chooses the file to check in. If the loaded design is itself the edit copy (EditGUID
            ' equals its own ID), its format path is used. Otherwise the edit copy's design XML is
            ' loaded in its place, and that record must point at itself or the submit is refused.
            ' With an empty EditGUID, FileToCheckIn stays empty.
            If oDFM.Tables.Design.EditGUID = oDFM.Tables.Design.Design_ID Then
                FileToCheckIn = oDFM.Tables.Design.DesignFormatFullPath
            ElseIf oDFM.Tables.Design.EditGUID <> "" Then
                If File.Exists(oDFM.Settings.Core.DesignSpacePath & Core.Functions.RelativeDesignPath(oDFM.Tables.Design.EditGUID) & "\Design.xml") Then
                    oDFM.FileOps.LoadDesignXML(oDFM.Tables.Design.EditGUID)
                    FileToCheckIn = oDFM.Tables.Design.DesignFormatFullPath
                Else
                    Core.Functions.ShowAlert("An error has occured.  The design.xml information file was not found.  Please contact your LANLAREL Administrator.", "File not Found.", "OK")
                    ReleaseTimerLock()
                    Exit Sub
                End If
                If oDFM.Tables.Design.EditGUID <> oDFM.Tables.Design.Design_ID Then
                    Core.Functions.ShowAlert("An error has occured.  The design.xml edit GUID does not match the design GUID.  Please contact your LANLAREL Administrator.", "File not Found.", "OK")
                    ReleaseTimerLock()
                    Exit Sub
                End If
            End If

            ' The status must equal "Edit" exactly. Any other value means no checkout edit is in
            ' progress.
            If oDFM.Tables.Design.Design_Status <> "Edit" Then
                Core.Functions.ShowAlert("This document can not be submitted because it has not been edited.  Please edit the document first then choose submit.", oDFM.ApplicationName)
                ReleaseTimerLock()
                Exit Sub
            End If

            ' Designs with either DWG share source are refused here, and the user is sent back to
            ' AutoCAD to submit them.
            If oDFM.Tables.Design.Design_Source = "Share DWG" OrElse oDFM.Tables.Design.Design_Source = "Publish & Share DWG" Then
                Core.Functions.ShowAlert("This is an AutoCAD document that can not be submitted from File Sharing." & ControlChars.NewLine & _
                                         "Please use the Edit command to launch AutoCAD, then do a 'Share' or 'Publish & Share' from AutoCAD's DFP menu to submit this change.", oDFM.ApplicationName)
                ReleaseTimerLock()
                Exit Sub
            End If

            Dim oTempFile As New FileInfo(FileToCheckIn)
            ' FileToCheckIn is expected to carry the 8-character "Edit of " prefix. For "C:\D\Edit
            ' of a.dwg" the last backslash is at index 4, so the fallback path is "C:\D\" plus the
            ' text from index 13, giving "C:\D\a.dwg". If that unprefixed file exists, it is
            ' renamed back to "Edit of a.dwg" and reopened, so later steps always see the prefixed
            ' name.
            If Not oTempFile.Exists Then
                oTempFile = New FileInfo(FileToCheckIn.Substring(0, FileToCheckIn.LastIndexOf("\") + 1) & FileToCheckIn.Substring(FileToCheckIn.LastIndexOf("\") + 9))
                If oTempFile.Exists Then
                    oTempFile.MoveTo(oTempFile.DirectoryName & "\Edit of " & oTempFile.Name)
                    oTempFile = Nothing
                    oTempFile = New FileInfo(FileToCheckIn)
                Else
                    Core.Functions.ShowAlert("Error in Submit procedure - the edit file was not found." & ControlChars.NewLine & _
                          "Please contact your LANLAREL Administrator." & ControlChars.NewLine & ControlChars.NewLine & _
                          "Filename: " & FileToCheckIn, "Edit file not found")
                    ReleaseTimerLock()
                    Exit Sub
                End If
            End If
            ' Checked before hashing and renaming, both of which need the file to be free.
            If Core.Functions.FileLocked(oTempFile.FullName) Then
                Core.Functions.ShowAlert("The document '" & oTempFile.Name & "' is in use by another program so it can not be submitted at this time." & ControlChars.NewLine & ControlChars.NewLine & _
                      "Please close the file in the edit application then try Submit again.", "File in use")
                ReleaseTimerLock()
                Exit Sub
            End If

            ' Check for no change
            Dim PreviousItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = oDFM.Remote.GetItemDetails(oDFM.Tables.Design.Previous_Version_ID)
            If oTempFile.Exists Then
                ' Compares the SYS_ATTR202 attribute of the previous version's default format with
                ' the hash of the edited file. A match means the content is unchanged. The user
                ' may continue and create an identical version, or Cancel, which releases the
                ' state.
                If PreviousItem.Formats.Item(PreviousItem.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value = Core.Functions.GetFileHash(oTempFile.FullName) Then
                    If Core.Functions.ShowAlert("No changes have been made to this document." & ControlChars.NewLine & _
                                       "If you continue, a new version will be created that is identical to the previous version." & ControlChars.NewLine & _
                                       "You can also choose Cancel then Undo Checkout.", _
                                       "Submit Duplicate Document", "Continue", "Cancel") = "Cancel" Then
                        ReleaseTimerLock()
                        Exit Sub
                    End If
                End If
            End If

            'Get data for DesignSetPackets
            Dim ProcessKey As String = ""
            ' Finds the key whose value is this design's ID; if several match, the last one wins.
            ' The key must convert with CInt to be removed. Removal happens here, before the type
            ' and owner steps, so a cancel at those steps still leaves the entry removed.
            For Each MyKey As Object In oEditProcess.Keys
                If oEditProcess.Item(MyKey).ToString = oDFM.Tables.Design.Design_ID Then
                    ProcessKey = MyKey.ToString
                End If
            Next MyKey
            If ProcessKey <> "" Then
                oEditProcess.Remove(CInt(ProcessKey))
            End If

            ' Layer 1: Live Server
            Dim oItemType As DORVODOR_LANLAREL_ItemTypeList = oDFM.Remote.GetItemTypes(oDFM.Tables.Design.ParentInfo.Owner_ID, 4, 2)
            If oDFM.Best_Functionality Then
                oDFM.FileOps.SaveItemTypeList(oDFM.Tables.Design.ParentInfo.Library_ID, oItemType)
            End If
            ' The previous version's TypeID is passed in as the starting type. An empty ID means
            ' no type was chosen, which is treated as a silent cancel.
            Dim oItemTypeValue As DORVODOR_LANLAREL_ItemType = oDFM.Remote.SelectDocumentType("DFM_FILESHARING", oDFM.Tables.Design.ParentInfo, oItemType, PreviousItem.TypeID)

            If oItemTypeValue.ID = "" Then
                ReleaseTimerLock()
                Exit Sub
            End If

            'Record log item
            oDFM.LogLocal(oDFM.Tables.Design.Design_Name & " [Submit Edit]")

            'Change the file name to remove the 'Edit of '
            EditChangedFilename = Path.Combine(oTempFile.DirectoryName, oTempFile.Name.Substring(8))
            oTempFile.MoveTo(EditChangedFilename)
            oTempFile = Nothing
            oTempFile = New FileInfo(EditChangedFilename)
            ' The folder carries the chosen type in ParentInfo so that CheckIn files the new
            ' version under it.
            Dim oFolder As New DORVODOR_LANLAREL_Folder()
            oFolder.ID = oDFM.Tables.Design.ParentInfo.Folder_ID
            oFolder.DisplayName = oDFM.Tables.Design.ParentInfo.Folder_DisplayName
            oFolder.ParentInfo = oDFM.Tables.Design.ParentInfo
            oFolder.ParentInfo.Type_ID = oItemTypeValue.ID
            oFolder.ParentInfo.Type_DisplayName = oItemTypeValue.DisplayName
            ' Both owner and company must be known before check-in. With an owner ID, the cached
            ' owner fills any blank owner or company fields. Without one, cached owners of the
            ' folder's company are offered, or all cached owners when the company is also blank.
            If oFolder.ParentInfo.Owner_ID = "" OrElse oFolder.ParentInfo.Company_ID = "" Then
                If oFolder.ParentInfo.Owner_ID <> "" Then
                    If Not oDFM.OwnerCache Is Nothing Then
                        Dim myOwner As DORVODOR_LANLAREL_OwnerInfo = oDFM.OwnerCache.Item(oFolder.ParentInfo.Owner_ID)
                        ' A cache entry with a blank ID is treated as no permission for that
                        ' owner.
                        If myOwner.ID = "" Then
                            Dim myOwnerDisplayName As String
                            If oFolder.ParentInfo.Owner_DisplayName = "" Then
                                myOwnerDisplayName = oFolder.ParentInfo.Owner_ID & "."
                            Else
                                myOwnerDisplayName = oFolder.ParentInfo.Owner_DisplayName & " (" & oFolder.ParentInfo.Owner_ID & ")."
                            End If
                            Core.Functions.ShowAlert("You do not permission to the company and owner " & myOwnerDisplayName & ControlChars.NewLine & _
                                         "Please contact your LANLAREL administrator to set up your user account.", _
                                         oDFM.ApplicationName)
                            ReleaseTimerLock()
                            Exit Sub
                        Else
                            ' Only blank fields are filled, so values already on the folder are
                            ' kept.
                            If oFolder.OwnerId = "" Then
                                oFolder.OwnerId = myOwner.ID
                            End If
                            If oFolder.ParentInfo.Owner_DisplayName = "" Then
                                oFolder.ParentInfo.Owner_DisplayName = myOwner.DisplayName
                            End If
                            If oFolder.ParentInfo.Company_ID = "" Then
                                oFolder.ParentInfo.Company_ID = myOwner.CompanyID
                            End If
                            If oFolder.ParentInfo.Company_DisplayName = "" Then
                                oFolder.ParentInfo.Company_DisplayName = myOwner.CompanyDisplayName
                            End If
                        End If
                    Else
                        Dim myOwnerDisplayName As String
                        If oFolder.ParentInfo.Owner_DisplayName = "" Then
                            myOwnerDisplayName = oFolder.ParentInfo.Owner_ID & "."
                        Else
                            myOwnerDisplayName = oFolder.ParentInfo.Owner_DisplayName & " (" & oFolder.ParentInfo.Owner_ID & ")."
                        End If
                        Core.Functions.ShowAlert("You do not permission to the company and owner " & myOwnerDisplayName & ControlChars.NewLine & _
                                          "Please contact your LANLAREL administrator to set up your user account. (OwnerCache is Nothing)", _
                                          oDFM.ApplicationName)
                        ReleaseTimerLock()
                        Exit Sub
                    End If
                ElseIf Not oDFM.OwnerCache Is Nothing AndAlso oDFM.OwnerCache.Count > 0 Then
                    Using ListChooser As New DFMcore.dlgListChooser
                        ListChooser.Text = "Owner"
                        ListChooser.lblListTitle.Text = "Choose an Owner"
                        For Each MyOwner As DORVODOR_LANLAREL_OwnerInfo In oDFM.OwnerCache
                            If oFolder.ParentInfo.Company_ID = "" OrElse oFolder.ParentInfo.Company_ID = MyOwner.CompanyID Then
                                ListChooser.lstList.Items.Add(MyOwner)
                            End If
                        Next MyOwner
                        ' With no candidates the submit is refused, and a single candidate is
                        ' taken without asking. With more, the user picks one, and anything but OK
                        ' cancels.
                        If ListChooser.lstList.Items.Count = 0 Then
                            Core.Functions.ShowAlert("The OwnerId is blank for folder '" & oFolder.DisplayName & "'. Additionally you do not have permission to any owners." & ControlChars.NewLine & _
                                         "Please contact your LANLAREL administrator to set up your user account.", _
                                         oDFM.ApplicationName)
                            ReleaseTimerLock()
                            Exit Sub
                        ElseIf ListChooser.lstList.Items.Count = 1 Then
                            Dim myOwner As DORVODOR_LANLAREL_OwnerInfo = CType(ListChooser.lstList.Items(0), DORVODOR_LANLAREL_OwnerInfo)
                            oFolder.ParentInfo.Owner_ID = myOwner.ID
                            oFolder.OwnerId = myOwner.ID
                            oFolder.ParentInfo.Owner_DisplayName = myOwner.DisplayName
                            oFolder.ParentInfo.Company_ID = myOwner.CompanyID
                            oFolder.ParentInfo.Company_DisplayName = myOwner.CompanyDisplayName
                        Else
                            Dim dlgResult As System.Windows.Forms.DialogResult = ListChooser.ShowDialog()
                            If dlgResult = Windows.Forms.DialogResult.OK Then
                                Dim myOwner As DORVODOR_LANLAREL_OwnerInfo = CType(ListChooser.lstList.SelectedItem, DORVODOR_LANLAREL_OwnerInfo)
                                oFolder.ParentInfo.Owner_ID = myOwner.ID
                                oFolder.OwnerId = myOwner.ID
                                oFolder.ParentInfo.Owner_DisplayName = myOwner.DisplayName
                                oFolder.ParentInfo.Company_ID = myOwner.CompanyID
                                oFolder.ParentInfo.Company_DisplayName = myOwner.CompanyDisplayName
                            Else
                                ReleaseTimerLock()
                                Exit Sub
                            End If
                        End If
                    End Using
                Else
                    Core.Functions.ShowAlert("The OwnerId is blank for folder '" & oFolder.DisplayName & "'. Additionally you do not have permission to any owners." & ControlChars.NewLine & _
                                      "Please contact your LANLAREL administrator to set up your user account. (OwnerCache is Nothing or .Count =0)", _
                                      oDFM.ApplicationName)
                    ReleaseTimerLock()
                    Exit Sub
                End If
            End If
            ' The manifest links the new version to this design, its previous version and its
            ' source item. Item_Revision is left blank.
            Dim DSPRequest As New DORVODOR_Manifest
            DSPRequest.Design_ID = oDFM.Tables.Design.Design_ID
            DSPRequest.Item_Revision = ""
            DSPRequest.Previous_Version_ID = oDFM.Tables.Design.Previous_Version_ID
            DSPRequest.Source_Item_ID = oDFM.Tables.Design.Source_Item_ID
            DSPRequest.LogComment = "Submit Edit"

            ' Exceptions from CheckIn are logged and swallowed, and a failure to log is ignored
            ' too. oItem then still holds the instance created at the top, so the ID test below
            ' reports the failure.
            Try
                oItem = oDFM.CheckIn(oTempFile.FullName, PreviousItem.Status, False, oItemTypeValue, oItemType.LookupLists, GarviTo.DFM_Loose.CheckInAction.NewVersion, oFolder, DSPRequest)
            Catch ex As Exception
                Try
                    oDFM.Remote.CreateExceptionLogEntry(Core.Functions.BuildExceptionMessage(ex, ControlChars.NewLine), ex.ToString, "CheckIn Failed in SubmitEdit", Application.ProductName, Application.ProductVersion)
                Catch ex2 As Exception
                End Try
            End Try
            If oItem.ID = "" Then
                ' Restores the "Edit of " prefix so a later Submit finds the edit copy again.
                oTempFile.MoveTo(Path.Combine(oTempFile.DirectoryName, "Edit of " & oTempFile.Name))
                Core.Functions.ShowAlert("The Check In Failed.  Please contact your LANLAREL Administrator.", "Check In Failed")
                ReleaseTimerLock()
                Exit Sub
            End If

            ' After a successful check-in the local record is no longer an edit: its edit links
            ' are cleared and its name, path and hash now refer to the renamed file. The hash is
            ' recomputed because the content is what was checked in. The status is taken from the
            ' previous version.
            oDFM.Tables.Design.EditGUID = ""
            oDFM.Tables.Design.Previous_Version_ID = ""
            oDFM.Tables.Design.Design_Name = oTempFile.Name
            oDFM.Tables.Design.DesignFormatFullPath = oTempFile.FullName
            oDFM.Tables.Design.DesignFormatFullPathHASH = Core.Functions.GetFileHash(oTempFile.FullName)
            oDFM.Tables.Design.Design_Status = PreviousItem.Status
            oDFM.FileOps.SaveDesignXML()
            ' A "Cancel" result from the helper ends the whole application through End. A "Delete"
            ' result runs the helper a second time.
            Dim LoadDesignIndexHelperReturn As String = oDFM.LoadDesignIndexHelper()
            If LoadDesignIndexHelperReturn = "Cancel" Then
                ' End
                End
            ElseIf LoadDesignIndexHelperReturn = "Delete" Then
                ' Continue - the Design Index was created and not saved on the Load
                ' Delete flag triggers this to do the right thing when the index was restored from backup
                oDFM.LoadDesignIndexHelper()
            End If
            ' These lines assume the index holds an entry for this design. A missing key throws
            ' and is handled by the outer Catch.
            oDFM.Tables.DesignIndex.Documents.Item(oDFM.Tables.Design.Design_ID).Design_Status = PreviousItem.Status
            oDFM.Tables.DesignIndex.Documents.Item(oDFM.Tables.Design.Design_ID).Design_Name = oTempFile.Name
            ' The previous version's index entry, if present, is marked as no longer under change.
            If oDFM.Tables.DesignIndex.Documents.Contains(PreviousItem.ID) Then
                oDFM.Tables.DesignIndex.Documents.Item(PreviousItem.ID).UnderChangeStatus = "NotUnderChange"
            End If
            oDFM.FileOps.SaveDesignIndexXML()
            ' Remove the item from the Mode2 view
            Try
                ' Removes this design's node from the item list. A failure here is only logged,
                ' and the submit carries on.
                If Not (Me.tvwItems.FindNodeByKeyID(oDFM.Tables.Design.Design_ID) Is Nothing) Then
                    Dim tlnItem As TreeListNode = Me.tvwItems.FindNodeByKeyID(oDFM.Tables.Design.Design_ID)
                    Me.tvwItems.Nodes.Remove(tlnItem)
                End If
            Catch ex As Exception
                Try
                    oDFM.Remote.CreateExceptionLogEntry(Core.Functions.BuildExceptionMessage(ex, ControlChars.NewLine), ex.ToString, "Remove Node exception in SubmitEdit", Application.ProductName, Application.ProductVersion)
                Catch ex2 As Exception
                End Try
            End Try

            ' If the previous version has a design XML, it is loaded into the shared Tables.Design
            ' and its edit links are cleared. From here on, Tables.Design describes the previous
            ' version, so the remaining code relies on oFolder, oItem and oTempFile.
            If File.Exists(oDFM.Settings.Core.DesignSpacePath & Core.Functions.RelativeDesignPath(PreviousItem.ID) & "\Design.xml") Then
                oDFM.FileOps.LoadDesignXML(PreviousItem.ID)
                oDFM.Tables.Design.EditGUID = ""
                oDFM.Tables.Design.Previous_Version_ID = ""
                oDFM.FileOps.SaveDesignXML()
            End If

            ' update the file list to show the updated item, using pending if available
            If Not Me.tvwFolders.FocusedNode Is Nothing Then
                ' A node is added straight to the list only when the focused folder is the one the
                ' item was submitted to. In every case the item is queued as pending. That branch
                ' starts the timer itself; otherwise ReleaseTimerLock below starts it.
                If TypeOf Me.tvwFolders.FocusedNode.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then
                    If CType(Me.tvwFolders.FocusedNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ID = oFolder.ID Then
                        ' yep, we're in the correct folder - insert a node into the list, using Pending if available
                        Dim ListNode As TreeListNode
                        ListNode = Me.tvwItems.AppendNode(New Object() {oItem, _
                                        oItem.ID, _
                                        oItem.DisplayName, _
                                        oItem.StatusDisplayName, _
                                        oItem.Version, _
                                        oItem.Revision, _
                                        oItem.SourceApplication, _
                                        oItem.SourceType, _
                                        Global.DFMcore.DFM_Core.Functions.UI.ItemHasImages.Images(0), bmpUnknownFile}, -1)

                        Core.Functions.UI.FormatTreeListNodeImage_Remote_Item(ListNode)

                        ' a folder is focused
                        ' add it to the pending collection
                        TimerState = ProgramState.WaitingPendingToActive
                        If oPendingItemCollection Is Nothing Then oPendingItemCollection = New DORVODOR_LANLAREL_FolderItemCollection3
                        oPendingItemCollection.Add(oItem)
                        If Not oPendingItemCollection Is Nothing AndAlso oPendingItemCollection.Count > 0 Then
                            ' start the dynamic pending handler
                            tmrNewItems.Interval = 5 * 1000
                            tmrNewItems.Start()
                        End If
                    Else
                        ' add it to the pending collection
                        If oPendingItemCollection Is Nothing Then oPendingItemCollection = New DORVODOR_LANLAREL_FolderItemCollection3
                        oPendingItemCollection.Add(oItem)
                    End If
                Else
                    ' add it to the pending collection
                    If oPendingItemCollection Is Nothing Then oPendingItemCollection = New DORVODOR_LANLAREL_FolderItemCollection3
                    oPendingItemCollection.Add(oItem)
                End If
            Else
                ' add it to the pending collection
                If oPendingItemCollection Is Nothing Then oPendingItemCollection = New DORVODOR_LANLAREL_FolderItemCollection3
                oPendingItemCollection.Add(oItem)
            End If
            ' Releasing only while the state is still ProcessingBatchUpload avoids undoing the
            ' WaitingPendingToActive hand-off to tmrNewItems.
            If TimerState = ProgramState.ProcessingBatchUpload Then ReleaseTimerLock()
            Me.tvwItems.BestFitColumns()
            Me.staStatus.Text = "Finished Submitting " & oTempFile.Name
            Me.staStatus.Refresh()

        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(Core.Functions.BuildExceptionMessage(ex, ControlChars.NewLine), ex.ToString, "Unhandled exception in SubmitEdit", Application.ProductName, Application.ProductVersion)
            Catch ex2 As Exception
                'Failure is currently ignored
            End Try
            ' Releases the state only if this call claimed it and has not yet handed it to the
            ' pending timer.
            If LockClaimed AndAlso TimerState = ProgramState.ProcessingBatchUpload Then ReleaseTimerLock()
            Core.Functions.ShowAlert("The Submit could not be completed.  Please contact your LANLAREL Administrator." & ControlChars.NewLine & ControlChars.NewLine & ex.Message, "Submit Failed")
        Finally
            ' Runs on every exit, including the early returns, and resets the wait cursor set
            ' after the claim.
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Shows the audit log of the item under the last hit-test node in a modal dialog. Items with
    ''' status "Pending" get no dialog and no message. Any other error is only logged to the server.
    ''' </summary>
    Private Sub cmnuTransactions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Using frmTransactionLog As New GarviTo.dlgTransactions
            Dim AuditLog As DORVODOR_LANLAREL_AuditLogCollection = Nothing
            Try
                Dim CurrentItem As DORVODOR_LANLAREL_FolderItem3 = CType(oHitInfoItem.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)
                If CurrentItem.Status <> "Pending" Then
                    Try
                        ' The server version is used only in the unsupported-server message. If
                        ' reading it fails, "Unknown" is shown instead.
                        Dim strServerVersion As String = ""
                        Try
                            strServerVersion = oDFM.Remote.DORVODORCoreVersion
                        Catch ex2 As Exception
                            strServerVersion = "Unknown"
                        End Try
                        ' The log is shown only on servers that report SearchAuditLog. Exit Sub
                        ' inside the Using block still disposes the dialog.
                        If oDFM.Remote.FunctionalityExists("SearchAuditLog") Then
                            AuditLog = oDFM.Remote.SearchAuditLog(CurrentItem.ID, "")
                        Else
                            Core.Functions.ShowAlert("This LANLAREL server does not support displaying the Transaction Log." & ControlChars.NewLine & _
                                "DORVODOR Virtual Directory must be '2.2.1310' or later; this server is version '" & strServerVersion & "'.", oDFM.ApplicationName)
                            Exit Sub
                        End If
                    Catch ex As Exception
                        ' If the search fails, the error is shown and the dialog still opens, with
                        ' AuditLog left as Nothing.
                        Core.Functions.ShowMessage("Server Error", "Cannot Load Audit Log for " & CurrentItem.DisplayName, oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.NewLine & ex.ToString)
                    End Try
                    frmTransactionLog.Text = CurrentItem.DisplayName & " [Transaction Log]"
                    frmTransactionLog.Icon = Me.Icon
                    frmTransactionLog.AuditLog = AuditLog
                    frmTransactionLog.ShowDialog()
                End If
            Catch ex As Exception
                Try
                    oDFM.Remote.CreateExceptionLogEntry(Core.Functions.BuildExceptionMessage(ex, ControlChars.NewLine), ex.ToString, "Unhandled exception in cmnuTransactions_Click", Application.ProductName, Application.ProductVersion)
                Catch ex2 As Exception
                End Try
            End Try
        End Using

    End Sub

End Class
