' Implements three Click handlers on the main form: re-sequencing the documents of a folder,
' re-sequencing its subfolders, and submitting a document. The two re-sequence handlers follow one
' path. They read the folder object from the node in oHitInfoFolder and reject folders that do not
' qualify. They then fetch the children through oDFM.Remote, let a modal dialog edit that
' collection, send the dialog's collection back to the server and re-run a view handler. Each
' handler's outer Catch writes an exception log entry to the server and shows the user nothing,
' and a failure of that logging call is itself swallowed. The submit handler reads its item from
' oHitInfoItem and passes the item's ID to SubmitEdit after an online check and a status check.
Imports PelnoRa
Imports DFMcore
Imports GarviTo
Imports System.IO
Imports System.Drawing.Text
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private strValue As String


    ''' <summary>
    ''' Re-sequences the documents of the folder under oHitInfoFolder. An Exit Sub inside the Try
    ''' still runs the Finally, so the dialog created up front is disposed whichever check ends the
    ''' flow. If oHitInfoFolder.Node is Nothing, the resulting exception goes to the outer Catch and
    ''' is only logged.
    ''' </summary>
    Private Sub cmnuResequence_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuResequence.Click
        Dim dorvodorFolder As DORVODOR_LANLAREL_Folder
        Dim dorvodorChildItems As New DORVODOR_LANLAREL_FolderItemCollection
        Dim dlgChildItems As New dlgResequence
        Try
            If TypeOf oHitInfoFolder.Node.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then
                dorvodorFolder = oHitInfoFolder.Node.GetValue("Folder_Object")
                ' Only Type 0 continues; any other type gets an alert built from TypeDisplayName
                ' and the handler leaves before any server call.
                Select Case dorvodorFolder.Type
                    Case 0
                        'OK continue
                    Case Else
                        DFM_Core.Functions.ShowAlert("This is a " & dorvodorFolder.TypeDisplayName & " Folder.  Documents are not allowed in a " & dorvodorFolder.TypeDisplayName & " Folder, so there is nothing to re-sequence." & vbCrLf & vbCrLf & _
                            "Please select a different folder and try again.", _
                            Me.oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        Exit Sub
                End Select
                If dorvodorFolder.ParentFolderId = "" Then '<-- Note opposite connotation of root folder relative to DORVODOR_LANLAREL_Items.
                    DFM_Core.Functions.ShowAlert("There are no documents in folder " & dorvodorFolder.DisplayName & " to re-sequence.", Me.oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Exit Sub
                End If

                Try
                    ' If this call throws, dorvodorChildItems is set to Nothing, so the check below
                    ' skips the dialog.
                    dorvodorChildItems = Me.oDFM.Remote.GetFolderContents(dorvodorFolder)
                Catch ex As Exception
                    ' The last text argument joins the current time and the full exception text
                    ' with a CR LF pair; every ShowMessage call in this file builds its details
                    ' this way.
                    DFM_Core.Functions.ShowMessage("Server Error", _
                    "Cannot Retrieve the Document List", _
                    Me.oDFM.DFMex.FormatMessage(ex.Message), _
                    Now.ToString & Chr(13) & Chr(10) & ex.ToString, True, 0, True)
                    dorvodorChildItems = Nothing
                End Try
                If Not dorvodorChildItems Is Nothing Then

                    dlgChildItems.ItemCollection = dorvodorChildItems
                    ' The label is the product display name, a hyphen, then the result of the
                    ' form's GetFolderFullPath.
                    dlgChildItems.lblFolder.Text = dorvodorFolder.ParentInfo.Product_DisplayName & "-" & Me.GetFolderFullPath()
                    dlgChildItems.Text = "Resequence " & dorvodorFolder.DisplayName
                    dlgChildItems.Icon = Me.Icon

                    ' The dialog is given and read back through the same ItemCollection property,
                    ' so whatever collection it holds after OK is what ReSequenceFolderItems
                    ' receives. Cancel, or an empty collection, sends nothing to the server.
                    If dlgChildItems.ShowDialog() = DialogResult.OK AndAlso dlgChildItems.ItemCollection.Count > 0 Then 'Some rows were selected in the grid.
                        Try
                            Me.oDFM.Remote.ReSequenceFolderItems(dlgChildItems.ItemCollection)
                            ' Re-runs the tree's focus-changed handler directly, passing the
                            ' focused node as both old and new node. This is reached only when
                            ' ReSequenceFolderItems did not throw.
                            tvwFolders_FocusedNodeChanged(Nothing, New DevExpress.XtraTreeList.FocusedNodeChangedEventArgs(tvwFolders.FocusedNode, tvwFolders.FocusedNode))
                        Catch ex As Exception
                            ' DORVODOR_009 must be tested before the general DORVODOR_ test, because it also
                            ' contains DORVODOR_. The match runs on ex.ToString, so codes in inner
                            ' exceptions or the stack text count too.
                            If ex.ToString.IndexOf("DORVODOR_009") > -1 Then
                                DFM_Core.Functions.ShowMessage("Server Error during Re-sequence", "Permission Denied", _
                                    Me.oDFM.DFMex.FormatMessage(ex.Message), _
                                    Now.ToString & Chr(13) & Chr(10) & ex.ToString, True, 0, True)
                            ElseIf ex.ToString.IndexOf("DORVODOR_") > -1 Then
                                DFM_Core.Functions.ShowMessage("Server Error", "Cannot Re-sequence this Folder", _
                                    Me.oDFM.DFMex.FormatMessage(ex.Message), _
                                    Now.ToString & Chr(13) & Chr(10) & ex.ToString, True, 0, True)
                            Else
                                DFM_Core.Functions.ShowMessage(Me.oDFM.ApplicationName, "Unexpected Error in Re-sequence", _
                                        Me.oDFM.DFMex.FormatMessage(ex.Message), _
                                        Now.ToString & Chr(13) & Chr(10) & ex.ToString, True, 0, True)
                            End If
                        End Try
                    End If
                End If
            Else
                DFM_Core.Functions.ShowAlert("This is not a folder so it cannot be resequenced.", Me.oDFM.ApplicationName, "OK", "", "", 1, 0, False)
            End If
        Catch ex As Exception
            Try
                ' The entry holds the message from BuildExceptionMessage with CR LF separators,
                ' the full exception text, a label naming this handler, and the product name and
                ' version. If this call fails too, ex2 is dropped, so nothing from here reaches
                ' the user.
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cmnuResequence_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception
                '<do nothing>
            End Try
        Finally
            dlgChildItems.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Re-sequences the child folders returned by GetChildFolders. The steps run in order: folder
    ''' type check, permission check, server capability check, fetch, dialog, server update and
    ''' refresh. Each early exit still runs the Finally.
    ''' </summary>
    Private Sub cmnuResequenceFolders_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dorvodorFolder As DORVODOR_LANLAREL_Folder
        Dim fcoll As DORVODOR_LANLAREL_ChildFolderCollection = Nothing
        Dim dlg As New dlgResequenceFolders
        Try
            If TypeOf oHitInfoFolder.Node.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then
                dorvodorFolder = oHitInfoFolder.Node.GetValue("Folder_Object")
                Select Case dorvodorFolder.Type
                    ' Types 0 through 3 pass; for any other type the alert tells the user this
                    ' client does not know that folder type.
                    Case _
                            0, _
                            1, _
                            2, _
                            3
                        'OK continue
                    Case Else
                        DFM_Core.Functions.ShowAlert(dorvodorFolder.DisplayName & " is a '" & dorvodorFolder.TypeDisplayName & " Folder'.  Subfolders cannot be resequenced for a '" & dorvodorFolder.TypeDisplayName & " Folder' because this version of " & Me.oDFM.ApplicationName & " does not know about that folder type." & vbCrLf & vbCrLf & _
                            "You may need to upgrade to the latest version of this client.", _
                            Me.oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        Exit Sub
                End Select

                Dim bFolderHasControlledDocs As Boolean
                Dim bIsDraft As Boolean
                Try
                    ' The results come back through the two local Booleans, which start False. The
                    ' draft flag stops the flow when True, and the other flag stops it when False.
                    ' If the call leaves both flags untouched, the user therefore sees the
                    ' permission alert.
                    oDFM.Remote.GetFolderPermissions(dorvodorFolder.ID, False, bFolderHasControlledDocs, bIsDraft)
                Catch ex As Exception
                    DFM_Core.Functions.ShowMessage("Server Error", _
                        "Cannot Retrieve the Folder Permissions", _
                        Me.oDFM.DFMex.FormatMessage(ex.Message), _
                        Now.ToString & Chr(13) & Chr(10) & ex.ToString, True, 0, True)
                    ' A failed permission lookup shows the server error and leaves; the dialog is
                    ' still disposed by the Finally.
                    Exit Sub
                End Try
                If bIsDraft = True Then
                    DFM_Core.Functions.ShowAlert("Subfolders cannot be resequenced for this folder.  This folder has version control turned on and is no longer draft.", Me.oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Exit Sub
                End If
                If bFolderHasControlledDocs = False Then
                    DFM_Core.Functions.ShowAlert("You do not have permission to resequence subfolders of this folder." & vbCrLf & _
                        "Please contact your LANLAREL administrator to configure your user account.", Me.oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Exit Sub
                End If

                ' The server is asked whether it offers GetChildFolders before that call is made;
                ' if it does not, the user gets an alert and nothing more is requested.
                If oDFM.Remote.FunctionalityExists("GetChildFolders") Then
                    Try
                        ' If this throws, fcoll keeps its initial Nothing, so after the message
                        ' the dialog is skipped and the handler ends without further prompts.
                        fcoll = oDFM.Remote.GetChildFolders(dorvodorFolder.DisplayName, dorvodorFolder.ID)
                    Catch ex As Exception
                        DFM_Core.Functions.ShowMessage("Server Error", _
                            "Cannot Retrieve the Folder List", _
                            Me.oDFM.DFMex.FormatMessage(ex.Message), _
                            Now.ToString & Chr(13) & Chr(10) & ex.ToString, True, 0, True)
                    End Try
                Else
                    DFM_Core.Functions.ShowAlert("This server does not support sorting subfolders." & vbCrLf & "DORVODOR Virtual Directory must be '2.6.2400' or later.", Me.oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Exit Sub
                End If

                If Not fcoll Is Nothing Then
                    dlg.FolderCollection = fcoll
                    dlg.lblFolder.Text = dorvodorFolder.ParentInfo.Product_DisplayName & "-" & Me.GetFolderFullPath()
                    dlg.Text = "Resequence " & dorvodorFolder.DisplayName
                    dlg.Icon = Me.Icon

                    ' As with documents, the FolderCollection the dialog holds after OK is what
                    ' goes to ReSequenceFolders. Cancel, or an empty collection, sends nothing.
                    If dlg.ShowDialog() = DialogResult.OK AndAlso dlg.FolderCollection.Count > 0 Then 'Some rows were selected in the grid.
                        Try
                            Me.oDFM.Remote.ReSequenceFolders(dlg.FolderCollection)
                            ' After a successful ReSequenceFolders, calls the project combo's
                            ' selection handler with Nothing for both arguments, so its work runs
                            ' again for the current selection.
                            cboProjects_SelectedIndexChanged(Nothing, Nothing)
                        Catch ex As Exception
                            ' Contains searches the whole of ex.ToString, like the IndexOf checks
                            ' in the document handler, so a code in an inner exception also
                            ' matches.
                            If ex.ToString.Contains("DORVODOR_009") Then
                                DFM_Core.Functions.ShowMessage("Server Error during Re-sequence", "Permission Denied", _
                                    Me.oDFM.DFMex.FormatMessage(ex.Message), _
                                    Now.ToString & Chr(13) & Chr(10) & ex.ToString, True, 0, True)
                            Else
                                ' Only DORVODOR_009 is shown to the user. Any other failure goes to the
                                ' outer Catch, which logs it to the server and shows nothing; the
                                ' outer Finally disposes dlg.
                                Throw
                            End If
                        End Try
                    End If
                End If

                dlg.Dispose()
            Else
                DFM_Core.Functions.ShowAlert("This is not a folder so it cannot be resequenced.", Me.oDFM.ApplicationName, "OK", "", "", 1, 0, False)
            End If
        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cmnuResequenceFolders_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception
                '<do nothing>
            End Try
        Finally
            dlg.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Submits the document under oHitInfoItem. Online status is checked first, so an offline user
    ''' gets the alert without the node being read.
    ''' </summary>
    Private Sub cmnuSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuSubmit.Click
        Try
            If Me.oDFM.Online = True Then
                ' If the node holds no DORVODOR_LANLAREL_FolderItem3, the click does nothing and shows no
                ' message.
                If TypeOf Me.oHitInfoItem.Node.GetValue("Item_Object") Is DORVODOR_LANLAREL_FolderItem3 Then
                    Dim fi As DORVODOR_LANLAREL_FolderItem3 = Me.oHitInfoItem.Node.GetValue("Item_Object")
                    ' An item whose Status equals "Pending" is refused with an alert titled with
                    ' its display name; any other status goes on to SubmitEdit.
                    If fi.Status = "Pending" Then
                        DFM_Core.Functions.ShowAlert("This document cannot be Submitted because it is pending." & vbCrLf & "Pending items are on the design server waiting to be processed into the LANLAREL system.", "Cannot Submit " & fi.DisplayName, "OK", "", "", 1, 0, False)
                        Exit Sub
                    End If
                    ' SubmitEdit receives only the item's ID. An exception that escapes it is
                    ' logged by the outer Catch and not shown to the user.
                    Me.SubmitEdit(fi.ID)
                End If
            Else
                DFM_Core.Functions.ShowAlert("This document cannot be Submitted because you are offline." & vbCrLf & "Please try again later after you are connected to the network.", "Cannot Submit", "OK", "", "", 1, 0, False)
            End If
        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cmnuSubmit_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception
                '<do nothing>
            End Try
        End Try
    End Sub

End Class
