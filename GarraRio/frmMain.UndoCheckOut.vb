' Undo Check Out and the Transaction Log menu commands for the main form. The Undo Check Out
' handler passes the clicked tree item to UndoCheckout, which works out the original item and its
' edit child, checks status, folder permission and who holds the item, and protects local edits.
' It then clears the under-change state on the server, updates the tree and the local design
' index, and deletes the edit child's local folder. The two Transactions handlers fetch an audit
' log for a folder or for the selected project and show it in a dialog that is always disposed.
' UndoCheckout relies on oDFM.Tables.Design holding whichever design was loaded last, so the order
' of its loads matters.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Menu"

#Region "Transactions"

#Region "Under Change Event Handlers"

    ''' <summary>
    ''' Context-menu entry point for the item under the last hit test. Any exception that escapes
    ''' UndoCheckout, including one rethrown from its hash block, ends up here and is only logged to
    ''' the server.
    ''' </summary>
    Private Sub cmnuUndoCheckOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuUndoCheckOut.Click

        Try
            ' Undo Check Out changes server state, so it is refused while the client is working
            ' locally.
            If oDFM.Online = False Then
                DFMcore.DFM_Core.Functions.ShowAlert("Can not Undo Check Out at this time because your mode is set to Local.", oDFM.ApplicationName, "OK", "", "", 1)
                Exit Sub
            End If

            ' The tree node stores the folder item under the "Item_Object" column; the same key is
            ' used when the node is updated after the undo.
            Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oHitInfoItem.Node.GetValue("Item_Object")
            UndoCheckout(oItem)
        Catch exp As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(exp), exp.ToString, "Unhandled exception in cmnuUndoCheckOut_Click", Application.ProductName, Application.ProductVersion)
            Catch ex As Exception
                ' don't let an exception stop the show.
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Reverts a check-out. On entry oItem may be the original item or its edit child. After the
    ''' status checks, oItem always refers to the original item and oPreviousItem to the edit child,
    ''' or Nothing when no edit child is known. Each early Exit Sub leaves the server and the local
    ''' files unchanged.
    ''' </summary>
    Private Sub UndoCheckout(ByVal oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3)
        Dim oPreviousItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = Nothing
        Dim oHeavyItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = Nothing
        Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim sUnderEditAction As String = ""
        Dim bCheckOnly As Boolean = False
        Dim oFileInfo As System.IO.FileInfo = Nothing
        ' Resets the shared Design tables and loads this item's Design.xml if it exists, so that
        ' EditGUID below reflects this item's saved design. With no file, EditGUID keeps whatever
        ' ClearAll leaves.
        oDFM.Tables.Design.ClearAll()
        oDFM.Tables.Design.Design_ID = oItem.ID
        If File.Exists(oDFM.Tables.Design.DesignPath & "\Design.xml") = True Then oDFM.FileOps.LoadDesignXML(oItem.ID)

        'This document is in the middle of being added by Pending.exe.  Do not process it.
        If oItem.Status = "Pending" Then
            ' ShowAlert returns the caption of the button that was pressed, which is why later
            ' calls compare its result with "Cancel", "Export" or "Open Folder".
            DFMcore.DFM_Core.Functions.ShowAlert("Can not Undo Check Out on this document because it is pending." & vbCrLf & _
                                         "Pending items are on the design server waiting to be processed into the LANLAREL system.", "Cannot undo check out " & oItem.DisplayName)
            Exit Sub
        End If

        'This item is in Edit Mode (it is actually the Edit Child)
        If oItem.Status = "Edit" Then
            ' An edit child with no previous version was never stored in LANLAREL, so there is nothing
            ' to revert to.
            If oItem.PreviousVersionId = "" Then
                DFMcore.DFM_Core.Functions.ShowAlert("Can not Undo Check Out on this document because it does not exist in LANLAREL yet.", oDFM.ApplicationName)
                Exit Sub
            End If

            ' Swaps roles: the edit child is kept in oPreviousItem, and oItem is replaced by the
            ' original version fetched from the server. ParentInfo is copied from the tree item so
            ' that the folder permission check below uses the folder the user is browsing.
            oPreviousItem = oItem
            oHeavyItem = oDFM.Remote.GetItemDetails(oItem.PreviousVersionId)
            oItem = oDFM.HeavyItemToFolderItem3(oHeavyItem)
            oItem.ParentInfo = oPreviousItem.ParentInfo
        Else        'I must be in the OriginalParent
            ' The original item points to an edit child through EditGUID. Its heavy details are
            ' fetched for the hash comparison further down.
            If oDFM.Tables.Design.EditGUID <> "" Then
                oHeavyItem = oDFM.Remote.GetItemDetails(oItem.ID)
                If tvwItems.FindNodeByKeyID(oDFM.Tables.Design.EditGUID) Is Nothing = False Then
                    ' The edit child's node is looked up in the tree when it is loaded there.
                    oPreviousItem = tvwItems.FindNodeByKeyID(oDFM.Tables.Design.EditGUID).GetValue("Item_Object")
                Else
                    ' The edit child is not in the tree, so a stub carrying only its ID is built.
                    ' That is enough to locate its design folder and to remove it from the design
                    ' index.
                    oPreviousItem = New PelnoRa.DORVODOR_LANLAREL_FolderItem3
                    oPreviousItem.ID = oDFM.Tables.Design.EditGUID
                End If
            End If
        End If

        ' Checked on the original item after the swap, because that is the item whose under-change
        ' status the server holds.
        If oItem.UnderChangeStatus = "NotUnderChange" Then
            DFMcore.DFM_Core.Functions.ShowAlert("Can not Undo Check Out on " & oItem.DisplayName & " because it is not Checked Out", oDFM.ApplicationName)
            Exit Sub
        End If

        'Check to see if you have edit permissions in this project/folder
        Try
            ' bCheckOnly is filled by this call and then read as the edit-permission flag. If it
            ' stays at its initial False, the undo is refused.
            oDFM.Remote.GetFolderPermissions(oItem.ParentInfo.Folder_ID, Nothing, bCheckOnly, Nothing)
        Catch ex As Exception
            DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True)
            Exit Sub
        End Try
        If bCheckOnly = False Then
            DFMcore.DFM_Core.Functions.ShowAlert("You do not have 'Edit' permission for this folder, so you can not Undo Check Out Documents." & vbCrLf & _
                              "Please contact your LANLAREL administrator to set up your user account.", "No Edit Permission")
            Exit Sub
        End If

        Dim sWhoAmI As String
        Dim sCompanyID As String
        Dim oUnderChangeItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy
        Try
            sWhoAmI = ""
            sCompanyID = ""

            ' Fills the current user's name and company ID. The company ID is matched against the
            ' entity that has the item under change.
            oDFM.Remote.GetLANLARELCreationInfo(sWhoAmI, Nothing, sCompanyID)

            If (oItem Is Nothing = False) AndAlso (oItem.ID <> "") Then
                ' The server copy is fetched again rather than trusting the tree item, so the
                ' holder shown to the user is current.
                oUnderChangeItem = oDFM.Remote.GetItemDetails(oItem.ID)
                ' The item is held by another entity. Non-admins are stopped here, while admins
                ' only get a Continue/Cancel warning that the other party may lose work.
                If oUnderChangeItem.UnderChangeEntityId <> sCompanyID Then
                    If oDFM.Remote.UserIsAdmin = False Then
                        DFMcore.DFM_Core.Functions.ShowAlert(sWhoAmI & " can not Undo Check Out this document because it is " & oUnderChangeItem.UnderChangeStatusDisplayName & " by " & oUnderChangeItem.UnderChangeEntityName & "." & vbCrLf & _
                                 "Ask " & oUnderChangeItem.UnderChangeEntityName & " (or a LANLAREL Administrator) to Submit or Undo the Edit then try again." & vbCrLf & vbCrLf & _
                                 "Reason: " & oUnderChangeItem.UnderChangeComment, "Can not Undo Check Out " & If(oPreviousItem Is Nothing, oItem.DisplayName, oPreviousItem.DisplayName))
                        ' The title uses the edit child's name when one exists, since that is the
                        ' document the user clicked.
                        Exit Sub
                    Else
                        If DFMcore.DFM_Core.Functions.ShowAlert("This document is " & oUnderChangeItem.UnderChangeStatusDisplayName & " by " & oUnderChangeItem.UnderChangeEntityName & "." & vbCrLf & _
                                 "You (" & sWhoAmI & ") are an Administrator so you are allowed to Undo Check Out documents that other people are changing, but doing so may cause them to lose work.  Would you like to continue Undo Check Out of this document?", "Undo " & If(oPreviousItem Is Nothing, oItem.DisplayName, oPreviousItem.DisplayName) & "?", "Continue", "Cancel") = "Cancel" Then
                            Exit Sub
                        End If
                    End If
                End If
            Else
                ' Reached only when oItem has no ID, for example a stub without data.
                DFMcore.DFM_Core.Functions.ShowAlert("Cannot determine who has the document Under Change ", oDFM.ApplicationName, "OK")
                Exit Sub
            End If
        Catch ex As Exception
            DFMcore.DFM_Core.Functions.ShowMessage(oDFM.ApplicationName, "Cannot determine who has the document Under Change ", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True)
            Exit Sub
        End Try

        'delete the Edit file, if it exists
        If (oPreviousItem Is Nothing = False) Then
            ' Only an edit child with a Design.xml in its design space can have a local edit file
            ' to protect.
            If File.Exists(oDFM.Settings.Core.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(oPreviousItem.ID) & "\Design.xml") = True Then
                ' Loading the edit child's design overwrites the shared Design tables.
                ' DesignFormatFullPath is therefore the edit file's path, and later EditGUID reads
                ' come from this design.
                oDFM.FileOps.LoadDesignXML(oPreviousItem.ID)
                oFileInfo = New System.IO.FileInfo(oDFM.Tables.Design.DesignFormatFullPath)

                Dim sHash As String = ""
                Try
                    If oFileInfo.Exists = True Then
                        sHash = DFMcore.DFM_Core.Functions.GetFileHash(oFileInfo.FullName)

                        ' Compares the local file's hash with the hash stored on the original's
                        ' default format. If they are equal, the file was never changed and no
                        ' prompt is needed.
                        If oHeavyItem.Formats.Item(oHeavyItem.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value = sHash Then
                            'no edit exists
                        Else
                            ' An empty hash produces no prompt, so the undo continues without
                            ' asking.
                            If sHash <> "" Then
                                ' Delete and Export both continue the undo. Export is acted on
                                ' only after the server undo succeeds, and Cancel stops before
                                ' anything changes.
                                sUnderEditAction = DFMcore.DFM_Core.Functions.ShowAlert("An edit has been started on file:" & vbCrLf & oFileInfo.Name & vbCrLf & "Would you like to delete these changes or export the file?", "Undo Checkout of Edit", "Delete", "Export", "Cancel", 3)
                                If sUnderEditAction = "Cancel" Then Exit Sub
                            End If
                        End If
                    Else
                        ' A missing edit file is logged to the server first. Failures of that
                        ' logging are ignored so the user can still decide.
                        Try
                            oDFM.Remote.CreateExceptionLogEntry("Missing edit file:" & vbCrLf & oDFM.Tables.Design.DesignFormatFullPath, oFileInfo.FullName, "Missing file in UndoCheckOut", Application.ProductName, Application.ProductVersion)
                        Catch ex As Exception
                            ' don't let an exception stop the show.
                        End Try
                        If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(oFileInfo.FullName)) = True Then
                            sUnderEditAction = DFMcore.DFM_Core.Functions.ShowAlert("The edit file is missing:" & vbCrLf & oFileInfo.FullName & vbCrLf & "Would you like to continue?", "Undo Checkout of Edit", "Continue", "Open Folder", "Cancel", 3)
                            If sUnderEditAction = "Cancel" Then Exit Sub
                            ' Open Folder shows the existing directory in the shell and ends the
                            ' undo, so the user can look before trying again.
                            If sUnderEditAction = "Open Folder" Then System.Diagnostics.Process.Start(System.IO.Path.GetDirectoryName(oFileInfo.FullName)) : Exit Sub
                        Else
                            sUnderEditAction = DFMcore.DFM_Core.Functions.ShowAlert("The edit file is missing:" & vbCrLf & oFileInfo.FullName & vbCrLf & "Would you like to continue?", "Undo Checkout of Edit", "Continue", "Cancel", "", 2)
                            If sUnderEditAction = "Cancel" Then Exit Sub
                        End If
                    End If
                Catch ioEx As System.IO.IOException
                    ' A file that cannot be read for hashing may still hold unsaved work, so the
                    ' user must confirm before it is deleted.
                    If DFMcore.DFM_Core.Functions.ShowAlert("Unable to compute the file hash of the checked out document.  You may lose work if you continue." & vbCrLf & vbCrLf & DFMcore.DFM_Core.Functions.BuildExceptionMessage(ioEx), oDFM.ApplicationName, "Continue", "Cancel", "", 2) = "Cancel" Then
                        Exit Sub
                    End If
                Catch ex As Exception
                    ' Any other exception goes up to the click handler, which logs it, and the
                    ' undo does not run.
                    Throw
                End Try
            End If
        End If


        Try
            ' Admins and regular users call the same server update with a different fifth argument
            ' and a different audit comment.
            If Me.bAdministrator = True Then
                oDFM.Remote.UpdateItemUnderChange(oItem.ID, False, True, "", False, "DFM Undo Check Out (Admin)")
            Else
                oDFM.Remote.UpdateItemUnderChange(oItem.ID, False, True, "", True, "DFM Undo Check Out")
            End If

            ' Removes the edit child's node from the tree, using the EditGUID of whichever design
            ' is currently loaded.
            If tvwItems.FindNodeByKeyID(oDFM.Tables.Design.EditGUID) Is Nothing = False Then
                tvwItems.Nodes.Remove(tvwItems.FindNodeByKeyID(oDFM.Tables.Design.EditGUID))
            End If

            ' The local copy is updated to match the server so the node's image and index entry
            ' show the item as not checked out.
            oItem.UnderChangeStatus = "NotUnderChange"
            oItem.UnderChangeStatusDisplayName = DFMcore.DFM_Core.Functions.FormatConstant("NotUnderChange")

            oNode = tvwItems.FindNodeByKeyID(oItem.ID)
            If oNode Is Nothing = False Then
                oNode.SetValue("Item_Object", oItem)
                DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Item(oNode)
            End If

            ' Reloads the design index before editing it. A "Delete" result triggers a second
            ' load, and a "Cancel" result runs VB's End statement, which terminates the
            ' application.
            Select Case oDFM.LoadDesignIndexHelper()
                Case "Cancel"
                    End
                Case "Delete"
                    oDFM.LoadDesignIndexHelper()
            End Select

            ' Item(oItem.ID) expects the original item to be present in the design index.
            ' Next_Version_ID is cleared because the edit child no longer exists.
            oDFM.Tables.DesignIndex.Documents.Item(oItem.ID).UnderChangeStatus = oItem.UnderChangeStatus
            oDFM.Tables.DesignIndex.Documents.Item(oItem.ID).Next_Version_ID = ""
            If oPreviousItem Is Nothing = False Then
                ' Removes the edit child's entry so the saved index no longer lists it.
                oDFM.Tables.DesignIndex.DeleteDocumentFromDatabase(oPreviousItem.ID)
            End If
            oDFM.FileOps.SaveDesignIndexXML()
        Catch exp As Exception
            DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Can not Undo Check Out" & oItem.DisplayName, oDFM.DFMex.FormatMessage(exp.Message), Now.ToString & vbCrLf & exp.ToString, True)
            ' If the server call or the index update fails, the local edit folder is left
            ' untouched.
            Exit Sub
        End Try

        'only do cleanup if Edit & Previous versions exist (other wise if you do a design refresh you won't have a Design or DesignIndex available.
        If (oPreviousItem Is Nothing = False) Then
            'clean up.
            oDFM.Tables.Design.ClearAll()
            ' Reloads the original's design, replacing the edit child's design loaded above, and
            ' saves it with EditGUID cleared so it no longer points to the removed edit child.
            oDFM.Tables.Design.Design_ID = oItem.ID
            If File.Exists(oDFM.Tables.Design.DesignPath & "\Design.xml") = True Then
                oDFM.FileOps.LoadDesignXML(oItem.ID)
                oDFM.Tables.Design.EditGUID = ""
                oDFM.FileOps.SaveDesignXML()
            End If

            If sUnderEditAction = "Export" Then
                ' The chosen directory reuses sUnderEditAction. An empty result skips the export,
                ' and the edit folder is then deleted.
                sUnderEditAction = DFMcore.DFM_Core.Functions.GetDirectory("Choose an Export Directory")
                If (sUnderEditAction <> "") AndAlso (oFileInfo Is Nothing = False) Then
                    ' FileInfo.CopyTo without overwrite throws when the target file exists. The
                    ' user is told and may cancel, which keeps the edit folder in place.
                    Try
                        oFileInfo.CopyTo(DFMcore.DFM_Core.Functions.CombinePath(sUnderEditAction, oFileInfo.Name))
                    Catch ex As Exception
                        If DFMcore.DFM_Core.Functions.ShowAlert("Unable to export the edit file:" & vbCrLf & oFileInfo.FullName & vbCrLf & "Its changes will be lost if you continue." & vbCrLf & vbCrLf & DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex), oDFM.ApplicationName, "Continue", "Cancel", "", 2) = "Cancel" Then
                            Exit Sub
                        End If
                    End Try
                End If
            End If

            ' The FileInfo reference is dropped before the edit child's design folder is deleted
            ' recursively with its files.
            oFileInfo = Nothing
            DFMcore.DFM_Core.Functions.DeleteDirectory(oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(oPreviousItem.ID), True)
        End If
    End Sub

#End Region

#Region "Transactions"

    ''' <summary>
    ''' Shows the audit log for the folder under the last hit test. The outer Try/Finally disposes
    ''' the dialog on every path, including the early Exit Sub statements.
    ''' </summary>
    Private Sub cmnuTransactionsFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuTransactionsFolder.Click

        Dim dlgTransactionsoNew As New GarviTo.dlgTransactions
        Dim col As PelnoRa.DORVODOR_LANLAREL_AuditLogCollection = Nothing
        Try
            Try

                ' Only real folder objects have a transaction log. Other node values get a notice
                ' instead.
                If TypeOf oHitInfoFolder.Node.GetValue("Folder_Object") Is PelnoRa.DORVODOR_LANLAREL_Folder Then
                    Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = oHitInfoFolder.Node.GetValue("Folder_Object")
                    ' The four listed folder types fall through the empty cases and continue. Any
                    ' other type is treated as unknown to this client and refused.
                    Select Case oFolder.Type

                        Case PelnoRa.DORVODOR_LANLAREL_FolderType.BidPackages
                        Case PelnoRa.DORVODOR_LANLAREL_FolderType.BidPackage
                        Case PelnoRa.DORVODOR_LANLAREL_FolderType.DynamicFolder
                        Case PelnoRa.DORVODOR_LANLAREL_FolderType.StaticFolder
                        Case Else
                            DFMcore.DFM_Core.Functions.ShowAlert(oFolder.DisplayName & " is a '" & oFolder.TypeDisplayName & " Folder'.  Transactions cannot be displayed for a '" & oFolder.TypeDisplayName & " Folder' because this version of " & oDFM.ApplicationName & " does not know about that folder type." & vbCrLf & vbCrLf & "You may need to upgrade to the latest version of this client.", oDFM.ApplicationName)
                            Exit Sub
                    End Select

                    Try
                        Dim sCoreVersion As String = ""
                        Try
                            ' The core version is used only in the message below. A failure to
                            ' read it falls back to "Unknown".
                            sCoreVersion = oDFM.Remote.DORVODORCoreVersion
                        Catch exp As Exception
                            sCoreVersion = "Unknown"
                        End Try

                        ' The server is asked whether it offers SearchAuditLog before the call is
                        ' made.
                        If oDFM.Remote.FunctionalityExists("SearchAuditLog") = True Then
                            col = oDFM.Remote.SearchAuditLog(oFolder.ID, "")
                        Else
                            DFMcore.DFM_Core.Functions.ShowAlert("This LANLAREL server does not support displaying the Transaction Log." & vbCrLf & _
                                                                 "DORVODOR Virtual Directory must be '2.2.1310' or later; this server is version '" & sCoreVersion & "'.", oDFM.ApplicationName)
                            Exit Sub
                        End If

                    Catch ex As Exception
                        ' After a server error the dialog is still shown, with col left as Nothing
                        ' or as the value it already held.
                        DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Load Audit Log for " & oFolder.DisplayName, oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True)
                    End Try
                    dlgTransactionsoNew.Text = oFolder.DisplayName & " [Transaction Log]"
                    dlgTransactionsoNew.Icon = Me.Icon
                    dlgTransactionsoNew.AuditLog = col
                    dlgTransactionsoNew.ShowDialog()
                Else
                    DFMcore.DFM_Core.Functions.ShowAlert("This is not a folder.  No Tranaction Log information is available.", oDFM.ApplicationName)
                End If

            Catch exp As Exception
                Try
                    oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(exp), exp.ToString, "Unhandled exception in cmnuTransactions_Click", Application.ProductName, Application.ProductVersion)
                Catch ex As Exception
                    ' don't let an exception stop the show.
                End Try


            End Try
        Finally
            dlgTransactionsoNew.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the folder handler, but the audit log is searched by the ID of the project
    ''' selected in the combo box.
    ''' </summary>
    Private Sub cmnuTransactionsProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuTransactionsProject.Click

        Dim dlgTransactionsoNew As New GarviTo.dlgTransactions
        Dim col As PelnoRa.DORVODOR_LANLAREL_AuditLogCollection = Nothing
        Dim sProject As String = ""
        Try
            Try
                ' DirectCast throws when the combo value is not a ProductInfo. The inner Catch
                ' then reports it with an empty project name, and the dialog still opens with no
                ' log.
                sProject = DirectCast(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).DisplayName

                Dim sCoreVersion As String = ""
                Try
                    sCoreVersion = oDFM.Remote.DORVODORCoreVersion
                Catch exp As Exception
                    sCoreVersion = "Unknown"
                End Try

                If oDFM.Remote.FunctionalityExists("SearchAuditLog") = True Then
                    col = oDFM.Remote.SearchAuditLog(DirectCast(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).Id, "")
                Else
                    DFMcore.DFM_Core.Functions.ShowAlert("This LANLAREL server does not support displaying the Transaction Log." & vbCrLf & _
                                                         "DORVODOR Virtual Directory must be '2.2.1310' or later; this server is version '" & sCoreVersion & "'.", oDFM.ApplicationName)
                    Exit Sub
                End If

            Catch ex As Exception
                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Load Audit Log for " & sProject, oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True)
            End Try
            dlgTransactionsoNew.Text = sProject & " [Transaction Log]"
            dlgTransactionsoNew.Icon = Me.Icon
            dlgTransactionsoNew.AuditLog = col
            dlgTransactionsoNew.ShowDialog()

        Catch exp As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(exp), exp.ToString, "Unhandled exception in cmnuTransactionsProject_Click", Application.ProductName, Application.ProductVersion)
            Catch ex As Exception
                ' don't let an exception stop the show.
            End Try
        Finally
            dlgTransactionsoNew.Dispose()
        End Try
    End Sub

#End Region

#End Region

#End Region

End Class
