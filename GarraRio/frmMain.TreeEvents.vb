' Event handlers for the form's two tree lists: the items list and the folders list that drives
' it. Expanding an item node swaps each link placeholder for the linked item, fetched from the
' server, plus one level of its child links. Dropped files, on either list, are stored in
' sDragDropList and handed to the tmrNewItems timer through TimerState. Item IDs dragged out of
' the items list and dropped on a folder are added to that folder on the server. MouseDown stores
' hit info for the menu handlers and sets dragBoxFromMouseDown, which MouseMove reads to start a
' drag and MouseUp clears, so a drag needs a MouseDown first.
Option Strict On
Option Explicit On

Imports LANLAREL.UITools.Common
Imports PelnoRa
Imports DFMcore
Imports DFMcore.DFM_BaseClasses
Imports DFMcore.Enums
Imports GarviTo
Imports System.ComponentModel
Imports System.Threading
Imports DevExpress.XtraTreeList
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '                           DFM_Loose class pertains to loose programs (no attachment to a third party application.)
    '                           oDFM.Remote allows the loose client to access the document server.

#Region " Events - Items Treelist "

#Region " After Expand - from Cabinets expanding downward "
    ''' <summary>
    ''' Replaces each DORVODOR_LANLAREL_LinkInfo child of the expanded node with a node built from
    ''' the linked item, then appends that item's own child links beneath it. Children of other
    ''' types are left untouched.
    ''' </summary>
    Private Sub tvwItems_AfterExpand(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles tvwItems.AfterExpand

        ' Set to True as soon as one link uses the shell call, and read again by the inner loop,
        ' so an item's child links are fetched the same way as the item itself.
        Dim bUseExistingFunc As Boolean = False
        ' Show the Wait Cursor
        Me.Cursor = Cursors.WaitCursor
        Dim colLinks As DORVODOR_LANLAREL_LinkList
        Dim oNewNewNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim oNewCabinetNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim oFolderItem3 As DORVODOR_LANLAREL_FolderItem3
        Dim oHeavy As DORVODOR_LANLAREL_Item_Heavy
        ' The loop walks downward because Remove shifts every later index by one. Nodes appended
        ' to the end of this parent sit above index i, so they are never visited again.
        For i As Integer = e.Node.Nodes.Count - 1 To 0 Step -1
            If TypeOf (e.Node.Nodes(i).GetValue("Item_Object")) Is DORVODOR_LANLAREL_LinkInfo Then
                Dim oLink As DORVODOR_LANLAREL_LinkInfo = DirectCast(e.Node.Nodes(i).GetValue("Item_Object"), DORVODOR_LANLAREL_LinkInfo)
                ' RFI Section. If we have a "heavy" server, we are using a Get Link Information method.
                ' For newer servers using a "Light Model", we see if GetFolderItem3Shell exists before we get the documents
                If (Me.oDFM.Remote.FunctionalityExists("GetFolderItem3Shell")) Then
                    bUseExistingFunc = True
                    ' Either branch yields an DORVODOR_LANLAREL_FolderItem3, so the node-building code below
                    ' does not depend on the server model.
                    oFolderItem3 = oDFM.Remote.GetFolderItem3Shell(oLink.ObjectId)
                Else
                    ' Fallback for servers without the shell call: the full item details are
                    ' converted into the same FolderItem3 shape.
                    oHeavy = oDFM.Remote.GetItemDetails(oLink.ObjectId)
                    oFolderItem3 = oDFM.HeavyItemToFolderItem3(oHeavy)
                End If
                ' The prefix marks the node as reached through a link. For example, "Spec A" is
                ' shown as "Link to Spec A".
                oFolderItem3.DisplayName = "Link to " & oFolderItem3.DisplayName
                ' The parent of child i is the expanded node itself. Its Id is read while the
                ' child is still attached, before the Remove below.
                Dim iCabinetId As Integer = DirectCast(e.Node.Nodes(i).ParentNode, DevExpress.XtraTreeList.Nodes.TreeListNode).Id
                e.Node.Nodes.Remove(e.Node.Nodes(i))
                ' The array order must match the column order of tvwItems, starting with the
                ' Item_Object column that every handler here reads. The new node goes to the end
                ' of the parent, so a replaced link moves to the bottom of the list.
                oNewCabinetNode = Me.tvwItems.AppendNode(New Object() {oFolderItem3, oFolderItem3.ID, oFolderItem3.DisplayName, oFolderItem3.StatusDisplayName _
                   , oFolderItem3.Version, oFolderItem3.Revision, oFolderItem3.SourceApplication, oFolderItem3.SourceType}, iCabinetId)
                DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Item(oNewCabinetNode)

                ' Thumbnail and HasImage Fields only used in a FILE Folder
                FormatTreeListNodeThumbnailAndHasImage_Remote_Item(oNewCabinetNode)

                ' Only one level of child links is fetched. The children are added as
                ' DORVODOR_LANLAREL_FolderItem3 nodes, so expanding them later finds no DORVODOR_LANLAREL_LinkInfo
                ' nodes to replace.
                colLinks = oDFM.Remote.GetAllChildLinks(oFolderItem3.ID, "RFI", False)

                ' With no child links, only the replacement node is added.
                If colLinks.Count > 0 Then
                    For Each oLink2 As DORVODOR_LANLAREL_LinkInfo In colLinks
                        If bUseExistingFunc Then
                            oFolderItem3 = oDFM.Remote.GetFolderItem3Shell(oLink2.ObjectId)
                        Else
                            oHeavy = oDFM.Remote.GetItemDetails(oLink2.ObjectId)
                            oFolderItem3 = oDFM.HeavyItemToFolderItem3(oHeavy)
                        End If
                        oFolderItem3.DisplayName = "Link to " & oFolderItem3.DisplayName
                        ' Grandchildren hang under the node just created, not under the expanded
                        ' node, and get the same "Link to " prefix.
                        oNewNewNode = Me.tvwItems.AppendNode(New Object() {oFolderItem3, oFolderItem3.ID, oFolderItem3.DisplayName, oFolderItem3.StatusDisplayName _
                      , oFolderItem3.Version, oFolderItem3.Revision, oFolderItem3.SourceApplication, oFolderItem3.SourceType}, oNewCabinetNode)
                        DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Item(oNewNewNode)

                        ' Thumbnail and HasImage Fields only used in a FILE Folder
                        FormatTreeListNodeThumbnailAndHasImage_Remote_Item(oNewNewNode)
                    Next
                End If
                ' Cleared so that no later iteration can reuse a stale node as a parent.
                oNewCabinetNode = Nothing
            End If
        Next

        ' Column widths are fitted once, after every replacement, so the longer "Link to" names
        ' fit.
        tvwItems.BestFitColumns()

        ' Stop the Wait Cursor
        Me.Cursor = Cursors.Default

    End Sub

#End Region

#Region " Before Drag Node - We're not droppin' no stinkin' Link "

    Private Sub tvwItems_BeforeDragNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.BeforeDragNodeEventArgs) Handles tvwItems.BeforeDragNode

        ' Never allow dragging in the items list.
        e.CanDrag = False

    End Sub

#End Region

#Region " Custom Draw Node Cell - GetFolderItem3Info Values format "

    ''' <summary>
    ''' Chooses the font style for each drawn cell. A Tag of 1 marks a document checked out by the
    ''' current user, and an untagged node converts to 0 and is drawn as not checked out.
    ''' </summary>
    Private Sub tvwItems_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tvwItems.CustomDrawNodeCell

        'This section of code will set the Fonts style based on if the item is checked out, 
        'by the user or by a person else.

        If Me.oDFM.Online Then
            ' Italic and underline only mark the focused node when more than one node is selected.
            ' For example, with three nodes selected, a focused node that is checked out is drawn
            ' Bold, Italic and Underline, while the other two are Bold or Regular.
            If Me.tvwItems.Selection.Count > 1 Then
                ' The focused node is compared by Id, so it can come from the sender even though
                ' the selection count is read from tvwItems.
                If e.Node.Id = CType(sender, TreeList).FocusedNode.Id Then
                    'This node is the focused node from a MultiSelect action.
                    If CInt(e.Node.Tag) = 1 Then
                        ' This document is checked out by CurrentUser
                        DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Item(e, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline)
                    Else
                        DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Item(e, FontStyle.Italic Or FontStyle.Underline)
                    End If
                Else
                    ' This node is one of the selected nodes (either current or not current) from a Multi-Select action.
                    If CInt(e.Node.Tag) = 1 Then
                        ' This document is checked out by CurrentUser
                        DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Item(e, FontStyle.Bold)
                    Else
                        DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Item(e, FontStyle.Regular)
                    End If
                End If
            Else
                ' There was only one node selected
                If CInt(e.Node.Tag) = 1 Then
                    ' This document is checked out by CurrentUser
                    DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Item(e, FontStyle.Bold)
                Else
                    DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Item(e, FontStyle.Regular)
                End If
            End If
        Else
            ' The program is offline
            DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Local_Item(e)
        End If
    End Sub

#End Region

#Region " Double Click - view the damn document in LANLAREL "

    ''' <summary>
    ''' Reacts to the first selected node, not necessarily the node under the pointer. It opens the
    ''' viewer only for a server item or an offline document row, so a link that has not been
    ''' expanded does nothing.
    ''' </summary>
    Private Sub tvwItems_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwItems.DoubleClick
        If tvwItems.Selection.Count >= 1 Then
            Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode = tvwItems.Selection(0)
            If TypeOf oNode.GetValue("Item_Object") Is DORVODOR_LANLAREL_FolderItem3 Then
                ' Reuses the context-menu View command with Nothing arguments, so that handler
                ' must work from the current selection.
                cmnuViewInLANLAREL_Click(Nothing, Nothing)
            ElseIf TypeOf oNode.GetValue("Item_Object") Is DFM_TablesDocumentsRow Then
                cmnuViewInLANLAREL_Click(Nothing, Nothing)
            End If
        End If
    End Sub

