Imports DFMcore

Public Class dlgResequenceFolders
    Inherits System.Windows.Forms.Form

    Private oFolderCollection As New PelnoRa.DORVODOR_LANLAREL_ChildFolderCollection
    Private oHitInfoFolder As DevExpress.XtraTreeList.TreeListHitInfo
    Private dragBoxFromMouseDown As Rectangle

    ''' <summary>
    ''' Set this before the dialog loads, because Load builds the rows from it.
    ''' </summary>
    Public Property FolderCollection() As PelnoRa.DORVODOR_LANLAREL_ChildFolderCollection
        Get
            Return oFolderCollection
        End Get
        Set(ByVal Value As PelnoRa.DORVODOR_LANLAREL_ChildFolderCollection)
            oFolderCollection = Value
        End Set
    End Property

    ''' <summary>
    ''' Orders nodes by their tree Id, whatever row they are in now. Throws for anything that is not
    ''' a TreeListNode.
    ''' </summary>
    Public Class CompareNodeId
        Implements IComparer

        'Sort Nodes in Ascending Order based on their ID
        'even if their sequence is different
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

            Dim oCompareNodeX As DevExpress.XtraTreeList.Nodes.TreeListNode
            Dim oCompareNodeY As DevExpress.XtraTreeList.Nodes.TreeListNode

            Dim iIDX As Integer
            Dim iIDY As Integer

            If (Not TypeOf (x) Is DevExpress.XtraTreeList.Nodes.TreeListNode) OrElse _
                (Not TypeOf (y) Is DevExpress.XtraTreeList.Nodes.TreeListNode) Then
                Throw New ArgumentException("The object to compare must be of type DevExpress.XtraTreeList.Nodes.TreeListNode")
            End If

            oCompareNodeX = CType(x, DevExpress.XtraTreeList.Nodes.TreeListNode)
            oCompareNodeY = CType(y, DevExpress.XtraTreeList.Nodes.TreeListNode)

            iIDX = oCompareNodeX.Id
            iIDY = oCompareNodeY.Id

            Return iIDX.CompareTo(iIDY)

        End Function
    End Class

    Private Sub dlgResequence_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
        tlbSequence.ImageList = DFM_Core.Functions.UI.ToolbarImages
        ' These indexes refer to images in the shared ToolbarImages list.
        btnSortAsc.ImageIndex = 4
        btnSortAsc.Visible = False
        btnSortDec.ImageIndex = 5
        btnSortDec.Visible = False
        btnTop.ImageIndex = 0
        btnUp.ImageIndex = 1
        btnDown.ImageIndex = 2
        btnBottom.ImageIndex = 3

        'Configure the Tree List to display Items
        DFM_Core.Functions.UI.InitializeTreeList_Folder(tvwFolders, True, True, False)
        With tvwFolders.Styles
            With .Item("HeaderPanel")
                .Options = .Options Or DevExpress.Utils.StyleOptions.StyleEnabled
                .BackColor = System.Drawing.ColorTranslator.FromOle(14933984)
            End With
        End With
        With tvwFolders
            With .OptionsView
                .EnableAppearanceEvenRow = True
                .EnableAppearanceOddRow = True
                .ShowButtons = True
                .ShowColumns = True
                .ShowHorzLines = True
                .ShowRoot = False
            End With
            With .Appearance
                .EvenRow.BackColor = Color.White
                .OddRow.BackColor = Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(254, Byte), Integer))
            End With
            .Font = New Font("Arial", 8.25!, FontStyle.Bold)
        End With

        'Add the Remote Folder Columns, Status, Type and Sequence to the Tree list
        Dim oColumn As DevExpress.XtraTreeList.Columns.TreeListColumn
        oColumn = tvwFolders.Columns.Add
        DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Status"
            .OptionsColumn.AllowSort = True
            ' Status, Type and Sequence are placed right after the "Folder" column, in that order.
            ' This relies on InitializeTreeList_Folder creating a column named "Folder".
            .VisibleIndex = tvwFolders.Columns("Folder").VisibleIndex + 1
        End With
        oColumn = tvwFolders.Columns.Add
        DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Type"
            .OptionsColumn.AllowSort = True
            .VisibleIndex = tvwFolders.Columns("Folder").VisibleIndex + 2
        End With
        oColumn = tvwFolders.Columns.Add
        DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Sequence"
            .OptionsColumn.AllowSort = True
            .VisibleIndex = tvwFolders.Columns("Folder").VisibleIndex + 3
        End With

        'Add the Remote Folder Objects to the Tree List
        Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_ChildFolder
        ' Batching the appends avoids a redraw for each folder.
        tvwFolders.BeginUnboundLoad()
        For Each oFolder In oFolderCollection
            ' The value order must match the column order. A parent of -1 adds the node at root
            ' level.
            oNode = tvwFolders.AppendNode( _
                New Object() {oFolder, _
                        oFolder.ID, _
                        oFolder.DisplayName, _
                        oFolder.StatusDisplayName, _
                        oFolder.TypeDisplayName, _
                        oFolder.Sequence}, -1)

            DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Folder(oNode)

        Next
        tvwFolders.EndUnboundLoad()
        tvwFolders.BestFitColumns()

        DFM_Core.Functions.UI.ValidateFormPosition(Me)

    End Sub

    ''' <summary>
    ''' Apply rebuilds the same collection object the caller passed in, so a caller holding that
    ''' reference sees the new order without reading FolderCollection again.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_ChildFolder
        Dim iNodeIndex As Integer

        ' The collection is emptied first and refilled in tree order, so its order after Apply
        ' always matches what the user sees.
        oFolderCollection.ClearAll()

        'Cycle through Tree List and update Folder Object
        'with the new Sequence, pulling from the tlNodeIndex
        For iNodeIndex = 0 To tvwFolders.Nodes.Count - 1
            ' The folder object is the first value given to AppendNode in Load. Only objects read
            ' back this way are re-added.
            oFolder = CType(tvwFolders.Nodes(iNodeIndex).GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_ChildFolder)
            ' Sequences are 1-based. With three rows the top folder gets 1, the next 2 and the
            ' bottom 3.
            oFolder.Sequence_New = iNodeIndex + 1
            oFolderCollection.Add(oFolder)
        Next

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub MoveTop()
        'Moves Selection to Top. If Multiple Selection, then
        'Order of Selection is retained
        Dim index As Integer
        ' Selection item i is placed at row i, so the selected nodes fill the top rows in
        ' selection order.
        For index = 0 To tvwFolders.Selection.Count - 1
            tvwFolders.SetNodeIndex(tvwFolders.Selection.Item(index), index)
        Next
    End Sub

    Private Sub MoveUp()
        'Moves Selection Up by One position. If Multiple Selection, then
        'Order of Selection is retained
        Dim indexSelection As Integer
        Dim indexNode As Integer

        For indexSelection = 0 To tvwFolders.Selection.Count - 1
            ' This finds the node's current row. The Selection list does not carry it.
            For indexNode = 0 To tvwFolders.Nodes.Count - 1
                If tvwFolders.Nodes.Item(indexNode) Is tvwFolders.Selection.Item(indexSelection) Then
                    Exit For
                End If
            Next
            If indexNode > 0 AndAlso Not tvwFolders.Selection.Contains(tvwFolders.Nodes.Item(indexNode - 1)) Then
                tvwFolders.SetNodeIndex(tvwFolders.Selection.Item(indexSelection), indexNode - 1)
            End If
        Next
    End Sub

    Private Sub MoveDown()
        'Moves Selection Down by One position. If Multiple Selection, then
        'Order of Selection is retained
        Dim indexSelection As Integer
        Dim indexNode As Integer

        For indexSelection = tvwFolders.Selection.Count - 1 To 0 Step -1
            For indexNode = 0 To tvwFolders.Nodes.Count - 1
                If tvwFolders.Nodes.Item(indexNode) Is tvwFolders.Selection.Item(indexSelection) Then
                    Exit For
                End If
            Next
            If indexNode < tvwFolders.Nodes.Count - 1 AndAlso Not tvwFolders.Selection.Contains(tvwFolders.Nodes.Item(indexNode + 1)) Then
                tvwFolders.SetNodeIndex(tvwFolders.Selection.Item(indexSelection), indexNode + 1)
            End If
        Next
    End Sub

    Private Sub MoveBottom()
        'Moves Selection to the Bottom. If Multiple Selection, then
        'Order of Selection is retained
        Dim indexNode As Integer
        Dim indexSelection As Integer

        indexNode = tvwFolders.Nodes.Count - 1

        ' Walking the selection backwards keeps its order at the bottom. With 5 rows and 2
        ' selected nodes, they end up in rows 3 and 4.
        For indexSelection = tvwFolders.Selection.Count - 1 To 0 Step -1
            tvwFolders.SetNodeIndex(tvwFolders.Selection.Item(indexSelection), indexNode)
            indexNode = indexNode - 1
        Next
    End Sub

    Private Sub tlbSequence_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbSequence.ButtonClick
        'Move the Selected Folder to the Top, Up one Position,
        'Down One Position or to the Bottom
        If e.Button Is btnTop Then
            MoveTop()
        ElseIf e.Button Is btnUp Then
            MoveUp()
        ElseIf e.Button Is btnDown Then
            MoveDown()
        ElseIf e.Button Is btnBottom Then
            MoveBottom()
        ElseIf e.Button Is btnSortAsc Then
        ElseIf e.Button Is btnSortDec Then
        End If

    End Sub

    Private Sub tvwFolders_BeforeDragNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.BeforeDragNodeEventArgs) Handles tvwFolders.BeforeDragNode
        ' The built-in node drag is turned off so that moves go only through the DoDragDrop
        ' started in MouseMove.
        e.CanDrag = False
    End Sub

    Private Sub tvwFolders_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwFolders.MouseMove

        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then

            ' A drag starts only once the pointer leaves the box set in MouseDown. An empty box
            ' never starts one.
            If Not dragBoxFromMouseDown.IsEmpty AndAlso _
                Not dragBoxFromMouseDown.Contains(e.X, e.Y) Then
                Dim DD As DragDropEffects
                DD = tvwFolders.DoDragDrop( _
                    tvwFolders.Selection, _
                    DragDropEffects.Move)
            End If

        End If

    End Sub

    Private Sub tvwFolders_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwFolders.DragEnter
        ' Only data of the same type as the tree's own Selection is accepted, so other drag
        ' sources get no drop effect.
        If e.Data.GetDataPresent(tvwFolders.Selection.GetType) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub tvwFolders_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwFolders.DragDrop
        Dim nodePosition As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim nodeVictim As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim indexPosition As Integer
        Dim selectionSource As DevExpress.XtraTreeList.TreeListMultiSelection
        Dim arrayNode() As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim arrayRow() As Integer
        Dim rowNode As Integer
        Dim index As Integer
        Dim countNode As Integer

        'Find out where the user wants to drop a selection of nodes
        oHitInfoFolder = tvwFolders.CalcHitInfo(tvwFolders.PointToClient(New Point(e.X, e.Y)))
        nodePosition = oHitInfoFolder.Node

        ' A drop on empty space below the rows hits no node and changes nothing.
        If Not (nodePosition Is Nothing) Then

            selectionSource = CType(e.Data.GetData(tvwFolders.Selection.GetType), DevExpress.XtraTreeList.TreeListMultiSelection)

            'Find the index of the target node
            For indexPosition = 0 To tvwFolders.Nodes.Count - 1
                If tvwFolders.Nodes.Item(indexPosition) Is nodePosition Then Exit For
            Next

            'Create an array of nodes which holds what was dropped in an appropriate order
            countNode = 0
            For Each nodeVictim In selectionSource
                ReDim Preserve arrayNode(countNode)
                ReDim Preserve arrayRow(countNode)
                arrayNode(countNode) = nodeVictim
                arrayRow(countNode) = tvwFolders.GetNodeIndex(nodeVictim)
                countNode = countNode + 1
            Next

            'Sort the array based on the current row
            Array.Sort(arrayRow, arrayNode)

            'Drag the nodes to the target location
            For index = 0 To countNode - 1
                ' Each dropped node goes to the running target index. The index moves on only
                ' while it is below the node's row before the move, which decides whether later
                ' nodes stack under earlier ones.
                rowNode = tvwFolders.GetNodeIndex(arrayNode(index))
                tvwFolders.SetNodeIndex(arrayNode(index), indexPosition)
                If indexPosition < rowNode Then
                    indexPosition = indexPosition + 1
                End If
            Next

        End If

    End Sub

    Private Sub tvwFolders_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tvwFolders.CustomDrawNodeCell
        'Only Format the Node Color if the node does not have focus
        If e.Node.Id <> CType(sender, DevExpress.XtraTreeList.TreeList).FocusedNode.Id Then
            DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Folder(e)
        End If

    End Sub

    Private Sub tvwFolders_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwFolders.MouseDown

        Dim oDragSize As Size

        'Only set the Drag Drop Box if the Selection Count is Greater Than 0
        'This Allows Multiple Select even though the Drag size is 0
        If tvwFolders.Selection.Count > 0 Then
            oDragSize = SystemInformation.DragSize

            ' The box is DragSize, centred on the click. With a 4x4 DragSize, a click at (100,50)
            ' gives a box from (98,48) to (102,52).
            dragBoxFromMouseDown = New Rectangle(New Point(e.X - (oDragSize.Width / 2), _
                                                           e.Y - (oDragSize.Height / 2)), _
                                                  oDragSize)
        Else
            ' Nothing gives an empty Rectangle, which MouseMove treats as "no drag".
            dragBoxFromMouseDown = Nothing
        End If

    End Sub
End Class
