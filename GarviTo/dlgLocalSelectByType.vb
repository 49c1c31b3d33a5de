''' <summary>
''' A modal picker that returns either a folder, with its chain of ancestor folders, or a single
''' document from a chosen project's folder tree. The caller sets ParentClass and SelectType, and
''' may set ProductID, FolderID and LimitToProject, before showing it, since Load reads them. Load
''' fills the project combo, and selecting a project rebuilds the folder tree; in Item mode,
''' focusing a non-root folder loads its documents into the item list. Select stores the result in
''' SelectedItem or SelectedFolder and closes. Cancel replaces both with new empty objects, and
''' double-clicking a cell acts as Select.
''' </summary>
Friend Class dlgLocalSelectByType
    Inherits System.Windows.Forms.Form

#Region " Class Level Variables "
    ''' <summary>
    ''' Holds "Folder" or "Item" once a valid value is assigned through SelectType, otherwise "".
    ''' </summary>
    Private sSelectType As String = ""
    ''' <summary>
    ''' At most one of these two flags is set. When neither is set, Select follows the folder path
    ''' and double-clicks do nothing.
    ''' </summary>
    Private bSelectTypeIsFolder As Boolean = False
    Private bSelectTypeIsItem As Boolean = False

    ''' <summary>
    ''' Result fields start as newly constructed objects, the same state that Cancel restores.
    ''' </summary>
    Private oSelectedItem As New DFMcore.DFM_TablesDocumentsRow
    Private oSelectedFolder As New PelnoRa.DORVODOR_LANLAREL_Folder
    Private ProxyConstants As New PelnoRa.DORVODOR_Proxy_Constants
    ''' <summary>
    ''' Shared between tvwItems_MouseDown and tvwItems_DoubleClick: the double-click reads the hit
    ''' recorded by the mouse-down of the same click.
    ''' </summary>
    Private oHitInfo As DevExpress.XtraTreeList.TreeListHitInfo

    ''' <summary>
    ''' A blank ProductID means the first project is preselected; with LimitToProject set, only this
    ''' product is listed.
    ''' </summary>
    Private sProductID As String = ""
    ''' <summary>
    ''' Consumed by the next project change, which tries to focus this folder and then clears it. In
    ''' Item mode the folder-focus handler also writes the focused folder's ID here, so a later
    ''' project change tries to refocus that folder in the new tree.
    ''' </summary>
    Private sFolderID As String = ""
    Private bLimitToProject As Boolean = False
    Private sDefaultApplication As String = ""
    Private bSupportAllStatusOptions As Boolean = False

    Private sDummy As String
    ''' <summary>
    ''' Supplies every table the dialog reads, so it must be set through ParentClass before Load
    ''' runs.
    ''' </summary>
    Private m_DFM As DFM_Loose
#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region " Properties "
    Public Property ParentClass() As DFM_Loose
        Get
            Return m_DFM
        End Get
        Set(ByVal Value As DFM_Loose)
            m_DFM = Value
        End Set
    End Property

    Public Property DefaultApplication() As String
        Get
            Return sDefaultApplication
        End Get
        Set(ByVal Value As String)
            sDefaultApplication = Value
        End Set
    End Property

    Public Property FolderID() As String
        Get
            Return sFolderID
        End Get
        Set(ByVal Value As String)
            sFolderID = Value
        End Set
    End Property

    Public Property LimitToProject() As Boolean
        Get
            Return bLimitToProject
        End Get
        Set(ByVal Value As Boolean)
            bLimitToProject = Value
        End Set
    End Property

    Public Property ProductID() As String
        Get
            Return sProductID
        End Get
        Set(ByVal Value As String)
            sProductID = Value
        End Set
    End Property

    Public Property SelectType() As String
        Get
            Return sSelectType
        End Get
        Set(ByVal Value As String)
            ' Only the first accepted value counts. An unrecognised value resets the field to "",
            ' so a later call can still set it: "Files" then "Item" ends in Item mode. The flags
            ' are never cleared once set.
            If sSelectType = "" Then
                sSelectType = Value
                Select Case Value
                    Case "Folder"
                        bSelectTypeIsFolder = True
                    Case "Item"
                        bSelectTypeIsItem = True
                    Case Else
                        sSelectType = ""
                End Select
            End If
        End Set
    End Property

    Public ReadOnly Property SelectedFolder() As PelnoRa.DORVODOR_LANLAREL_Folder
        Get
            Return oSelectedFolder
        End Get
    End Property

    Public ReadOnly Property SelectedItem() As DFMcore.DFM_TablesDocumentsRow
        Get
            Return oSelectedItem
        End Get
    End Property