#End Region

#Region " DragDrop "

    Private Sub tvwItems_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwItems.DragDrop

        ' Only an idle program, or one waiting on a pending item, accepts a new drop. Any other
        ' state ignores the drop and leaves sDragDropList as it was.
        If TimerState = ProgramState.Idle Or TimerState = ProgramState.WaitingPendingToActive Then
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                sDragDropList = CType(e.Data.GetData(DataFormats.FileDrop), String())
                ' The drop only records the paths and starts a 250 ms timer, so the upload work
                ' runs after this drag event has returned.
                TimerState = ProgramState.WaitingForTimer
                tmrNewItems.Interval = 250
                tmrNewItems.Start()
            End If
        End If

    End Sub

#End Region

#Region " DragEnter "

    ''' <summary>
    ''' Sets the cursor effect for files dragged into the items list. The target is the folder
    ''' focused in tvwFolders, not a node under the pointer.
    ''' </summary>
    Private Sub tvwItems_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwItems.DragEnter

        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                ' the state must be idle or you can't restart...
                If TimerState = ProgramState.Idle Or TimerState = ProgramState.WaitingPendingToActive Then
                    If Me.oDFM.Online Then
                        If Not tvwFolders.FocusedNode Is Nothing Then
                            If TypeOf tvwFolders.FocusedNode.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then
                                Dim oFolder As DORVODOR_LANLAREL_Folder = DirectCast(tvwFolders.FocusedNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)
                                ' A Type 0 folder accepts any file drop.
                                If oFolder.Type = 0 Then
                                    e.Effect = DragDropEffects.Copy
                                ElseIf oFolder.Type = 1 AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
                                    ' This is a File Folder, where new Files may be added
                                    Dim bGoodFile As Boolean = True
                                    Dim aFileList As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
                                    Dim sItem As String
                                    ' A Type 1 folder accepts the drop only when every dropped
                                    ' path is an existing directory. One plain file among three
                                    ' folders gives None, and an empty list leaves bGoodFile True
                                    ' and shows Copy.
                                    For Each sItem In aFileList
                                        If Not Directory.Exists(sItem) Then
                                            bGoodFile = False
                                            Exit For
                                        End If
                                    Next
                                    If bGoodFile Then
                                        e.Effect = DragDropEffects.Copy
                                    Else
                                        e.Effect = DragDropEffects.None
                                    End If
                                Else
                                    ' Don't show the copy cursor
                                    e.Effect = DragDropEffects.None
                                End If
                            Else
                                ' Don't show the copy cursor
                                e.Effect = DragDropEffects.None
                            End If
                        Else
                            ' Don't show the copy cursor
                            e.Effect = DragDropEffects.None
                        End If
                    Else
                        ' we are loose
                        If TypeOf tvwFolders.FocusedNode.GetValue("Folder_Object") Is DFM_TablesFolderTreeRow Then
                            e.Effect = DragDropEffects.Copy
                        Else
                            e.Effect = DragDropEffects.None
                        End If
                    End If
                Else
                    ' Don't show the copy cursor
                    e.Effect = DragDropEffects.None
                End If
            Else
                ' Don't show the copy cursor
                e.Effect = DragDropEffects.None
            End If

        Catch ex As Exception
            ' Don't show the copy cursor
            e.Effect = DragDropEffects.None
            ' The Return stops the exception from reaching the drag-and-drop machinery.
            Return
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' The first block starts a drag once the left button is held and the pointer has left the box
    ''' set in tvwItems_MouseDown. The second block shows the icon-column tooltip while online.
    ''' </summary>
    Private Sub tvwItems_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwItems.MouseMove

        If ((e.Button And MouseButtons.Left) = MouseButtons.Left AndAlso Not dragBoxFromMouseDown.IsEmpty AndAlso Not dragBoxFromMouseDown.Contains(e.X, e.Y)) Then
            Dim aDragList As New List(Of String)
            ' Only top-level nodes are scanned, so selected grandchildren added under expanded
            ' links are not dragged.
            For i As Integer = 0 To tvwItems.Nodes.Count - 1
                If tvwItems.Selection.Contains(tvwItems.Nodes(i)) Then
                    Dim oItem As DORVODOR_LANLAREL_FolderItem3 = DirectCast(tvwItems.Nodes(i).GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)
                    ' We will not allow dragging a Pending item.
                    If oItem.Status <> "Pending" Then
                        aDragList.Add(oItem.ID)
                    End If
                End If
            Next
            ' The ID list travels in a DragNDrop.Items object, which tvwFolders_DragOver and
            ' tvwFolders_DragDrop recognise by type. The call is made even when every selected
            ' item was Pending and the list is empty.
            tvwItems.DoDragDrop(New LANLAREL.UITools.Common.DragNDrop.Items(aDragList), DragDropEffects.Copy)
        End If

        ' This event handler is used to show the Tool Tip for the Icon in the Items treelist

        If Me.oDFM.Online Then
            ' The current screen position is converted to client coordinates instead of using e.X
            ' and e.Y.
            Dim oHitInfo As TreeListHitInfo = Me.tvwItems.CalcHitInfo(Me.tvwItems.PointToClient(System.Windows.Forms.Control.MousePosition))
            Dim sTipString As String

            If Not oHitInfo.Node Is Nothing Then
                ' A hint appears only over the HasIcon column. Every other position hides it, so a
                ' hint never stays up after the pointer leaves the icon.
                If oHitInfo.Column Is tvwItems.Columns("HasIcon") Then
                    If TypeOf oHitInfo.Node.GetValue("Item_Object") Is DORVODOR_LANLAREL_FolderItem3 Then
                        ' Each flag adds one line, joined with CrLf. For example, an item with
                        ' discussions and markup gives two lines: "This document has Discussions",
                        ' then "This document has a Markup format".
                        sTipString = ""
                        Dim oFolderItem3 As DORVODOR_LANLAREL_FolderItem3 = CType(oHitInfo.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)
                        If oFolderItem3.HasDiscussions Then
                            If sTipString = "" Then
                                sTipString = "This document has Discussions"
                            Else
                                sTipString = sTipString & ControlChars.CrLf & "This document has Discussions"
                            End If
                        End If
                        If oFolderItem3.HasMarkup Then
                            If sTipString = "" Then
                                sTipString = "This document has a Markup format"
                            Else
                                sTipString = sTipString & ControlChars.CrLf & "This document has a Markup format"
                            End If
                        End If
                        ' The Links line is added only when oDFM.Best_Functionality is False.
                        If oFolderItem3.HasLinks AndAlso Not oDFM.Best_Functionality Then
                            If sTipString = "" Then
                                sTipString = "This document has Links"
                            Else
                                sTipString = sTipString & ControlChars.CrLf & "This document has Links"
                            End If
                        End If
                        ' An item with none of the flags hides any hint still showing from an
                        ' earlier node.
                        If sTipString = "" Then
                            DevExpress.Utils.ToolTipController.DefaultController.HideHint()
                        Else
                            DevExpress.Utils.ToolTipController.DefaultController.ShowHint(sTipString, "Additional Information", DevExpress.Utils.ToolTipLocation.BottomRight, System.Windows.Forms.Control.MousePosition)
                        End If
                    Else
                        DevExpress.Utils.ToolTipController.DefaultController.HideHint()
                    End If
                Else
                    DevExpress.Utils.ToolTipController.DefaultController.HideHint()
                End If
            Else
                DevExpress.Utils.ToolTipController.DefaultController.HideHint()
            End If
        End If

    End Sub

