' Stand-in for the DevExpress WinForms control library (XtraTreeList nodes, columns, options and
' event arguments), written from the callers in DFMcore, GarraRio and GarviTo. It is not the DevExpress
' library: only the members those callers use.

Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Namespace DevExpress.XtraTreeList

    ''' <summary>
    ''' Hit-test results, node event arguments, option groups, appearances, the selection list,
    ''' columns, nodes and a node iterator all defer their real work to the owning TreeList. Option
    ''' setters, column edits and node changes call back into that owner (LayoutChanged, Invalidate,
    ''' ColumnSortChanged, NodeValueChanged) so it lays out or redraws again, and option groups hold
    ''' those calls back between BeginUpdate and EndUpdate. A node keeps one value per column at
    ''' that column's position in Columns, so a column object, index or name is first turned into
    ''' that position. Detach clears a node's tree list link through its whole subtree, and
    ''' RemoveDetached then drops such nodes from the selection.
    ''' </summary>
    Public Enum LineStyle
        None = 0
        Percent50 = 1
    End Enum

    ''' <summary>
    ''' The part of the tree list under a point. DFMcore compares with CType(12, ...) where it means
    ''' a cell and CType(15, ...) where it means the expand box, so Cell is 12 and Button is 15.
    ''' </summary>
    Public Enum HitInfoType
        None = 0
        Empty = 1
        Column = 2
        RowIndicator = 9
        RowFooter = 10
        Row = 11
        Cell = 12
        Button = 15
    End Enum

    Public Enum SummaryItemType
        None = 0
        Count = 1
    End Enum

    Public Class TreeListHitInfo
        Private eHitInfoType As HitInfoType
        Private oNode As TreeListNode
        Private oColumn As TreeListColumn

        Friend Sub New(ByVal eHitInfoType As HitInfoType, ByVal oNode As TreeListNode, ByVal oColumn As TreeListColumn)
            Me.eHitInfoType = eHitInfoType
            Me.oNode = oNode
            Me.oColumn = oColumn
        End Sub

        Public ReadOnly Property HitInfoType() As HitInfoType
            Get
                Return eHitInfoType
            End Get
        End Property

        Public ReadOnly Property Node() As TreeListNode
            Get
                Return oNode
            End Get
        End Property

        Public ReadOnly Property Column() As TreeListColumn
            Get
                Return oColumn
            End Get
        End Property
    End Class

#Region " Event arguments "

    Public Class NodeEventArgs
        Inherits EventArgs

        Private oNode As TreeListNode

        Public Sub New(ByVal oNode As TreeListNode)
            Me.oNode = oNode
        End Sub

        Public ReadOnly Property Node() As TreeListNode
            Get
                Return oNode
            End Get
        End Property
    End Class

    Public Class FocusedNodeChangedEventArgs
        Inherits NodeEventArgs

        Private oOldNode As TreeListNode

        Public Sub New(ByVal oOldNode As TreeListNode, ByVal oNode As TreeListNode)
            MyBase.New(oNode)
            Me.oOldNode = oOldNode
        End Sub

        Public ReadOnly Property OldNode() As TreeListNode
            Get
                Return oOldNode
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Raised before a node opens.
    ''' </summary>
    Public Class BeforeExpandEventArgs
        Inherits NodeEventArgs

        Public Sub New(ByVal oNode As TreeListNode)
            MyBase.New(oNode)
        End Sub
    End Class

    ''' <summary>
    ''' Raised when the built-in node drag (OptionsBehavior.DragNodes) is about to start;
    ''' CanDrag = False stops it.
    ''' </summary>
    Public Class BeforeDragNodeEventArgs
        Inherits NodeEventArgs

        Private bCanDrag As Boolean = True

        Public Sub New(ByVal oNode As TreeListNode)
            MyBase.New(oNode)
        End Sub

        Public Property CanDrag() As Boolean
            Get
                Return bCanDrag
            End Get
            Set(ByVal Value As Boolean)
                bCanDrag = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Raised for each shown node while rows are laid out; the handler may change NodeHeight.
    ''' </summary>
    Public Class CalcNodeHeightEventArgs
        Inherits NodeEventArgs

        Private iNodeHeight As Integer

        Public Sub New(ByVal oNode As TreeListNode, ByVal iNodeHeight As Integer)
            MyBase.New(oNode)
            Me.iNodeHeight = iNodeHeight
        End Sub

        Public Property NodeHeight() As Integer
            Get
                Return iNodeHeight
            End Get
            Set(ByVal Value As Integer)
                iNodeHeight = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Raised for each cell before it is drawn. The cell is then drawn with Appearance as the
    ''' handler left it, unless the handler drew it itself and set Handled.
    ''' </summary>
    Public Class CustomDrawNodeCellEventArgs
        Inherits NodeEventArgs

        Private oAppearance As AppearanceObject
        Private oCache As DevExpress.Utils.Drawing.GraphicsCache
        Private oBounds As Rectangle
        Private sCellText As String
        Private bHandled As Boolean = False

        Friend Sub New(ByVal oNode As TreeListNode, ByVal oAppearance As AppearanceObject, ByVal oCache As DevExpress.Utils.Drawing.GraphicsCache, ByVal oBounds As Rectangle, ByVal sCellText As String)
            MyBase.New(oNode)
            Me.oAppearance = oAppearance
            Me.oCache = oCache
            Me.oBounds = oBounds
            Me.sCellText = sCellText
        End Sub

        Public ReadOnly Property Appearance() As AppearanceObject
            Get
                Return oAppearance
            End Get
        End Property

        Public ReadOnly Property Cache() As DevExpress.Utils.Drawing.GraphicsCache
            Get
                Return oCache
            End Get
        End Property

        Public ReadOnly Property Graphics() As Graphics
            Get
                Return oCache.Graphics
            End Get
        End Property

        Public ReadOnly Property Bounds() As Rectangle
            Get
                Return oBounds
            End Get
        End Property

        Public ReadOnly Property CellText() As String
            Get
                Return sCellText
            End Get
        End Property

        Public Property Handled() As Boolean
            Get
                Return bHandled
            End Get
            Set(ByVal Value As Boolean)
                bHandled = Value
            End Set
        End Property
    End Class

#End Region

#Region " Options "

    ''' <summary>
    ''' Base of the option groups. Setting an option redraws the owning tree list, and
    ''' BeginUpdate/EndUpdate gather a batch of settings into one redraw.
    ''' </summary>
    Public Class TreeListOptionsBase
        Private oOwner As TreeList
        Private iUpdateCount As Integer = 0

        Friend Sub New(ByVal oOwner As TreeList)
            Me.oOwner = oOwner
        End Sub

        Public Sub BeginUpdate()
            iUpdateCount += 1
        End Sub

        Public Sub EndUpdate()
            If iUpdateCount > 0 Then iUpdateCount -= 1
            If iUpdateCount = 0 Then OnChanged()
        End Sub

        Protected Sub OnChanged()
            If iUpdateCount = 0 AndAlso Not oOwner Is Nothing Then oOwner.LayoutChanged()
        End Sub
    End Class

    ''' <summary>
    ''' AllowExpandOnDblClick and DragNodes act; the other flags only hold their value.
    ''' </summary>
    Public Class TreeListOptionsBehavior
        Inherits TreeListOptionsBase

        Friend Sub New(ByVal oOwner As TreeList)
            MyBase.New(oOwner)
        End Sub

        Public Property AllowExpandOnDblClick() As Boolean = True
        Public Property AutoChangeParent() As Boolean = True
        Public Property AutoFocusNewNode() As Boolean = False
        Public Property AutoMoveRowFocus() As Boolean = False
        Public Property AutoNodeHeight() As Boolean = True
        Public Property AutoSelectAllInEditor() As Boolean = True
        Public Property CanCloneNodesOnDrop() As Boolean = False
        Public Property CloseEditorOnLostFocus() As Boolean = True
        Public Property DragNodes() As Boolean = False
        Public Property Editable() As Boolean = True
        Public Property EnterMovesNextColumn() As Boolean = False
        Public Property ExpandNodeOnDrag() As Boolean = True
        Public Property KeepSelectedOnClick() As Boolean = True
        Public Property MoveOnEdit() As Boolean = True
        Public Property PopulateServiceColumns() As Boolean = False
        Public Property ResizeNodes() As Boolean = True
        Public Property ShowEditorOnMouseUp() As Boolean = False
        Public Property ShowToolTips() As Boolean = True
        Public Property SmartMouseHover() As Boolean = True
        Public Property UseTabKey() As Boolean = False
    End Class

    ''' <summary>
    ''' What the tree list draws. ShowRowFooterSummary, ShowSummaryFooter,
    ''' AutoCalcPreviewLineCount and ShowIndentAsRowStyle only hold their value.
    ''' </summary>
    Public Class TreeListOptionsView
        Inherits TreeListOptionsBase

        Private bAutoWidth As Boolean = True
        Private bEnableAppearanceEvenRow As Boolean = False
        Private bEnableAppearanceOddRow As Boolean = False
        Private bShowButtons As Boolean = True
        Private bShowColumns As Boolean = True
        Private bShowFocusedFrame As Boolean = True
        Private bShowHorzLines As Boolean = True
        Private bShowIndicator As Boolean = True
        Private bShowPreview As Boolean = False
        Private bShowRoot As Boolean = True
        Private bShowVertLines As Boolean = True

        Friend Sub New(ByVal oOwner As TreeList)
            MyBase.New(oOwner)
        End Sub

        Public Property AutoCalcPreviewLineCount() As Boolean = False
        Public Property ShowIndentAsRowStyle() As Boolean = False
        Public Property ShowRowFooterSummary() As Boolean = False
        Public Property ShowSummaryFooter() As Boolean = False

        Public Property AutoWidth() As Boolean
            Get
                Return bAutoWidth
            End Get
            Set(ByVal Value As Boolean)
                bAutoWidth = Value
                OnChanged()
            End Set
        End Property

        Public Property EnableAppearanceEvenRow() As Boolean
            Get
                Return bEnableAppearanceEvenRow
            End Get
            Set(ByVal Value As Boolean)
                bEnableAppearanceEvenRow = Value
                OnChanged()
            End Set
        End Property

        Public Property EnableAppearanceOddRow() As Boolean
            Get
                Return bEnableAppearanceOddRow
            End Get
            Set(ByVal Value As Boolean)
                bEnableAppearanceOddRow = Value
                OnChanged()
            End Set
        End Property

        Public Property ShowButtons() As Boolean
            Get
                Return bShowButtons
            End Get
            Set(ByVal Value As Boolean)
                bShowButtons = Value
                OnChanged()
            End Set
        End Property

        Public Property ShowColumns() As Boolean
            Get
                Return bShowColumns
            End Get
            Set(ByVal Value As Boolean)
                bShowColumns = Value
                OnChanged()
            End Set
        End Property

        Public Property ShowFocusedFrame() As Boolean
            Get
                Return bShowFocusedFrame
            End Get
            Set(ByVal Value As Boolean)
                bShowFocusedFrame = Value
                OnChanged()
            End Set
        End Property

        Public Property ShowHorzLines() As Boolean
            Get
                Return bShowHorzLines
            End Get
            Set(ByVal Value As Boolean)
                bShowHorzLines = Value
                OnChanged()
            End Set
        End Property

        Public Property ShowIndicator() As Boolean
            Get
                Return bShowIndicator
            End Get
            Set(ByVal Value As Boolean)
                bShowIndicator = Value
                OnChanged()
            End Set
        End Property

        Public Property ShowPreview() As Boolean
            Get
                Return bShowPreview
            End Get
            Set(ByVal Value As Boolean)
                bShowPreview = Value
                OnChanged()
            End Set
        End Property

        Public Property ShowRoot() As Boolean
            Get
                Return bShowRoot
            End Get
            Set(ByVal Value As Boolean)
                bShowRoot = Value
                OnChanged()
            End Set
        End Property

        Public Property ShowVertLines() As Boolean
            Get
                Return bShowVertLines
            End Get
            Set(ByVal Value As Boolean)
                bShowVertLines = Value
                OnChanged()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The column and footer menus are not built; these flags only hold their value.
    ''' </summary>
    Public Class TreeListOptionsMenu
        Public Property EnableColumnMenu() As Boolean = True
        Public Property EnableFooterMenu() As Boolean = True
    End Class

    Public Class TreeListOptionsSelection
        Inherits TreeListOptionsBase

        Private bMultiSelect As Boolean = False
        Private bEnableAppearanceFocusedRow As Boolean = True

        Friend Sub New(ByVal oOwner As TreeList)
            MyBase.New(oOwner)
        End Sub

        Public Property EnableAppearanceFocusedCell() As Boolean = True

        Public Property EnableAppearanceFocusedRow() As Boolean
            Get
                Return bEnableAppearanceFocusedRow
            End Get
            Set(ByVal Value As Boolean)
                bEnableAppearanceFocusedRow = Value
                OnChanged()
            End Set
        End Property

        ''' <summary>
        ''' With MultiSelect, Ctrl+click adds or removes a node and Shift+click selects the shown
        ''' rows from the focused node to the clicked one.
        ''' </summary>
        Public Property MultiSelect() As Boolean
            Get
                Return bMultiSelect
            End Get
            Set(ByVal Value As Boolean)
                bMultiSelect = Value
                OnChanged()
            End Set
        End Property
    End Class

    Public Class LookAndFeel
        Public Property UseWindowsXPTheme() As Boolean = False
    End Class

    ''' <summary>
    ''' The appearances the tree list paints with. Styles("Name") of the old API returns the same
    ''' object as Appearance.Name.
    ''' </summary>
    Public Class TreeListAppearanceCollection
        Private oOwner As TreeList
        Private oAppearances As New Dictionary(Of String, AppearanceObject)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal oOwner As TreeList)
            Me.oOwner = oOwner
        End Sub

        Friend Function GetAppearance(ByVal sName As String) As AppearanceObject
            Dim oAppearance As AppearanceObject = Nothing
            If Not oAppearances.TryGetValue(sName, oAppearance) Then
                oAppearance = New AppearanceObject()
                AddHandler oAppearance.Changed, AddressOf OnAppearanceChanged
                oAppearances.Add(sName, oAppearance)
            End If
            Return oAppearance
        End Function

        Private Sub OnAppearanceChanged(ByVal sender As Object, ByVal e As EventArgs)
            oOwner.Invalidate()
        End Sub

        Public ReadOnly Property Empty() As AppearanceObject
            Get
                Return GetAppearance("Empty")
            End Get
        End Property

        Public ReadOnly Property EvenRow() As AppearanceObject
            Get
                Return GetAppearance("EvenRow")
            End Get
        End Property

        Public ReadOnly Property OddRow() As AppearanceObject
            Get
                Return GetAppearance("OddRow")
            End Get
        End Property

        Public ReadOnly Property FocusedRow() As AppearanceObject
            Get
                Return GetAppearance("FocusedRow")
            End Get
        End Property

        Public ReadOnly Property SelectedRow() As AppearanceObject
            Get
                Return GetAppearance("SelectedRow")
            End Get
        End Property

        Public ReadOnly Property HideSelectionRow() As AppearanceObject
            Get
                Return GetAppearance("HideSelectionRow")
            End Get
        End Property

        Public ReadOnly Property HeaderPanel() As AppearanceObject
            Get
                Return GetAppearance("HeaderPanel")
            End Get
        End Property

        Public ReadOnly Property Preview() As AppearanceObject
            Get
                Return GetAppearance("Preview")
            End Get
        End Property
    End Class

    Public Class TreeListStyles
        Private oAppearance As TreeListAppearanceCollection

        Friend Sub New(ByVal oAppearance As TreeListAppearanceCollection)
            Me.oAppearance = oAppearance
        End Sub

        Default Public ReadOnly Property Item(ByVal sName As String) As AppearanceObject
            Get
                Return oAppearance.GetAppearance(sName)
            End Get
        End Property
    End Class

