' Stand-in for the DevExpress WinForms control library (the XtraTreeList control), written from
' the callers in DFMcore, GarraRio and GarviTo. It is not the DevExpress library: a plain Windows Forms control
' with the members those callers use.

Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Nodes.Operations

Namespace DevExpress.XtraTreeList

    ''' <summary>
    ''' A tree of rows under column headers. Nodes are added with AppendNode (parent Id -1 for a
    ''' root) or made from the rows of a DataSource table. A click focuses and selects a node and
    ''' raises FocusedNodeChanged; the expand box and a double-click open and close a node.
    ''' Every cell is offered to CustomDrawNodeCell before it is drawn. The first node added to an
    ''' empty tree is focused, so a tree with nodes always has a focused node.
    ''' </summary>
    Public Class TreeList
        Inherits Control
        Implements ISupportInitialize

        Private Const INDENT_WIDTH As Integer = 18
        Private Const INDICATOR_WIDTH As Integer = 14

        Private Class RowInfo
            Public Node As TreeListNode
            Public Level As Integer
            Public Top As Integer
            Public Height As Integer
            Public PreviewHeight As Integer
        End Class

        Private Class ColumnInfo
            Public Column As TreeListColumn
            Public Left As Integer
            Public Width As Integer
        End Class

        Private oColumns As TreeListColumnCollection
        Private oNodes As TreeListNodes
        Private oSelection As TreeListMultiSelection
        Private oNodesById As New Dictionary(Of Integer, TreeListNode)
        Private oFocusedNode As TreeListNode
        Private oSelectAnchor As TreeListNode
        Private iNextId As Integer = 0
        Private sKeyFieldName As String = ""
        Private sPreviewFieldName As String = ""
        Private oDataSource As Object
        Private ilSelectImageList As ImageList
        Private eTreeLineStyle As LineStyle = LineStyle.Percent50
        Private bBestFitVisibleOnly As Boolean = False
        Private oOptionsBehavior As TreeListOptionsBehavior
        Private oOptionsView As TreeListOptionsView
        Private oOptionsMenu As New TreeListOptionsMenu()
        Private oOptionsSelection As TreeListOptionsSelection
        Private oAppearance As TreeListAppearanceCollection
        Private oStyles As TreeListStyles
        Private oLookAndFeel As New LookAndFeel()
        Private oRepositoryItems As New RepositoryItemCollection()
        Private oSortColumns As New List(Of TreeListColumn)
        Private iUnboundLoadCount As Integer = 0
        Private iUpdateCount As Integer = 0
        Private iSortLockCount As Integer = 0

        Private oRows As New List(Of RowInfo)
        Private bLayoutDirty As Boolean = True
        Private bInLayout As Boolean = False
        Private iContentHeight As Integer = 0
        Private iTopVisibleIndex As Integer = 0
        Private WithEvents vScroll As New VScrollBar()
        Private WithEvents hScroll As New HScrollBar()

        Private oMouseDownPoint As Point
        Private oMouseDownNode As TreeListNode
        Private bDragChecked As Boolean = False

        Public Event CustomDrawNodeCell(ByVal sender As Object, ByVal e As CustomDrawNodeCellEventArgs)
        Public Event FocusedNodeChanged(ByVal sender As Object, ByVal e As FocusedNodeChangedEventArgs)
        Public Event BeforeExpand(ByVal sender As Object, ByVal e As BeforeExpandEventArgs)
        Public Event AfterExpand(ByVal sender As Object, ByVal e As NodeEventArgs)
        Public Event BeforeDragNode(ByVal sender As Object, ByVal e As BeforeDragNodeEventArgs)
        Public Event CalcNodeHeight(ByVal sender As Object, ByVal e As CalcNodeHeightEventArgs)
        Public Event EndSorting As EventHandler
        Public Event TopVisibleNodeIndexChanged As EventHandler

        Public Sub New()
            oColumns = New TreeListColumnCollection(Me)
            oNodes = New TreeListNodes(Me, Nothing)
            oSelection = New TreeListMultiSelection(Me)
            oOptionsBehavior = New TreeListOptionsBehavior(Me)
            oOptionsView = New TreeListOptionsView(Me)
            oOptionsSelection = New TreeListOptionsSelection(Me)
            oAppearance = New TreeListAppearanceCollection(Me)
            oStyles = New TreeListStyles(oAppearance)
            Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or _
                        ControlStyles.ResizeRedraw Or ControlStyles.Selectable Or ControlStyles.StandardClick Or ControlStyles.StandardDoubleClick, True)
            Me.BackColor = SystemColors.Window
            vScroll.Visible = False
            hScroll.Visible = False
            Me.Controls.Add(vScroll)
            Me.Controls.Add(hScroll)
        End Sub

#Region " ISupportInitialize "

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

#End Region

#Region " Properties "

        Public ReadOnly Property Columns() As TreeListColumnCollection
            Get
                Return oColumns
            End Get
        End Property

        Public ReadOnly Property Nodes() As TreeListNodes
            Get
                Return oNodes
            End Get
        End Property

        Public ReadOnly Property Selection() As TreeListMultiSelection
            Get
                Return oSelection
            End Get
        End Property

        Public ReadOnly Property NodesIterator() As TreeListNodesIterator
            Get
                Return New TreeListNodesIterator(Me)
            End Get
        End Property

        Public ReadOnly Property OptionsBehavior() As TreeListOptionsBehavior
            Get
                Return oOptionsBehavior
            End Get
        End Property

        Public ReadOnly Property OptionsView() As TreeListOptionsView
            Get
                Return oOptionsView
            End Get
        End Property

        Public ReadOnly Property OptionsMenu() As TreeListOptionsMenu
            Get
                Return oOptionsMenu
            End Get
        End Property

        Public ReadOnly Property OptionsSelection() As TreeListOptionsSelection
            Get
                Return oOptionsSelection
            End Get
        End Property

        Public ReadOnly Property Appearance() As TreeListAppearanceCollection
            Get
                Return oAppearance
            End Get
        End Property

        Public ReadOnly Property Styles() As TreeListStyles
            Get
                Return oStyles
            End Get
        End Property

        Public ReadOnly Property LookAndFeel() As LookAndFeel
            Get
                Return oLookAndFeel
            End Get
        End Property

        Public ReadOnly Property RepositoryItems() As RepositoryItemCollection
            Get
                Return oRepositoryItems
            End Get
        End Property

        ''' <summary>
        ''' The column (by FieldName or Caption) whose value FindNodeByKeyID looks for.
        ''' </summary>
        Public Property KeyFieldName() As String
            Get
                Return sKeyFieldName
            End Get
            Set(ByVal Value As String)
                sKeyFieldName = If(Value, "")
            End Set
        End Property

        ''' <summary>
        ''' The column whose text is drawn under each row when OptionsView.ShowPreview is set.
        ''' </summary>
        Public Property PreviewFieldName() As String
            Get
                Return sPreviewFieldName
            End Get
            Set(ByVal Value As String)
                sPreviewFieldName = If(Value, "")
                LayoutChanged()
            End Set
        End Property

        ''' <summary>
        ''' The images of the nodes: ImageIndex, or SelectImageIndex for the focused node.
        ''' </summary>
        Public Property SelectImageList() As ImageList
            Get
                Return ilSelectImageList
            End Get
            Set(ByVal Value As ImageList)
                ilSelectImageList = Value
                LayoutChanged()
            End Set
        End Property

        Public Property TreeLineStyle() As LineStyle
            Get
                Return eTreeLineStyle
            End Get
            Set(ByVal Value As LineStyle)
                ' The style is only stored in this stub and no tree lines are drawn, unlike
                ' DevExpress, which draws the lines joining nodes to their parents in this style
                ' when tree lines are shown.
                eTreeLineStyle = Value
            End Set
        End Property

        ''' <summary>
        ''' BestFitColumns measures only the shown rows when set, else every node.
        ''' </summary>
        Public Property BestFitVisibleOnly() As Boolean
            Get
                Return bBestFitVisibleOnly
            End Get
            Set(ByVal Value As Boolean)
                bBestFitVisibleOnly = Value
            End Set
        End Property

        ''' <summary>
        ''' The number of shown rows (nodes whose parents are all open).
        ''' </summary>
        Public ReadOnly Property VisibleNodesCount() As Integer
            Get
                EnsureLayout()
                Return oRows.Count
            End Get
        End Property

        Public Property FocusedNode() As TreeListNode
            Get
                Return oFocusedNode
            End Get
            Set(ByVal Value As TreeListNode)
                SetFocusedNode(Value)
            End Set
        End Property

        ''' <summary>
        ''' Binds a DataTable, DataView or DataSet (its first table): one root node per row, and a
        ''' column for each field that no column has yet. Nothing removes the nodes.
        ''' </summary>
        Public Property DataSource() As Object
            Get
                Return oDataSource
            End Get
            Set(ByVal Value As Object)
                oDataSource = Value
                ' The rows are copied into nodes once, at this point, so later changes to the
                ' table or view never reach the nodes in this stub, unlike DevExpress, which
                ' follows the bound source's change notifications.
                BindData()
            End Set
        End Property

#End Region

#Region " Nodes "

        Public Function AppendNode(ByVal nodeData As Object, ByVal parentNodeId As Integer) As TreeListNode
            Dim oParent As TreeListNode = Nothing
            If parentNodeId >= 0 Then oNodesById.TryGetValue(parentNodeId, oParent)
            Return AppendNode(nodeData, oParent)
        End Function

        ''' <summary>
        ''' Adds a node under parentNode (Nothing for a root). nodeData holds the values in column
        ''' order. Outside Begin/EndUnboundLoad a sorted tree puts it in its sorted place.
        ''' </summary>
        Public Function AppendNode(ByVal nodeData As Object, ByVal parentNode As TreeListNode) As TreeListNode
            If Not parentNode Is Nothing AndAlso parentNode.TreeList IsNot Me Then parentNode = Nothing
            Dim oNode As New TreeListNode(Me, iNextId, parentNode)
            iNextId += 1
            oNodesById.Add(oNode.Id, oNode)
            If TypeOf nodeData Is IList Then oNode.SetValues(CType(nodeData, IList))

            Dim oList As List(Of TreeListNode) = HolderOf(oNode).List
            If oSortColumns.Count > 0 AndAlso iUnboundLoadCount = 0 AndAlso iSortLockCount = 0 Then
                Dim oComparer As New NodeComparer(oSortColumns)
                Dim i As Integer = 0
                While i < oList.Count AndAlso oComparer.Compare(oList(i), oNode) <= 0
                    i += 1
                End While
                oList.Insert(i, oNode)
            Else
                oList.Add(oNode)
            End If

            LayoutChanged()
            If iUnboundLoadCount = 0 Then FocusFirstNode()
            Return oNode
        End Function

        Public Sub BeginUnboundLoad()
            iUnboundLoadCount += 1
        End Sub

        ''' <summary>
        ''' Ends a load: sorts the tree when it has sort columns and focuses the first node when no
        ''' node is focused.
        ''' </summary>
        Public Sub EndUnboundLoad()
            If iUnboundLoadCount > 0 Then iUnboundLoadCount -= 1
            If iUnboundLoadCount = 0 Then
                If iSortLockCount = 0 Then SortNodes(oNodes)
                LayoutChanged()
                FocusFirstNode()
            End If
        End Sub

        ''' <summary>
        ''' Removes every node. The focus is left empty without raising FocusedNodeChanged.
        ''' </summary>
        Public Sub ClearNodes()
            For Each oNode As TreeListNode In oNodes.List
                oNode.Detach()
            Next
            oNodes.List.Clear()
            oNodesById.Clear()
            iNextId = 0
            oSelection.Clear()
            oFocusedNode = Nothing
            oSelectAnchor = Nothing
            vScroll.Value = 0
            LayoutChanged()
        End Sub

        Public Function FindNodeByKeyID(ByVal keyID As Object) As TreeListNode
            Dim oKeyColumn As TreeListColumn = oColumns(sKeyFieldName)
            If oKeyColumn Is Nothing Then Return Nothing
            Dim iIndex As Integer = oKeyColumn.AbsoluteIndex
            For Each oNode As TreeListNode In AllNodes()
                Dim oValue As Object = oNode.GetValue(iIndex)
                If Object.Equals(oValue, keyID) Then Return oNode
                If Not oValue Is Nothing AndAlso Not keyID Is Nothing AndAlso (TypeOf oValue Is String Xor TypeOf keyID Is String) _
                   AndAlso oValue.ToString() = keyID.ToString() Then Return oNode
            Next
            Return Nothing
        End Function

        Public Function FindNodeByID(ByVal nodeID As Integer) As TreeListNode
            For Each oNode As TreeListNode In AllNodes()
                If oNode.Id = nodeID Then Return oNode
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Moves a node to position iIndex among its siblings.
        ''' </summary>
        Public Sub SetNodeIndex(ByVal node As TreeListNode, ByVal iIndex As Integer)
            If node Is Nothing OrElse node.TreeList IsNot Me Then Exit Sub
            Dim oList As List(Of TreeListNode) = HolderOf(node).List
            oList.Remove(node)
            oList.Insert(Math.Max(0, Math.Min(iIndex, oList.Count)), node)
            LayoutChanged()
        End Sub

        ''' <summary>
        ''' Position of a node among its siblings.
        ''' </summary>
        Public Function GetNodeIndex(ByVal node As TreeListNode) As Integer
            If node Is Nothing OrElse node.TreeList IsNot Me Then Return -1
            Return HolderOf(node).List.IndexOf(node)
        End Function

        Public Sub ExpandAll()
            For Each oNode As TreeListNode In AllNodes()
                If oNode.HasChildren Then oNode.Expanded = True
            Next
        End Sub

        Public Sub SetFocusedNode(ByVal node As TreeListNode)
            If Not node Is Nothing AndAlso node.TreeList IsNot Me Then Exit Sub
            ChangeFocus(node, True)
        End Sub

        Private Function HolderOf(ByVal oNode As TreeListNode) As TreeListNodes
            If oNode.ParentNode Is Nothing Then Return oNodes
            Return oNode.ParentNode.Nodes
        End Function

        ''' <summary>
        ''' Every node, each parent before its children, taken before any is changed.
        ''' </summary>
        Private Function AllNodes() As List(Of TreeListNode)
            Dim oList As New List(Of TreeListNode)
            AddNodes(oList, oNodes)
            Return oList
        End Function

        Private Sub AddNodes(ByVal oList As List(Of TreeListNode), ByVal oFrom As TreeListNodes)
            For Each oNode As TreeListNode In oFrom.List
                oList.Add(oNode)
                AddNodes(oList, oNode.Nodes)
            Next
        End Sub

        Private Sub FocusFirstNode()
            If oFocusedNode Is Nothing AndAlso oNodes.Count > 0 Then ChangeFocus(oNodes(0), True)
        End Sub

        ''' <summary>
        ''' Focuses a node (opening its parents and scrolling it into view) and raises
        ''' FocusedNodeChanged when the focus moves to another node. With bSelectOnly the
        ''' selection becomes that node alone.
        ''' </summary>
        Private Sub ChangeFocus(ByVal oNode As TreeListNode, ByVal bSelectOnly As Boolean)
            If bSelectOnly Then
                oSelection.Clear()
                If Not oNode Is Nothing Then oSelection.Add(oNode)
                oSelectAnchor = oNode
            End If
            If oNode Is oFocusedNode Then
                Invalidate()
                Exit Sub
            End If
            Dim oOldNode As TreeListNode = oFocusedNode
            oFocusedNode = oNode
            If Not oNode Is Nothing Then
                Dim oParent As TreeListNode = oNode.ParentNode
                While Not oParent Is Nothing
                    oParent.Expanded = True
                    oParent = oParent.ParentNode
                End While
                ScrollIntoView(oNode)
            End If
            Invalidate()
            If Not oNode Is Nothing Then RaiseEvent FocusedNodeChanged(Me, New FocusedNodeChangedEventArgs(oOldNode, oNode))
        End Sub

        ''' <summary>
        ''' Takes a node and its children out of the tree. When it held the focus, the focus goes
        ''' to the next sibling, else the previous one, else the parent.
        ''' </summary>
        Friend Sub RemoveNode(ByVal oNode As TreeListNode)
            If oNode.TreeList IsNot Me Then Exit Sub
            Dim oList As List(Of TreeListNode) = HolderOf(oNode).List
            Dim iIndex As Integer = oList.IndexOf(oNode)
            oList.RemoveAt(iIndex)
            Dim oRemoved As New List(Of TreeListNode)
            oRemoved.Add(oNode)
            AddNodes(oRemoved, oNode.Nodes)
            For Each oGone As TreeListNode In oRemoved
                oNodesById.Remove(oGone.Id)
            Next
            oNode.Detach()
            oSelection.RemoveDetached()
            If Not oSelectAnchor Is Nothing AndAlso oSelectAnchor.TreeList IsNot Me Then oSelectAnchor = Nothing
            LayoutChanged()
            If Not oFocusedNode Is Nothing AndAlso oFocusedNode.TreeList IsNot Me Then
                Dim oNext As TreeListNode
                If iIndex < oList.Count Then
                    oNext = oList(iIndex)
                ElseIf iIndex > 0 Then
                    oNext = oList(iIndex - 1)
                Else
                    oNext = oNode.ParentNode
                End If
                oFocusedNode = Nothing
                ChangeFocus(oNext, True)
            End If
        End Sub

        Friend Sub RaiseBeforeExpand(ByVal oNode As TreeListNode)
            RaiseEvent BeforeExpand(Me, New BeforeExpandEventArgs(oNode))
        End Sub

        Friend Sub RaiseAfterExpand(ByVal oNode As TreeListNode)
            RaiseEvent AfterExpand(Me, New NodeEventArgs(oNode))
        End Sub

        ''' <summary>
        ''' A closed node that held the focused node below it takes the focus.
        ''' </summary>
        Friend Sub NodeCollapsed(ByVal oNode As TreeListNode)
            LayoutChanged()
            Dim oParent As TreeListNode = If(oFocusedNode Is Nothing, Nothing, oFocusedNode.ParentNode)
            While Not oParent Is Nothing
                If oParent Is oNode Then
                    ChangeFocus(oNode, True)
                    Exit While
                End If
                oParent = oParent.ParentNode
            End While
        End Sub

        Friend Sub NodeValueChanged(ByVal oNode As TreeListNode, ByVal iColumnIndex As Integer)
            If iUnboundLoadCount = 0 AndAlso iSortLockCount = 0 AndAlso iColumnIndex < oColumns.Count _
               AndAlso oSortColumns.Contains(oColumns(iColumnIndex)) Then
                Dim oHolder As TreeListNodes = HolderOf(oNode)
                Dim oSorted As List(Of TreeListNode) = oHolder.List.OrderBy(Function(n As TreeListNode) n, New NodeComparer(oSortColumns)).ToList()
                oHolder.List.Clear()
                oHolder.List.AddRange(oSorted)
            End If
            LayoutChanged()
        End Sub

        Private Sub BindData()
            Dim oTable As DataTable = Nothing
            Dim oRowList As New List(Of DataRow)

            ClearNodes()
            If TypeOf oDataSource Is DataSet AndAlso CType(oDataSource, DataSet).Tables.Count > 0 Then
                oTable = CType(oDataSource, DataSet).Tables(0)
            ElseIf TypeOf oDataSource Is DataTable Then
                oTable = CType(oDataSource, DataTable)
            End If
            If Not oTable Is Nothing Then
                For Each oRow As DataRow In oTable.Rows
                    If oRow.RowState <> DataRowState.Deleted Then oRowList.Add(oRow)
                Next
            ElseIf TypeOf oDataSource Is DataView Then
                oTable = CType(oDataSource, DataView).Table
                For Each oRowView As DataRowView In CType(oDataSource, DataView)
                    oRowList.Add(oRowView.Row)
                Next
            End If
            If oTable Is Nothing Then Exit Sub

            BeginUnboundLoad()
            For Each oField As DataColumn In oTable.Columns
                Dim bFound As Boolean = False
                For Each oColumn As TreeListColumn In oColumns
                    If String.Equals(oColumn.FieldKey, oField.ColumnName, StringComparison.OrdinalIgnoreCase) Then bFound = True
                Next
                If Not bFound Then
                    Dim oColumn As New TreeListColumn()
                    oColumn.FieldName = oField.ColumnName
                    oColumn.Caption = oField.ColumnName
                    oColumns.Add(oColumn)
                    oColumn.Visible = True
                End If
            Next
            For Each oRow As DataRow In oRowList
                Dim aValues(oColumns.Count - 1) As Object
                For i As Integer = 0 To oColumns.Count - 1
                    If oTable.Columns.Contains(oColumns(i).FieldKey) Then aValues(i) = oRow(oColumns(i).FieldKey)
                Next
                ' Every row becomes a root node here (parent -1). DevExpress instead builds a
                ' hierarchy by matching each row's ParentFieldName value to another row's
                ' KeyFieldName value.
                AppendNode(aValues, -1)
            Next
            EndUnboundLoad()
        End Sub

#End Region

#Region " Sorting "

        ''' <summary>
        ''' Orders nodes by the sort columns in the order they were given a SortOrder; nodes that
        ''' compare equal keep their order.
        ''' </summary>
        Private Class NodeComparer
            Implements IComparer(Of TreeListNode)

            Private oSortColumns As List(Of TreeListColumn)

            Public Sub New(ByVal oSortColumns As List(Of TreeListColumn))
                Me.oSortColumns = oSortColumns
            End Sub

            Public Function Compare(ByVal x As TreeListNode, ByVal y As TreeListNode) As Integer Implements IComparer(Of TreeListNode).Compare
                For Each oColumn As TreeListColumn In oSortColumns
                    Dim iResult As Integer = CompareValues(x.GetValue(oColumn.AbsoluteIndex), y.GetValue(oColumn.AbsoluteIndex))
                    If oColumn.SortOrder = SortOrder.Descending Then iResult = -iResult
                    If iResult <> 0 Then Return iResult
                Next
                Return 0
            End Function

            Private Shared Function CompareValues(ByVal a As Object, ByVal b As Object) As Integer
                If a Is DBNull.Value Then a = Nothing
                If b Is DBNull.Value Then b = Nothing
                If a Is Nothing Then Return If(b Is Nothing, 0, -1)
                If b Is Nothing Then Return 1
                If TypeOf a Is String OrElse TypeOf b Is String OrElse a.GetType() IsNot b.GetType() OrElse Not TypeOf a Is IComparable Then
                    Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase)
                End If
                Return CType(a, IComparable).CompareTo(b)
            End Function
        End Class

        Private Sub SortNodes(ByVal oHolder As TreeListNodes)
            If oSortColumns.Count = 0 Then Exit Sub
            Dim oSorted As List(Of TreeListNode) = oHolder.List.OrderBy(Function(n As TreeListNode) n, New NodeComparer(oSortColumns)).ToList()
            oHolder.List.Clear()
            oHolder.List.AddRange(oSorted)
            For Each oNode As TreeListNode In oSorted
                SortNodes(oNode.Nodes)
            Next
        End Sub

        Private Sub ApplySort()
            SortNodes(oNodes)
            LayoutChanged()
            RaiseEvent EndSorting(Me, EventArgs.Empty)
        End Sub

        Friend Sub ColumnSortChanged(ByVal oColumn As TreeListColumn)
            oSortColumns.Remove(oColumn)
            If oColumn.SortOrder <> SortOrder.None Then oSortColumns.Add(oColumn)
            If iSortLockCount = 0 AndAlso iUnboundLoadCount = 0 Then ApplySort()
        End Sub

        Friend Sub ColumnsCleared()
            oSortColumns.Clear()
            LayoutChanged()
        End Sub

        Public Sub BeginSort()
            iSortLockCount += 1
        End Sub

        Public Sub EndSort()
            If iSortLockCount > 0 Then iSortLockCount -= 1
            If iSortLockCount = 0 Then ApplySort()
        End Sub

        ''' <summary>
        ''' Sets every column's SortOrder to None; the nodes keep their present order.
        ''' </summary>
        Public Sub ClearSorting()
            BeginSort()
            For Each oColumn As TreeListColumn In oSortColumns.ToArray()
                oColumn.SortOrder = SortOrder.None
            Next
            EndSort()
        End Sub

        Public ReadOnly Property SortedColumnCount() As Integer
            Get
                Return oSortColumns.Count
            End Get
        End Property

        Public Function GetSortColumn(ByVal iIndex As Integer) As TreeListColumn
            Return oSortColumns(iIndex)
        End Function

#End Region

#Region " Layout "

        Public Sub BeginUpdate()
            iUpdateCount += 1
        End Sub

        Public Sub EndUpdate()
            If iUpdateCount > 0 Then iUpdateCount -= 1
            If iUpdateCount = 0 Then LayoutChanged()
        End Sub

        Friend Sub LayoutChanged()
            If bInLayout Then Exit Sub
            bLayoutDirty = True
            If iUpdateCount = 0 Then Invalidate()
        End Sub

        Private ReadOnly Property HeaderHeight() As Integer
            Get
                If Not oOptionsView.ShowColumns Then Return 0
                Return HeaderFont.Height + 8
            End Get
        End Property

        Private ReadOnly Property HeaderFont() As Font
            Get
                Return If(oAppearance.HeaderPanel.Font, Me.Font)
            End Get
        End Property

        Private ReadOnly Property IndicatorWidth() As Integer
            Get
                Return If(oOptionsView.ShowIndicator, INDICATOR_WIDTH, 0)
            End Get
        End Property

        Private ReadOnly Property ViewWidth() As Integer
            Get
                Return Me.ClientSize.Width - If(vScroll.Visible, vScroll.Width, 0)
            End Get
        End Property

        Private ReadOnly Property ViewHeight() As Integer
            Get
                Return Me.ClientSize.Height - If(hScroll.Visible, hScroll.Height, 0)
            End Get
        End Property

        Private ReadOnly Property DefaultRowHeight() As Integer
            Get
                Dim iHeight As Integer = Me.Font.Height + 4
                If Not ilSelectImageList Is Nothing Then iHeight = Math.Max(iHeight, ilSelectImageList.ImageSize.Height + 2)
                Return iHeight
            End Get
        End Property

        ''' <summary>
        ''' The shown columns in VisibleIndex order with their drawn left edge and width.
        ''' AutoWidth spreads the view width over the columns that are not FixedWidth.
        ''' </summary>
        Private Function GetColumnLayout() As List(Of ColumnInfo)
            Dim oShown As List(Of TreeListColumn) = oColumns.Cast(Of TreeListColumn)().Where(Function(c) c.VisibleIndex >= 0) _
                .OrderBy(Function(c) c.VisibleIndex).ThenBy(Function(c) c.AbsoluteIndex).ToList()
            Dim oLayout As New List(Of ColumnInfo)
            Dim iLeft As Integer = IndicatorWidth - If(hScroll.Visible, hScroll.Value, 0)
            Dim iAvailable As Integer = ViewWidth - IndicatorWidth
            Dim iFixed As Integer = oShown.Where(Function(c) c.OptionsColumn.FixedWidth).Sum(Function(c) c.Width)
            Dim iFlex As Integer = oShown.Where(Function(c) Not c.OptionsColumn.FixedWidth).Sum(Function(c) c.Width)
            Dim iFlexLeft As Integer = Math.Max(0, iAvailable - iFixed)
            Dim oLastFlex As TreeListColumn = oShown.LastOrDefault(Function(c) Not c.OptionsColumn.FixedWidth)

            For Each oColumn As TreeListColumn In oShown
                Dim iWidth As Integer = oColumn.Width
                If oOptionsView.AutoWidth AndAlso Not oColumn.OptionsColumn.FixedWidth Then
                    If oColumn Is oLastFlex Then
                        iWidth = iFlexLeft
                    ElseIf iFlex > 0 Then
                        iWidth = CInt(CLng(oColumn.Width) * Math.Max(0, iAvailable - iFixed) \ iFlex)
                    End If
                    iFlexLeft -= iWidth
                End If
                Dim oInfo As New ColumnInfo()
                oInfo.Column = oColumn
                oInfo.Left = iLeft
                oInfo.Width = Math.Max(0, iWidth)
                oLayout.Add(oInfo)
                iLeft += oInfo.Width
            Next
            Return oLayout
        End Function

        Friend Function GetColumnDrawWidth(ByVal oColumn As TreeListColumn) As Integer
            For Each oInfo As ColumnInfo In GetColumnLayout()
                If oInfo.Column Is oColumn Then Return oInfo.Width
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Rebuilds the list of shown rows with their heights, then the scroll bars.
        ''' </summary>
        Private Sub EnsureLayout()
            If Not bLayoutDirty OrElse bInLayout Then Exit Sub
            bInLayout = True
            Try
                bLayoutDirty = False
                oRows.Clear()
                iContentHeight = 0
                AddRows(oNodes, 0)
                UpdateScrollBars()
            Finally
                bInLayout = False
            End Try
        End Sub

        Private Sub AddRows(ByVal oFrom As TreeListNodes, ByVal iLevel As Integer)
            For Each oNode As TreeListNode In oFrom.List
                Dim oRow As New RowInfo()
                oRow.Node = oNode
                oRow.Level = iLevel
                oRow.Top = iContentHeight
                oRow.Height = CalcRowHeight(oNode)
                oRow.PreviewHeight = CalcPreviewHeight(oNode)
                oRows.Add(oRow)
                iContentHeight += oRow.Height + oRow.PreviewHeight
                If oNode.Expanded Then AddRows(oNode.Nodes, iLevel + 1)
            Next
        End Sub

        ''' <summary>
        ''' With AutoNodeHeight a row is as tall as its pictures (a picture editor's CustomHeight
        ''' when above 0) and its memo text; CalcNodeHeight may then change the height.
        ''' </summary>
        Private Function CalcRowHeight(ByVal oNode As TreeListNode) As Integer
            Dim iHeight As Integer = DefaultRowHeight
            If oOptionsBehavior.AutoNodeHeight Then
                For Each oColumn As TreeListColumn In oColumns
                    If oColumn.VisibleIndex < 0 Then Continue For
                    Dim oValue As Object = oNode.GetValue(oColumn.AbsoluteIndex)
                    If TypeOf oValue Is Image Then
                        Dim oPictureEdit As RepositoryItemPictureEdit = TryCast(oColumn.ColumnEdit, RepositoryItemPictureEdit)
                        If Not oPictureEdit Is Nothing AndAlso oPictureEdit.CustomHeight > 0 Then
                            iHeight = Math.Max(iHeight, oPictureEdit.CustomHeight)
                        Else
                            iHeight = Math.Max(iHeight, CType(oValue, Image).Height + 2)
                        End If
                    ElseIf TypeOf oColumn.ColumnEdit Is RepositoryItemMemoEdit Then
                        Dim iLines As Integer = oNode.GetDisplayText(oColumn.AbsoluteIndex).Split(ControlChars.Lf).Length
                        iHeight = Math.Max(iHeight, iLines * CellFont(oColumn).Height + 4)
                    End If
                Next
            End If
            Dim e As New CalcNodeHeightEventArgs(oNode, iHeight)
            RaiseEvent CalcNodeHeight(Me, e)
            Return Math.Max(1, e.NodeHeight)
        End Function

        Private Function CalcPreviewHeight(ByVal oNode As TreeListNode) As Integer
            If Not oOptionsView.ShowPreview OrElse sPreviewFieldName = "" Then Return 0
            Dim sText As String = oNode.GetDisplayText(sPreviewFieldName)
            If sText = "" Then Return 0
            Return sText.Split(ControlChars.Lf).Length * PreviewFont.Height + 4
        End Function

        Private ReadOnly Property PreviewFont() As Font
            Get
                Return If(oAppearance.Preview.Font, Me.Font)
            End Get
        End Property

        Private Function CellFont(ByVal oColumn As TreeListColumn) As Font
            Return If(oColumn.AppearanceCell.Font, Me.Font)
        End Function

        Private Sub UpdateScrollBars()
            Dim iTotalWidth As Integer = IndicatorWidth + oColumns.Cast(Of TreeListColumn)().Where(Function(c) c.VisibleIndex >= 0).Sum(Function(c) c.Width)
            Dim bNeedV As Boolean = False
            Dim bNeedH As Boolean = False
            For iPass As Integer = 1 To 2
                Dim iViewW As Integer = Me.ClientSize.Width - If(bNeedV, vScroll.Width, 0)
                Dim iViewH As Integer = Me.ClientSize.Height - If(bNeedH, hScroll.Height, 0) - HeaderHeight
                bNeedV = iContentHeight > iViewH
                bNeedH = Not oOptionsView.AutoWidth AndAlso iTotalWidth > iViewW
            Next
            Dim iRowsHeight As Integer = Math.Max(1, Me.ClientSize.Height - If(bNeedH, hScroll.Height, 0) - HeaderHeight)
            vScroll.Visible = bNeedV
            hScroll.Visible = bNeedH
            If bNeedV Then
                vScroll.SetBounds(Me.ClientSize.Width - vScroll.Width, 0, vScroll.Width, Me.ClientSize.Height - If(bNeedH, hScroll.Height, 0))
                vScroll.Maximum = Math.Max(0, iContentHeight - 1)
                vScroll.LargeChange = iRowsHeight
                vScroll.SmallChange = DefaultRowHeight
                vScroll.Value = Math.Max(0, Math.Min(vScroll.Value, iContentHeight - iRowsHeight))
            Else
                vScroll.Value = 0
            End If
            If bNeedH Then
                Dim iViewW As Integer = Me.ClientSize.Width - If(bNeedV, vScroll.Width, 0)
                hScroll.SetBounds(0, Me.ClientSize.Height - hScroll.Height, iViewW, hScroll.Height)
                hScroll.Maximum = Math.Max(0, iTotalWidth - 1)
                hScroll.LargeChange = Math.Max(1, iViewW)
                hScroll.SmallChange = 20
                hScroll.Value = Math.Max(0, Math.Min(hScroll.Value, iTotalWidth - iViewW))
            Else
                hScroll.Value = 0
            End If
            CheckTopVisibleNode()
        End Sub

        Private Sub CheckTopVisibleNode()
            Dim iTop As Integer = 0
            While iTop < oRows.Count - 1 AndAlso oRows(iTop).Top + oRows(iTop).Height + oRows(iTop).PreviewHeight <= vScroll.Value
                iTop += 1
            End While
            If iTop <> iTopVisibleIndex Then
                iTopVisibleIndex = iTop
                RaiseEvent TopVisibleNodeIndexChanged(Me, EventArgs.Empty)
            End If
        End Sub

        Private Sub vScroll_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles vScroll.ValueChanged
            Invalidate()
            If Not bInLayout Then CheckTopVisibleNode()
        End Sub

        Private Sub hScroll_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles hScroll.ValueChanged
            Invalidate()
        End Sub

        Private Sub ScrollIntoView(ByVal oNode As TreeListNode)
            EnsureLayout()
            Dim iRow As Integer = RowIndexOf(oNode)
            If iRow < 0 OrElse Not vScroll.Visible Then Exit Sub
            Dim oRow As RowInfo = oRows(iRow)
            Dim iRowsHeight As Integer = ViewHeight - HeaderHeight
            Dim iValue As Integer = vScroll.Value
            If oRow.Top < iValue Then
                iValue = oRow.Top
            ElseIf oRow.Top + oRow.Height > iValue + iRowsHeight Then
                iValue = oRow.Top + oRow.Height - iRowsHeight
            End If
            vScroll.Value = Math.Max(0, Math.Min(iValue, Math.Max(0, iContentHeight - iRowsHeight)))
        End Sub

        Private Function RowIndexOf(ByVal oNode As TreeListNode) As Integer
            For i As Integer = 0 To oRows.Count - 1
                If oRows(i).Node Is oNode Then Return i
            Next
            Return -1
        End Function

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            LayoutChanged()
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            LayoutChanged()
        End Sub

        ''' <summary>
        ''' Sets each shown column that is not FixedWidth to the width of its caption and widest
        ''' cell.
        ''' </summary>
        Public Sub BestFitColumns()
            EnsureLayout()
            Dim oMeasured As New List(Of RowInfo)
            If bBestFitVisibleOnly Then
                oMeasured.AddRange(oRows)
            Else
                For Each oNode As TreeListNode In AllNodes()
                    Dim oRow As New RowInfo()
                    oRow.Node = oNode
                    oRow.Level = oNode.Level
                    oMeasured.Add(oRow)
                Next
            End If
            Dim oLayout As List(Of ColumnInfo) = GetColumnLayout()
            BeginUpdate()
            For Each oInfo As ColumnInfo In oLayout
                Dim oColumn As TreeListColumn = oInfo.Column
                If oColumn.OptionsColumn.FixedWidth Then Continue For
                Dim iWidth As Integer = TextRenderer.MeasureText(oColumn.Caption, HeaderFont).Width + 16
                For Each oRow As RowInfo In oMeasured
                    Dim iCell As Integer
                    Dim oValue As Object = oRow.Node.GetValue(oColumn.AbsoluteIndex)
                    If TypeOf oValue Is Image Then
                        iCell = CType(oValue, Image).Width + 6
                    Else
                        iCell = TextRenderer.MeasureText(oRow.Node.GetDisplayText(oColumn.AbsoluteIndex), CellFont(oColumn)).Width + 8
                    End If
                    If oInfo Is oLayout(0) Then iCell += TreeIndent(oRow.Level) + If(ilSelectImageList Is Nothing, 0, ilSelectImageList.ImageSize.Width + 2)
                    iWidth = Math.Max(iWidth, iCell)
                Next
                oColumn.Width = iWidth
            Next
            EndUpdate()
        End Sub

        Private Function IndentUnits(ByVal iLevel As Integer) As Integer
            Return iLevel + If(oOptionsView.ShowRoot, 1, 0)
        End Function

        Private Function TreeIndent(ByVal iLevel As Integer) As Integer
            Return IndentUnits(iLevel) * INDENT_WIDTH
        End Function

#End Region

#Region " Hit test "

        ''' <summary>
        ''' What lies under a client point: a header (Column), the row indicator, the expand box
        ''' (Button), a cell (Cell, with its column), the rest of a row (Row), or the empty area
        ''' below the rows (Empty).
        ''' </summary>
        Public Function CalcHitInfo(ByVal pt As Point) As TreeListHitInfo
            EnsureLayout()
            If pt.X < 0 OrElse pt.Y < 0 OrElse pt.X >= ViewWidth OrElse pt.Y >= ViewHeight Then Return New TreeListHitInfo(HitInfoType.None, Nothing, Nothing)
            Dim oLayout As List(Of ColumnInfo) = GetColumnLayout()
            Dim oColumnInfo As ColumnInfo = oLayout.FirstOrDefault(Function(c) pt.X >= c.Left AndAlso pt.X < c.Left + c.Width)
            Dim oColumn As TreeListColumn = If(oColumnInfo Is Nothing, Nothing, oColumnInfo.Column)

            If pt.Y < HeaderHeight Then
                If oColumn Is Nothing Then Return New TreeListHitInfo(HitInfoType.None, Nothing, Nothing)
                ' Column edges are not told apart from the rest of the header in this stub, so
                ' columns cannot be resized by dragging. DevExpress reports a column-edge hit
                ' there and lets the user resize the column.
                Return New TreeListHitInfo(HitInfoType.Column, Nothing, oColumn)
            End If

            Dim iY As Integer = pt.Y - HeaderHeight + vScroll.Value
            Dim oRow As RowInfo = oRows.FirstOrDefault(Function(r) iY >= r.Top AndAlso iY < r.Top + r.Height + r.PreviewHeight)
            If oRow Is Nothing Then Return New TreeListHitInfo(HitInfoType.Empty, Nothing, Nothing)
            If pt.X < IndicatorWidth Then Return New TreeListHitInfo(HitInfoType.RowIndicator, oRow.Node, Nothing)
            If iY >= oRow.Top + oRow.Height OrElse oColumn Is Nothing Then Return New TreeListHitInfo(HitInfoType.Row, oRow.Node, oColumn)

            If oColumnInfo Is oLayout(0) Then
                Dim iTextLeft As Integer = oColumnInfo.Left + TreeIndent(oRow.Level)
                If pt.X < iTextLeft Then
                    If pt.X >= iTextLeft - INDENT_WIDTH AndAlso HasButton(oRow) Then Return New TreeListHitInfo(HitInfoType.Button, oRow.Node, oColumn)
                    Return New TreeListHitInfo(HitInfoType.Row, oRow.Node, oColumn)
                End If
                If Not ilSelectImageList Is Nothing AndAlso pt.X < iTextLeft + ilSelectImageList.ImageSize.Width + 2 Then
                    ' The node image area counts as Row in this stub, whereas DevExpress reports a
                    ' press there as a SelectImage hit.
                    Return New TreeListHitInfo(HitInfoType.Row, oRow.Node, oColumn)
                End If
            End If
            Return New TreeListHitInfo(HitInfoType.Cell, oRow.Node, oColumn)
        End Function

        Private Function HasButton(ByVal oRow As RowInfo) As Boolean
            Return oOptionsView.ShowButtons AndAlso IndentUnits(oRow.Level) > 0 AndAlso oRow.Node.HasChildren
        End Function

#End Region

#Region " Mouse and keyboard "

        ''' <summary>
        ''' MouseDown handlers run first and see the selection as it was; then a left press on the
        ''' expand box opens or closes the node and a left press on a row focuses and selects it
        ''' (Ctrl adds or removes and Shift selects a range when MultiSelect is on). A left press on
        ''' a header sorts by that column.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If Not Me.Focused Then Me.Focus()
            Dim oHit As TreeListHitInfo = CalcHitInfo(e.Location)
            Dim bWasExpanded As Boolean = Not oHit.Node Is Nothing AndAlso oHit.Node.Expanded
            oMouseDownPoint = e.Location
            oMouseDownNode = If(e.Button = MouseButtons.Left, oHit.Node, Nothing)
            bDragChecked = False

            MyBase.OnMouseDown(e)

            If e.Button <> MouseButtons.Left Then Exit Sub
            If oHit.HitInfoType = HitInfoType.Column Then
                If e.Clicks = 1 Then SortByHeader(oHit.Column)
                Exit Sub
            End If
            If oHit.Node Is Nothing OrElse oHit.Node.TreeList IsNot Me Then Exit Sub
            Select Case oHit.HitInfoType
                Case HitInfoType.Button
                    oHit.Node.Expanded = Not bWasExpanded
                Case HitInfoType.Cell, HitInfoType.Row, HitInfoType.RowIndicator
                    ' A press on a cell only focuses and selects the node in this stub; no
                    ' in-place editor is opened. DevExpress opens the column's editor when editing
                    ' is allowed.
                    ClickNode(oHit.Node)
            End Select
        End Sub

        Private Sub ClickNode(ByVal oNode As TreeListNode)
            Dim eModifiers As Keys = Control.ModifierKeys
            If oOptionsSelection.MultiSelect AndAlso (eModifiers And Keys.Control) = Keys.Control Then
                If oSelection.Contains(oNode) Then oSelection.Remove(oNode) Else oSelection.Add(oNode)
                oSelectAnchor = oNode
                ChangeFocus(oNode, False)
            ElseIf oOptionsSelection.MultiSelect AndAlso (eModifiers And Keys.Shift) = Keys.Shift AndAlso Not oSelectAnchor Is Nothing Then
                Dim iFrom As Integer = RowIndexOf(oSelectAnchor)
                Dim iTo As Integer = RowIndexOf(oNode)
                oSelection.Clear()
                If iFrom >= 0 AndAlso iTo >= 0 Then
                    For i As Integer = Math.Min(iFrom, iTo) To Math.Max(iFrom, iTo)
                        oSelection.Add(oRows(i).Node)
                    Next
                End If
                oSelection.Add(oNode)
                ChangeFocus(oNode, False)
            Else
                ChangeFocus(oNode, True)
            End If
        End Sub

        Private Sub SortByHeader(ByVal oColumn As TreeListColumn)
            If oColumn Is Nothing OrElse Not oColumn.OptionsColumn.AllowSort Then Exit Sub
            Dim eOrder As SortOrder = If(oColumn.SortOrder = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
            BeginSort()
            If (Control.ModifierKeys And Keys.Shift) <> Keys.Shift Then
                For Each oOther As TreeListColumn In oSortColumns.ToArray()
                    If Not oOther Is oColumn Then oOther.SortOrder = SortOrder.None
                Next
            End If
            oColumn.SortOrder = eOrder
            EndSort()
        End Sub

        ''' <summary>
        ''' With OptionsBehavior.DragNodes, dragging a node raises BeforeDragNode and, unless the
        ''' handler sets CanDrag to False, starts a drag of the node.
        ''' </summary>
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If e.Button <> MouseButtons.Left OrElse oMouseDownNode Is Nothing OrElse bDragChecked OrElse Not oOptionsBehavior.DragNodes Then Exit Sub
            Dim oDragSize As Size = SystemInformation.DragSize
            If Math.Abs(e.X - oMouseDownPoint.X) < oDragSize.Width AndAlso Math.Abs(e.Y - oMouseDownPoint.Y) < oDragSize.Height Then Exit Sub
            bDragChecked = True
            Dim oArgs As New BeforeDragNodeEventArgs(oMouseDownNode)
            RaiseEvent BeforeDragNode(Me, oArgs)
            ' This stub only starts the drag, and nothing moves a node when it is dropped on the
            ' tree. With DragNodes on, DevExpress moves the dragged node to where it is dropped
            ' within the tree.
            If oArgs.CanDrag Then DoDragDrop(oMouseDownNode, DragDropEffects.Move Or DragDropEffects.Copy)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            oMouseDownNode = Nothing
            MyBase.OnMouseUp(e)
        End Sub

        ''' <summary>
        ''' With AllowExpandOnDblClick a double-click on a row opens or closes it before the
        ''' DoubleClick handlers run.
        ''' </summary>
        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            Dim oHit As TreeListHitInfo = CalcHitInfo(PointToClient(Control.MousePosition))
            If oOptionsBehavior.AllowExpandOnDblClick AndAlso Not oHit.Node Is Nothing AndAlso oHit.Node.HasChildren _
               AndAlso (oHit.HitInfoType = HitInfoType.Cell OrElse oHit.HitInfoType = HitInfoType.Row) Then
                oHit.Node.Expanded = Not oHit.Node.Expanded
            End If
            MyBase.OnDoubleClick(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not vScroll.Visible Then Exit Sub
            Dim iValue As Integer = vScroll.Value - (e.Delta \ 120) * 3 * DefaultRowHeight
            vScroll.Value = Math.Max(0, Math.Min(iValue, vScroll.Maximum - vScroll.LargeChange + 1))
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                ' Only these keys move the focus in this stub, whereas DevExpress also moves it
                ' with Page Up and Page Down.
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Home, Keys.End
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>
        ''' Up/Down/Home/End move the focus; Left closes the node or goes to its parent, Right
        ''' opens it or goes to its first child.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Exit Sub
            EnsureLayout()
            If oRows.Count = 0 Then Exit Sub
            Dim iRow As Integer = RowIndexOf(oFocusedNode)
            Dim oTarget As TreeListNode = Nothing
            Select Case e.KeyCode
                Case Keys.Up : oTarget = oRows(Math.Max(0, iRow - 1)).Node
                Case Keys.Down : oTarget = oRows(Math.Min(oRows.Count - 1, iRow + 1)).Node
                Case Keys.Home : oTarget = oRows(0).Node
                Case Keys.End : oTarget = oRows(oRows.Count - 1).Node
                Case Keys.Left
                    If iRow >= 0 Then
                        If oFocusedNode.Expanded Then oFocusedNode.Expanded = False Else oTarget = oFocusedNode.ParentNode
                    End If
                Case Keys.Right
                    If iRow >= 0 AndAlso oFocusedNode.HasChildren Then
                        If Not oFocusedNode.Expanded Then
                            oFocusedNode.Expanded = True
                        ElseIf oFocusedNode.Nodes.Count > 0 Then
                            oTarget = oFocusedNode.Nodes(0)
                        End If
                    End If
                Case Else
                    Exit Sub
            End Select
            If Not oTarget Is Nothing Then ChangeFocus(oTarget, True)
            e.Handled = True
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

#End Region

#Region " Painting "

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            EnsureLayout()
            Dim g As Graphics = e.Graphics
            Dim iViewW As Integer = ViewWidth
            Dim iViewH As Integer = ViewHeight
            Dim iHeaderH As Integer = HeaderHeight
            Dim oLayout As List(Of ColumnInfo) = GetColumnLayout()

            Using oCache As New GraphicsCache(g)
                g.FillRectangle(oCache.GetSolidBrush(If(oAppearance.Empty.BackColor.IsEmpty, Me.BackColor, oAppearance.Empty.BackColor)), Me.ClientRectangle)
                If vScroll.Visible AndAlso hScroll.Visible Then
                    g.FillRectangle(SystemBrushes.Control, iViewW, iViewH, Me.ClientSize.Width - iViewW, Me.ClientSize.Height - iViewH)
                End If

                g.SetClip(New Rectangle(0, iHeaderH, iViewW, Math.Max(0, iViewH - iHeaderH)))
                For i As Integer = 0 To oRows.Count - 1
                    Dim iTop As Integer = iHeaderH + oRows(i).Top - vScroll.Value
                    If iTop >= iViewH Then Exit For
                    If iTop + oRows(i).Height + oRows(i).PreviewHeight <= iHeaderH Then Continue For
                    DrawRow(oCache, oRows(i), i, iTop, oLayout, iViewW)
                Next
                g.ResetClip()

                If iHeaderH > 0 Then DrawHeader(oCache, oLayout, iViewW, iHeaderH)
            End Using
        End Sub

        Private Sub DrawHeader(ByVal oCache As GraphicsCache, ByVal oLayout As List(Of ColumnInfo), ByVal iViewW As Integer, ByVal iHeaderH As Integer)
            Dim g As Graphics = oCache.Graphics
            Dim oHeader As AppearanceObject = oAppearance.HeaderPanel
            Dim oBack As Brush = oCache.GetSolidBrush(If(oHeader.BackColor.IsEmpty, SystemColors.Control, oHeader.BackColor))
            Dim cFore As Color = If(oHeader.ForeColor.IsEmpty, SystemColors.ControlText, oHeader.ForeColor)
            g.SetClip(New Rectangle(0, 0, iViewW, iHeaderH))
            g.FillRectangle(oBack, 0, 0, iViewW, iHeaderH)
            For Each oInfo As ColumnInfo In oLayout
                Dim oRect As New Rectangle(oInfo.Left, 0, oInfo.Width, iHeaderH)
                ControlPaint.DrawBorder3D(g, oRect, Border3DStyle.Etched, Border3DSide.Right Or Border3DSide.Bottom)
                Dim oTextRect As New Rectangle(oRect.Left + 3, oRect.Top, Math.Max(0, oRect.Width - 6), oRect.Height)
                If oInfo.Column.SortOrder <> SortOrder.None AndAlso oTextRect.Width > 12 Then
                    oTextRect.Width -= 10
                    Dim iX As Integer = oTextRect.Right + 2
                    Dim iY As Integer = iHeaderH \ 2
                    Dim aPoints() As Point
                    If oInfo.Column.SortOrder = SortOrder.Ascending Then
                        aPoints = New Point() {New Point(iX, iY + 2), New Point(iX + 7, iY + 2), New Point(iX + 3, iY - 2)}
                    Else
                        aPoints = New Point() {New Point(iX, iY - 2), New Point(iX + 7, iY - 2), New Point(iX + 3, iY + 2)}
                    End If
                    g.FillPolygon(oCache.GetSolidBrush(SystemColors.ControlDark), aPoints)
                End If
                TextRenderer.DrawText(g, oInfo.Column.Caption, HeaderFont, oTextRect, cFore, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
            Next
            If IndicatorWidth > 0 Then ControlPaint.DrawBorder3D(g, New Rectangle(0, 0, IndicatorWidth, iHeaderH), Border3DStyle.Etched, Border3DSide.Right Or Border3DSide.Bottom)
            g.ResetClip()
        End Sub

        Private Sub DrawRow(ByVal oCache As GraphicsCache, ByVal oRow As RowInfo, ByVal iRowIndex As Integer, ByVal iTop As Integer, ByVal oLayout As List(Of ColumnInfo), ByVal iViewW As Integer)
            Dim g As Graphics = oCache.Graphics
            Dim oNode As TreeListNode = oRow.Node
            Dim oRowRect As New Rectangle(0, iTop, iViewW, oRow.Height + oRow.PreviewHeight)
            Dim cBack As Color = Me.BackColor
            Dim cFore As Color = Me.ForeColor
            Dim oRowAppearance As AppearanceObject = Nothing

            If oOptionsView.EnableAppearanceEvenRow AndAlso iRowIndex Mod 2 = 0 Then oRowAppearance = oAppearance.EvenRow
            If oOptionsView.EnableAppearanceOddRow AndAlso iRowIndex Mod 2 = 1 Then oRowAppearance = oAppearance.OddRow
            If Not oRowAppearance Is Nothing Then
                If Not oRowAppearance.BackColor.IsEmpty Then cBack = oRowAppearance.BackColor
                If Not oRowAppearance.ForeColor.IsEmpty Then cFore = oRowAppearance.ForeColor
            End If

            ' The focused row, and with MultiSelect every selected row, is highlighted.
            Dim bFocused As Boolean = oNode Is oFocusedNode AndAlso oOptionsSelection.EnableAppearanceFocusedRow
            Dim bSelected As Boolean = oOptionsSelection.MultiSelect AndAlso oSelection.Contains(oNode)
            If bFocused OrElse bSelected Then
                Dim oHighlight As AppearanceObject = If(bFocused, oAppearance.FocusedRow, oAppearance.SelectedRow)
                If Not Me.ContainsFocus AndAlso Not oAppearance.HideSelectionRow.BackColor.IsEmpty Then oHighlight = oAppearance.HideSelectionRow
                cBack = If(oHighlight.BackColor.IsEmpty, SystemColors.Highlight, oHighlight.BackColor)
                cFore = If(oHighlight.ForeColor.IsEmpty, SystemColors.HighlightText, oHighlight.ForeColor)
            End If
            g.FillRectangle(oCache.GetSolidBrush(cBack), oRowRect)

            If IndicatorWidth > 0 Then
                g.FillRectangle(SystemBrushes.Control, 0, iTop, IndicatorWidth, oRowRect.Height)
                ControlPaint.DrawBorder3D(g, New Rectangle(0, iTop, IndicatorWidth, oRowRect.Height), Border3DStyle.Etched, Border3DSide.Right Or Border3DSide.Bottom)
                If oNode Is oFocusedNode Then
                    Dim iY As Integer = iTop + oRow.Height \ 2
                    g.FillPolygon(SystemBrushes.ControlText, New Point() {New Point(4, iY - 4), New Point(4, iY + 4), New Point(8, iY)})
                End If
            End If

            Dim iTreeTextLeft As Integer = 0
            For Each oInfo As ColumnInfo In oLayout
                If oInfo.Left >= iViewW Then Exit For
                If oInfo.Left + oInfo.Width <= 0 Then Continue For
                Dim oCellRect As New Rectangle(oInfo.Left, iTop, oInfo.Width, oRow.Height)
                If oInfo Is oLayout(0) Then
                    oCellRect = DrawTreePart(oCache, oRow, oCellRect, cFore)
                    iTreeTextLeft = oCellRect.Left
                End If
                DrawCell(oCache, oNode, oInfo.Column, oCellRect, cBack, cFore, bFocused OrElse bSelected)
                If oOptionsView.ShowVertLines Then
                    g.DrawLine(oCache.GetPen(SystemColors.ControlLight), oInfo.Left + oInfo.Width - 1, iTop, oInfo.Left + oInfo.Width - 1, iTop + oRow.Height - 1)
                End If
            Next

            If oRow.PreviewHeight > 0 Then
                Dim oPreview As AppearanceObject = oAppearance.Preview
                Dim oPreviewRect As New Rectangle(iTreeTextLeft, iTop + oRow.Height, Math.Max(0, iViewW - iTreeTextLeft), oRow.PreviewHeight)
                If Not oPreview.BackColor.IsEmpty AndAlso Not (bFocused OrElse bSelected) Then g.FillRectangle(oCache.GetSolidBrush(oPreview.BackColor), oPreviewRect)
                Dim cPreviewFore As Color = If(oPreview.ForeColor.IsEmpty OrElse bFocused OrElse bSelected, cFore, oPreview.ForeColor)
                TextRenderer.DrawText(g, oNode.GetDisplayText(sPreviewFieldName), PreviewFont, oPreviewRect, cPreviewFore, TextFormatFlags.Left Or TextFormatFlags.Top Or TextFormatFlags.WordBreak Or TextFormatFlags.NoPrefix)
            End If

            If oOptionsView.ShowHorzLines Then
                g.DrawLine(oCache.GetPen(SystemColors.ControlLight), IndicatorWidth, oRowRect.Bottom - 1, iViewW, oRowRect.Bottom - 1)
            End If
            If oNode Is oFocusedNode AndAlso oOptionsView.ShowFocusedFrame AndAlso Me.Focused Then
                ControlPaint.DrawFocusRectangle(g, New Rectangle(IndicatorWidth, iTop, Math.Max(0, iViewW - IndicatorWidth), oRowRect.Height))
            End If
        End Sub

        ''' <summary>
        ''' Draws the indent, expand box and node image in the first shown column and returns the
        ''' rest of the cell, where the value goes.
        ''' </summary>
        Private Function DrawTreePart(ByVal oCache As GraphicsCache, ByVal oRow As RowInfo, ByVal oCellRect As Rectangle, ByVal cFore As Color) As Rectangle
            Dim g As Graphics = oCache.Graphics
            Dim iLeft As Integer = oCellRect.Left + TreeIndent(oRow.Level)
            If HasButton(oRow) Then
                Dim oBox As New Rectangle(iLeft - INDENT_WIDTH + (INDENT_WIDTH - 9) \ 2, oCellRect.Top + (oCellRect.Height - 9) \ 2, 8, 8)
                g.FillRectangle(SystemBrushes.Window, oBox)
                g.DrawRectangle(SystemPens.ControlDark, oBox)
                g.DrawLine(SystemPens.ControlText, oBox.Left + 2, oBox.Top + 4, oBox.Right - 2, oBox.Top + 4)
                If Not oRow.Node.Expanded Then g.DrawLine(SystemPens.ControlText, oBox.Left + 4, oBox.Top + 2, oBox.Left + 4, oBox.Bottom - 2)
            End If
            If Not ilSelectImageList Is Nothing Then
                Dim iImage As Integer = If(oRow.Node Is oFocusedNode, oRow.Node.SelectImageIndex, oRow.Node.ImageIndex)
                Dim oSize As Size = ilSelectImageList.ImageSize
                If iImage >= 0 AndAlso iImage < ilSelectImageList.Images.Count Then
                    g.DrawImage(ilSelectImageList.Images(iImage), iLeft, oCellRect.Top + (oCellRect.Height - oSize.Height) \ 2, oSize.Width, oSize.Height)
                End If
                iLeft += oSize.Width + 2
            End If
            Return New Rectangle(iLeft, oCellRect.Top, Math.Max(0, oCellRect.Right - iLeft), oCellRect.Height)
        End Function

        ''' <summary>
        ''' Offers the cell to CustomDrawNodeCell with the control font, the column's AppearanceCell
        ''' and the row colours (which win on a highlighted row), then draws it (unless Handled) with the appearance as the
        ''' handler left it: an Image value as a picture, anything else as its display text.
        ''' </summary>
        Private Sub DrawCell(ByVal oCache As GraphicsCache, ByVal oNode As TreeListNode, ByVal oColumn As TreeListColumn, ByVal oCellRect As Rectangle, ByVal cBack As Color, ByVal cFore As Color, ByVal bHighlighted As Boolean)
            Dim g As Graphics = oCache.Graphics
            Dim oValue As Object = oNode.GetValue(oColumn.AbsoluteIndex)
            Dim oCellAppearance As New AppearanceObject()
            oCellAppearance.Font = Me.Font
            oCellAppearance.BackColor = cBack
            oCellAppearance.ForeColor = cFore
            oCellAppearance.Combine(oColumn.AppearanceCell)
            If bHighlighted Then
                oCellAppearance.BackColor = cBack
                oCellAppearance.ForeColor = cFore
            End If

            Dim sText As String = If(TypeOf oValue Is Image, "", oNode.GetDisplayText(oColumn.AbsoluteIndex))
            Dim e As New CustomDrawNodeCellEventArgs(oNode, oCellAppearance, oCache, oCellRect, sText)
            RaiseEvent CustomDrawNodeCell(Me, e)
            If e.Handled Then Exit Sub

            If oCellAppearance.BackColor <> cBack Then g.FillRectangle(oCache.GetSolidBrush(oCellAppearance.BackColor), oCellRect)
            Dim oInner As New Rectangle(oCellRect.Left + 2, oCellRect.Top + 1, Math.Max(0, oCellRect.Width - 4), Math.Max(0, oCellRect.Height - 2))
            Dim oFormat As StringFormat = oCellAppearance.TextOptions.GetStringFormat()
            If TypeOf oValue Is Image Then
                Dim oImage As Image = CType(oValue, Image)
                Dim fScale As Double = Math.Min(1.0, Math.Min(oInner.Width / Math.Max(1, oImage.Width), oInner.Height / Math.Max(1, oImage.Height)))
                Dim iW As Integer = CInt(oImage.Width * fScale)
                Dim iH As Integer = CInt(oImage.Height * fScale)
                Dim iX As Integer = oInner.Left
                Dim iY As Integer = oInner.Top + (oInner.Height - iH) \ 2
                If oFormat.Alignment = StringAlignment.Center Then iX = oInner.Left + (oInner.Width - iW) \ 2
                If oFormat.Alignment = StringAlignment.Far Then iX = oInner.Right - iW
                If oFormat.LineAlignment = StringAlignment.Near Then iY = oInner.Top
                g.DrawImage(oImage, iX, iY, iW, iH)
            Else
                If Not TypeOf oColumn.ColumnEdit Is RepositoryItemMemoEdit Then oFormat.FormatFlags = oFormat.FormatFlags Or StringFormatFlags.NoWrap
                g.DrawString(e.CellText, If(oCellAppearance.Font, Me.Font), oCache.GetSolidBrush(oCellAppearance.ForeColor), oInner, oFormat)
            End If
            oFormat.Dispose()
        End Sub

#End Region

    End Class

End Namespace
