' Switches the item tree between a list layout and a thumbnail layout, and changes a document's
' status on the server after a chain of checks. mnuViewMode reconfigures tvwItems columns, colours
' and thumbnail bitmaps, saves the choice and reloads the current folder through
' tvwFolders_FocusedNodeChanged. ModifyItemStatus refuses pending and edit items, then checks the
' ALLOWSTATUSCHANGE file-share setting and, for non-administrators, the folder permissions. Only
' then does it ask for a status and send it. The mSetStatusMulti field carries one chosen status
' across successive calls for a multi-selection, and a call with ResetOnly clears it before a new
' batch.
Imports GarviTo.Common
Imports GarviTo.Common.PublicObjects
Imports PelnoRa
Imports System.Windows.Forms.Form
Imports System.Drawing.SystemIcons
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports System.Drawing.Imaging
Imports DevExpress.XtraEditors.Repository


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Status picked once for a multi-selection batch; an empty string means none has been picked
    ''' yet, and it is cleared by a ResetOnly call or by any single-item call.
    ''' </summary>
    Private mSetStatusMulti As String


    '****************************************************************************************************************
#Region "List and Thumbnail View"

    ''' <summary>
    ''' Handles both menu items. When e is Nothing the layout is reapplied even if the item is
    ''' already checked, and settings are not saved and the folder is not reloaded.
    ''' </summary>
    Private Sub mnuViewMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuListView.Click, mnuThumbnailView.Click
        Dim oParams As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs
        If sender Is mnuListView Then
            If mnuListView.Checked = False OrElse e Is Nothing Then
                mnuListView.Checked = True
                mnuThumbnailView.Checked = False
                ' Same initialization as the thumbnail branch except that the last argument is
                ' Nothing instead of riThumbnail.
                DFMcore.DFM_Core.Functions.UI.InitializeTreeList_Item(tvwItems, True, True, False, riThumbnail, Nothing)
                tvwItems.Columns("HasIcon").OptionsColumn.FixedWidth = True
                tvwItems.Columns("HasIcon").Width = 60
                ' Source Type goes two places after Revision, which leaves Revision+1 for Source
                ' Application; setting VisibleIndex to -1 hides that column when ShowAllDocuments
                ' is off.
                tvwItems.Columns("Source Type").VisibleIndex = tvwItems.Columns("Revision").VisibleIndex + 2
                tvwItems.Columns("Document").OptionsColumn.AllowSort = False
                If GarviTo.DFM_Settings.ShowAllDocuments Then
                    tvwItems.Columns("Source Application").VisibleIndex = tvwItems.Columns("Revision").VisibleIndex + 1
                Else
                    tvwItems.Columns("Source Application").VisibleIndex = -1
                End If

                tvwItems.Appearance.Empty.BackColor = Color.White
                tvwItems.OptionsView.ShowRoot = True
                ' The list layout uses a custom height of 10, while the thumbnail layout sets 0.
                riThumbnail.CustomHeight = 10
                If e Is Nothing = False Then
                    ' Settings are keyed by the menu item's text, so changing the menu caption
                    ' changes the stored key.
                    SaveSetting("Garvador DFM", "DFM_LooseFileClient", mnuListView.Text, mnuListView.Checked.ToString)
                    SaveSetting("Garvador DFM", "DFM_LooseFileClient", mnuThumbnailView.Text, mnuThumbnailView.Checked.ToString)
                    'force update folder tree
                    oParams = New FocusedNodeChangedEventArgs(tvwFolders.FocusedNode, tvwFolders.FocusedNode)
                    ' Passing the focused folder as both old and new node makes the folder handler
                    ' reload the items under the new layout.
                    Call tvwFolders_FocusedNodeChanged(Nothing, oParams)
                End If
            End If
        Else
            If mnuThumbnailView.Checked = False OrElse e Is Nothing Then
                mnuThumbnailView.Checked = True
                mnuListView.Checked = False
                ' Old bitmaps are disposed before new ones are made, so switching layouts
                ' repeatedly does not pile up undisposed images.
                If bmpMissingThumbnail IsNot Nothing Then bmpMissingThumbnail.Dispose()
                If bmpUnknownFile IsNot Nothing Then bmpUnknownFile.Dispose()
                If bmpEditFile IsNot Nothing Then bmpEditFile.Dispose()
                ' Placeholder images are scaled from the shared thumbnail image list to
                ' oThumbnailSize.
                bmpMissingThumbnail = New Bitmap(DFMcore.DFM_Core.Functions.UI.ThumbnailImages.Images(0), oThumbnailSize)
                bmpUnknownFile = New Bitmap(DFMcore.DFM_Core.Functions.UI.ThumbnailImages.Images(1), oThumbnailSize)
                bmpEditFile = New Bitmap(DFMcore.DFM_Core.Functions.UI.ThumbnailImages.Images(5), oThumbnailSize)
                DFMcore.DFM_Core.Functions.UI.InitializeTreeList_Item(tvwItems, True, True, False, riThumbnail, riThumbnail)
                tvwItems.Columns("HasIcon").OptionsColumn.FixedWidth = True
                tvwItems.Columns("HasIcon").Width = 60
                tvwItems.Columns("Source Type").VisibleIndex = tvwItems.Columns("Revision").VisibleIndex + 2
                tvwItems.Columns("Document").OptionsColumn.AllowSort = False
                If GarviTo.DFM_Settings.ShowAllDocuments Then
                    tvwItems.Columns("Source Application").VisibleIndex = tvwItems.Columns("Revision").VisibleIndex + 1
                Else
                    tvwItems.Columns("Source Application").VisibleIndex = -1
                End If

                ' In thumbnail mode the Document column uses the memo editor, and all row
                ' backgrounds become WhiteSmoke.
                tvwItems.Columns("Document").ColumnEdit = riMemoEdit
                tvwItems.Appearance.EvenRow.BackColor = Color.WhiteSmoke
                tvwItems.Appearance.OddRow.BackColor = Color.WhiteSmoke
                tvwItems.Appearance.Empty.BackColor = Color.WhiteSmoke
                tvwItems.OptionsView.ShowRoot = True
                riThumbnail.CustomHeight = 0
                If e Is Nothing = False Then
                    SaveSetting("Garvador DFM", "DFM_LooseFileClient", mnuListView.Text, mnuListView.Checked.ToString)
                    SaveSetting("Garvador DFM", "DFM_LooseFileClient", mnuThumbnailView.Text, mnuThumbnailView.Checked.ToString)
                    'force update folder tree
                    oParams = New FocusedNodeChangedEventArgs(tvwFolders.FocusedNode, tvwFolders.FocusedNode)
                    Call tvwFolders_FocusedNodeChanged(Nothing, oParams)
                End If
            End If
        End If
    End Sub

