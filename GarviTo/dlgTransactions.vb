' Shows a read-only, flat list of audit log entries in a DevExpress TreeList, one row per entry
' across five columns. The caller assigns AuditLog and then shows the form. OK closes it through
' DialogResult. On Load the tree is configured and its columns are created, and only then are
' entries appended, because each row's values are placed by column position. During painting, the
' CalcNodeHeight handler makes rows taller for multi-line messages, and the CustomDrawNodeCell
' handler draws every cell's text itself.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports PelnoRa


Public Class dlgTransactions
    Inherits System.Windows.Forms.Form

    Dim m_AuditLog As DORVODOR_LANLAREL_AuditLogCollection
    ''' <summary>
    ''' Must be set before the form loads. Load reads it once, and a later assignment does not
    ''' refresh the list.
    ''' </summary>
    Public WriteOnly Property AuditLog() As DORVODOR_LANLAREL_AuditLogCollection
        Set(ByVal Value As DORVODOR_LANLAREL_AuditLogCollection)
            m_AuditLog = Value
        End Set
    End Property

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Setting DialogResult on a form shown modally closes it and returns OK to the caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub dlgTransactions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
        ' The columns have to exist before any AppendNode call, because each value array is
        ' matched to columns by index.
        Me.InitializeTreeList(tvwTransactions)

        ' With no log, the dialog shows only the column headers, and the position check at the end
        ' of Load is skipped.
        If m_AuditLog Is Nothing Then Exit Sub

        Dim oNode As TreeListNode
        ' Batching the appends between BeginUnboundLoad and EndUnboundLoad avoids a refresh for
        ' each node.
        tvwTransactions.BeginUnboundLoad()
        For Each oSSADFS_AuditLogEntry As DORVODOR_LANLAREL_AuditLogEntry In m_AuditLog
            ' The array order must follow the column order User, Date / Time, Action, Sub Action,
            ' Additional Information. The parent id -1 makes each entry a root node, so the list
            ' has no nesting.
            oNode = tvwTransactions.AppendNode(New Object() {oSSADFS_AuditLogEntry.EntityDisplayName, _
                                                             oSSADFS_AuditLogEntry.AuditDateTime, _
                                                             oSSADFS_AuditLogEntry.AuditAction_DisplayName, _
                                                             oSSADFS_AuditLogEntry.AuditSubAction_DisplayName, _
                                                             oSSADFS_AuditLogEntry.Message}, -1)
        Next
        tvwTransactions.EndUnboundLoad()
        ' Together with BestFitVisibleOnly, this sizes each visible column to its widest loaded
        ' value.
        tvwTransactions.BestFitColumns()
        ' Validating the form position prevents the form from being placed off screen, or behind the parent form
        DFMcore.DFM_Core.Functions.UI.ValidateFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Sets behaviour, view and appearance options, then adds the five columns whose order the row
    ''' arrays and the height handler depend on.
    ''' </summary>
    Private Sub InitializeTreeList(ByRef tvwTree As TreeList)
        Dim oColumn As TreeListColumn

        ' Set Behavior Options
        With tvwTree.OptionsBehavior
            ' BeginUpdate/EndUpdate group the option changes so the control updates once instead
            ' of for each property.
            .BeginUpdate()

            .AllowExpandOnDblClick = False      ' This interfers with double-click action
            .AutoChangeParent = False           ' This fires an event that must be handled in order to work without error -- better to control this ourselves
            .AutoFocusNewNode = False           ' We'll handle this on our own
            .AutoMoveRowFocus = False           ' If True, focus disappears when it shouldn't in multi-select trees
            .AutoNodeHeight = False
            .AutoSelectAllInEditor = False      ' We'll handle this on our own
            .CanCloneNodesOnDrop = False
            .CloseEditorOnLostFocus = False
            .DragNodes = False

            .Editable = False                   ' We're going to handle allowing edits our own way
            .EnterMovesNextColumn = False
            .ExpandNodeOnDrag = False
            .KeepSelectedOnClick = False        ' True allows multiple selections with simple clicks
            .MoveOnEdit = True
            .PopulateServiceColumns = False
            .ResizeNodes = True
            .ShowEditorOnMouseUp = False
            .ShowToolTips = False

            .SmartMouseHover = True
            .UseTabKey = False

            .EndUpdate()
        End With

        ' Set View Options
        With tvwTree.OptionsView
            .BeginUpdate()

            .AutoCalcPreviewLineCount = False
            ' With AutoWidth off, the best-fit widths are kept instead of being stretched or
            ' squeezed to the control's width.
            .AutoWidth = False
            .EnableAppearanceEvenRow = True
            .EnableAppearanceOddRow = True
            .ShowButtons = True
            .ShowColumns = True
            .ShowFocusedFrame = False
            .ShowHorzLines = True
            .ShowIndentAsRowStyle = False
            .ShowIndicator = False
            .ShowPreview = False
            ' All nodes are roots, so hiding root lines keeps the list looking flat.
            .ShowRoot = False
            .ShowRowFooterSummary = False
            .ShowSummaryFooter = False
            .ShowVertLines = False

            .EndUpdate()
        End With

        ' Adjust Appearance preferences
        With tvwTree
            ' Column widths auto-adjust to the largest data item in each visible column
            .BestFitVisibleOnly = True

            ' Adjust Row Colors
            .Appearance.EvenRow.BackColor = Color.White
            .Appearance.OddRow.BackColor = Color.WhiteSmoke
            .Appearance.HeaderPanel.BackColor = ColorTranslator.FromOle(14933984)

            ' Disable Default Column Header Menus
            .OptionsMenu.EnableColumnMenu = False
            .OptionsMenu.EnableFooterMenu = False

            ' Disable Focus Rects
            .OptionsSelection.EnableAppearanceFocusedRow = False
            .OptionsSelection.EnableAppearanceFocusedCell = False

            .Font = New Font("Arial", 8.25!, FontStyle.Bold)
        End With

        ' Create generic member columns
        oColumn = tvwTree.Columns.Add
        DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "User"
            .OptionsColumn.AllowSort = False
            .VisibleIndex = 0
        End With
        oColumn = tvwTree.Columns.Add
        DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Date / Time"
            .OptionsColumn.AllowSort = False
            .VisibleIndex = 1
        End With
        oColumn = tvwTree.Columns.Add
        DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Action"
            .OptionsColumn.AllowSort = False
            .VisibleIndex = 2
        End With
        oColumn = tvwTree.Columns.Add
        DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Sub Action"
            .OptionsColumn.AllowSort = False
            .VisibleIndex = 3
        End With
        oColumn = tvwTree.Columns.Add
        DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Additional Information"
            .OptionsColumn.AllowSort = False
            .VisibleIndex = 4
        End With


    End Sub


    ''' <summary>
    ''' Counts carriage returns in the message column, because splitting on Chr(13) gives one more
    ''' piece than there are CRs. For "a" CR LF "b" CR LF "c", the split gives 3 pieces, so UBound
    ''' is 2 and the height is 15 * 3 = 45. A single-line message gives 0 and keeps the default
    ''' height.
    ''' </summary>
    Private Sub tvwTransactions_CalcNodeHeight(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.CalcNodeHeightEventArgs) Handles tvwTransactions.CalcNodeHeight
        Dim iLines As Integer
        Dim sTextLine As String = CType(e.Node.GetValue(4), String)
        iLines = UBound(sTextLine.Split(Chr(13)))

        If iLines > 0 Then
            e.NodeHeight = 15 * (iLines + 1)
        End If
    End Sub
    ''' <summary>
    ''' Paints the background and text with the cell's own appearance brushes, font and string
    ''' format. Setting Handled stops the default painting, so multi-line messages are drawn across
    ''' the whole enlarged cell bounds.
    ''' </summary>
    Private Sub tvwTransactions_CustomDrawNodeCell(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tvwTransactions.CustomDrawNodeCell
        Dim backBrush As Brush
        Dim textBrush As Brush
        Dim textBounds As RectangleF
        backBrush = e.Appearance.GetBackBrush(e.Cache)
        textBrush = e.Appearance.GetForeBrush(e.Cache)
        e.Graphics.FillRectangle(backBrush, e.Bounds)
        textBounds = New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
        e.Graphics.DrawString(e.CellText, e.Appearance.Font, textBrush, textBounds, e.Appearance.TextOptions.GetStringFormat)
        e.Handled = True
    End Sub
End Class
