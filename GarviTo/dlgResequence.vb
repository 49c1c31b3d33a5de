' Lets the user reorder a folder item collection. Load fills an unbound tree list with one root
' node per item, the toolbar buttons and drag and drop rearrange the selected root nodes, and
' Apply rebuilds the collection in the shown node order, numbering Sequence_New from 1.
' ItemCollection must be set before the form loads and read back after an OK result. Cancel and
' the move methods never touch the collection. Drag and drop runs through the WinForms DoDragDrop
' path, with the tree's own selection as the payload, because the tree list's built-in node
' dragging is switched off.
Imports DFMcore

Partial Public Class dlgResequence

    ''' <summary>
    ''' MouseDown is wired here with AddHandler rather than Handles, and it records the drag box
    ''' that MouseMove checks.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler tvwItems.MouseDown, AddressOf tvwItems_MouseDown
    End Sub

    ''' <summary>
    ''' Starts as an empty instance, so a form loaded without ItemCollection being set shows no
    ''' rows.
    ''' </summary>
    Private oFolderCollection As New PelnoRa.DORVODOR_LANLAREL_FolderItemCollection

    Private oHitInfoItem As DevExpress.XtraTreeList.TreeListHitInfo
    ''' <summary>
    ''' Set by MouseDown and read by MouseMove. Rectangle.Empty means no drag may start.
    ''' </summary>
    Private dragBoxFromMouseDown As Rectangle

    ''' <summary>
    ''' The setter keeps the caller's reference, so Apply's ClearAll and Add refill that same object
    ''' in place.
    ''' </summary>
    Public Property ItemCollection() As PelnoRa.DORVODOR_LANLAREL_FolderItemCollection
        Get
            Return oFolderCollection
        End Get
        Set(ByVal Value As PelnoRa.DORVODOR_LANLAREL_FolderItemCollection)
            oFolderCollection = Value
        End Set
    End Property

    Private Sub dlgResequence_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem
        Dim nTempTreeListNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim ocolTreeListColumn As DevExpress.XtraTreeList.Columns.TreeListColumn

        ' The toolbar image indices point into the shared ToolbarImages list. The two sort buttons
        ' are hidden, and their click branches do nothing.
        Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        tlbSequence.ImageList = DFMcore.DFM_Core.Functions.UI.ToolbarImages
        btnSortAsc.ImageIndex = 4
        btnSortAsc.Visible = False
        btnSortDec.ImageIndex = 5
        btnSortDec.Visible = False
        btnTop.ImageIndex = 0
        btnUp.ImageIndex = 1
        btnDown.ImageIndex = 2
        btnBottom.ImageIndex = 3

        DFMcore.DFM_Core.Functions.UI.InitializeTreeList_Item(tvwItems, True, True, False, Nothing, Nothing)
        ' The column lookups by name rely on the shared setup call having created these columns.
        ' Source Type is placed right after Source Application.
        tvwItems.Columns("Source Type").VisibleIndex = tvwItems.Columns("Source Application").VisibleIndex + 1

        ' The new Sequence column goes two places after Source Application, so the order ends as
        ' Source Application, Source Type, Sequence.
        ocolTreeListColumn = tvwItems.Columns.Add
        DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(ocolTreeListColumn, False)
        With ocolTreeListColumn
            .Caption = "Sequence"
            .OptionsColumn.AllowSort = True
            .VisibleIndex = tvwItems.Columns("Source Application").VisibleIndex + 2
        End With

        ' BeginUnboundLoad and EndUnboundLoad batch the appends. Each node is a root node (parent
        ' -1), and its values follow the column order. The first value is the item object itself,
        ' which Apply reads back through the "Item_Object" column. The Sequence column shows the
        ' old sequence and is not updated by moves.
        tvwItems.BeginUnboundLoad()
        For Each oItem In oFolderCollection
            nTempTreeListNode = tvwItems.AppendNode(New Object() {oItem, _
                oItem.ID, _
                oItem.DisplayName, _
                oItem.StatusDisplayName, _
                                    oItem.Version, oItem.Revision, oItem.SourceApplication, oItem.SourceType, _
                                    "HasIcon", "Thumbnail", oItem.Sequence}, -1)
            DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Item(nTempTreeListNode)
        Next oItem
        tvwItems.EndUnboundLoad()
        tvwItems.BestFitColumns()

        DFMcore.DFM_Core.Functions.UI.ValidateFormPosition(Me)
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem
        Dim nCounter As Integer

        ' Walking only the root nodes reaches every item, because Load appended them all at the
        ' root. Row i gets Sequence_New i+1, so the third row gets 3.
        oFolderCollection.ClearAll()

        For nCounter = 0 To tvwItems.Nodes.Count - 1
            oItem = tvwItems.Nodes(nCounter).GetValue("Item_Object")
            oItem.Sequence_New = nCounter + 1
            oFolderCollection.Add(oItem)
        Next nCounter
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

