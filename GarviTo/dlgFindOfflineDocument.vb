''' <summary>
''' Modal picker that lets the user choose one document row, either by browsing three category nodes
''' in tvwFind or by running a name search into tvwSearch. InitializeTreeList gives both trees the
''' same seven columns, the first hidden and holding the row object itself. OK, double-click and the
''' return property all read that hidden cell. Category children are fetched through GetDocumentList
''' the first time a category node gets focus, while each search clears and refills the search tree.
''' After either fill the form widens to fit its columns, re-centred on the caller's size and
''' location given to the constructor, and tvwFind's sort order is saved to and restored from the
''' current user's registry.
''' </summary>
Public Class dlgFindOfflineDocument

#Region "Private Class Variables"
    ''' <summary>
    ''' Owning application object; its Online flag picks column captions, query filters and how
    ''' project names are derived, and its Tables give access to documents and synchronizations.
    ''' </summary>
    Private oParent As DFM_Loose
    Private sInititalProjectID As String

    ''' <summary>
    ''' Last hit test from a mouse press on tvwFind; the context menu's delete handler acts on the
    ''' node recorded here, so MouseDown must set it before the menu opens.
    ''' </summary>
    Private oHitInfo As DevExpress.XtraTreeList.TreeListHitInfo
    ''' <summary>
    ''' One image list shared by both trees; node ImageIndex values 0 to 5 index into it in the
    ''' order images are added in InitializeTreeList.
    ''' </summary>
    Private ilSyncs As New ImageList

    ''' <summary>
    ''' Size and location of the calling form, used as the limit and the centre when the dialog
    ''' widens to fit its columns.
    ''' </summary>
    Private m_Size As Size
    Private m_Location As Point
    ''' <summary>
    ''' Set only when OK is accepted with a document row focused; otherwise it keeps its previous
    ''' value, Nothing on a fresh dialog.
    ''' </summary>
    Private m_Return As DFMcore.DFM_TablesDocumentsRow
#End Region