#End Region

#Region " Procedures "
    Private Sub PopulateProjectsComboBox()
        'OVERLOADED
        Dim iCount As Integer = 0
        Dim sIndex As Integer = -1
        Dim sComboItem As String = ""
        Dim lIndex As Integer
        Dim nProductType As Integer = 2
        Dim sProductID As String = ""
        Dim sProductName As String = ""
        Dim sLastProjectGUID As String = ""

        Cursor = Cursors.WaitCursor
        iCount += 256
        sLastProjectGUID = GetSetting("Garvador DFM", "DFM_LooseFileClient", "LastProjectGUID", "")

        ' With no documents the combo is neither cleared nor filled, so nothing gets selected and
        ' the folder tree stays empty.
        If m_DFM.Tables.DesignIndex.Documents.Count > 0 Then
            Dim oProducts As DFMcore.DFM_List = m_DFM.Tables.DesignIndex.Documents.GetProjectList(iCount, nProductType)
            With cboProjects.Properties.Items
                .Clear()
                .BeginUpdate()
                ' A limit with a blank ProductID lists every project. A limit with an ID missing
                ' from the list leaves the combo empty.
                If LimitToProject And Not ProductID.Trim = "" Then
                    If oProducts.Contains(ProductID) Then
                        .Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(oProducts.Item(ProductID).DisplayName, oProducts.Item(ProductID), 0))
                    End If
                Else
                    Dim oProduct As DFMcore.DFM_ListItem
                    For Each oProduct In oProducts
                        .Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(oProduct.DisplayName, oProduct, 0))
                    Next
                End If
                .EndUpdate()
            End With
        End If

        ' Setting the selection raises SelectedIndexChanged, which builds the folder tree, so this
        ' block is what first fills tvwFolders. With items P1 and P2 and ProductID "P2", P2 is
        ' selected; with a blank or unmatched ID, index 0 is selected.
        If cboProjects.Properties.Items.Count > 0 Then
            If ProductID.Trim() = "" Then
                cboProjects.SelectedIndex = 0
            Else
                Dim cboItem As DevExpress.XtraEditors.Controls.ImageComboBoxItem
                For Each cboItem In cboProjects.Properties.Items
                    If ProductID = CType(cboItem.Value, DFMcore.DFM_ListItem).ID Then
                        cboProjects.SelectedItem = cboItem
                        Exit For
                    End If
                Next
                If cboProjects.SelectedIndex = -1 Then
                    cboProjects.SelectedIndex = 0
                End If
            End If
        End If

        Cursor = Cursors.Default

    End Sub

#End Region