#Region " DevExpress Tree List Handling "
    ''' <summary>
    ''' The selection's i-th node goes to index i, in the order the selection holds them. With two
    ''' nodes selected, they end up at indices 0 and 1.
    ''' </summary>
    Private Sub MoveTop()
        Dim nCounter As Integer

        For nCounter = 0 To tvwItems.Selection.Count - 1
            tvwItems.SetNodeIndex(tvwItems.Selection(nCounter), nCounter)
        Next nCounter
    End Sub

    Private Sub MoveUp()
        Dim nCounter As Integer, nCounter2 As Integer

        ' When the selection lists nodes top to bottom, walking it forwards moves the highest node
        ' first. That frees the row above the next node, so a contiguous block moves up together.
        ' A block already at the top stays put.
        For nCounter = 0 To tvwItems.Selection.Count - 1
            For nCounter2 = 0 To tvwItems.Nodes.Count - 1
                If tvwItems.Nodes(nCounter2) Is tvwItems.Selection(nCounter) Then Exit For
            Next nCounter2
            ' Each node is found by scanning the root nodes, then moved one place earlier, unless it
            ' is first or the node above is selected too. A node at index 3 goes to 2.
            If nCounter2 > 0 AndAlso Not tvwItems.Selection.Contains(tvwItems.Nodes(nCounter2 - 1)) Then tvwItems.SetNodeIndex(tvwItems.Selection(nCounter), nCounter2 - 1)
        Next nCounter
    End Sub

    Private Sub MoveDown()
        Dim nCounter As Integer, nCounter2 As Integer

        ' Walking backwards moves the lowest node first (for a top-to-bottom selection), so a
        ' contiguous block moves down together. A block already at the end stays put.
        For nCounter = tvwItems.Selection.Count - 1 To 0 Step -1
            For nCounter2 = 0 To tvwItems.Nodes.Count - 1
                If tvwItems.Nodes(nCounter2) Is tvwItems.Selection(nCounter) Then Exit For
            Next nCounter2
            ' Each node is found the same way and moved one place later, unless it is last or the
            ' node below is selected too. A node at index 3 goes to 4.
            If nCounter2 < tvwItems.Nodes.Count - 1 AndAlso Not tvwItems.Selection.Contains(tvwItems.Nodes(nCounter2 + 1)) Then tvwItems.SetNodeIndex(tvwItems.Selection(nCounter), nCounter2 + 1)
        Next nCounter
    End Sub

    Private Sub MoveBottom()
        Dim nCounter As Integer, nCounter2 As Integer

        ' The last selection entry goes to the last index and each earlier entry goes one place
        ' above it. With 5 rows and 2 selected nodes, they land at indices 3 and 4.
        nCounter2 = tvwItems.Nodes.Count - 1

        For nCounter = tvwItems.Selection.Count - 1 To 0 Step -1
            tvwItems.SetNodeIndex(tvwItems.Selection(nCounter), nCounter2)
            nCounter2 -= 1
        Next nCounter
    End Sub

#End Region

#Region " Toolbar Handling "
    Private Sub tlbSequence_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbSequence.ButtonClick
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
#End Region