#Region "Public Class Constructor and Methods"

    ''' <summary>
    ''' Stores the caller's geometry; layout is not touched here because the trees are built in the
    ''' Load handler.
    ''' </summary>
    Public Sub New(ByVal DFM As DFM_Loose, ByVal ProjectID As String, ByVal CallerFormSize As Size, ByVal CallerFormLocation As Point)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Initialize parent
        Me.oParent = DFM
        Me.sInititalProjectID = ProjectID

        Me.m_Size = CallerFormSize
        Me.m_Location = CallerFormLocation

    End Sub

    ''' <summary>
    ''' Read by the caller after the dialog closes; meaningful only when the result was OK.
    ''' </summary>
    Public ReadOnly Property ReturnDocument() As DFMcore.DFM_TablesDocumentsRow
        Get
            Return Me.m_Return
        End Get
    End Property


#End Region

#Region "Form Methods"

    Private Sub dlgFindOfflineDocument_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        ' Both trees must get their columns before any node is appended, since AppendNode value
        ' arrays are matched to columns by position.
        Me.InitializeTreeList(Me.tvwFind)
        Me.InitializeTreeList(Me.tvwSearch)

        Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode

        ' Each category root gets Nothing in the hidden object column and its caption in the
        ' project column; FocusedNodeChanged switches on that caption text, so these strings must
        ' match its Case labels exactly.
        oNode = Me.tvwFind.AppendNode(New Object() {Nothing, "Edits in Progress"}, -1)
        oNode.ImageIndex = 0
        oNode.StateImageIndex = 0

        oNode = Me.tvwFind.AppendNode(New Object() {Nothing, "Checked Out Documents"}, -1)
        oNode.ImageIndex = 0
        oNode.StateImageIndex = 0

        oNode = Me.tvwFind.AppendNode(New Object() {Nothing, "Recent Activity"}, -1)
        oNode.ImageIndex = 0
        oNode.StateImageIndex = 0

        ' Restores the saved sort only after the columns exist, because it sets sort order on
        ' columns by position.
        LoadColumnSortOrder()
    End Sub

    ''' <summary>
    ''' Applies the same behaviour, look and seven columns to either tree; the only per-tree
    ''' difference is ShowRoot, off for the flat search tree and on for the category tree whose
    ''' roots hold children.
    ''' </summary>
    Private Sub InitializeTreeList(ByRef tvwTree As DevExpress.XtraTreeList.TreeList)
        Dim oColumn As DevExpress.XtraTreeList.Columns.TreeListColumn

        With tvwTree.OptionsBehavior
            .BeginUpdate()
            .AllowExpandOnDblClick = False
            .AutoChangeParent = True
            .AutoFocusNewNode = False
            .AutoMoveRowFocus = False
            .AutoNodeHeight = False
            .AutoSelectAllInEditor = True
            .CanCloneNodesOnDrop = False
            .CloseEditorOnLostFocus = True
            .DragNodes = False
            .Editable = False
            .EnterMovesNextColumn = False
            .ExpandNodeOnDrag = True
            .KeepSelectedOnClick = True
            .MoveOnEdit = True
            .PopulateServiceColumns = False
            .ResizeNodes = True
            .ShowEditorOnMouseUp = False
            .ShowToolTips = False
            .SmartMouseHover = True
            .UseTabKey = False
            .EndUpdate()
        End With

        With tvwTree.OptionsView
            .BeginUpdate()
            .AutoCalcPreviewLineCount = True
            .AutoWidth = False
            .EnableAppearanceEvenRow = True
            .EnableAppearanceOddRow = True
            .ShowButtons = True
            .ShowColumns = True
            .ShowFocusedFrame = True
            .ShowHorzLines = True
            .ShowIndentAsRowStyle = False
            .ShowIndicator = False
            .ShowPreview = True
            If tvwTree Is Me.tvwSearch Then
                .ShowRoot = False
            Else
                .ShowRoot = True
            End If
            .ShowRowFooterSummary = False
            .ShowSummaryFooter = False
            .ShowVertLines = True
            .EndUpdate()
        End With

        With tvwTree
            .BestFitVisibleOnly = True
            .Appearance.EvenRow.BackColor = Color.White
            .Appearance.OddRow.BackColor = Color.WhiteSmoke
            .Appearance.Preview.ForeColor = Color.DimGray
            .Appearance.Preview.BackColor = Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(254, Byte), Integer))
            .Appearance.HeaderPanel.BackColor = System.Drawing.ColorTranslator.FromOle(14933984)
            .OptionsMenu.EnableColumnMenu = False
            .OptionsMenu.EnableFooterMenu = False
            .OptionsSelection.EnableAppearanceFocusedCell = False
            .OptionsSelection.EnableAppearanceFocusedRow = True
            .Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
            .TreeLineStyle = DevExpress.XtraTreeList.LineStyle.None
        End With

        ' The first column is hidden (VisibleIndex -1) and holds the document row; the value
        ' arrays appended later put the row object first so it lands here.
        oColumn = tvwTree.Columns.Add
        Call DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Item_Object"
            .VisibleIndex = -1
            .OptionsColumn.AllowSort = False
        End With

        oColumn = tvwTree.Columns.Add
        Call DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            ' The project caption depends on Online; GetItemIndex accepts both captions, so a
            ' saved sort keeps working when the mode changes.
            If Me.oParent.Online Then
                .Caption = "Project"
            Else
                .Caption = "Project - Server"
            End If
            .VisibleIndex = 0
        End With

        oColumn = tvwTree.Columns.Add
        Call DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Document"
            .VisibleIndex = 1
        End With

        oColumn = tvwTree.Columns.Add
        Call DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Status"
            .VisibleIndex = 2
        End With

        oColumn = tvwTree.Columns.Add
        Call DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Version"
            .VisibleIndex = 3
        End With
        oColumn = tvwTree.Columns.Add
        Call DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Revision"
            .VisibleIndex = 4
        End With

        oColumn = tvwTree.Columns.Add
        Call DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)
        With oColumn
            .Caption = "Activity"
            .VisibleIndex = 5
        End With

        ' Image order gives the indices used elsewhere: 0 for category roots, 1 and 2 for plain
        ' items, 3 and 4 for file sharing items (the second of each pair when Next_Version_ID is
        ' set), and 5 for the no-match row. This runs once per tree on the shared list, so the
        ' images from the first call keep indices 0 to 5.
        ilSyncs.ImageSize = New Size(16, 16)
        ilSyncs.Images.Add(My.Resources.FindHS)
        ilSyncs.Images.Add(DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("Item20x16.ico"))
        ilSyncs.Images.Add(DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("Item-Red-20x16.ico"))
        ilSyncs.Images.Add(DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("ItemFileShare20x16.ico"))
        ilSyncs.Images.Add(DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("ItemRedFileShare20x16.ico"))
        ilSyncs.Images.Add(My.Resources.DeleteHS)
        tvwTree.SelectImageList = ilSyncs

    End Sub

    ''' <summary>
    ''' Handles both buttons; Cancel, no focused node, a focused category root or a no-match row all
    ''' end as Cancel, and only a focused document row sets m_Return and OK. Setting DialogResult on
    ''' a modal form closes it.
    ''' </summary>
    Private Sub btnOkOrCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click, btnCancel.Click
        If sender Is btnOk Then
            ' Tab 0 shows tvwFind and tab 1 tvwSearch, so the selected tab decides which tree's
            ' focused node is used.
            Select Case tabFind.SelectedIndex
                Case 0 'tvwFind
                    If Not (Me.tvwFind.FocusedNode Is Nothing) Then
                        If TypeOf Me.tvwFind.FocusedNode.GetValue("Item_Object") Is DFMcore.DFM_TablesDocumentsRow Then
                            Me.m_Return = CType(Me.tvwFind.FocusedNode.GetValue("Item_Object"), DFMcore.DFM_TablesDocumentsRow)
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                        Else
                            Me.DialogResult = Windows.Forms.DialogResult.Cancel
                        End If
                    Else
                        Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    End If
                Case 1 'tvwSearch
                    If Not (Me.tvwSearch.FocusedNode Is Nothing) Then
                        If TypeOf Me.tvwSearch.FocusedNode.GetValue("Item_Object") Is DFMcore.DFM_TablesDocumentsRow Then
                            Me.m_Return = CType(Me.tvwSearch.FocusedNode.GetValue("Item_Object"), DFMcore.DFM_TablesDocumentsRow)
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                        Else
                            Me.DialogResult = Windows.Forms.DialogResult.Cancel
                        End If
                    Else
                        Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    End If
                Case Else
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End Select
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

    End Sub
    ''' <summary>
    ''' Removes a synchronization entry both from the design index and from tvwFind, using the node
    ''' captured by the last MouseDown; a node whose Sync_Object value is not a synchronization row
    ''' is left alone.
    ''' </summary>
    Private Sub cmnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuDelete.Click
        Dim oSync As DFMcore.DFM_TablesSynchronizationsRow

        If oHitInfo Is Nothing Then Exit Sub
        If oHitInfo.Node Is Nothing Then Exit Sub

        If TypeOf oHitInfo.Node.GetValue("Sync_Object") Is DFMcore.DFM_TablesSynchronizationsRow Then
            oSync = CType(oHitInfo.Node.GetValue("Sync_Object"), DFMcore.DFM_TablesSynchronizationsRow)

            oParent.Tables.DesignIndex.Synchronizations.Remove(oSync.ObjectID)
            Me.tvwFind.Nodes.Remove(oHitInfo.Node)
        End If
    End Sub

    ''' <summary>
    ''' Acts only on a document row and then goes through the OK path, so the result is set exactly
    ''' as a button click would set it.
    ''' </summary>
    Private Sub tvwFind_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwFind.DoubleClick
        If Me.tvwFind.FocusedNode IsNot Nothing AndAlso TypeOf Me.tvwFind.FocusedNode.GetValue("Item_Object") Is DFMcore.DFM_TablesDocumentsRow Then
            Me.btnOk.PerformClick()
        End If
    End Sub

    Private Sub tvwSearch_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwSearch.DoubleClick
        If Me.tvwSearch.FocusedNode IsNot Nothing AndAlso TypeOf Me.tvwSearch.FocusedNode.GetValue("Item_Object") Is DFMcore.DFM_TablesDocumentsRow Then
            Me.btnOk.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Every finished sort on tvwFind rewrites the stored sort order.
    ''' </summary>
    Private Sub tvwFind_EndSorting(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwFind.EndSorting
        SaveColumnSortOrder()
    End Sub

    ''' <summary>
    ''' Fills a category node the first time it gains focus; a node with any child, including a
    ''' no-match row, returns early so the list is not fetched twice. Exit Sub inside the Try still
    ''' runs Finally, so the cursor is always restored.
    ''' </summary>
    Private Sub tvwFind_FocusedNodeChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles tvwFind.FocusedNodeChanged
        Dim lCount As Integer
        Dim lReplicas As Integer

        Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim sProjectEditPath As String
        Dim x As Integer
        Dim lWidth As Integer
        Dim lHeight As Integer

        Dim oDocuments As DFMcore.DFM_ListDesign = New DFMcore.DFM_ListDesign()

        lCount = 0
        lReplicas = 0


        Try

            'Set Cursor to Hourglass
            Me.Cursor = Cursors.WaitCursor

            ' lCount and lReplicas are flag sums passed to GetDocumentList; with ShowAllDocuments
            ' off, Edits in Progress passes 256 + 1024 = 1280, Checked Out Documents passes 256 +
            ' 8192 + 16384 = 24832, and Recent Activity passes 256 alone, while lReplicas is
            ' always 4.
            If Not DFM_Settings.ShowAllDocuments Then lCount += 256
            lReplicas += 4

            ' Column 1 holds the category caption set in the Load handler; any other node, such as
            ' a document row, falls to Case Else and leaves.
            Select Case e.Node.GetDisplayText(1)
                Case "Edits in Progress"
                    If e.Node.Nodes.Count = 0 Then
                        lCount += 1024
                        ' Online mode filters by the LANLAREL_ID from settings; offline mode
                        ' passes empty strings for every text argument.
                        If oParent.Online Then
                            oDocuments = oParent.Tables.DesignIndex.Documents.GetDocumentList(lCount, lReplicas, "", oParent.Settings.Core.LANLAREL_ID, "")
                        Else
                            oDocuments = oParent.Tables.DesignIndex.Documents.GetDocumentList(lCount, lReplicas, "", "", "")
                        End If
                    Else
                        Exit Sub
                    End If
                Case "Checked Out Documents"
                    If e.Node.Nodes.Count = 0 Then
                        lCount += 8192
                        lCount += 16384
                        If oParent.Online Then
                            oDocuments = oParent.Tables.DesignIndex.Documents.GetDocumentList(lCount, lReplicas, "", oParent.Settings.Core.LANLAREL_ID, "")
                        Else
                            oDocuments = oParent.Tables.DesignIndex.Documents.GetDocumentList(lCount, lReplicas, "", "", "")
                        End If
                    Else
                        Exit Sub
                    End If
                Case "Recent Activity"
                    If e.Node.Nodes.Count = 0 Then
                        If oParent.Online Then
                            oDocuments = oParent.Tables.DesignIndex.Documents.GetDocumentList(lCount, lReplicas, "", oParent.Settings.Core.LANLAREL_ID, "")
                        Else
                            oDocuments = oParent.Tables.DesignIndex.Documents.GetDocumentList(lCount, lReplicas, "", "", "")
                        End If
                    Else
                        Exit Sub
                    End If
                Case Else
                    Exit Sub
            End Select

            If oDocuments.Count > 0 Then
                Me.tvwFind.BeginUnboundLoad()

                For Each oDoc As DFMcore.DFM_TablesDocumentsRow In oDocuments
                    If oParent.Online Then
                        ' Online product names carry a suffix starting with " -on- " that is cut
                        ' off, so "Alpha -on- Main" gives "Alpha"; an empty prefix is shown as a
                        ' fixed label, and offline names are used whole.
                        sProjectEditPath = oDoc.Parent_Product_Name.Substring(0, oDoc.Parent_Product_Name.IndexOf(" -on- "))
                        If sProjectEditPath = "" Then
                            sProjectEditPath = "Unknown Project Display Name"
                        End If
                    Else
                        sProjectEditPath = oDoc.Parent_Product_Name
                    End If

                    ' Recent Activity lists only documents whose Last_Activity_Date differs from
                    ' the default date; the others leave oNode Nothing. Activity is written as
                    ' text in the sortable "s" format.
                    If e.Node.GetDisplayText(1) = "Recent Activity" Then
                        If oDoc.Last_Activity_Date <> Nothing Then
                            oNode = Me.tvwFind.AppendNode(New Object() {oDoc, sProjectEditPath, oDoc.Design_Name, oDoc.Design_Status, oDoc.Design_Version, oDoc.Design_Revision, oDoc.Last_Activity_Date.ToString("s")}, e.Node)
                        Else
                            oNode = Nothing
                        End If
                    Else
                        oNode = Me.tvwFind.AppendNode(New Object() {oDoc, sProjectEditPath, oDoc.Design_Name, oDoc.Design_Status, oDoc.Design_Version, oDoc.Design_Revision, oDoc.Last_Activity_Date.ToString("s")}, e.Node)
                    End If

                    If Not (oNode Is Nothing) Then
                        ' File sharing documents get icon 3 or 4 and the others 1 or 2, taking the
                        ' higher one when Next_Version_ID is not empty; SelectImageIndex mirrors
                        ' it so the icon stays the same when the row is selected.
                        If oDoc.Design_Type = "File Sharing" Then
                            If oDoc.Next_Version_ID <> "" Then
                                oNode.ImageIndex = 4
                            Else
                                oNode.ImageIndex = 3
                            End If
                        Else
                            If oDoc.Next_Version_ID <> "" Then
                                oNode.ImageIndex = 2
                            Else
                                oNode.ImageIndex = 1
                            End If
                        End If
                        oNode.SelectImageIndex = oNode.ImageIndex
                    End If
                Next

                ' Recent Activity can skip every document, so a non-empty list may still leave the
                ' node without children; the no-match row covers that case too.
                If e.Node.GetDisplayText(1) = "Recent Activity" AndAlso e.Node.Nodes.Count = 0 Then
                    oNode = Me.tvwFind.AppendNode(New Object() {Nothing, "No matches found."}, e.Node)
                    oNode.ImageIndex = 5
                    oNode.SelectImageIndex = oNode.ImageIndex
                End If

                Me.tvwFind.EndUnboundLoad()
            Else
                ' The placeholder has Nothing in the hidden column, so OK and double-click treat
                ' it as no selection, and as a child it also stops this node from being fetched
                ' again.
                oNode = Me.tvwFind.AppendNode(New Object() {Nothing, "No matches found."}, e.Node)
                oNode.ImageIndex = 5
                oNode.SelectImageIndex = oNode.ImageIndex
            End If


            If e.Node.Nodes.Count > 0 Then
                e.Node.Expanded = True
            End If

            Me.tvwFind.BestFitColumns()

            ' The width is the sum of visible column widths plus a margin of 49, or 66 when rows
            ' at 21 pixels each overflow the tree height. The form only grows, and only while it
            ' still fits the caller: with columns 600 wide, a 500 wide dialog and a 900 wide
            ' caller, 600 > 451 and 600 < 851, so Width becomes 649 and Left becomes the caller's
            ' X plus (900 - 649) \ 2 = 125.
            lWidth = 0
            lHeight = 49
            For x = 0 To Me.tvwFind.Columns.Count - 1
                If Me.tvwFind.Columns(x).VisibleIndex > -1 Then
                    lWidth += Me.tvwFind.Columns(x).VisibleWidth
                End If
            Next x
            If (Me.tvwFind.VisibleNodesCount * 21) > Me.tvwFind.Height Then
                lHeight += 17
            End If

            If lWidth > Me.Width - lHeight AndAlso lWidth < m_Size.Width - lHeight Then
                Me.Width = lWidth + lHeight
                Me.Left = m_Location.X + ((m_Size.Width - Me.Width) \ 2)
            End If

        Finally
            'Set Cursor back to Default
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Records hit info for the delete command and attaches the sync context menu only for a right
    ''' click on a node's button or cell whose Sync_Object value is a synchronization row; otherwise
    ''' the tree has no context menu.
    ''' </summary>
    Private Sub tvwFind_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwFind.MouseDown
        Me.oHitInfo = Me.tvwFind.CalcHitInfo(New Point(e.X, e.Y))
        If oHitInfo Is Nothing Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Right AndAlso (oHitInfo.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Button Or oHitInfo.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell) AndAlso TypeOf oHitInfo.Node.GetValue("Sync_Object") Is DFMcore.DFM_TablesSynchronizationsRow Then
            Me.tvwFind.ContextMenuStrip = Me.cmnuSyncs
        Else
            Me.tvwFind.ContextMenuStrip = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Reads values named "0", "1" and so on from the FindDialogTree key, each in the form
    ''' "Caption|SortOrder"; "Document|Descending" sorts column 2 descending, and text other than
    ''' Ascending or Descending clears that column's sort. Applying them between BeginSort and
    ''' EndSort sorts once at the end, and if the key is absent nothing changes.
    ''' </summary>
    Private Sub LoadColumnSortOrder()
        Dim vSortOrder() As String
        Dim i As Integer

        Dim oReg As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient\\FindDialogTree")
        If oReg IsNot Nothing Then 'Reg entry exists for this LANLAREL
            Me.tvwFind.BeginSort()
            ' Value names are tried up to the column count, which covers the at most seven values
            ' SaveColumnSortOrder can write.
            For i = 0 To Me.tvwFind.Columns.Count - 1
                If oReg.GetValue(i.ToString, Nothing) IsNot Nothing Then
                    vSortOrder = Split(CStr(oReg.GetValue(i.ToString)), "|")
                    Select Case vSortOrder(1)
                        Case Windows.Forms.SortOrder.Ascending.ToString
                            Me.tvwFind.Columns(GetItemIndex(vSortOrder(0))).SortOrder = Windows.Forms.SortOrder.Ascending
                        Case Windows.Forms.SortOrder.Descending.ToString
                            Me.tvwFind.Columns(GetItemIndex(vSortOrder(0))).SortOrder = Windows.Forms.SortOrder.Descending
                        Case Else
                            Me.tvwFind.Columns(GetItemIndex(vSortOrder(0))).SortOrder = Windows.Forms.SortOrder.None
                    End Select
                End If
            Next

            Me.tvwFind.EndSort()
            oReg.Close()
        End If

    End Sub

    ''' <summary>
    ''' Maps a stored caption back to a column position matching the add order in
    ''' InitializeTreeList; a caption not listed falls through and returns the Integer default 0.
    ''' </summary>
    Public Function GetItemIndex(ByVal sCaption As String) As Integer
        Select Case sCaption
            Case "Item_Object"
                Return 0
            Case "Project", "Project - Server"
                Return 1
            Case "Document"
                Return 2
            Case "Status"
                Return 3
            Case "Version"
                Return 4
            Case "Revision"
                Return 5
            Case "Activity"
                Return 6
        End Select
    End Function

    ''' <summary>
    ''' Deletes and recreates the FindDialogTree key so only the currently sorted columns remain,
    ''' then writes one value per sorted column in sort priority order, in the form
    ''' LoadColumnSortOrder parses.
    ''' </summary>
    Private Sub SaveColumnSortOrder()
        Dim oReg As Microsoft.Win32.RegistryKey
        Dim i As Integer
        Dim oSortCol As DevExpress.XtraTreeList.Columns.TreeListColumn

        Using oClientReg As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient", True)
            'Delete the FindDialogTree key if it exists
            If oClientReg IsNot Nothing Then
                Dim oTreeReg As Microsoft.Win32.RegistryKey = oClientReg.OpenSubKey("FindDialogTree")
                If oTreeReg IsNot Nothing Then
                    ' The subkey handle is closed before the key itself is deleted.
                    oTreeReg.Close()
                    oClientReg.DeleteSubKey("FindDialogTree")
                End If
            End If
        End Using

        oReg = My.Computer.Registry.CurrentUser.CreateSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient\\FindDialogTree")
        For i = 0 To Me.tvwFind.SortedColumnCount - 1
            oSortCol = Me.tvwFind.GetSortColumn(i)
            oReg.SetValue(i.ToString(), oSortCol.Caption & "|" & oSortCol.SortOrder.ToString)
        Next
        oReg.Close()
    End Sub


    ''' <summary>
    ''' Runs a name search and replaces tvwSearch's contents with the results or a single no-match
    ''' row; an empty search term shows an alert and leaves the tree as it was. Unlike the category
    ''' tree, Activity is stored as the date value rather than as formatted text.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim lCount As Integer
        Dim lReplicas As Integer

        Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim sProjectEditPath As String

        Dim oDocuments As DFMcore.DFM_ListDesign = New DFMcore.DFM_ListDesign()

        Dim x As Integer
        Dim lWidth As Integer
        Dim lHeight As Integer

        lCount = 0
        lReplicas = 0


        If Me.txtName.Text = "" Then
            DFMcore.DFM_Core.Functions.ShowAlert("You have not entered a search term.  Please enter a Document name and try again.", "GarraRio", "OK", "", "", 1, 0, False)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        If Not DFM_Settings.ShowAllDocuments Then lCount += 256
        lReplicas += 4

        If oParent.Online Then
            oDocuments = oParent.Tables.DesignIndex.Documents.GetDocumentList(lCount, lReplicas, "", oParent.Settings.Core.LANLAREL_ID, Me.txtName.Text)
        Else
            oDocuments = oParent.Tables.DesignIndex.Documents.GetDocumentList(lCount, lReplicas, "", "", Me.txtName.Text)
        End If

        If oDocuments.Count > 0 Then
            ' Nodes are appended at the root (-1) because the search tree is flat.
            Me.tvwSearch.ClearNodes()
            Me.tvwSearch.BeginUnboundLoad()

            For Each oDoc As DFMcore.DFM_TablesDocumentsRow In oDocuments
                If oParent.Online Then
                    sProjectEditPath = oDoc.Parent_Product_Name.Substring(0, oDoc.Parent_Product_Name.IndexOf(" -on- "))
                    If sProjectEditPath = "" Then
                        sProjectEditPath = "Unknown Project Display Name"
                    End If
                Else
                    sProjectEditPath = oDoc.Parent_Product_Name
                End If

                oNode = Me.tvwSearch.AppendNode(New Object() {oDoc, sProjectEditPath, oDoc.Design_Name, oDoc.Design_Status, oDoc.Design_Version, oDoc.Design_Revision, oDoc.Last_Activity_Date}, -1)

                If Not (oNode Is Nothing) Then
                    If oDoc.Design_Type = "File Sharing" Then
                        If oDoc.Next_Version_ID <> "" Then
                            oNode.ImageIndex = 4
                        Else
                            oNode.ImageIndex = 3
                        End If
                    Else
                        If oDoc.Next_Version_ID <> "" Then
                            oNode.ImageIndex = 2
                        Else
                            oNode.ImageIndex = 1
                        End If
                    End If
                    oNode.SelectImageIndex = oNode.ImageIndex
                End If
            Next

            Me.tvwSearch.EndUnboundLoad()
        Else
            Me.tvwSearch.ClearNodes()
            oNode = Me.tvwSearch.AppendNode(New Object() {Nothing, "No matches found."}, -1)
            oNode.ImageIndex = 5
            oNode.SelectImageIndex = oNode.ImageIndex
        End If

        ' Same widening rule as the category tree, applied to the search tree's columns.
        Me.tvwSearch.BestFitColumns()

        lWidth = 0
        lHeight = 49
        For x = 0 To Me.tvwSearch.Columns.Count - 1
            If Me.tvwSearch.Columns(x).VisibleIndex > -1 Then
                lWidth += Me.tvwSearch.Columns(x).VisibleWidth
            End If
        Next x
        If (Me.tvwSearch.VisibleNodesCount * 21) > Me.tvwSearch.Height Then
            lHeight += 17
        End If

        If lWidth > Me.Width - lHeight AndAlso lWidth < m_Size.Width - lHeight Then
            Me.Width = lWidth + lHeight
            Me.Left = m_Location.X + ((m_Size.Width - Me.Width) \ 2)
        End If

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub txtName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtName.KeyPress
        ' Enter in the name box runs the search directly; marking the key handled stops the text
        ' box from processing the Enter character itself.
        If e.KeyChar = ChrW(Keys.Return) Then
            btnSearch_Click(Nothing, Nothing)
            e.Handled = True
        End If
    End Sub

#End Region

End Class