#Region " Mouse Down Event - Item Select, menu display "
    ''' <summary>
    ''' Records where the press landed, sets up the drag box for tvwItems_MouseMove, and builds the
    ''' right-click menu before the menu opens.
    ''' </summary>
    Private Sub tvwItems_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwItems.MouseDown

        ' HitInfo used by all the item menu handlers
        oHitInfoItem = Me.tvwItems.CalcHitInfo(New Point(e.X, e.Y))

        ' A drag starts once the pointer, left button held, leaves this box (tvwItems_MouseMove)
        If e.Button = MouseButtons.Left AndAlso Not oHitInfoItem.Node Is Nothing Then
            Dim oDragSize As Size = SystemInformation.DragSize
            ' The box is centred on the press point. With a 4×4 drag size and a press at (100,50),
            ' the box runs from (98,48) and is 4 wide, so moving to x=102 leaves it and starts a
            ' drag.
            dragBoxFromMouseDown = New Rectangle(New Point(e.X - (oDragSize.Width \ 2), e.Y - (oDragSize.Height \ 2)), oDragSize)
        Else
            ' An empty box makes tvwItems_MouseMove skip the drag for presses beside the nodes or
            ' with other buttons.
            dragBoxFromMouseDown = Rectangle.Empty
        End If

        ' Right-click on a row or cell of a node. The menu is reset on every click, because
        ' earlier clicks may have hidden items.
        If e.Button = MouseButtons.Right AndAlso (oHitInfoItem.HitInfoType = HitInfoType.RowIndicator Or oHitInfoItem.HitInfoType = HitInfoType.Cell) Then
            ' Display the Right Click CONTEXT MENU for an ITEMS node
            Dim oItemObject As Object = oHitInfoItem.Node.GetValue("Item_Object")
            Dim oMenuItem As MenuItem
            For Each oMenuItem In Me.cmnuItems.MenuItems
                ' Commands the licence or the server turned off (disabled) stay hidden.
                oMenuItem.Visible = oMenuItem.Enabled
            Next
            ' cmnuAddMarkup gets the same Enabled-to-Visible reset by name, outside the loop.
            cmnuAddMarkup.Visible = cmnuAddMarkup.Enabled
            ' Commands the Options (or the server settings) leave off the menu
            cmnuOpen.Visible = cmnuOpen.Visible AndAlso DFM_Settings.cMenuShowOpen
            cmnuViewInLANLAREL.Visible = cmnuViewInLANLAREL.Visible AndAlso DFM_Settings.cMenuShowView
            cmnuEdit.Visible = cmnuEdit.Visible AndAlso DFM_Settings.cMenuShowEdit
            cmnuSubmit.Visible = cmnuSubmit.Visible AndAlso DFM_Settings.cMenuShowSubmitChanges
            cmnuUndoCheckOut.Visible = cmnuUndoCheckOut.Visible AndAlso DFM_Settings.cMenuShowUndoCheckOut
            cmnuReplace.Visible = cmnuReplace.Visible AndAlso DFM_Settings.cMenuShowRevise
            cmnuExtract.Visible = cmnuExtract.Visible AndAlso DFM_Settings.cMenuShowExtract
            ' The node's object decides which commands remain. An offline document row loses the
            ' server-only commands, and anything that is not a FolderItem3 is treated as an
            ' unexpanded link.
            If TypeOf oItemObject Is DFM_TablesDocumentsRow Then
                ' An offline document: the commands that need the server are hidden.
                cmnuSubmit.Visible = False
                cmnuUndoCheckOut.Visible = False
                cmnuReplace.Visible = False
                cmnuAddViewableFormat.Visible = False
                cmnuLink.Visible = False
                cmnuModifyStatus.Visible = False
                cmnuAddMarkup.Visible = False
                cmnuRFI.Visible = False
                cmnuURLItem.Visible = False
                cmnuRemove.Visible = False
            ElseIf Not TypeOf oItemObject Is DORVODOR_LANLAREL_FolderItem3 Then
                ' A link not yet expanded: only the list commands apply.
                For Each oMenuItem In Me.cmnuItems.MenuItems
                    ' Keeps only Paste, Refresh, Clear Sort and separator lines, each still
                    ' subject to the visibility set above.
                    oMenuItem.Visible = oMenuItem.Visible AndAlso (oMenuItem Is cmnuPaste OrElse oMenuItem Is cmnuRefreshItems OrElse oMenuItem Is cmnuClearSort OrElse oMenuItem.Text = "-")
                Next
            End If
            ' Separators are handled only after every visibility is final, so the helper sees the
            ' menu as it will appear.
            HideSeperators(Me.cmnuItems.MenuItems)
            ' Assigned during MouseDown, so the menu that opens on this right click uses the state
            ' just computed.
            Me.tvwItems.ContextMenu = Me.cmnuItems
        ElseIf e.Button = MouseButtons.Right Then
            ' Right click beside the nodes: only the list commands.
            Dim oMenuItem As MenuItem
            For Each oMenuItem In Me.cmnuItems.MenuItems
                ' Unlike the node branch, this reads Enabled rather than the earlier Visible,
                ' because no per-node hiding applies to the empty area.
                oMenuItem.Visible = oMenuItem.Enabled AndAlso (oMenuItem Is cmnuPaste OrElse oMenuItem Is cmnuRefreshItems OrElse oMenuItem Is cmnuClearSort OrElse oMenuItem.Text = "-")
            Next
            HideSeperators(Me.cmnuItems.MenuItems)
            Me.tvwItems.ContextMenu = Me.cmnuItems
        Else
            ' Any other button clears the menu.
            Me.tvwItems.ContextMenu = Nothing
        End If

    End Sub