#Region " Events "
    Private Sub dlgLocalSelectByType_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        DFMcore.DFM_Core.Functions.UI.InitializeTreeList_Folder(tvwFolders, False, False, False)
        DFMcore.DFM_Core.Functions.UI.InitializeTreeList_Item(tvwItems, False, False, False, Nothing, Nothing)
        DFMcore.DFM_Core.Functions.UI.InitializeImageComboBoxEdit_Products(cboProjects)

        ' In Folder mode the item list and splitter are hidden and the folder tree fills the form.
        If bSelectTypeIsFolder Then
            tvwItems.Dock = DockStyle.None
            tvwItems.Visible = False
            splSplitter.Visible = False
            tvwFolders.Dock = DockStyle.Fill
        End If

        Cursor = Cursors.WaitCursor
        ' The form is shown and repainted before the slow combo and tree fill, so it is visible
        ' under the wait cursor.
        Me.Show()
        Me.Refresh()

        PopulateProjectsComboBox()

        btnSelect.Focus()
        Cursor = Cursors.Default

        DFMcore.DFM_Core.Functions.UI.ValidateFormPosition(Me)

    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        If bSelectTypeIsItem Then
            ' A document counts as chosen only if the focused node is also in Selection.
            ' tvwItems_MouseDown keeps the two in step, and a click outside any row empties
            ' Selection, which leads to this alert.
            If IsNothing(tvwItems.FocusedNode) Or (Not tvwItems.Selection.Contains(tvwItems.FocusedNode)) Then
                sDummy = DFMcore.DFM_Core.Functions.ShowAlert("There is not a document currently selected.", "No Document Selected", "OK", "", "", 1, 0, False)
            Else
                ' Item_Object holds the documents row placed first in each node's values by
                ' tvwfolders_FocusedNodeChanged.
                oSelectedItem = CType(tvwItems.FocusedNode.GetValue("Item_Object"), DFMcore.DFM_TablesDocumentsRow)
                Close()
            End If
        Else
            ' Only a node whose Folder_Object is a folder-tree row can be returned; any other value
            ' gets the same non-root alert. A row with an empty ParentFolderID is a root and is
            ' refused.
            If TypeOf tvwFolders.FocusedNode.GetValue("Folder_Object") Is DFMcore.DFM_TablesFolderTreeRow Then
                If CType(tvwFolders.FocusedNode.GetValue("Folder_Object"), DFMcore.DFM_TablesFolderTreeRow).ParentFolderID = "" Then
                    sDummy = DFMcore.DFM_Core.Functions.ShowAlert("Invalid selection." + ControlChars.NewLine + "You must select a non-root folder.", "Invalid Selection", "OK", "", "", 1, 0, False)
                Else
                    ' The returned folder is built from the focused node's folder-tree row.
                    oSelectedFolder = CType(tvwFolders.FocusedNode.GetValue("Folder_Object"), DFMcore.DFM_TablesFolderTreeRow).ToFolder()
                    ' The chain is built afresh on each Select.
                    oSelectedFolder.ParentFolders.ClearAll()

                    ' oPrevFolder trails one level below oCurrentFolder, so each row can record
                    ' the child it was reached from; the first row, the selected folder, gets no
                    ' child fields.
                    Dim oCurrentFolder As DevExpress.XtraTreeList.Nodes.TreeListNode = tvwFolders.FocusedNode
                    Dim oPrevFolder As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
                    Dim oPopulatingFolder As PelnoRa.DORVODOR_FolderStructure_Row

                    ' Walk up from the focused node, adding one row per level, nearest first. For
                    ' Root > A > B with B selected, the rows are B (parent A), then A (child B,
                    ' parent Root), then Root (child A). The walk stops at the top or at the first
                    ' ancestor that holds no folder-tree row.
                    Do Until IsNothing(oCurrentFolder) OrElse Not TypeOf oCurrentFolder.GetValue("Folder_Object") Is DFMcore.DFM_TablesFolderTreeRow
                        oPopulatingFolder = New PelnoRa.DORVODOR_FolderStructure_Row
                        oPopulatingFolder.FolderDisplayName = CType(oCurrentFolder.GetValue("Folder_Object"), DFMcore.DFM_TablesFolderTreeRow).ChildFolderDisplayName
                        oPopulatingFolder.FolderID = CType(oCurrentFolder.GetValue("Folder_Object"), DFMcore.DFM_TablesFolderTreeRow).ChildFolderID

                        If Not IsNothing(oPrevFolder) Then
                            oPopulatingFolder.ChildFolderDisplayName = CType(oPrevFolder.GetValue("Folder_Object"), DFMcore.DFM_TablesFolderTreeRow).ChildFolderDisplayName
                            oPopulatingFolder.ChildFolderID = CType(oPrevFolder.GetValue("Folder_Object"), DFMcore.DFM_TablesFolderTreeRow).ChildFolderID
                        End If

                        ' Parent fields are filled only when the parent node also holds a folder-tree
                        ' row, so the last row has none.
                        If Not IsNothing(oCurrentFolder.ParentNode) AndAlso TypeOf oCurrentFolder.ParentNode.GetValue("Folder_Object") Is DFMcore.DFM_TablesFolderTreeRow Then
                            oPopulatingFolder.ParentFolderDisplayName = CType(oCurrentFolder.ParentNode.GetValue("Folder_Object"), DFMcore.DFM_TablesFolderTreeRow).ChildFolderDisplayName
                            oPopulatingFolder.ParentFolderId = CType(oCurrentFolder.ParentNode.GetValue("Folder_Object"), DFMcore.DFM_TablesFolderTreeRow).ChildFolderID
                        End If

                        oSelectedFolder.ParentFolders.Add(oPopulatingFolder)

                        oPopulatingFolder = Nothing
                        oPrevFolder = oCurrentFolder
                        oCurrentFolder = oCurrentFolder.ParentNode

                    Loop
                    oPopulatingFolder = Nothing
                    oPrevFolder = Nothing
                    oCurrentFolder = Nothing
                    ' The dialog closes only after the whole ancestor chain has been added.
                    Me.Close()
                End If
            Else
                sDummy = DFMcore.DFM_Core.Functions.ShowAlert("Invalid selection." + ControlChars.NewLine + "You must select a non-root folder.", "Invalid Selection", "OK", "", "", 1, 0, False)
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Whatever the result fields held is discarded, so after Cancel the caller finds empty
        ' objects in both.
        oSelectedFolder = New PelnoRa.DORVODOR_LANLAREL_Folder
        oSelectedItem = New DFMcore.DFM_TablesDocumentsRow
        ' Closing a modal dialog does not dispose it, so the caller can still read SelectedFolder
        ' or SelectedItem afterwards.
        Close()
    End Sub

    Private Sub cboProjects_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProjects.SelectedIndexChanged
        Dim lCount As Integer = 0
        Dim oHash As New Hashtable
        Dim lNewFocus As Integer
        Dim bFolderSet As Boolean = False

        Dim strSelectedText As String = ""

        Cursor = Cursors.WaitCursor

        ' The combo items are ImageComboBoxItems whose Value is the DFM_ListItem added in
        ' PopulateProjectsComboBox.
        Dim oThisProduct As DFMcore.DFM_ListItem = CType(CType(cboProjects.SelectedItem, DevExpress.XtraEditors.Controls.ImageComboBoxItem).Value, DFMcore.DFM_ListItem)
        Dim oFolderTree As DFMcore.DFM_TablesFolderTree = m_DFM.Tables.DesignIndex.FolderTree.GetProductFolderTree(oThisProduct.ID)
        tvwFolders.ClearNodes()
        tvwFolders.BeginUnboundLoad()
        ' Rows are indexed from 1. Each node's values are the row itself, its ChildFolderID and
        ' its display name. A non-root row is attached under the node found by its ParentFolderID
        ' among the nodes already appended, so each parent row must come before its children.
        For lCount = 1 To oFolderTree.Count
            If oFolderTree.Row(lCount).ParentFolderID = "" Then
                tvwFolders.AppendNode(New Object() {oFolderTree.Row(lCount), oFolderTree.Row(lCount).ChildFolderID, oFolderTree.Row(lCount).ChildFolderDisplayName}, -1)
            Else
                lNewFocus = tvwFolders.FindNodeByKeyID(oFolderTree.Row(lCount).ParentFolderID).Id
                tvwFolders.AppendNode(New Object() {oFolderTree.Row(lCount), oFolderTree.Row(lCount).ChildFolderID, oFolderTree.Row(lCount).ChildFolderDisplayName}, lNewFocus)
            End If
        Next
        tvwFolders.EndUnboundLoad()
        ' Only the first top-level node is expanded, and it must exist.
        tvwFolders.Nodes(0).Expanded = True

        ' Setting FocusedNode raises FocusedNodeChanged, which loads that folder's documents in
        ' Item mode. A failed lookup is ignored, and the Finally clears FolderID, so only one tree
        ' build attempts the preset focus.
        If Not FolderID.Trim = "" Then
            Try
                tvwFolders.FocusedNode = tvwFolders.FindNodeByKeyID(FolderID)
            Catch ex As Exception
                'Do Nothing
            Finally
                FolderID = ""
            End Try
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub tvwfolders_FocusedNodeChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles tvwFolders.FocusedNodeChanged
        ' In Folder mode the item list is hidden, so no contents are loaded.
        If bSelectTypeIsFolder Then Exit Sub

        Cursor = Cursors.WaitCursor

        If IsNothing(e.Node) Then Exit Sub
        If TypeOf e.Node.GetValue("Folder_Object") Is DFMcore.DFM_TablesFolderTreeRow Then
            ' Root folders and nodes without a folder-tree row clear the item list instead of
            ' loading contents, in line with Select refusing roots.
            If CType(e.Node.GetValue("Folder_Object"), DFMcore.DFM_TablesFolderTreeRow).ParentFolderID <> "" Then
                Dim lNewFocus As Integer = 0
                Dim iCount As Integer = 0
                tvwItems.ClearNodes()
                sFolderID = CType(e.Node.GetValue("Folder_Object"), DFMcore.DFM_TablesFolderTreeRow).ChildFolderID

                Dim oFolderContents As DFMcore.DFM_List = Me.ParentClass.Tables.DesignIndex.FolderContents.GetFolderContents(sFolderID)

                tvwItems.BeginUnboundLoad()
                Dim oFolderItem As DFMcore.DFM_ListItem
                Dim oThisNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                For Each oFolderItem In oFolderContents
                    ' Each content ID is looked up in Documents. The node values are the documents
                    ' row, which Select reads back as Item_Object, then ID, name, status, version,
                    ' revision, type and source.
                    Dim oItem As DFMcore.DFM_TablesDocumentsRow = m_DFM.Tables.DesignIndex.Documents.Item(oFolderItem.ID)

                    oThisNode = tvwItems.AppendNode(New Object() {Me.ParentClass.Tables.DesignIndex.Documents.Item(oFolderItem.ID), oItem.Design_ID, oItem.Design_Name, oItem.Design_Status, oItem.Design_Version, oItem.Design_Revision, oItem.Design_Type, oItem.Design_Source}, -1)
                    oItem = Nothing
                    DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Item(oThisNode)
                Next
                tvwItems.EndUnboundLoad()
                tvwItems.BestFitColumns()
                ' With more than one document, Selection is emptied, so the user must click a row
                ' before Select accepts it; with one document, Selection is left as it is.
                If tvwItems.Nodes.Count > 1 Then
                    tvwItems.Selection.Clear()
                End If
            Else
                tvwItems.ClearNodes()
            End If
        Else
            tvwItems.ClearNodes()
        End If

        Cursor = Cursors.Default

    End Sub

    Private Sub tvwfolders_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tvwFolders.CustomDrawNodeCell
        ' Every node except the focused one gets the custom folder colouring, so the focused node
        ' keeps the tree's own focus drawing.
        If e.Node.Id <> CType(sender, DevExpress.XtraTreeList.TreeList).FocusedNode.Id Then
            DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Folder(e)
        End If
    End Sub

    Private Sub tvwFolders_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwFolders.DoubleClick
        If bSelectTypeIsFolder Then
            ' The hit is computed from the current mouse position in client coordinates. Only a
            ' double-click on a cell selects, so other parts of the tree do not trigger Select.
            oHitInfo = tvwFolders.CalcHitInfo(tvwFolders.PointToClient(Control.MousePosition))
            If oHitInfo.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell Then
                btnSelect.PerformClick()
            End If
        End If
    End Sub

    Private Sub tvwItems_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tvwItems.CustomDrawNodeCell
        If e.Node.Id <> CType(sender, DevExpress.XtraTreeList.TreeList).FocusedNode.Id Then
            DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Item(e, Drawing.FontStyle.Regular)
        End If
    End Sub

    Private Sub tvwItems_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwItems.MouseDown
        If bSelectTypeIsItem Then
            ' A click on a row or cell makes that node both the focused node and the only selected
            ' one, which is the pair btnSelect_Click checks. A click anywhere else also empties
            ' Selection and removes the context menu.
            oHitInfo = CType(sender, DevExpress.XtraTreeList.TreeList).CalcHitInfo(New Point(e.X, e.Y))
            If oHitInfo.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell Or oHitInfo.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Row Then
                tvwItems.SetFocusedNode(oHitInfo.Node)
                tvwItems.Selection.Clear()
                tvwItems.Selection.Add(oHitInfo.Node)
            Else
                tvwItems.ContextMenu = Nothing
                tvwItems.Selection.Clear()
            End If
        End If
    End Sub

    Private Sub tvwItems_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwItems.DoubleClick
        If bSelectTypeIsItem Then
            ' Reuses the hit from the mouse-down of this click. A row hit is enough to select in
            ' MouseDown, but only a cell hit triggers Select here.
            If oHitInfo.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell Then
                btnSelect.PerformClick()
            End If
        End If
    End Sub

#End Region

End Class