#Region " TreeView Drag & Drop Handling "
    ''' <summary>
    ''' Refusing the built-in drag leaves only the DoDragDrop started in MouseMove.
    ''' </summary>
    Private Sub tvwItems_BeforeDragNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.BeforeDragNodeEventArgs) Handles tvwItems.BeforeDragNode
        e.CanDrag = False
    End Sub

    Private Sub tvwItems_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim oDragSize As Size

        ' The drag box is DragSize, centred on the click; MouseMove starts the drag once the
        ' pointer leaves it. With no selection the box stays empty and no drag starts.
        If tvwItems.Selection.Count > 0 Then
            oDragSize = SystemInformation.DragSize
            ' "/" gives a Double, which is narrowed back to Integer for the Point. With DragSize
            ' 4x4 and a click at (100,50), the box runs from (98,48) with size 4x4.
            dragBoxFromMouseDown = New Rectangle(New Point(e.X - (oDragSize.Width / 2), e.Y - (oDragSize.Height / 2)), oDragSize)
        Else
            dragBoxFromMouseDown = Rectangle.Empty
        End If
    End Sub

    Private Sub tvwItems_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwItems.MouseMove

        Dim nRetVal As DragDropEffects

        ' A drag starts only when the left button is held, MouseDown set a box, and the pointer
        ' has left that box. The payload is the live selection object.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            If Not dragBoxFromMouseDown.Equals(Rectangle.Empty) Then
                If Not dragBoxFromMouseDown.Contains(e.X, e.Y) Then
                    nRetVal = tvwItems.DoDragDrop(tvwItems.Selection, DragDropEffects.Move)
                End If
            End If
        End If
    End Sub

    Private Sub tvwItems_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwItems.DragEnter
        ' Only data of the selection's own type is accepted, so drags from other sources show no
        ' drop.
        If e.Data.GetDataPresent(tvwItems.Selection.GetType) Then e.Effect = DragDropEffects.Move Else e.Effect = DragDropEffects.None
    End Sub

    Private Sub tvwItems_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwItems.DragDrop
        Dim nCounter As Integer, nNodeIndex As Integer
        Dim oNodeSort() As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim nNodeRow() As Integer
        Dim nNodeSortCounter As Integer
        Dim oHitInfoItem As DevExpress.XtraTreeList.TreeListHitInfo
        Dim oNodeDrop As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim oNodeMultiSelection As DevExpress.XtraTreeList.TreeListMultiSelection
        Dim oNodeSourceEnumerator As System.Collections.IEnumerator
        Dim oSourceNode As DevExpress.XtraTreeList.Nodes.TreeListNode

        ' Drop coordinates arrive in screen space and are converted to client space. A drop on
        ' empty space gives no node, and nothing moves.
        oHitInfoItem = tvwItems.CalcHitInfo(tvwItems.PointToClient(New Point(e.X, e.Y)))
        oNodeDrop = oHitInfoItem.Node

        Erase oNodeSort
        nNodeSortCounter = 0

        If Not oNodeDrop Is Nothing Then
            oNodeMultiSelection = CType(e.Data.GetData(tvwItems.Selection.GetType), DevExpress.XtraTreeList.TreeListMultiSelection)

            ' The drop row is found by scanning the root nodes, which here hold every node.
            For nNodeIndex = 0 To tvwItems.Nodes.Count - 1
                If tvwItems.Nodes(nNodeIndex) Is oNodeDrop Then Exit For
            Next nNodeIndex

            oNodeSourceEnumerator = oNodeMultiSelection.GetEnumerator
            Do While oNodeSourceEnumerator.MoveNext
                oSourceNode = CType(oNodeSourceEnumerator.Current, DevExpress.XtraTreeList.Nodes.TreeListNode)

                ' The arrays grow by one slot per selected node, pairing each node with its
                ' current row for the sort below.
                ReDim Preserve oNodeSort(nNodeSortCounter)
                ReDim Preserve nNodeRow(nNodeSortCounter)
                oNodeSort(nNodeSortCounter) = oSourceNode
                nNodeRow(nNodeSortCounter) = tvwItems.GetNodeIndex(oSourceNode)
                nNodeSortCounter += 1
            Loop
            ' Dropped nodes are placed in their current row order, whatever order they were
            ' selected in.
            Array.Sort(nNodeRow, oNodeSort)

            ' After each move the node's current index is reread. When the drop row lies above the
            ' source, the target advances so the next node lands after it. Rows 3 and 4 dropped on
            ' row 0 end at 0 and 1. Rows 1 and 2 dropped on row 4 each go to index 4 in turn and
            ' keep their order.
            For nCounter = 0 To nNodeSortCounter - 1
                Dim nSourceIndex As Integer = tvwItems.GetNodeIndex(oNodeSort(nCounter))
                tvwItems.SetNodeIndex(oNodeSort(nCounter), nNodeIndex)
                If nNodeIndex < nSourceIndex Then nNodeIndex += 1
            Next nCounter
        End If
    End Sub

#End Region

    Private Sub tvwItems_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tvwItems.CustomDrawNodeCell
        ' Cells of every node except the focused one get the shared colour formatting. The focused
        ' node keeps the default drawing.
        If Not e.Node.Id = CType(sender, DevExpress.XtraTreeList.TreeList).FocusedNode.Id Then
            DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Item(e, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Orders tree list nodes by their Id and throws ArgumentException if either argument is not a
    ''' TreeListNode.
    ''' </summary>
    Public Class CompareNodeId : Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            If Not TypeOf x Is DevExpress.XtraTreeList.Nodes.TreeListNode OrElse Not TypeOf y Is DevExpress.XtraTreeList.Nodes.TreeListNode Then Throw New ArgumentException("The object to compare must be of type DevExpress.XtraTreeList.Nodes.TreeListNode")
            Return CType(x, DevExpress.XtraTreeList.Nodes.TreeListNode).Id.CompareTo(CType(y, DevExpress.XtraTreeList.Nodes.TreeListNode).Id)
        End Function
    End Class
End Class