#End Region

#Region " Mouse Up event - show that single items selected is cool "

    ''' <summary>
    ''' Clears the drag box and reports multi-selection in the status bar. For example, three
    ''' selected nodes show "3 Documents Selected", and one or none clears the text.
    ''' </summary>
    Private Sub tvwItems_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwItems.MouseUp

        ' In case the previous mouse click was too slow for the mouse up to see a MouseMove event
        dragBoxFromMouseDown = Rectangle.Empty

        If Me.tvwItems.Selection.Count > 1 Then
            staStatus.Text = Me.tvwItems.Selection.Count.ToString & " Documents Selected"
        Else
            staStatus.Text = ""
        End If

    End Sub

#End Region

#End Region

#Region " Events - Folders "

#Region " Folders Treelist "

#Region " TVWFOLDERS - eventhandling "
    ''' <summary>
    ''' Handles two kinds of drop: Explorer files, which take the timer path, and item IDs from
    ''' tvwItems, which are added to the folder under the pointer.
    ''' </summary>
    Private Sub tvwFolders_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwFolders.DragDrop

        ' This section copies a Document in the user's folder in LANLAREL to a selected folder, either another user folder, a public folder, or the Public Root Folder (Shared Documents)

        Dim oClientPoint As Point = New Point(e.X, e.Y)
        ' DragEventArgs gives screen coordinates, so they are converted before the hit test.
        Dim oHitInfo As TreeListHitInfo = Me.tvwFolders.CalcHitInfo(Me.tvwFolders.PointToClient(oClientPoint))
        Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode = oHitInfo.Node
        Dim sResourceId As String = ""
        Dim sResourceLevel As String = ""
        Dim bShowSplash As Boolean = False

        If (TimerState = ProgramState.Idle Or TimerState = ProgramState.WaitingPendingToActive) AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
            sDragDropList = CType(e.Data.GetData(DataFormats.FileDrop), String())
            If Not oNode Is Nothing Then
                ' The drop target becomes the focused folder before the timer starts;
                ' tvwItems_DragEnter reads this same focused folder. A drop beside the nodes keeps
                ' the current focus.
                tvwFolders.FocusedNode = oNode
            End If
            TimerState = ProgramState.WaitingForTimer
            tmrNewItems.Interval = 250
            tmrNewItems.Start()
        ElseIf e.Data.GetDataPresent(GetType(LANLAREL.UITools.Common.DragNDrop.Items)) AndAlso Not oNode Is Nothing Then
            Dim oToFolderInfo As DORVODOR_LANLAREL_Folder = CType(oNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)
            Dim oDragPub As Object = e.Data.GetData(GetType(LANLAREL.UITools.Common.DragNDrop.Items))
            Dim oDragItems As LANLAREL.UITools.Common.DragNDrop.Items = CType(oDragPub, LANLAREL.UITools.Common.DragNDrop.Items)
            ' Root folders have no parent node and are refused before any server call.
            If IsNothing(oNode.ParentNode) Then
                DFM_Core.Functions.ShowAlert("This is a root folder.  Documents cannot be added directly to a root folder." & ControlChars.CrLf & ControlChars.CrLf & "Please select a sub-folder and try again.", Me.oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            For Each sId As String In oDragItems.ItemIds
                Dim oNewItem As New DORVODOR_LANLAREL_FolderItem3
                oNewItem.ID = sId
                ' Sequence_New of -1 is passed as is.
                oNewItem.ParentInfo = oToFolderInfo.ParentInfo
                ' Each dragged ID becomes a new DORVODOR_LANLAREL_FolderItem3 that carries only ID,
                ' ParentInfo and Sequence_New.
                oNewItem.Sequence_New = -1
                ' When the drag carries a source folder ID, the parent folder is replaced by it.
                ' Its display name is only the placeholder text built from that ID.
                If oDragItems.SourceFolderId.Trim <> "" Then
                    oNewItem.ParentInfo.Folder_ID = oDragItems.SourceFolderId
                    oNewItem.ParentInfo.Folder_DisplayName = "Unknown Folder Name: " & oDragItems.SourceFolderId
                End If
                ' The copy permission is checked once, for the first item only, using that item's
                ' library, company, owner and product. bShowSplash records that the check has
                ' passed, so later items skip it.
                If bShowSplash = False Then
                    Try
                        If Not oDFM.GetFileShareDefaultYesNo("ALLOWITEMCOPY", sResourceLevel, sResourceId, oNewItem.ParentInfo.Library_ID, oNewItem.ParentInfo.Company_ID, oNewItem.ParentInfo.Owner_ID, oNewItem.ParentInfo.Product_ID, "") Then
                            ' A refusal is explained from the two strings the check fills in. Both
                            ' empty means copying is not enabled; an empty ID means it is disabled
                            ' at sResourceLevel; the role text means the user has no allowing
                            ' role; any other ID names the blocking role. Every refusal stops
                            ' before adding any item.
                            If sResourceLevel = "" AndAlso sResourceId = "" Then
                                DFM_Core.Functions.ShowAlert("Copying documents to other folders has not been enabled by the LANLAREL Administrator.", "Copying documents to other folders not allowed", "OK", "", "", 1, 0, False)
                            ElseIf sResourceId = "" Then
                                DFM_Core.Functions.ShowAlert("Copying documents to other folders has been disabled by the LANLAREL Administrator (at the " & sResourceLevel & " level).", "Copying documents to other folders has been disabled", "OK", "", "", 1, 0, False)
                            ElseIf sResourceId = "User not found in specified roles." Then
                                DFM_Core.Functions.ShowAlert("You are not in any of the Roles that allow copying documents to other folders.  Allow by Role is set at the " & sResourceLevel & " level.", "Copying documents to other folders has been disabled", "OK", "", "", 1, 0, False)
                            Else
                                ' Unknown
                                DFM_Core.Functions.ShowAlert("Copying documents to other folders has been disabled by the LANLAREL Administrator for User Role " & sResourceId & " (at the " & sResourceLevel & " level).", "Copying documents to other folders has been disabled", "OK", "", "", 1, 0, False)
                            End If
                            Exit Sub
                        End If
                    Catch ex As Exception
                        ' A failure of the check itself also ends the drop with nothing added.
                        DFM_Core.Functions.ShowMessage("Server Error", "Error getting Default Value", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.CrLf & ex.ToString, True, 0, True)
                        Exit Sub
                    End Try
                    bShowSplash = True
                End If
                Try
                    oDFM.Remote.AddItemToFolder(oNewItem, oToFolderInfo, False)
                Catch ex As Exception
                    ' Errors containing "DORVODOR_012" are skipped, and the loop moves on to the next
                    ' item.
                    If ex.Message.Contains("DORVODOR_012") = False Then
                        DFM_Core.Functions.ShowMessage("Server Error", "Cannot add the Document to the Folder", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.CrLf & ex.ToString, True, 0, True)
                        ' Any other server error stops the remaining IDs. Items already added
                        ' stay, and the refresh and status steps below still run.
                        Exit For
                    End If
                End Try
            Next
            If Not oNode Is Nothing Then
                ' The items list is reloaded only when the drop target is the folder it currently
                ' shows.
                If tvwFolders.FocusedNode Is oNode Then
                    Me.cmnuRefreshItems_Click(Nothing, Nothing)
                End If
            End If
            If Not oToFolderInfo Is Nothing Then
                ' The status text depends on the target folder's ContentChangeStyle:
                ' "AllVersions", "CurrentVersion", or anything else, which gets the generic
                ' message.
                Select Case oToFolderInfo.ContentChangeStyle
                    Case Is = "AllVersions"
                        staStatus.Text = "All Versions of Documents were added"
                    Case Is = "CurrentVersion"
                        staStatus.Text = "The Current Versions of Documents were added"
                    Case Else
                        staStatus.Text = "Adding Documents to Folder Complete"
                End Select
                ' Refresh paints the status text at once.
                staStatus.Refresh()
            Else
                staStatus.Text = ""
                staStatus.Refresh()
            End If

        End If

    End Sub
#End Region

#Region " TVWFOLDERS - DragOver "

    ''' <summary>
    ''' Runs repeatedly while the pointer moves, so the cursor changes from folder to folder. It
    ''' uses the node under the pointer rather than the focused node.
    ''' </summary>
    Private Sub tvwFolders_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwFolders.DragOver

        ' This method can be used to change the mouse cursor icon depending on the location
        ' of the mouse over the treeview when the DragDrop is started.

        Try
            ' Did the user try to initiate a drag and drop?
            If e.Data.GetDataPresent(GetType(LANLAREL.UITools.Common.DragNDrop.Items)) OrElse e.Data.GetDataPresent(DataFormats.FileDrop) Then

                ' Find out if the cursor is over the header or over the outside (? who cares?) part of the treelist
                Dim oClientPoint As Point = New Point(e.X, e.Y)
                Dim oHitInfo As TreeListHitInfo = Me.tvwFolders.CalcHitInfo(Me.tvwFolders.PointToClient(oClientPoint))
                Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode = oHitInfo.Node

                If Me.oDFM.Online Then
                    ' A drag of tree items is accepted only over a Type 0 folder. Over a Type 1
                    ' folder the FileDrop test fails and the effect is None.
                    If Not oNode Is Nothing AndAlso TypeOf oNode.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then
                        Dim oFolder As DORVODOR_LANLAREL_Folder = DirectCast(oNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)
                        If oFolder.Type = 0 Then
                            e.Effect = DragDropEffects.Copy
                        ElseIf oFolder.Type = 1 AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
                            ' This is a File Folder, where new Files may be added
                            Dim bGoodFile As Boolean = True
                            Dim aFileList As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
                            Dim sItem As String
                            ' Same rule as in tvwItems_DragEnter: each dropped path must be an
                            ' existing directory, and an empty list is accepted.
                            For Each sItem In aFileList
                                If Not Directory.Exists(sItem) Then
                                    bGoodFile = False
                                    Exit For
                                End If
                            Next
                            If bGoodFile Then
                                e.Effect = DragDropEffects.Copy

                            Else
                                e.Effect = DragDropEffects.None

                            End If
                        Else
                            ' Don't show the copy cursor
                            e.Effect = DragDropEffects.None

                        End If
                    Else
                        ' Don't show the copy cursor
                        e.Effect = DragDropEffects.None
                    End If
                Else
                    ' Offline, a drag over empty space has a Nothing node. The exception goes to
                    ' the Catch, which sets None.
                    If TypeOf oNode.GetValue("Folder_Object") Is DFM_TablesFolderTreeRow Then
                        e.Effect = DragDropEffects.Copy
                    Else
                        e.Effect = DragDropEffects.None
                    End If
                End If
            Else
                ' Don't show the copy cursor
                e.Effect = DragDropEffects.None
            End If


        Catch ex As Exception
            e.Effect = DragDropEffects.None
            Return
        End Try


    End Sub
#End Region


#Region " Mouse Down Event - Node Select, menu display "
    ''' <summary>
    ''' Right-click on a folder renames the menu commands after it and shows the enabled ones.
    ''' Right-click on empty space shows only Refresh. Left-click on a cell expands the folder.
    ''' </summary>
    Private Sub tvwFolders_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwFolders.MouseDown

        ' HitInfo used for all Right Mouse Button clicks
        oHitInfoFolder = Me.tvwFolders.CalcHitInfo(New Point(e.X, e.Y))
        If e.Button = MouseButtons.Right AndAlso (oHitInfoFolder.HitInfoType = HitInfoType.RowIndicator Or oHitInfoFolder.HitInfoType = HitInfoType.Cell) Then
            ' Display the Right Click CONTEXT MENU for a FOLDERS item
            Dim oMenuItem As MenuItem
            For Each oMenuItem In Me.cmnuFolders.MenuItems
                ' reset all menu items to be visible, then set only the item names that should be visible.
                If oMenuItem.Enabled Then oMenuItem.Visible = True

                ' Texts shorter than five characters, such as a "-" separator, are skipped so
                ' Substring cannot throw.
                If oMenuItem.Text.Length >= 5 Then
                    Dim sCase As String = oMenuItem.Text.Substring(0, 5)

                    ' Items are matched on the first five characters of their current text. Each
                    ' new text starts with the same five characters, so the match still works on
                    ' the next click: "Rename Projects" begins "Renam" and becomes "Rename
                    ' Reports".
                    Select Case sCase
                        Case Is = "Add S"
                            oMenuItem.Text = "Add Subfolder to " & CType(oHitInfoFolder.Node.GetValue("Folder"), String)
                        Case Is = "Renam"
                            oMenuItem.Text = "Rename " & CType(oHitInfoFolder.Node.GetValue("Folder"), String)
                        Case Is = "Re-se"
                            oMenuItem.Text = "Re-sequence " & CType(oHitInfoFolder.Node.GetValue("Folder"), String)
                        Case Is = "Trans"
                            oMenuItem.Text = "Transactions for " & CType(oHitInfoFolder.Node.GetValue("Folder"), String)
                        Case Is = "Prope"
                            oMenuItem.Text = "Properties of " & CType(oHitInfoFolder.Node.GetValue("Folder"), String)
                        Case Is = "Delet"
                            oMenuItem.Text = "Delete " & CType(oHitInfoFolder.Node.GetValue("Folder"), String)
                        Case Is = "Uploa"
                            oMenuItem.Text = "Upload Files to " & CType(oHitInfoFolder.Node.GetValue("Folder"), String) & "..."
                        Case Is = "Edit "
                            oMenuItem.Text = "Edit " & CType(oHitInfoFolder.Node.GetValue("Folder"), String) & "..."
                    End Select

                End If
            Next
            Me.tvwFolders.ContextMenu = Me.cmnuFolders
        ElseIf e.Button = MouseButtons.Right Then
            Dim oMenuItem As MenuItem
            ' Only Refresh stays visible, whether or not any item is enabled.
            For Each oMenuItem In Me.cmnuFolders.MenuItems
                ' reset all menu items to be visible, then set only the item names that should be visible.
                If oMenuItem Is cmnuRefreshFolders Then
                    oMenuItem.Visible = True
                Else
                    oMenuItem.Visible = False
                End If
            Next
            Me.tvwFolders.ContextMenu = Me.cmnuFolders
        ElseIf e.Button = MouseButtons.Left AndAlso oHitInfoFolder.HitInfoType = HitInfoType.Cell Then
            ' A left click on a cell expands that folder straight away.
            oHitInfoFolder.Node.Expanded = True
        Else
            Me.tvwFolders.ContextMenu = Nothing
        End If

    End Sub

#End Region

#End Region

#End Region

#Region " PRIVATE METHODS "

#Region " HasFiles - ??? "
    ''' <summary>
    ''' Returns True when the directory holds at least one file or one subdirectory at its top
    ''' level. It does not search deeper. Any exception, such as a missing path or denied access,
    ''' counts as no entries for that step, so an unreadable directory gives False.
    ''' </summary>
    Private Function HasFiles(ByVal Path As String) As Boolean
        Dim fileNames() As String = Nothing

        Try
            fileNames = Directory.GetFiles(Path)
        Catch ex As System.Exception
            'eat the error
        End Try

        ' Files are checked first, so subdirectories are listed only when no files were found.
        If Not fileNames Is Nothing AndAlso fileNames.Length > 0 Then
            Return True
        End If

        Dim directories() As String = Nothing

        Try
            directories = Directory.GetDirectories(Path)
        Catch ex As System.Exception
            'eat the error
        End Try

        If Not IsNothing(directories) AndAlso directories.Length > 0 Then
            Return True
        End If

        Return False
    End Function
#End Region

#End Region


End Class