#End Region

    ' *********************************************************************************************************
#Region "Status Change"


    ''' <summary>
    ''' Returns True when the status was set or already matches the batch status. It returns False
    ''' on refusal, cancel or server error; paths that leave by Exit Try also return False, the
    ''' Boolean default.
    ''' </summary>
    Private Function ModifyItemStatus(ByRef Node As TreeListNode, ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal MultiMode As Boolean, Optional ByVal ResetOnly As Boolean = False) As Boolean
        Dim oItem As DORVODOR_LANLAREL_FolderItem3
        Dim bFolderEditable As Boolean
        Dim bLock As Boolean
        Dim EnabledAtLevel As String = ""
        Dim SetPrivs As String = ""
        Dim NewStatus As String = ""
        Try

            ' Only clears the batch status; Node and oFolder are not touched on this path.
            If ResetOnly Then
                mSetStatusMulti = ""
                Exit Try
            End If
            oItem = Node.GetValue("Item_Object")
            ' Pending and Edit items cannot change status; leaving the Try makes the function
            ' return False.
            If oItem.Status = "Pending" Then
                DFMcore.DFM_Core.Functions.ShowAlert("Status can not be modified for " & oItem.DisplayName & " because it is pending." & vbCrLf & "Pending items are on the design server waiting to be processed into the LANLAREL system.", "Cannot Modify Status", "OK", "", "", 1, 0, False)
                Exit Try
            End If
            If oItem.Status = "Edit" Then
                DFMcore.DFM_Core.Functions.ShowAlert("Status can not be modified for " & oItem.DisplayName & " because it is an Edit document." & vbCrLf & "Edit documents do not exist yet in the LANLAREL system.", "Cannot Modify Status", "OK", "", "", 1, 0, False)
                Exit Try
            End If

            ' Once a batch status is chosen, items already at that status return True without any
            ' permission check or server call.
            If MultiMode AndAlso mSetStatusMulti <> "" Then
                If oItem.Status = mSetStatusMulti Then Return True
            End If

            'check that Editing Status is enabled
            Try
                ' The call fills EnabledAtLevel and SetPrivs by reference. If both come back
                ' empty, status editing was never enabled; a level with no privileges means it was
                ' disabled at that level. The role-list text means the user is in none of the
                ' allowed roles, and any other SetPrivs value names a blocked role.
                If oDFM.GetFileShareDefaultYesNo("ALLOWSTATUSCHANGE", EnabledAtLevel, SetPrivs, oFolder.ParentInfo) = False Then
                    If EnabledAtLevel = "" AndAlso SetPrivs = "" Then
                        DFMcore.DFM_Core.Functions.ShowAlert("Editing Status has not been enabled by the LANLAREL Administrator.", "Status Change not allowed", "OK", "", "", 1, 0, False)
                    Else
                        If SetPrivs = "" Then
                            DFMcore.DFM_Core.Functions.ShowAlert("Editing Status has been disabled by the LANLAREL Administrator (at the " & EnabledAtLevel & " level).", "Editing Status has been disabled", "OK", "", "", 1, 0, False)
                        Else
                            If SetPrivs = "User not found in specified roles." Then
                                DFMcore.DFM_Core.Functions.ShowAlert("You are not in any of the Roles that allow Editing Status.  Allow by Role is set at the " & EnabledAtLevel & " level.", "Editing Status has been disabled", "OK", "", "", 1, 0, False)
                            Else
                                DFMcore.DFM_Core.Functions.ShowAlert("Editing Status has been disabled by the LANLAREL Administrator for User Role " & SetPrivs & " (at the " & EnabledAtLevel & " level).", "Editing Status has been disabled", "OK", "", "", 1, 0, False)
                            End If
                        End If
                    End If
                    Return False
                End If
            Catch ex As Exception
                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Error getting Default Value", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                Return False
            End Try


            ' Administrators skip the folder permission check.
            If bAdministrator = False Then
                Try
                    ' Fills bFolderEditable and bLock by reference; the lock is checked first, so
                    ' a locked folder reports the lock even when the user may edit.
                    oDFM.Remote.GetFolderPermissions(oFolder.ID, False, bFolderEditable, bLock)
                Catch ex As Exception
                    DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                    Return False
                End Try
                'if locked for lock is set
                If bLock Then
                    DFMcore.DFM_Core.Functions.ShowAlert("Status can not be modified for documents in folder " & oFolder.DisplayName & "." & vbCrLf & " This folder has version control turned on and is no longer draft.", "Folder Locked", "OK", "", "", 1, 0, False)
                    Return False
                End If
                If bFolderEditable = False Then
                    DFMcore.DFM_Core.Functions.ShowAlert("You do not have 'Edit' permission for this folder, so you can not modify status for documents." & vbCrLf & "Please contact your LANLAREL administrator to set up your user account.", "No Edit Permission", "OK", "", "", 1, 0, False)
                    Return False
                End If
            End If

            If MultiMode Then
                ' Only the first item of a batch prompts. If the prompt returns an empty string,
                ' mSetStatusMulti stays empty, so this call returns False and the next item
                ' prompts again.
                If mSetStatusMulti = "" Then
                    mSetStatusMulti = GetStatus("Select Status for all files selected", oItem.Status)
                End If
                NewStatus = mSetStatusMulti
            Else
                ' A single-item call discards any leftover batch status, so a later multi-mode
                ' call starts fresh.
                mSetStatusMulti = ""
                NewStatus = GetStatus("Select Status for " & oItem.DisplayName, oItem.Status)
            End If


            If NewStatus = "" Then Return False

            Try
                ' The server is called only when the status actually differs. Administrators pass
                ' False as the third argument and use a different note text.
                If oItem.Status <> NewStatus Then
                    If bAdministrator Then
                        oDFM.Remote.UpdateItemStatus(oItem.ID, NewStatus, False, "DFM Modify Status (Admin)")
                    Else
                        oDFM.Remote.UpdateItemStatus(oItem.ID, NewStatus, True, "DFM Modify Status")
                    End If
                    oItem.Status = NewStatus
                    Node.SetValue("Item_Object", oItem)
                End If
            Catch ex As Exception
                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Can not Modify Status for " & oItem.DisplayName, oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                Return False
            End Try
            ' Also writes the Status column so the grid shows the value, including when the server
            ' call was skipped because the status was unchanged.
            oItem.Status = NewStatus
            Node.SetValue("Item_Object", oItem)
            Node.SetValue("Status", oItem.Status)

            Return True
        Catch ex As Exception
            ' Unexpected errors are logged on the server with no message to the user; if logging
            ' also fails, the error is dropped and the function returns False.
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in ModifyItemStatus", System.Windows.Forms.Application.ProductName, System.Windows.Forms.Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try
        End Try
    End Function


#End Region
End Class