#End Region

    ''' <summary>
    ''' The selected nodes. Without OptionsSelection.MultiSelect the tree keeps it to the focused
    ''' node when the user clicks; code may still add more.
    ''' </summary>
    Public Class TreeListMultiSelection
        Implements IEnumerable

        Private oOwner As TreeList
        Private oNodes As New List(Of TreeListNode)

        Friend Sub New(ByVal oOwner As TreeList)
            Me.oOwner = oOwner
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return oNodes.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As TreeListNode
            Get
                Return oNodes(iIndex)
            End Get
        End Property

        Public Sub Add(ByVal oNode As TreeListNode)
            If Not oNode Is Nothing AndAlso Not oNodes.Contains(oNode) Then
                oNodes.Add(oNode)
                oOwner.Invalidate()
            End If
        End Sub

        Public Sub Add(ByVal oNodeList As IEnumerable)
            For Each oNode As TreeListNode In oNodeList
                Add(oNode)
            Next
        End Sub

        Public Sub Remove(ByVal oNode As TreeListNode)
            If oNodes.Remove(oNode) Then oOwner.Invalidate()
        End Sub

        Public Sub Clear()
            If oNodes.Count > 0 Then
                oNodes.Clear()
                oOwner.Invalidate()
            End If
        End Sub

        Public Function Contains(ByVal oNode As TreeListNode) As Boolean
            Return oNodes.Contains(oNode)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oNodes.ToArray().GetEnumerator()
        End Function

        ''' <summary>
        ''' Drops the nodes no longer in the tree.
        ''' </summary>
        Friend Sub RemoveDetached()
            If oNodes.RemoveAll(Function(n As TreeListNode) n.TreeList IsNot oOwner) > 0 Then oOwner.Invalidate()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraTreeList.Columns

    Public Class TreeListOptionsColumn
        Public Property AllowEdit() As Boolean = True
        Public Property AllowFocus() As Boolean = True
        Public Property AllowMove() As Boolean = True
        Public Property AllowMoveToCustomizationForm() As Boolean = True
        Public Property AllowSize() As Boolean = True
        ''' <summary>A click on the header sorts by the column only when AllowSort is set.</summary>
        Public Property AllowSort() As Boolean = True
        ''' <summary>A FixedWidth column keeps its Width when AutoWidth spreads the others.</summary>
        Public Property FixedWidth() As Boolean = False
        Public Property [ReadOnly]() As Boolean = False
        Public Property ShowInCustomizationForm() As Boolean = True
    End Class

    ''' <summary>
    ''' One column of a tree list. A node holds one value per column, at the column's position in
    ''' the Columns collection. The column's field is its FieldName, or its Caption when no
    ''' FieldName is given; GetValue/SetValue and Columns("...") find it by either, or by Name.
    ''' A column is shown when VisibleIndex is 0 or more; shown columns are ordered by it.
    ''' </summary>
    Public Class TreeListColumn
        Private oTreeList As TreeList
        Private sCaption As String = ""
        Private sFieldName As String = ""
        Private sName As String = ""
        Private iVisibleIndex As Integer = -1
        Private iWidth As Integer = 75
        Private eSortOrder As SortOrder = SortOrder.None
        Private oColumnEdit As RepositoryItem
        Private oAppearanceCell As New AppearanceObject()
        Private oFormat As New FormatInfo()
        Private oOptionsColumn As New TreeListOptionsColumn()

        Public Property AllNodesSummary() As Boolean = False
        Public Property SummaryFooter() As SummaryItemType = SummaryItemType.None
        Public Property SummaryFooterStrFormat() As String = ""

        Friend Property TreeList() As TreeList
            Get
                Return oTreeList
            End Get
            Set(ByVal Value As TreeList)
                oTreeList = Value
            End Set
        End Property

        Private Sub Changed()
            If Not oTreeList Is Nothing Then oTreeList.LayoutChanged()
        End Sub

        ''' <summary>
        ''' The name a node value is stored and found under: FieldName, or Caption without one.
        ''' </summary>
        Friend ReadOnly Property FieldKey() As String
            Get
                If sFieldName <> "" Then Return sFieldName
                Return sCaption
            End Get
        End Property

        Public ReadOnly Property AbsoluteIndex() As Integer
            Get
                If oTreeList Is Nothing Then Return -1
                Return oTreeList.Columns.IndexOf(Me)
            End Get
        End Property

        Public Property Caption() As String
            Get
                Return sCaption
            End Get
            Set(ByVal Value As String)
                sCaption = If(Value, "")
                Changed()
            End Set
        End Property

        Public Property FieldName() As String
            Get
                Return sFieldName
            End Get
            Set(ByVal Value As String)
                sFieldName = If(Value, "")
                Changed()
            End Set
        End Property

        Public Property Name() As String
            Get
                Return sName
            End Get
            Set(ByVal Value As String)
                sName = If(Value, "")
            End Set
        End Property

        Public Property VisibleIndex() As Integer
            Get
                Return iVisibleIndex
            End Get
            Set(ByVal Value As Integer)
                iVisibleIndex = Math.Max(-1, Value)
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' Showing a hidden column puts it after the shown ones; hiding sets VisibleIndex -1.
        ''' </summary>
        Public Property Visible() As Boolean
            Get
                Return iVisibleIndex >= 0
            End Get
            Set(ByVal Value As Boolean)
                If Value = Me.Visible Then Exit Property
                If Not Value Then
                    Me.VisibleIndex = -1
                Else
                    Dim iNext As Integer = 0
                    If Not oTreeList Is Nothing Then
                        For Each oColumn As TreeListColumn In oTreeList.Columns
                            If oColumn.VisibleIndex >= iNext Then iNext = oColumn.VisibleIndex + 1
                        Next
                    End If
                    Me.VisibleIndex = iNext
                End If
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return iWidth
            End Get
            Set(ByVal Value As Integer)
                iWidth = Math.Max(0, Value)
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' The width the column is drawn with (AutoWidth may stretch it); 0 when hidden.
        ''' </summary>
        Public ReadOnly Property VisibleWidth() As Integer
            Get
                If oTreeList Is Nothing OrElse Not Me.Visible Then Return 0
                Return oTreeList.GetColumnDrawWidth(Me)
            End Get
        End Property

        Public Property SortOrder() As SortOrder
            Get
                Return eSortOrder
            End Get
            Set(ByVal Value As SortOrder)
                If eSortOrder = Value Then Exit Property
                eSortOrder = Value
                If Not oTreeList Is Nothing Then oTreeList.ColumnSortChanged(Me)
            End Set
        End Property

        Public Property ColumnEdit() As RepositoryItem
            Get
                Return oColumnEdit
            End Get
            Set(ByVal Value As RepositoryItem)
                oColumnEdit = Value
                Changed()
            End Set
        End Property

        Public ReadOnly Property AppearanceCell() As AppearanceObject
            Get
                Return oAppearanceCell
            End Get
        End Property

        Public ReadOnly Property Format() As FormatInfo
            Get
                Return oFormat
            End Get
        End Property

        Public ReadOnly Property OptionsColumn() As TreeListOptionsColumn
            Get
                Return oOptionsColumn
            End Get
        End Property
    End Class

    Public Class TreeListColumnCollection
        Implements IEnumerable

        Private oOwner As TreeList
        Private oColumns As New List(Of TreeListColumn)

        Friend Sub New(ByVal oOwner As TreeList)
            Me.oOwner = oOwner
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return oColumns.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As TreeListColumn
            Get
                Return oColumns(iIndex)
            End Get
        End Property

        ''' <summary>
        ''' The column whose FieldName, Name or Caption is sName (exact first, then ignoring case);
        ''' Nothing when there is none.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal sName As String) As TreeListColumn
            Get
                ' DevExpress's Columns(string) indexer matches by field name only. This one also
                ' matches Name or Caption and retries ignoring case, so a lookup that finds a
                ' column here can give Nothing in DevExpress.
                For Each eComparison As StringComparison In New StringComparison() {StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase}
                    For Each oColumn As TreeListColumn In oColumns
                        If String.Equals(oColumn.FieldKey, sName, eComparison) Then Return oColumn
                    Next
                    For Each oColumn As TreeListColumn In oColumns
                        If oColumn.Name <> "" AndAlso String.Equals(oColumn.Name, sName, eComparison) Then Return oColumn
                    Next
                    For Each oColumn As TreeListColumn In oColumns
                        If String.Equals(oColumn.Caption, sName, eComparison) Then Return oColumn
                    Next
                Next
                Return Nothing
            End Get
        End Property

        Public Function Add() As TreeListColumn
            Dim oColumn As New TreeListColumn()
            Add(oColumn)
            Return oColumn
        End Function

        Public Sub Add(ByVal oColumn As TreeListColumn)
            oColumn.TreeList = oOwner
            oColumns.Add(oColumn)
            oOwner.LayoutChanged()
        End Sub

        Public Sub AddRange(ByVal aColumns() As TreeListColumn)
            For Each oColumn As TreeListColumn In aColumns
                Add(oColumn)
            Next
        End Sub

        Public Sub Clear()
            For Each oColumn As TreeListColumn In oColumns
                oColumn.TreeList = Nothing
            Next
            oColumns.Clear()
            oOwner.ColumnsCleared()
        End Sub

        Public Function IndexOf(ByVal oColumn As TreeListColumn) As Integer
            Return oColumns.IndexOf(oColumn)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oColumns.GetEnumerator()
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraTreeList.Nodes

    ''' <summary>
    ''' One row of a tree list: one value per column, its child nodes, and its images.
    ''' </summary>
    Public Class TreeListNode
        Private oTreeList As TreeList
        Private iId As Integer
        Private oParentNode As TreeListNode
        Private oNodes As TreeListNodes
        Private aValues As New List(Of Object)
        Private bExpanded As Boolean = False
        Private bHasChildren As Boolean = False
        Private iImageIndex As Integer = -1
        Private iSelectImageIndex As Integer = -1
        Private iStateImageIndex As Integer = -1
        Private oTag As Object

        Friend Sub New(ByVal oTreeList As TreeList, ByVal iId As Integer, ByVal oParentNode As TreeListNode)
            Me.oTreeList = oTreeList
            Me.iId = iId
            Me.oParentNode = oParentNode
            oNodes = New TreeListNodes(oTreeList, Me)
        End Sub

        Public ReadOnly Property Id() As Integer
            Get
                Return iId
            End Get
        End Property

        ''' <summary>
        ''' The tree list holding the node; Nothing once the node is removed.
        ''' </summary>
        Friend ReadOnly Property TreeList() As TreeList
            Get
                Return oTreeList
            End Get
        End Property

        Friend Sub Detach()
            oTreeList = Nothing
            For Each oChild As TreeListNode In oNodes
                oChild.Detach()
            Next
        End Sub

        Public ReadOnly Property ParentNode() As TreeListNode
            Get
                Return oParentNode
            End Get
        End Property

        Public ReadOnly Property Nodes() As TreeListNodes
            Get
                Return oNodes
            End Get
        End Property

        ''' <summary>
        ''' The last child node; Nothing when there is none.
        ''' </summary>
        Public ReadOnly Property LastNode() As TreeListNode
            Get
                If oNodes.Count = 0 Then Return Nothing
                Return oNodes(oNodes.Count - 1)
            End Get
        End Property

        Friend ReadOnly Property Level() As Integer
            Get
                If oParentNode Is Nothing Then Return 0
                Return oParentNode.Level + 1
            End Get
        End Property

        ''' <summary>
        ''' True when the node has children, or was told it has (so a child list loaded on
        ''' BeforeExpand gets an expand box first).
        ''' </summary>
        Public Property HasChildren() As Boolean
            Get
                Return bHasChildren OrElse oNodes.Count > 0
            End Get
            Set(ByVal Value As Boolean)
                bHasChildren = Value
                If Not oTreeList Is Nothing Then oTreeList.LayoutChanged()
            End Set
        End Property

        ''' <summary>
        ''' Opening raises BeforeExpand and then AfterExpand. Closing a node that
        ''' holds the focused node moves the focus to it.
        ''' </summary>
        Public Property Expanded() As Boolean
            Get
                Return bExpanded
            End Get
            Set(ByVal Value As Boolean)
                If Value = bExpanded Then Exit Property
                If oTreeList Is Nothing Then
                    bExpanded = Value
                ElseIf Value Then
                    ' Opening cannot be refused here. In DevExpress a BeforeExpand handler can set
                    ' CanExpand to False to keep the node closed, but these arguments have no such
                    ' flag, so the node always opens.
                    oTreeList.RaiseBeforeExpand(Me)
                    bExpanded = True
                    oTreeList.LayoutChanged()
                    oTreeList.RaiseAfterExpand(Me)
                Else
                    bExpanded = False
                    oTreeList.NodeCollapsed(Me)
                End If
            End Set
        End Property

        Public Property ImageIndex() As Integer
            Get
                Return iImageIndex
            End Get
            Set(ByVal Value As Integer)
                iImageIndex = Value
                If Not oTreeList Is Nothing Then oTreeList.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The image drawn from SelectImageList while the node is focused.
        ''' </summary>
        Public Property SelectImageIndex() As Integer
            Get
                Return iSelectImageIndex
            End Get
            Set(ByVal Value As Integer)
                iSelectImageIndex = Value
                If Not oTreeList Is Nothing Then oTreeList.Invalidate()
            End Set
        End Property

        Public Property StateImageIndex() As Integer
            Get
                Return iStateImageIndex
            End Get
            Set(ByVal Value As Integer)
                iStateImageIndex = Value
            End Set
        End Property

        Public Property Tag() As Object
            Get
                Return oTag
            End Get
            Set(ByVal Value As Object)
                oTag = Value
            End Set
        End Property

        ''' <summary>
        ''' Column position for a column, its index, or a FieldName/Name/Caption; -1 for none.
        ''' </summary>
        Private Function ColumnIndex(ByVal oColumn As Object) As Integer
            If TypeOf oColumn Is TreeListColumn Then Return CType(oColumn, TreeListColumn).AbsoluteIndex
            If TypeOf oColumn Is String Then
                If oTreeList Is Nothing Then Return -1
                Dim oFound As TreeListColumn = oTreeList.Columns(CStr(oColumn))
                If oFound Is Nothing Then Return -1
                Return oFound.AbsoluteIndex
            End If
            If oColumn Is Nothing Then Return -1
            Return CInt(oColumn)
        End Function

        Public Function GetValue(ByVal oColumn As Object) As Object
            Dim i As Integer = ColumnIndex(oColumn)
            If i < 0 OrElse i >= aValues.Count Then Return Nothing
            Return aValues(i)
        End Function

        Public Sub SetValue(ByVal oColumn As Object, ByVal oValue As Object)
            Dim i As Integer = ColumnIndex(oColumn)
            If i < 0 Then Exit Sub
            While aValues.Count <= i
                aValues.Add(Nothing)
            End While
            aValues(i) = oValue
            If Not oTreeList Is Nothing Then oTreeList.NodeValueChanged(Me, i)
        End Sub

        Friend Sub SetValues(ByVal aNewValues As IList)
            aValues.Clear()
            If aNewValues Is Nothing Then Exit Sub
            For Each oValue As Object In aNewValues
                aValues.Add(oValue)
            Next
        End Sub

        ''' <summary>
        ''' The value as the column shows it (its Format applied); "" for Nothing or DBNull.
        ''' </summary>
        Public Function GetDisplayText(ByVal oColumn As Object) As String
            Dim i As Integer = ColumnIndex(oColumn)
            Dim oValue As Object = GetValue(i)
            If Not oTreeList Is Nothing AndAlso i >= 0 AndAlso i < oTreeList.Columns.Count Then
                Return oTreeList.Columns(i).Format.GetDisplayText(oValue)
            End If
            If oValue Is Nothing OrElse oValue Is DBNull.Value Then Return ""
            Return oValue.ToString()
        End Function
    End Class

    ''' <summary>
    ''' The child nodes of a node, or the root nodes of a tree list.
    ''' </summary>
    Public Class TreeListNodes
        Implements IEnumerable

        Private oTreeList As TreeList
        Private oParentNode As TreeListNode
        Private oNodes As New List(Of TreeListNode)

        Friend Sub New(ByVal oTreeList As TreeList, ByVal oParentNode As TreeListNode)
            Me.oTreeList = oTreeList
            Me.oParentNode = oParentNode
        End Sub

        Public ReadOnly Property ParentNode() As TreeListNode
            Get
                Return oParentNode
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return oNodes.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As TreeListNode
            Get
                Return oNodes(iIndex)
            End Get
        End Property

        Public Function IndexOf(ByVal oNode As TreeListNode) As Integer
            Return oNodes.IndexOf(oNode)
        End Function

        ''' <summary>
        ''' Removes the node (with its children) from the tree list, from whichever node holds it.
        ''' </summary>
        Public Sub Remove(ByVal oNode As TreeListNode)
            If oNode Is Nothing OrElse oTreeList Is Nothing Then Exit Sub
            oTreeList.RemoveNode(oNode)
        End Sub

        ''' <summary>
        ''' Removes every node of this collection from the tree list.
        ''' </summary>
        Public Sub Clear()
            For Each oNode As TreeListNode In oNodes.ToArray()
                Remove(oNode)
            Next
        End Sub

        Friend ReadOnly Property List() As List(Of TreeListNode)
            Get
                Return oNodes
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oNodes.ToArray().GetEnumerator()
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraTreeList.Nodes.Operations

    ''' <summary>
    ''' Work done on each node by TreeList.NodesIterator.DoOperation.
    ''' </summary>
    Public MustInherit Class TreeListOperation
        Public MustOverride Sub Execute(ByVal node As TreeListNode)
    End Class

    Public Class TreeListNodesIterator
        Private oTreeList As TreeList

        Friend Sub New(ByVal oTreeList As TreeList)
            Me.oTreeList = oTreeList
        End Sub

        ''' <summary>
        ''' Runs the operation on every node, each parent before its children, in tree order.
        ''' </summary>
        Public Sub DoOperation(ByVal operation As TreeListOperation)
            DoOperation(operation, oTreeList.Nodes)
        End Sub

        Private Sub DoOperation(ByVal operation As TreeListOperation, ByVal oNodes As TreeListNodes)
            For Each oNode As TreeListNode In oNodes
                operation.Execute(oNode)
                ' Children are always visited. DevExpress first asks the operation's
                ' NeedsVisitChildren, which can skip a subtree, but this TreeListOperation has no
                ' such member.
                DoOperation(operation, oNode.Nodes)
            Next
        End Sub
    End Class

End Namespace
