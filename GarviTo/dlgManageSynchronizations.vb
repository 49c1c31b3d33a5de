' Lists and edits the synchronization rows held in the parent's DesignIndex.Synchronizations
' table. On load the tree list is configured and filled by ShowSyncs. The add buttons ask the
' remote service for a project or folder, build a row, append it unless its ObjectID is already
' present, and redraw. Deleting goes through a right-click menu: MouseDown stores the hit test in
' oHitInfo and attaches the menu only over a row-bearing cell, and the delete handler then removes
' that row from the table and its node from the tree. The table changes as soon as a row is added
' or deleted, while Save and Cancel only set DialogResult.
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Public Class dlgManageSynchronizations
    ''' <summary>
    ''' Image order matters: index 0 is the project icon, 1 recursive folder, 2 folder, matching the
    ''' ImageIndex values ShowSyncs assigns per SyncType.
    ''' </summary>
    Private ilSyncs As New ImageList
    Private oParent As DFM_Loose
    ''' <summary>
    ''' Kept from the constructor and passed as the first arguments to the remote project and folder
    ''' selection calls in the add handler.
    ''' </summary>
    Private sInititalProjectID As String
    Private sInititalFolderID As String
    ''' <summary>
    ''' Last hit test taken in MouseDown, read later by cmnuDelete_Click to know which node the menu
    ''' was opened on; it is Nothing until the first mouse press.
    ''' </summary>
    Dim oHitInfo As TreeListHitInfo

    Public Sub New(ByVal DFM As DFM_Loose, _
                   ByVal ProjectID As String, _
                   ByVal FolderID As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        oParent = DFM
        sInititalProjectID = ProjectID
        sInititalFolderID = FolderID
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from the table, so it is called again after every add. The table is
    ''' read one-based: with three rows the loop reads Row(1) to Row(3), and with none it does not
    ''' run and the tree is left empty.
    ''' </summary>
    Private Sub ShowSyncs()
        Dim i As Integer
        Dim oNode As TreeListNode
        Dim oRow As DFMcore.DFM_TablesSynchronizationsRow

        Me.Cursor = Cursors.WaitCursor
        tvwSynchronizations.ClearNodes()
        ' Appends between BeginUnboundLoad and EndUnboundLoad are batched into one refresh.
        tvwSynchronizations.BeginUnboundLoad()

        For i = 1 To oParent.Tables.DesignIndex.Synchronizations.Count
            oRow = oParent.Tables.DesignIndex.Synchronizations.Row(i)

            ' Only rows for the current account's LANLAREL_ID are shown. Rows for other accounts stay
            ' in the table untouched.
            If oParent.Settings.Core.LANLAREL_ID = oRow.LANLAREL_ID Then

                ' Values follow the column order set in InitializeTreeList; the row object itself
                ' goes into the hidden Sync_Object column so the delete and MouseDown handlers can
                ' read it back, and the parent ID -1 makes each node a root node.
                oNode = tvwSynchronizations.AppendNode(New Object() {oParent.Tables.DesignIndex.Synchronizations.Row(i), _
                                                                    oRow.ProjectDisplayName, _
                                                                    oRow.ObjectDisplayName, _
                                                                    oRow.SyncType}, -1)
                ' A SyncType matching none of these cases leaves ImageIndex unchanged.
                Select Case oRow.SyncType
                    Case "Project"
                        oNode.ImageIndex = 0
                    Case "Recursive Folder"
                        oNode.ImageIndex = 1
                    Case "Folder"
                        oNode.ImageIndex = 2
                End Select
                ' Copying the index keeps the same icon when the node is selected.
                oNode.SelectImageIndex = oNode.ImageIndex
            End If

            oRow = Nothing
        Next

        tvwSynchronizations.EndUnboundLoad()
        tvwSynchronizations.BestFitColumns()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub dlgManageSynchronizations_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        InitializeTreeList(tvwSynchronizations)
        ShowSyncs()
    End Sub

#Region " InitializeTreeList "

    ''' <summary>
    ''' Must run before ShowSyncs, because the four columns added here are the slots that AppendNode
    ''' fills in order: Sync_Object, Project, Folder, Type.
    ''' </summary>
    Private Sub InitializeTreeList(ByRef tvwTree As TreeList)
        Dim cInfo As TreeListColumn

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
            ' Editable False keeps the list read-only; rows change only through the add buttons
            ' and the delete menu.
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
            .ShowRoot = True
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
            .Appearance.Preview.BackColor = Color.FromArgb(237, 243, 254)
            .Appearance.HeaderPanel.BackColor = System.Drawing.ColorTranslator.FromOle(14933984)
            .OptionsMenu.EnableColumnMenu = False
            .OptionsMenu.EnableFooterMenu = False
            .OptionsSelection.EnableAppearanceFocusedCell = False
            .OptionsSelection.EnableAppearanceFocusedRow = False
            .Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
            .TreeLineStyle = DevExpress.XtraTreeList.LineStyle.None
        End With

        cInfo = tvwTree.Columns.Add
        DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(cInfo, False)
        With cInfo
            .Caption = "Sync_Object"
            ' VisibleIndex -1 hides the column while its cell still stores the row object.
            .VisibleIndex = -1
            .OptionsColumn.AllowSort = False
        End With

        cInfo = tvwTree.Columns.Add
        DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(cInfo, False)
        With cInfo
            .Caption = "Project"
            .VisibleIndex = 0
            .OptionsColumn.AllowSort = False
        End With

        cInfo = tvwTree.Columns.Add
        DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(cInfo, False)
        With cInfo
            .Caption = "Folder"
            .VisibleIndex = 1
            .OptionsColumn.AllowSort = False
        End With

        cInfo = tvwTree.Columns.Add
        DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(cInfo, False)
        With cInfo
            .Caption = "Type"
            .VisibleIndex = 2
            .OptionsColumn.AllowSort = False
        End With

        ' Every image is drawn at 24 by 16, so the 16 by 16 project icon is scaled to that size by
        ' the ImageList.
        ilSyncs.ImageSize = New Size(24, 16)
        ilSyncs.Images.Add(DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("Product16x16.ico"))
        ilSyncs.Images.Add(DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("StaticFolderOpen-Blue24x16.ico"))
        ilSyncs.Images.Add(DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("YellowOpen-24x16.ico"))
        ' Only SelectImageList is set; the node ImageIndex and SelectImageIndex values index into
        ' it.
        tvwTree.SelectImageList = ilSyncs
    End Sub

#End Region

    ''' <summary>
    ''' One handler serves both buttons and tells them apart by sender; neither path touches the
    ''' table.
    ''' </summary>
    Private Sub btnSaveOrCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click, btnCancel.Click
        If sender Is btnSave Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' Builds one new row from a remote selection. Whenever the user picks nothing, the handler
    ''' exits and nothing changes.
    ''' </summary>
    Private Sub btnAddProjectOrFolder(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFolder.Click, btnAddFolderR.Click, btnAddProject.Click
        Dim oRow As New DFMcore.DFM_TablesSynchronizationsRow

        If sender Is btnAddProject Then
            Dim oProjects As PelnoRa.DORVODOR_LANLAREL_ProductList

            oProjects = oParent.Remote.SelectLANLARELProjects(sInititalProjectID, "DFM_FILESHARING", "GarraRio", "Select a Project to Synchronize", "Select", _
                                                         False, oParent.ProjectCache, "", oParent.StatusFilterProject, oParent.ObserveReleaseExpire)
            ' An empty list means nothing was chosen; if several products come back, only the
            ' first (Row(1), one-based) is used.
            If oProjects.Count > 0 Then
                Dim oProduct As PelnoRa.DORVODOR_LANLAREL_ProductInfo = oProjects.Row(1)
                oRow.ProjectID = oProduct.Id
                oRow.ProjectDisplayName = oProduct.DisplayName
                ' A project sync points at the product's folder, so ObjectID holds FolderId rather
                ' than the product ID.
                oRow.ObjectID = oProduct.FolderId
                oRow.ObjectDisplayName = "Project Folders"
                oRow.ObjectType = "Folder"
                oRow.SyncType = "Project"
            Else
                Exit Sub
            End If
        ElseIf sender Is btnAddFolderR OrElse sender Is btnAddFolder Then
            Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder
            Dim oFolderTree As PelnoRa.DORVODOR_LANLAREL_FolderTree = Nothing
            oFolder = oParent.Remote.SelectLANLARELFolder(sInititalProjectID, sInititalFolderID, "DFM_FILESHARING", _
                                                    False, oFolderTree, oParent.ProjectCache, "", oParent.StatusFilterPortal, oParent.StatusFilterProject, _
                                                    oParent.StatusFilterFolder, oParent.StatusFilterItem, oParent.ObserveReleaseExpire, True)
            ' An empty folder ID means no folder was chosen.
            If oFolder.ID = "" Then
                Exit Sub
            End If

            oRow.ProjectID = oFolder.ParentInfo.Product_ID
            oRow.ProjectDisplayName = oFolder.ParentInfo.Product_DisplayName
            oRow.ObjectID = oFolder.ID
            oRow.ObjectDisplayName = oFolder.ParentInfo.Folder_DisplayName
            oRow.ObjectType = "Folder"
            ' Both folder buttons share this path and differ only in the SyncType they store.
            If sender Is btnAddFolderR Then
                oRow.SyncType = "Recursive Folder"
            Else
                oRow.SyncType = "Folder"
            End If

        End If
        ' Stamping the current LANLAREL_ID lets the new row pass the filter in ShowSyncs.
        oRow.LANLAREL_ID = oParent.Settings.Core.LANLAREL_ID

        ' The key checked is ObjectID alone, so a second row for the same object is dropped
        ' without notice and without a redraw, whatever its SyncType; for example, adding a folder
        ' as Recursive Folder after it was added as Folder does nothing.
        If Not oParent.Tables.DesignIndex.Synchronizations.Contains(oRow.ObjectID) Then
            oParent.Tables.DesignIndex.Synchronizations.Add(oRow)
            ShowSyncs()
        End If
    End Sub

    ''' <summary>
    ''' Removes the row under the node captured at the last MouseDown. The table entry is removed by
    ''' ObjectID and the node is removed directly, so no call to ShowSyncs is needed.
    ''' </summary>
    Private Sub cmnuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuDelete.Click
        If oHitInfo Is Nothing Then Exit Sub
        If oHitInfo.Node Is Nothing Then Exit Sub
        ' Nodes whose first cell holds no synchronization row are ignored.
        If TypeOf oHitInfo.Node.GetValue("Sync_Object") Is DFMcore.DFM_TablesSynchronizationsRow Then
            With DirectCast(oHitInfo.Node.GetValue("Sync_Object"), DFMcore.DFM_TablesSynchronizationsRow)
                oParent.Tables.DesignIndex.Synchronizations.Remove(.ObjectID)
                tvwSynchronizations.Nodes.Remove(oHitInfo.Node)
            End With
        End If

    End Sub

    ''' <summary>
    ''' Records the hit test on every button press, and attaches the context menu only for a
    ''' right-click on a cell or row footer whose node carries a synchronization row. Clearing the
    ''' menu in every other case stops it from opening over headers or empty space.
    ''' </summary>
    Private Sub tvwSynchronizations_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwSynchronizations.MouseDown
        oHitInfo = tvwSynchronizations.CalcHitInfo(New Point(e.X, e.Y))

        If oHitInfo Is Nothing Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Right AndAlso (oHitInfo.HitInfoType = HitInfoType.Cell Or oHitInfo.HitInfoType = HitInfoType.RowFooter) Then
            If TypeOf oHitInfo.Node.GetValue("Sync_Object") Is DFMcore.DFM_TablesSynchronizationsRow Then
                tvwSynchronizations.ContextMenuStrip = cmnuSyncs
            Else
                tvwSynchronizations.ContextMenuStrip = Nothing
            End If
        Else
            tvwSynchronizations.ContextMenuStrip = Nothing
        End If
    End Sub
End Class
