Imports DFMcore.DFM_Core
Imports System.ComponentModel
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraEditors.Repository
Imports PelnoRa

''' <summary>
''' Lets the user pick either a folder or a document on a remote server by drilling down from a
''' portal list, to a product list, to a folder tree. Load fills the portal combo. Its selection
''' change fills the product combo, and that selection change checks the product password when asked
''' to, then loads the folder tree. In item mode each folder focus change loads that folder's
''' documents into the second tree. ParentClass and SelectType must be set before the form loads,
''' and the status flag properties and the date switch filter every level. Select copies the choice
''' and its ancestor folder chain into SelectedFolder or SelectedItem, and Cancel resets both.
''' </summary>
Friend Class frmRemoteSelectByType
    Inherits System.Windows.Forms.Form

    'Private Variables
    Private oParent As DFM_Remote
    Private oParentSettingsCore As DFM_CoreSettings = Nothing
    ''' <summary>
    ''' Folder tree of the product in cboProjects. It is replaced whenever the product changes and
    ''' fetched again after each folder add, rename or delete, so CurrentFolderTree reflects the
    ''' server's latest structure rather than the filtered view.
    ''' </summary>
    Private oCurrentFolderTree As DORVODOR_LANLAREL_FolderTree = Nothing
    ''' <summary>
    ''' Holds "Folder" or "Item" once set through the SelectType setter. The two flags below mirror
    ''' it and decide which tree drives selection and which Select branch runs.
    ''' </summary>
    Private sSelectType As String = ""
    Private bSelectTypeIsFolder As Boolean = False
    Private bSelectTypeIsItem As Boolean = False
    ''' <summary>
    ''' Results read by the caller. btnSelect_Click replaces the one matching the select mode, and
    ''' btnCancel_Click replaces both with fresh empty instances.
    ''' </summary>
    Private oSelectedItem As New DORVODOR_LANLAREL_FolderItem3
    Private oSelectedFolder As New DORVODOR_LANLAREL_Folder
    Private Constants As New DFM_Constants
    Private ProxyConstants As New DORVODOR_Proxy_Constants
    Private DFMex As New DFM_Exception
    ''' <summary>
    ''' Hit information from the last mouse-down on either tree. The context-menu handlers and both
    ''' double-click handlers act on the node it names, so they depend on a preceding mouse-down.
    ''' </summary>
    Private oHitInfo As TreeListHitInfo
    Private sProductID As String = ""
    ''' <summary>
    ''' Folder to focus after the next folder tree load. It is cleared once used, so later product
    ''' changes do not apply it again.
    ''' </summary>
    Private sFolderID As String = ""
    ''' <summary>
    ''' When True and ProductID is not blank, the portal combo offers only the All Portals entry and
    ''' the product combo offers only the product with ProductID.
    ''' </summary>
    Private bLimitToProduct As Boolean = False
    ''' <summary>
    ''' Fetched from the server during portal population only when the caller has not supplied it.
    ''' </summary>
    Private oCurrentProductList As DORVODOR_LANLAREL_ProductList = Nothing
    Private bObserveReleaseAndExpireDates As Boolean = True
    Private bPromptForProductPassword As Boolean = True
    Private sPortalID As String = ""
    ''' <summary>
    ''' Bit masks tested against FolderItemStatus_Flags. A portal, product, folder or item is shown
    ''' only when the flag matching its Status string is set in the mask for its level, so a mask of
    ''' zero hides every entry at that level.
    ''' </summary>
    Private iPortalStatus As Integer = 0
    Private iProductStatus As Integer = 0
    Private iFolderStatus As Integer = 0
    Private iItemStatus As Integer = 0
    ''' <summary>
    ''' Filled by btnSelect_Click with the sequence recorded for the selected item.
    ''' </summary>
    Private sSequenceNumber As String = ""
    Private bSyncFolderTree As Boolean = False
    Private sDefaultApplication As String = ""
    ''' <summary>
    ''' Pairs each item ID of the folder now shown with its sequence. It is rebuilt on every folder
    ''' focus change and read back in btnSelect_Click.
    ''' </summary>
    Private oList As New DFM_List
    ''' <summary>
    ''' Receives ShowAlert return values that are not needed.
    ''' </summary>
    Private sDummy As String

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Public Properties"
    ''' <summary>
    ''' Server access object. Every portal, product, folder and item call goes through it, so it
    ''' must be set before the form loads.
    ''' </summary>
    Public Property ParentClass() As DFM_Remote
        Get
            Return oParent
        End Get
        Set(ByVal Value As DFM_Remote)
            oParent = Value
        End Set
    End Property

    Friend Property ParentSettingsCore() As DFM_CoreSettings
        Get
            Return oParentSettingsCore
        End Get
        Set(ByVal Value As DFM_CoreSettings)
            oParentSettingsCore = Value
        End Set
    End Property

    ''' <summary>
    ''' The form overwrites any value set here when a product is selected, and again after folder
    ''' edits.
    ''' </summary>
    Public Property CurrentFolderTree() As DORVODOR_LANLAREL_FolderTree
        Get
            Return oCurrentFolderTree
        End Get
        Set(ByVal Value As DORVODOR_LANLAREL_FolderTree)
            oCurrentFolderTree = Value
        End Set
    End Property

    ''' <summary>
    ''' Application key passed to the folder rename and delete policy lookups.
    ''' </summary>
    Public Property DefaultApplication() As String
        Get
            Return sDefaultApplication
        End Get
        Set(ByVal Value As String)
            sDefaultApplication = Value
        End Set
    End Property

    Public Property ItemStatus() As Integer
        Get
            Return iItemStatus
        End Get
        Set(ByVal Value As Integer)
            iItemStatus = Value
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

    Public Property FolderStatus() As Integer
        Get
            Return iFolderStatus
        End Get
        Set(ByVal Value As Integer)
            iFolderStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Load forces this back to False when ProductID is blank, so setting it alone has no effect.
    ''' </summary>
    Public Property LimitToProduct() As Boolean
        Get
            Return bLimitToProduct
        End Get
        Set(ByVal Value As Boolean)
            bLimitToProduct = Value
        End Set
    End Property

    Public Property SyncFolderTree() As Boolean
        Get
            Return bSyncFolderTree
        End Get
        Set(ByVal Value As Boolean)
            bSyncFolderTree = Value
        End Set
    End Property

    ''' <summary>
    ''' Written by btnSelect_Click only when the selected item's ID was recorded in oList. Otherwise
    ''' it keeps whatever the caller set.
    ''' </summary>
    Public Property SequenceNumber() As String
        Get
            Return sSequenceNumber
        End Get
        Set(ByVal Value As String)
            sSequenceNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Portal to preselect. Blank selects the All Portals entry.
    ''' </summary>
    Public Property PortalID() As String
        Get
            Return sPortalID
        End Get
        Set(ByVal Value As String)
            sPortalID = Value
        End Set
    End Property

    Public Property PortalStatus() As Integer
        Get
            Return iPortalStatus
        End Get
        Set(ByVal Value As Integer)
            iPortalStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' A caller may supply the product list up front. PopulatePortalsComboBox fetches one only when
    ''' this is Nothing.
    ''' </summary>
    Public Property CurrentProductList() As DORVODOR_LANLAREL_ProductList
        Get
            Return oCurrentProductList
        End Get
        Set(ByVal Value As DORVODOR_LANLAREL_ProductList)
            oCurrentProductList = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, entries whose release date is still ahead or whose expire date has passed are
    ''' left out of the product list, the folder tree and the item list. Blank dates never exclude
    ''' an entry.
    ''' </summary>
    Public Property ObserveReleaseAndExpireDates() As Boolean
        Get
            Return bObserveReleaseAndExpireDates
        End Get
        Set(ByVal bDates As Boolean)
            bObserveReleaseAndExpireDates = bDates
        End Set
    End Property

    ''' <summary>
    ''' Product to preselect in cboProjects, and in limited mode the only product offered.
    ''' </summary>
    Public Property ProductID() As String
        Get
            Return sProductID
        End Get
        Set(ByVal Value As String)
            sProductID = Value
        End Set
    End Property

    Public Property ProductStatus() As Integer
        Get
            Return iProductStatus
        End Get
        Set(ByVal Value As Integer)
            iProductStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' When False, a password-protected product opens without asking for its password.
    ''' </summary>
    Public Property PromptForProductPassword() As Boolean
        Get
            Return bPromptForProductPassword
        End Get
        Set(ByVal Value As Boolean)
            bPromptForProductPassword = Value
        End Set
    End Property

    ''' <summary>
    ''' First write wins: once a valid value is stored, later assignments are ignored.
    ''' </summary>
    Public Property SelectType() As String
        Get
            Return sSelectType
        End Get
        Set(ByVal Value As String)
            ' Only an unset type can change. A value other than "Folder" or "Item" resets it to
            ' empty and leaves both flags False. In that case Load keeps the item tree visible,
            ' focus changes still load items, and btnSelect_Click takes the folder branch.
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

    ''' <summary>
    ''' Meaningful after Select in folder mode. ParentFolders then lists the chain from the chosen
    ''' folder up to the root.
    ''' </summary>
    Public ReadOnly Property SelectedFolder() As DORVODOR_LANLAREL_Folder
        Get
            Return oSelectedFolder
        End Get
    End Property

    ''' <summary>
    ''' Meaningful after Select in item mode. ParentFolders then holds the chain from the folder
    ''' focused in tvwFolders up to the root.
    ''' </summary>
    Public ReadOnly Property SelectedItem() As DORVODOR_LANLAREL_FolderItem3
        Get
            Return oSelectedItem
        End Get
    End Property
#End Region

#Region "Form UI Routines"
    ''' <summary>
    ''' Queries the server for portals, and for products when none were supplied. It then fills
    ''' cboPortals with an All Portals entry plus every portal whose status passes PortalStatus, and
    ''' selects the entry for PortalID. Changing that selection raises
    ''' cboPortals_SelectedIndexChanged, which fills the product combo.
    ''' </summary>
    Private Sub PopulatePortalsComboBox()
        Dim oListOfPortalIDs As DORVODOR_LANLAREL_PortalList = Nothing
        Dim oPortal As New DORVODOR_LANLAREL_PortalInfo
        Dim nImageIndex As Integer = 0
        Dim bIncludePortal As Boolean = False

        Me.Cursor = Cursors.WaitCursor
        Try
            ' A server without GetPortalList, and product-limited mode, both get an empty list,
            ' which leaves only the All Portals entry.
            If ParentClass.FunctionalityExists("GetPortalList") Then
                If LimitToProduct = False Then
                    oListOfPortalIDs = ParentClass.GetPortalList("")
                Else
                    oListOfPortalIDs = New DORVODOR_LANLAREL_PortalList
                End If
            Else
                oListOfPortalIDs = New DORVODOR_LANLAREL_PortalList
            End If

            If oCurrentProductList Is Nothing Then
                oCurrentProductList = ParentClass.GetProductList("")
            End If
        Catch ex As Exception
            ' A server failure shows the error and triggers Cancel, which empties both results and
            ' closes the form before any combo is filled.
            Me.Cursor = Cursors.Default
            DFM_Core.Functions.ShowMessage("Server Error", "Can Not Connect to Server", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
            Me.Cursor = Cursors.Default
            btnCancel.PerformClick()
            Exit Sub
        End Try

        cboPortals.Properties.Items.Clear()
        With cboPortals.Properties.Items
            .BeginUpdate()
            ' The All Portals entry carries an empty ID. cboPortals_SelectedIndexChanged reads
            ' that empty ID as a request for every product.
            oPortal.DisplayName = " All Portals"
            oPortal.ID = ""
            nImageIndex = .Add(New ImageComboBoxItem(oPortal.DisplayName, oPortal, 0))

            DFM_Core.Functions.UI.FormatImageComboBoxEditImage(.Item(nImageIndex))
            If LimitToProduct = True Then
            Else
                ' Reassigning the loop variable leaves the All Portals object, already stored in
                ' the first item, untouched.
                For Each oPortal In oListOfPortalIDs
                    bIncludePortal = False
                    ' Example: with PortalStatus holding only the Active flag, an "Active" portal
                    ' is added, while a "Draft" portal or one with an unrecognized status is
                    ' skipped.
                    Select Case oPortal.Status
                        Case "Active"
                            If (PortalStatus And FolderItemStatus_Flags.Active) = FolderItemStatus_Flags.Active Then bIncludePortal = True
                        Case "Deleted"
                            If (PortalStatus And FolderItemStatus_Flags.Deleted) = FolderItemStatus_Flags.Deleted Then bIncludePortal = True
                        Case "Draft"
                            If (PortalStatus And FolderItemStatus_Flags.Draft) = FolderItemStatus_Flags.Draft Then bIncludePortal = True
                        Case "InActive"
                            If (PortalStatus And FolderItemStatus_Flags.InActive) = FolderItemStatus_Flags.InActive Then bIncludePortal = True
                        Case "UnderChange_Available"
                            If (PortalStatus And FolderItemStatus_Flags.UnderChange_Available) = FolderItemStatus_Flags.UnderChange_Available Then bIncludePortal = True
                        Case "UnderChange_Unavailable"
                            If (PortalStatus And FolderItemStatus_Flags.UnderChange_Unavailable) = FolderItemStatus_Flags.UnderChange_Unavailable Then bIncludePortal = True
                        Case Else
                            bIncludePortal = False
                    End Select
                    If bIncludePortal = True Then
                        nImageIndex = .Add(New ImageComboBoxItem(oPortal.DisplayName, oPortal))
                        DFM_Core.Functions.UI.FormatImageComboBoxEditImage(.Item(nImageIndex))
                    End If
                Next
            End If
            .EndUpdate()
        End With

        If cboPortals.Properties.Items.Count > 0 Then
            ' A blank PortalID selects All Portals. Otherwise the matching portal is chosen, and
            ' when none matches the first entry is used.
            If PortalID.Trim = "" Then
                cboPortals.SelectedIndex = 0
            Else
                For Each oImageItemPortal As ImageComboBoxItem In cboPortals.Properties.Items
                    If PortalID = CType(oImageItemPortal.Value, DORVODOR_LANLAREL_PortalInfo).ID Then
                        cboPortals.SelectedItem = oImageItemPortal
                        Exit For
                    End If
                Next
                If cboPortals.SelectedIndex = -1 Then
                    cboPortals.SelectedIndex = 0
                End If
            End If
        End If

        Me.Cursor = Cursors.Default
        oListOfPortalIDs = Nothing
        oPortal = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the folder tree of the product now in cboProjects again and stores it in
    ''' oCurrentFolderTree. On failure the previous tree is kept and no error is shown. The visible
    ''' nodes are not rebuilt.
    ''' </summary>
    Private Sub UpdateCurrentFolderTree()
        Try
            Dim oFolders As DORVODOR_LANLAREL_FolderTree = ParentClass.GetProductFolderTree(CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo))
            oCurrentFolderTree = oFolders
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
#End Region

#Region "Form Routines"
    ''' <summary>
    ''' F2 renames the focused folder. Passing Nothing as sender tells cmnuRenameFolder_Click to use
    ''' the focused node rather than the last hit node.
    ''' </summary>
    Private Sub frmRemoteSelectByType_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.F2 Then
            If tvwFolders.FocusedNode Is Nothing Then Exit Sub
            Me.cmnuRenameFolder_Click(Nothing, Nothing)
            e.Handled = True
        End If
    End Sub

    Private Sub frmRemoteSelectByType_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Order matters in Load: the form is styled, the trees and combos are initialized, and
        ' only then does PopulatePortalsComboBox start the cascade that fills products and
        ' folders.
        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        ' Colours set on the shared default tooltip controller, which tvwItems_MouseMove uses for
        ' its hints.
        ToolTipController.DefaultController.Appearance.BackColor = Color.WhiteSmoke
        ToolTipController.DefaultController.Appearance.BackColor2 = Color.Silver
        ToolTipController.DefaultController.Appearance.GradientMode = Drawing2D.LinearGradientMode.Vertical

        DFM_Core.Functions.UI.InitializeTreeList_Folder(tvwFolders, False, False, False)
        DFM_Core.Functions.UI.InitializeTreeList_Item(tvwItems, False, False, False, riThumbnail, Nothing)

        DFM_Core.Functions.UI.InitializeImageComboBoxEdit_Portals(cboPortals)
        DFM_Core.Functions.UI.InitializeImageComboBoxEdit_Products(cboProjects)

        ' Folder mode hides the item tree and the splitter so the folder tree fills the form.
        If bSelectTypeIsFolder Then
            tvwItems.Dock = DockStyle.None
            tvwItems.Visible = False
            splSplitter.Visible = False
            tvwFolders.Dock = DockStyle.Fill
        End If

        ' Product limiting needs a ProductID, so it is dropped when none is given.
        If ProductID.Trim = "" Then LimitToProduct = False

        ' Label caption comes from a stored user setting read through GetSetting, defaulting to
        ' "Project".
        lblProjects.Text = GetSetting("Garvador DFM", "DFM_LooseFileClient", "ProjectLabel", "Project")

        Me.Cursor = Cursors.WaitCursor
        ' The form is shown and painted before the server calls, so the user sees it while the
        ' lists load.
        Me.Show()
        Me.Refresh()

        PopulatePortalsComboBox()

        btnSelect.Focus()

        Me.Cursor = Cursors.Default
        DFM_Core.Functions.UI.ValidateFormPosition(Me)
    End Sub
    ''' <summary>
    ''' Validates the choice for the current mode, copies the chosen object out, records its
    ''' ancestor chain and closes. An invalid choice shows an alert and keeps the form open.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        If bSelectTypeIsItem Then
            ' An item counts as chosen only when the focused node is also in the selection.
            ' tvwItems_MouseDown clears the selection on a click away from a node, which makes
            ' this check fail.
            If IsNothing(tvwItems.FocusedNode) Or Not tvwItems.Selection.Contains(tvwItems.FocusedNode) Then
                sDummy = DFM_Core.Functions.ShowAlert("There is not a document currently selected.", "No Document Selected", "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            oSelectedItem = CType(tvwItems.FocusedNode.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)
            ' The sequence captured in oList when the folder was loaded becomes SequenceNumber.
            If oList.Contains(oSelectedItem.ID) Then SequenceNumber = oList.Item(oSelectedItem.ID).DisplayName
            ' ParentFolders is rebuilt from scratch, so selecting the same object again does not
            ' pile up rows.
            oSelectedItem.ParentFolders.ClearAll()
            Dim oTempFolderNode As DevExpress.XtraTreeList.Nodes.TreeListNode
            Dim oTempFolderStructure As DORVODOR_FolderStructure_Row
            Dim oChildFolderNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
            ' For an item the chain starts at the folder focused in tvwFolders, because that
            ' folder's contents are what tvwItems shows.
            oTempFolderNode = tvwFolders.FocusedNode

            ' Walks upward one node per pass. Each row holds the folder, the folder below it on
            ' the path (from the previous pass) and its parent. Example for Root > A > B with B
            ' focused: rows B (parent A, no child), A (child B, parent Root), then Root (child A,
            ' no parent), in that order.
            Do Until IsNothing(oTempFolderNode)
                ' The walk stops at the first node that does not hold a folder object.
                If Not (TypeOf (oTempFolderNode.GetValue("Folder_Object")) Is DORVODOR_LANLAREL_Folder) Then Exit Do
                oTempFolderStructure = New DORVODOR_FolderStructure_Row
                oTempFolderStructure.FolderDisplayName = CType(oTempFolderNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName
                oTempFolderStructure.FolderID = CType(oTempFolderNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ID

                If Not IsNothing(oChildFolderNode) Then
                    oTempFolderStructure.ChildFolderDisplayName = CType(oChildFolderNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName
                    oTempFolderStructure.ChildFolderID = CType(oChildFolderNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ID
                End If
                If Not IsNothing(oTempFolderNode.ParentNode) Then
                    If TypeOf (oTempFolderNode.ParentNode.GetValue("Folder_Object")) Is DORVODOR_LANLAREL_Folder Then
                        oTempFolderStructure.ParentFolderDisplayName = CType(oTempFolderNode.ParentNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName
                        oTempFolderStructure.ParentFolderId = CType(oTempFolderNode.ParentNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ID
                    End If
                End If

                ' Rows are added in walk order, so the first row is always the starting folder and
                ' the last is the topmost folder reached.
                oSelectedItem.ParentFolders.Add(oTempFolderStructure)
                oTempFolderStructure = Nothing
                oChildFolderNode = oTempFolderNode
                oTempFolderNode = oTempFolderNode.ParentNode

            Loop
            oTempFolderStructure = Nothing
            oChildFolderNode = Nothing
            oTempFolderNode = Nothing
            Me.Close()

        Else
            ' Folder mode needs a focused node holding a folder with a parent ID. A root folder
            ' and an empty focus get the same alert.
            If Not IsNothing(Me.tvwFolders.FocusedNode) AndAlso TypeOf (Me.tvwFolders.FocusedNode.GetValue("Folder_Object")) Is DORVODOR_LANLAREL_Folder Then
                If CType(Me.tvwFolders.FocusedNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ParentFolderId = "" Then
                    sDummy = DFM_Core.Functions.ShowAlert("Invalid selection." + vbCrLf + "You must select a non-root folder.", "Invalid Selection", "OK", "", "", 1, 0, False)
                    Exit Sub
                End If
                oSelectedFolder = CType(Me.tvwFolders.FocusedNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)
                oSelectedFolder.ParentFolders.ClearAll()
                Dim oTempFolderNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                Dim oTempFolderStructure As DORVODOR_FolderStructure_Row
                Dim oChildFolderNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
                ' Same upward walk as the item branch, but starting at the chosen folder itself.
                oTempFolderNode = tvwFolders.FocusedNode

                Do Until IsNothing(oTempFolderNode)
                    If Not (TypeOf (oTempFolderNode.GetValue("Folder_Object")) Is DORVODOR_LANLAREL_Folder) Then Exit Do
                    oTempFolderStructure = New DORVODOR_FolderStructure_Row
                    oTempFolderStructure.FolderDisplayName = CType(oTempFolderNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName
                    oTempFolderStructure.FolderID = CType(oTempFolderNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ID

                    If Not IsNothing(oChildFolderNode) Then
                        oTempFolderStructure.ChildFolderDisplayName = CType(oChildFolderNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName
                        oTempFolderStructure.ChildFolderID = CType(oChildFolderNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ID
                    End If
                    If Not IsNothing(oTempFolderNode.ParentNode) Then
                        If TypeOf (oTempFolderNode.ParentNode.GetValue("Folder_Object")) Is DORVODOR_LANLAREL_Folder Then
                            oTempFolderStructure.ParentFolderDisplayName = CType(oTempFolderNode.ParentNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName
                            oTempFolderStructure.ParentFolderId = CType(oTempFolderNode.ParentNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ID
                        End If
                    End If

                    oSelectedFolder.ParentFolders.Add(oTempFolderStructure)
                    oTempFolderStructure = Nothing
                    oChildFolderNode = oTempFolderNode
                    oTempFolderNode = oTempFolderNode.ParentNode

                Loop
                oTempFolderStructure = Nothing
                oChildFolderNode = Nothing
                oTempFolderNode = Nothing
                Me.Close()
            Else
                'did not select a folder
                sDummy = DFM_Core.Functions.ShowAlert("Invalid selection." + vbCrLf + "You must select a non-root folder.", "Invalid Selection", "OK", "", "", 1, 0, False)
                Exit Sub
            End If

        End If

    End Sub
    ''' <summary>
    ''' Replaces both results with new empty objects, so a caller reading SelectedFolder or
    ''' SelectedItem after Cancel gets no earlier choice. The server-error paths also come here
    ''' through PerformClick.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        oSelectedFolder = New DORVODOR_LANLAREL_Folder
        oSelectedItem = New DORVODOR_LANLAREL_FolderItem3
        Me.Close()
    End Sub
    Private Sub cboPortals_DrawItem(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.ListBoxDrawItemEventArgs) Handles cboPortals.DrawItem
        DFM_Core.Functions.UI.HandleImageComboBoxEvent_DrawItem(e)
    End Sub
    ''' <summary>
    ''' Fills cboProjects with the products in oCurrentProductList that belong to the chosen portal
    ''' and pass the date and status filters. It then selects ProductID's entry or the first one,
    ''' and that selection raises cboProjects_SelectedIndexChanged.
    ''' </summary>
    Private Sub cboPortals_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPortals.SelectedIndexChanged
        Dim bAll As Boolean = False
        Dim bIncludeProduct As Boolean
        Dim oListOfProductIDs As DORVODOR_LANLAREL_NameIdCollection = Nothing
        Dim oProduct As DORVODOR_LANLAREL_ProductInfo = Nothing
        Dim nImageIndex As Integer = 0
        Dim bSelectedProduct As Boolean = False

        Me.Cursor = Cursors.WaitCursor
        ' The shared image-combo handler is skipped when sender is Nothing.
        If sender IsNot Nothing Then DFM_Core.Functions.UI.HandleImageComboBoxEvent_SelectedIndexChanged(CType(sender, DevExpress.XtraEditors.ImageComboBoxEdit))
        Try
            ' The All Portals entry, or a server without GetProductListForPortal, sets bAll so
            ' every product is a candidate. Otherwise only the IDs the server returns for the
            ' portal are candidates.
            If ParentClass.FunctionalityExists("GetProductListForPortal") Then
                If (CType(cboPortals.EditValue, DORVODOR_LANLAREL_PortalInfo)).ID = "" Then
                    bAll = True
                    oListOfProductIDs = New DORVODOR_LANLAREL_NameIdCollection
                Else
                    oListOfProductIDs = ParentClass.GetProductListForPortal((CType(cboPortals.EditValue, DORVODOR_LANLAREL_PortalInfo)).ID, False, False)
                End If
            Else
                'Functionality not supported
                bAll = True
                oListOfProductIDs = New DORVODOR_LANLAREL_NameIdCollection
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            DFM_Core.Functions.ShowMessage("Server Error", "Can Not Connect to Server", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
            Me.Cursor = Cursors.Default
            ' As with portals, a failure cancels the whole form.
            btnCancel.PerformClick()
            Exit Sub
        End Try

        cboProjects.Properties.Items.Clear()
        With cboProjects.Properties.Items
            .BeginUpdate()

            ' In product-limited mode only the product with ProductID is considered. An empty Id
            ' from the lookup leaves the combo empty.
            If LimitToProduct = True Then
                oProduct = oCurrentProductList.Item(ProductID)
                If oProduct.Id <> "" Then

                    bIncludeProduct = False
                    ' Date window: a product passes when its release date is blank or already past
                    ' and its expire date is blank or still ahead. Example: release yesterday and
                    ' expire tomorrow passes, while expire yesterday fails. The window is not
                    ' checked at all when ObserveReleaseAndExpireDates is False.
                    If ObserveReleaseAndExpireDates = False OrElse ((oProduct.ReleaseDate = "" OrElse Date.Compare(Date.Now(), CDate(oProduct.ReleaseDate)) > 0) _
                                    And (oProduct.ExpireDate = "" OrElse Date.Compare(Date.Now(), CDate(oProduct.ExpireDate)) < 0)) Then
                        Select Case oProduct.Status
                            Case "Active"
                                If (ProductStatus And FolderItemStatus_Flags.Active) = FolderItemStatus_Flags.Active Then bIncludeProduct = True
                            Case "Deleted"
                                If (ProductStatus And FolderItemStatus_Flags.Deleted) = FolderItemStatus_Flags.Deleted Then bIncludeProduct = True
                            Case "Draft"
                                If (ProductStatus And FolderItemStatus_Flags.Draft) = FolderItemStatus_Flags.Draft Then bIncludeProduct = True
                            Case "InActive"
                                If (ProductStatus And FolderItemStatus_Flags.InActive) = FolderItemStatus_Flags.InActive Then bIncludeProduct = True
                            Case "UnderChange_Available"
                                If (ProductStatus And FolderItemStatus_Flags.UnderChange_Available) = FolderItemStatus_Flags.UnderChange_Available Then bIncludeProduct = True
                            Case "UnderChange_Unavailable"
                                If (ProductStatus And FolderItemStatus_Flags.UnderChange_Unavailable) = FolderItemStatus_Flags.UnderChange_Unavailable Then bIncludeProduct = True
                            Case Else
                                bIncludeProduct = False
                        End Select
                    End If
                    If bIncludeProduct = True Then
                        nImageIndex = .Add(New ImageComboBoxItem(oProduct.DisplayName, oProduct))
                        DFM_Core.Functions.UI.FormatImageComboBoxEditImage(.Item(nImageIndex))
                    End If
                End If
            Else
                ' Products appear in oCurrentProductList order, filtered by portal membership.
                For Each oProduct In oCurrentProductList
                    bIncludeProduct = False
                    If bAll = True OrElse oListOfProductIDs.Contains(oProduct.Id) Then

                        If ObserveReleaseAndExpireDates Then
                            ' Failing the date window skips the product before its status is
                            ' considered.
                            If ((oProduct.ReleaseDate = "" OrElse Date.Compare(Date.Now(), CDate(oProduct.ReleaseDate)) > 0) _
                                            And (oProduct.ExpireDate = "" OrElse Date.Compare(Date.Now(), CDate(oProduct.ExpireDate)) < 0)) = False Then
                                Continue For
                            End If
                        End If

                        ' Example: with the Active and Draft flags set in ProductStatus, "Active"
                        ' and "Draft" products are shown and "Deleted" ones are hidden.
                        Select Case oProduct.Status
                            Case "Active"
                                If (ProductStatus And FolderItemStatus_Flags.Active) = FolderItemStatus_Flags.Active Then bIncludeProduct = True
                            Case "Deleted"
                                If (ProductStatus And FolderItemStatus_Flags.Deleted) = FolderItemStatus_Flags.Deleted Then bIncludeProduct = True
                            Case "Draft"
                                If (ProductStatus And FolderItemStatus_Flags.Draft) = FolderItemStatus_Flags.Draft Then bIncludeProduct = True
                            Case "InActive"
                                If (ProductStatus And FolderItemStatus_Flags.InActive) = FolderItemStatus_Flags.InActive Then bIncludeProduct = True
                            Case "UnderChange_Available"
                                If (ProductStatus And FolderItemStatus_Flags.UnderChange_Available) = FolderItemStatus_Flags.UnderChange_Available Then bIncludeProduct = True
                            Case "UnderChange_Unavailable"
                                If (ProductStatus And FolderItemStatus_Flags.UnderChange_Unavailable) = FolderItemStatus_Flags.UnderChange_Unavailable Then bIncludeProduct = True
                            Case Else
                                bIncludeProduct = False
                        End Select
                    End If
                    If bIncludeProduct = True Then
                        nImageIndex = .Add(New ImageComboBoxItem(oProduct.DisplayName, oProduct))
                        DFM_Core.Functions.UI.FormatImageComboBoxEditImage(.Item(nImageIndex))
                    End If
                Next
            End If
            .EndUpdate()
        End With

        If cboProjects.Properties.Items.Count > 0 Then
            ' Same fallback as the portal combo: a blank ProductID and an unmatched one both pick
            ' the first entry.
            If ProductID.Trim = "" Then
                cboProjects.SelectedIndex = 0
            Else
                For Each oImageItemProduct As ImageComboBoxItem In cboProjects.Properties.Items
                    If ProductID = CType(oImageItemProduct.Value, DORVODOR_LANLAREL_ProductInfo).Id Then
                        cboProjects.SelectedItem = oImageItemProduct
                        Exit For
                    End If
                Next
                If cboProjects.SelectedIndex = -1 Then
                    cboProjects.SelectedIndex = 0
                End If
            End If
        End If

        Me.Cursor = Cursors.Default
        oListOfProductIDs = Nothing
        oProduct = Nothing
    End Sub
    Private Sub cboProjects_DrawItem(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.ListBoxDrawItemEventArgs) Handles cboProjects.DrawItem
        DFM_Core.Functions.UI.HandleImageComboBoxEvent_DrawItem(e)
    End Sub
    ''' <summary>
    ''' Clears the folder tree and checks the product password when required. It then fetches the
    ''' product's folder tree and rebuilds tvwFolders, keeping only folders whose ancestors were all
    ''' kept, and finally focuses FolderID once if it was set.
    ''' </summary>
    Private Sub cboProjects_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProjects.SelectedIndexChanged
        Dim hshFolder As New Hashtable
        Dim bIncludeFolder As Boolean
        Dim oFolders As DORVODOR_LANLAREL_FolderTree
        Dim oNewNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim oProduct As DORVODOR_LANLAREL_Product = Nothing
        Dim sPassword As String = ""
        Dim bPasswordValid As Boolean = False

        Me.Cursor = Cursors.WaitCursor
        DFM_Core.Functions.UI.HandleImageComboBoxEvent_SelectedIndexChanged(CType(sender, DevExpress.XtraEditors.ImageComboBoxEdit))
        tvwFolders.ClearNodes()

        'Check the project password
        Try
            ' The password check runs only when prompting is enabled and the server offers
            ' GetProductDetailsWithPassword.
            If PromptForProductPassword Then
                If ParentClass.FunctionalityExists("GetProductDetailsWithPassword") Then
                    oProduct = ParentClass.GetProductDetails(CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo).Id)
                    If oProduct.PasswordProtect = True Then
                        ' Loops until the entry matches. Choosing No on the retry prompt exits
                        ' with the tree left empty.
                        Do While bPasswordValid = False
                            sPassword = DFM_Core.Functions.ShowInputBox("Enter project password for" + vbCrLf + oProduct.DisplayName, "Project Password Required", "", False, True)
                            ' The input is upper-cased and passed through EncryptText with the
                            ' server key, then compared with the stored PasswordToUpper value, so
                            ' letter case in the typed password does not matter.
                            If oProduct.PasswordToUpper = DFM_Core.Functions.EncryptText(sPassword.ToUpper, ParentClass.Key) Then
                                bPasswordValid = True
                            Else
                                ' ShowAlert's answer is stored in sPassword. Only "No" ends the
                                ' attempts; any other answer asks again.
                                sPassword = DFM_Core.Functions.ShowAlert("The password you have entered is incorrect." + vbCrLf + "Do you wish to try again?", "Invalid Project Password", "Yes", "No", "", 1, 0, False)
                                If sPassword = "No" Then
                                    'if the user does not want to try the password again
                                    Me.Cursor = Cursors.Default
                                    Exit Sub
                                End If
                            End If
                        Loop
                    End If
                End If
            End If
        Catch ex As Exception
            ' A failure while fetching product details also leaves the tree empty.
            Me.Cursor = Cursors.Default
            DFM_Core.Functions.ShowMessage("Server Error", "Error Getting Project Security", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
            Exit Sub
        End Try

        Try
            oFolders = ParentClass.GetProductFolderTree(CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo))
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            DFM_Core.Functions.ShowMessage("Server Error", "Remote Server Error", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
            Exit Sub
        End Try

        ' The fetched tree replaces oCurrentFolderTree before filtering, so it also contains
        ' folders the filters hide.
        oCurrentFolderTree = oFolders
        tvwFolders.BeginUnboundLoad()
        ' Relies on each parent being enumerated before its children: a folder whose parent node
        ' does not exist yet is excluded. hshFolder collects excluded IDs so their descendants are
        ' dropped too. Hashtable.Add throws on a repeated key.
        For Each oFolder As DORVODOR_LANLAREL_Folder In oFolders
            bIncludeFolder = False
            ' Root folders (blank parent ID) are always added, without the date and status
            ' filters.
            If oFolder.ParentFolderId = "" Then
                oNewNode = tvwFolders.AppendNode(New Object() {oFolder, oFolder.ID, oFolder.DisplayName}, -1)
                DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Folder(oNewNode)
            ElseIf hshFolder.Contains(oFolder.ParentFolderId) Then
                'If the parent folder has been excluded,exclude this one as well.
                hshFolder.Add(oFolder.ID, True)
            Else
                'Only add the folder as a child node if its parent node already exists
                If tvwFolders.FindNodeByKeyID(oFolder.ParentFolderId) Is Nothing Then
                    ' A parent missing from the tree, for example one enumerated later, excludes
                    ' this folder.
                    hshFolder.Add(oFolder.ID, True)
                Else
                    Dim oFolderParentNode As DevExpress.XtraTreeList.Nodes.TreeListNode = tvwFolders.FindNodeByKeyID(oFolder.ParentFolderId)
                    Dim oFolderParentNodeId As Integer = oFolderParentNode.Id
                    ' Same date window and status-flag test as products, using FolderStatus.
                    ' Example: with the Draft flag cleared in FolderStatus, a Draft folder B under
                    ' the root is excluded, and a folder C under B is then excluded through
                    ' hshFolder.
                    If ObserveReleaseAndExpireDates = False OrElse ((oFolder.ReleaseDate = "" OrElse Date.Compare(Date.Now(), CDate(oFolder.ReleaseDate)) > 0) _
                            And (oFolder.ExpireDate = "" OrElse Date.Compare(Date.Now(), CDate(oFolder.ExpireDate)) < 0)) Then
                        Select Case oFolder.Status
                            Case "Active"
                                If (FolderStatus And FolderItemStatus_Flags.Active) = FolderItemStatus_Flags.Active Then bIncludeFolder = True
                            Case "Deleted"
                                If (FolderStatus And FolderItemStatus_Flags.Deleted) = FolderItemStatus_Flags.Deleted Then bIncludeFolder = True
                            Case "Draft"
                                If (FolderStatus And FolderItemStatus_Flags.Draft) = FolderItemStatus_Flags.Draft Then bIncludeFolder = True
                            Case "InActive"
                                If (FolderStatus And FolderItemStatus_Flags.InActive) = FolderItemStatus_Flags.InActive Then bIncludeFolder = True
                            Case "UnderChange_Available"
                                If (FolderStatus And FolderItemStatus_Flags.UnderChange_Available) = FolderItemStatus_Flags.UnderChange_Available Then bIncludeFolder = True
                            Case "UnderChange_Unavailable"
                                If (FolderStatus And FolderItemStatus_Flags.UnderChange_Unavailable) = FolderItemStatus_Flags.UnderChange_Unavailable Then bIncludeFolder = True
                            Case Else
                                bIncludeFolder = False
                        End Select
                    End If
                    If bIncludeFolder = True Then
                        ' The child is appended under the parent node found by its key ID. The
                        ' node values are the folder object, its ID and its display name, read
                        ' back later as Folder_Object and Folder.
                        oNewNode = tvwFolders.AppendNode(New Object() {oFolder, oFolder.ID, oFolder.DisplayName}, oFolderParentNodeId)
                        DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Folder(oNewNode)
                    Else
                        hshFolder.Add(oFolder.ID, True)
                    End If
                End If
            End If
        Next
        tvwFolders.EndUnboundLoad()
        ' Expands the first root node. This expects at least one root folder to have been
        ' appended.
        tvwFolders.Nodes.Item(0).Expanded = True
        ' FolderID is a one-shot focus target. An unknown ID is ignored, and the value is cleared
        ' either way.
        If FolderID.Trim <> "" Then
            Try
                tvwFolders.FocusedNode = tvwFolders.FindNodeByKeyID(FolderID)
            Catch ex As Exception
                'nothing to do
            Finally
                FolderID = ""
            End Try
        End If
        Me.Cursor = Cursors.Default
        oFolders = Nothing
        oProduct = Nothing
    End Sub
    ''' <summary>
    ''' Adds a subfolder to the selected folder
    ''' </summary>
    Private Sub cmnuAddSubFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuAddSubFolder.Click
        ' Acts on the node from the last mouse-down on tvwFolders, which a right-click has also
        ' focused.
        Dim oSubFolder As DORVODOR_LANLAREL_Folder
        Dim oNewNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim sNewFolderName As String
        Dim oFolder As DORVODOR_LANLAREL_Folder = CType(Me.oHitInfo.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)
        Dim bCanEdit As Boolean
        Dim bIsLocked As Boolean

        'Check to see if the folder can have subfolders added to it.
        Try
            ' Only folder types 0, 1 and 3 accept subfolders. Other types stop here with an alert.
            Select Case oFolder.Type
                Case 0, 1, 3
                    ' GetFolderPermissions fills bCanEdit and bIsLocked. If it throws, both stay
                    ' False and the edit check below stops the action.
                    ParentClass.GetFolderPermissions(oFolder.ID, False, bCanEdit, bIsLocked)
                Case Else
                    sDummy = DFM_Core.Functions.ShowAlert("Can not create subfolder." + vbCrLf + "Folders of this type (" + oFolder.TypeDisplayName + ") do not allow this action.", "Action Restricted", "OK", "", "", 1, 0, False)
                    Exit Sub
            End Select
        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
        End Try
        If bIsLocked = True Then
            sDummy = DFM_Core.Functions.ShowAlert("Subfolders can not be added to this folder." + vbCrLf + "This folder has version control turned on and is not draft.", "Folder Locked", "OK", "", "", 1, 0, False)
            Exit Sub
        End If
        If bCanEdit = False Then
            sDummy = DFM_Core.Functions.ShowAlert("You do not have 'Edit' permission for this folder, so you can not add subfolders." + vbCrLf + "Please contact your LANLAREL administrator to set up your user account.", "No Edit Permission", "OK", "", "", 1, 0, False)
            Exit Sub
        End If

        sNewFolderName = DFM_Core.Functions.ShowInputBox("Folder Name:", "Create new Folder under " + oFolder.DisplayName, "", True, False)
        ' An empty name, including a cancelled input box, creates nothing.
        If sNewFolderName = "" Then Exit Sub
        Try
            ' The server checks for a name clash inside the target folder before anything is
            ' created.
            If ParentClass.SubFolderExists(oFolder, sNewFolderName) Then
                sDummy = DFM_Core.Functions.ShowAlert("A folder named '" + sNewFolderName + "' already exists in folder " + oFolder.DisplayName + "." + vbCrLf + "Please choose a different folder name and try again.", "Folder was not created", "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            oSubFolder = ParentClass.CreateSubFolder(oFolder, sNewFolderName)
            ' A returned folder with an empty ID means the server did not create it.
            If oSubFolder.ID = "" Then
                sDummy = DFM_Core.Functions.ShowAlert("Folder could not be created.  You may not have edit permission on this folder." + vbCrLf + "Please contact your DFM System administrator.", "Folder Not Created", "OK", "", "", 1, 0, False)
            Else
                ' The new node goes under the hit node and gets focus. The cached folder tree is
                ' then fetched again.
                oNewNode = tvwFolders.AppendNode(New Object() {oSubFolder, oSubFolder.ID, oSubFolder.DisplayName}, oHitInfo.Node.Id)
                DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Folder(oNewNode)
                tvwFolders.SetFocusedNode(oNewNode)
                UpdateCurrentFolderTree()
            End If
        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Server Error", "Cannot Create Folder", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
        End Try

    End Sub
    ''' <summary>
    ''' A Nothing sender means a keyboard request (F2), so the focused node is used. A menu click
    ''' uses the last hit node.
    ''' </summary>
    Private Sub cmnuRenameFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuRenameFolder.Click
        Dim sNewFolderName As String
        Dim sDefaultValue As String = ""
        Dim sDefaultRole As String = ""
        Dim oFolderNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim oParentFolder As DORVODOR_LANLAREL_Folder

        If sender Is Nothing Then
            If tvwFolders.FocusedNode Is Nothing Then Exit Sub
            oFolderNode = tvwFolders.FocusedNode
        Else
            oFolderNode = Me.oHitInfo.Node
        End If

        Dim oFolder As DORVODOR_LANLAREL_Folder = CType(oFolderNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)
        'Check to see if the Folder has a parent (only a root folder would not)

        If IsNothing(oFolderNode.ParentNode()) Then
            DFM_Core.Functions.ShowAlert("This is the root folder.  The root folder can not be renamed." + vbCrLf + vbCrLf + _
                                        "Please select a sub-folder and try again.", _
                                        "Can Not Rename Root Folder", "OK", "", "", 1, 0, False)
            Exit Sub
        End If
        ' The parent folder is needed for the duplicate-name check below.
        oParentFolder = CType(oFolderNode.ParentNode().GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)

        Try
            ' Server policy ALLOWFOLDERRENAME is checked first. On "NO" the returned role and
            ' value choose the message: both blank means never enabled, a blank value means
            ' disabled at that role level, the fixed "User not found in specified roles." text
            ' means the user lacks an allowed role, and otherwise the value names the blocked
            ' role.
            If ParentClass.GetDefaultValueYesNo(sDefaultApplication, "ALLOWFOLDERRENAME", sDefaultRole, sDefaultValue, oFolder.ParentInfo.Library_ID, oFolder.ParentInfo.Company_ID, oFolder.ParentInfo.Owner_ID, oFolder.ParentInfo.Product_ID, oFolder.ID) = "NO" Then
                If sDefaultRole = "" And sDefaultValue = "" Then
                    DFM_Core.Functions.ShowAlert("Renaming Folders has not been enabled by the LANLAREL Administrator.", "Rename Folder not allowed", "OK", "", "", 1, 0, False)
                    Exit Sub
                ElseIf sDefaultValue = "" Then
                    DFM_Core.Functions.ShowAlert("Renaming Folders has been disabled by the LANLAREL Administrator (at the " + sDefaultRole + " level).", "Rename Folder has been disabled", "OK", "", "", 1, 0, False)
                    Exit Sub
                ElseIf sDefaultValue = "User not found in specified roles." Then
                    DFM_Core.Functions.ShowAlert("You are not in any of the Roles that allow Folder Renaming.  Allow by Role is set at the " + sDefaultRole + " level.", "Rename Folder has been disabled", "OK", "", "", 1, 0, False)
                    Exit Sub
                Else
                    DFM_Core.Functions.ShowAlert("Renaming Folders has been disabled by the LANLAREL Administrator for User Role " + sDefaultValue + " (at the " + sDefaultRole + " level).", "Rename Folder has been disabled", "OK", "", "", 1, 0, False)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Server Error", "Error getting Default Value", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
            Exit Sub
        End Try

        ' Only type 0 folders may be renamed, which is stricter than the rule for adding
        ' subfolders.
        Select Case oFolder.Type
            Case 0
            Case Else
                sDummy = DFM_Core.Functions.ShowAlert("Folder can not be renamed." + vbCrLf + "Folders of this type (" + oFolder.TypeDisplayName + ") do not allow this action.", "Action Restricted", "OK", "", "", 1, 0, False)
                Exit Sub
        End Select

        Dim bCanEdit As Boolean
        Dim bIsLocked As Boolean
        Try
            ' If this throws, both permission flags stay False and the edit check stops the
            ' rename.
            ParentClass.GetFolderPermissions(oFolder.ID, False, bCanEdit, bIsLocked)
        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
        End Try
        If bIsLocked = True Then
            sDummy = DFM_Core.Functions.ShowAlert("Folder can not be renamed." + vbCrLf + "This folder has version control turned on and is not draft.", "Folder Locked", "OK", "", "", 1, 0, False)
            Exit Sub
        End If
        If bCanEdit = False Then
            sDummy = DFM_Core.Functions.ShowAlert("You do not have 'Edit' permission for this folder." + vbCrLf + "Please contact your LANLAREL administrator to set up your user account.", "No Edit Permission", "OK", "", "", 1, 0, False)
            Exit Sub
        End If
        sNewFolderName = DFM_Core.Functions.ShowInputBox("Folder Name:", "Rename Folder : " + oFolder.DisplayName, oFolder.DisplayName, True, False)
        ' An empty or unchanged name does nothing.
        If sNewFolderName = "" Then Exit Sub
        If sNewFolderName = oFolder.DisplayName Then Exit Sub
        Try

            'if only the case of the folder name is changing
            If sNewFolderName.ToUpper = oFolder.DisplayName.ToUpper Then
                ' A case-only change, such as "docs" to "Docs", is renamed directly without the
                ' SubFolderExists check.
                ParentClass.RenameFolder(oFolder, sNewFolderName)
                ' Both the stored folder object and the visible Folder column are updated, so the
                ' tree shows the new name without a reload.
                CType(oFolderNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName = sNewFolderName
                oFolderNode.SetValue("Folder", sNewFolderName)
                UpdateCurrentFolderTree()
                Exit Sub
            End If

            ' The duplicate check runs against the siblings under the parent folder.
            If ParentClass.SubFolderExists(oParentFolder, sNewFolderName) Then
                sDummy = DFM_Core.Functions.ShowAlert("A folder named '" + sNewFolderName + "' already exists in folder " + oParentFolder.DisplayName + "." + vbCrLf + "Please choose a different folder name and try again.", "Folder was not created", "OK", "", "", 1, 0, False)
                Exit Sub
            Else
                ParentClass.RenameFolder(oFolder, sNewFolderName)
                CType(oFolderNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName = sNewFolderName
                oFolderNode.SetValue("Folder", sNewFolderName)
                UpdateCurrentFolderTree()
                Exit Sub
            End If

        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Server Error", "Cannot Rename Folder", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
        End Try

    End Sub
    ''' <summary>
    ''' Uses the last hit node and runs the same checks as rename, in the same order: root,
    ''' ALLOWFOLDERDELETE policy, folder type 0, then lock and edit permission.
    ''' </summary>
    Private Sub cmnuDeleteFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuDeleteFolder.Click
        Dim bCanEdit As Boolean = False
        Dim bIsLocked As Boolean = False
        Dim oFolder As DORVODOR_LANLAREL_Folder = CType(Me.oHitInfo.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)
        Dim sDefaultValue As String = ""
        Dim sDefaultRole As String = ""

        'Check to see if the Folder has a parent (only a root folder would not)
        If IsNothing(Me.oHitInfo.Node.ParentNode()) Then
            DFM_Core.Functions.ShowAlert("This is the root folder.  The root folder can not be deleted." + vbCrLf + vbCrLf + _
                                         "Please select a sub-folder and try again.", _
                                         "Can Not Delete Root Folder", "OK", "", "", 1, 0, False)
            Exit Sub
        End If

        'Check permissions
        Try
            ' The "NO" answer is decoded into the same four messages as the rename policy.
            If ParentClass.GetDefaultValueYesNo(sDefaultApplication, "ALLOWFOLDERDELETE", sDefaultRole, sDefaultValue, oFolder.ParentInfo.Library_ID, oFolder.ParentInfo.Company_ID, oFolder.ParentInfo.Owner_ID, oFolder.ParentInfo.Product_ID, oFolder.ID) = "NO" Then
                If sDefaultRole = "" And sDefaultValue = "" Then
                    DFM_Core.Functions.ShowAlert("Delete Folder has not been enabled by the LANLAREL Administrator.", "Delete Folder not allowed", "OK", "", "", 1, 0, False)
                    Exit Sub
                ElseIf sDefaultValue = "" Then
                    DFM_Core.Functions.ShowAlert("Delete Folder has been disabled by the LANLAREL Administrator (at the " + sDefaultRole + " level).", "Delete Folder has been disabled", "OK", "", "", 1, 0, False)
                    Exit Sub
                ElseIf sDefaultValue = "User not found in specified roles." Then
                    DFM_Core.Functions.ShowAlert("You are not in any of the Roles that allow Folder Delete.  Allow by Role is set at the " + sDefaultRole + " level.", "Delete Folder has been disabled", "OK", "", "", 1, 0, False)
                    Exit Sub
                Else
                    DFM_Core.Functions.ShowAlert("Delete Folder has been disabled by the LANLAREL Administrator for User Role " + sDefaultValue + " (at the " + sDefaultRole + " level).", "Delete Folder has been disabled", "OK", "", "", 1, 0, False)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Server Error", "Error getting Default Value", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
            Exit Sub
        End Try

        Select Case oFolder.Type
            Case 0
            Case Else
                sDummy = DFM_Core.Functions.ShowAlert("Folder can not be deleted." + vbCrLf + "Folders of this type (" + oFolder.TypeDisplayName + ") do not allow this action.", "Action Restricted", "OK", "", "", 1, 0, False)
                Exit Sub
        End Select

        Try
            ' A failure here leaves bCanEdit False, so the delete is refused below.
            ParentClass.GetFolderPermissions(oFolder.ID, False, bCanEdit, bIsLocked)
        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
        End Try

        If bIsLocked = True Then
            sDummy = DFM_Core.Functions.ShowAlert("Folder can not be deleted." & vbCrLf & "This folder has version control turned on and is not draft.", "Folder Locked", "OK", "", "", 1, 0, False)
            Exit Sub
        End If
        If bCanEdit = False Then
            sDummy = DFM_Core.Functions.ShowAlert("You do not have 'Edit' permission for this folder." & vbCrLf & "Please contact your LANLAREL administrator to set up your user account.", "No Edit Permission", "OK", "", "", 1, 0, False)
            Exit Sub
        End If

        Try
            ' The node is removed only after the server delete returns without error. The cached
            ' tree is then fetched again.
            ParentClass.DeleteFolder(oFolder)
            tvwFolders.Nodes.Remove(Me.oHitInfo.Node)
            UpdateCurrentFolderTree()
        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Server Error", "Cannot Delete Folder", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
        End Try

    End Sub
#End Region

#Region "Tree Management Routines"
    ''' <summary>
    ''' In item mode, loads the newly focused folder's contents from the server and fills tvwItems
    ''' with the items that pass the date window and the ItemStatus flags.
    ''' </summary>
    Private Sub tvwfolders_FocusedNodeChanged(ByVal sender As Object, ByVal e As FocusedNodeChangedEventArgs) Handles tvwFolders.FocusedNodeChanged
        Dim bIncludeFolderItem As Boolean = False
        Dim oFolderItemCol As DORVODOR_LANLAREL_FolderItemCollection = Nothing
        'Added in folderitemcol2 support so much backwards compatibility
        Dim oFolderItemCol2 As DORVODOR_LANLAREL_FolderItemCollection2 = Nothing
        Dim oFolderItemCol3 As New DORVODOR_LANLAREL_FolderItemCollection3
        Dim oFolderItem As DORVODOR_LANLAREL_FolderItem3
        Dim oNewNode As DevExpress.XtraTreeList.Nodes.TreeListNode

        ' Folder mode never shows items.
        If bSelectTypeIsFolder Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        If IsNothing(e.Node) Then
            'nothing to see
            Exit Sub
        End If

        ''Something will always be selected but that may not be folders or anything
        If TypeOf (e.Node.GetValue("Folder_Object")) Is DORVODOR_LANLAREL_Folder Then
            ' A top-level folder's items are never listed.
            If CType(e.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ParentFolderId = "" Then
                'If the selected folder is the top level folder, don't go after the items.
                tvwItems.ClearNodes()
            Else
                tvwItems.ClearNodes()
                Try
                    '11 October 2006: Added support for getting both the items and folders
                    'since the folder level can have both items and folders in it as of the
                    'July 2006 Update
                    If ParentClass.FunctionalityExists("GetFolderContents3") Then
                        oFolderItemCol3 = ParentClass.GetFolderContents3(CType(e.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder))
                    ElseIf ParentClass.FunctionalityExists("GetFolderContents2") Then
                        oFolderItemCol2 = ParentClass.GetFolderContents2(CType(e.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder))
                        ' Older server results are converted into the type-3 collection, so the
                        ' loop below handles only one shape.
                        ParentClass.TransformFolderItemCollection2(oFolderItemCol2, oFolderItemCol3)
                    Else
                        oFolderItemCol = ParentClass.GetFolderContents(CType(e.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder))
                        ParentClass.TransformFolderItemCollection1(oFolderItemCol, oFolderItemCol3)
                    End If
                Catch ex As Exception
                    Me.Cursor = Cursors.Default
                    DFM_Core.Functions.ShowMessage("Server Error", "Remote Server Error", DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
                    Exit Sub
                End Try

                ' oList is rebuilt for this folder and records every item's sequence before
                ' filtering, so hidden items have an entry too.
                oList.ClearAll()
                tvwItems.BeginUnboundLoad()
                For Each oFolderItem In oFolderItemCol3
                    bIncludeFolderItem = False
                    oList.Add(CStr(oFolderItem.Sequence), oFolderItem.ID)
                    If ObserveReleaseAndExpireDates Then
                        ' Items outside the release/expire window are skipped before their status
                        ' is tested.
                        If ((oFolderItem.ReleaseDate = "" OrElse Date.Compare(Date.Now(), CDate(oFolderItem.ReleaseDate)) > 0) _
                                        And (oFolderItem.ExpireDate = "" OrElse Date.Compare(Date.Now(), CDate(oFolderItem.ExpireDate)) < 0)) = False Then
                            Continue For
                        End If
                    End If

                    ' Example: with only the Active flag set in ItemStatus, an
                    ' "UnderChange_Available" item is not shown.
                    Select Case oFolderItem.Status
                        Case "Active"
                            If (ItemStatus And FolderItemStatus_Flags.Active) = FolderItemStatus_Flags.Active Then bIncludeFolderItem = True
                        Case "Deleted"
                            If (ItemStatus And FolderItemStatus_Flags.Deleted) = FolderItemStatus_Flags.Deleted Then bIncludeFolderItem = True
                        Case "Draft"
                            If (ItemStatus And FolderItemStatus_Flags.Draft) = FolderItemStatus_Flags.Draft Then bIncludeFolderItem = True
                        Case "InActive"
                            If (ItemStatus And FolderItemStatus_Flags.InActive) = FolderItemStatus_Flags.InActive Then bIncludeFolderItem = True
                        Case "UnderChange_Available"
                            If (ItemStatus And FolderItemStatus_Flags.UnderChange_Available) = FolderItemStatus_Flags.UnderChange_Available Then bIncludeFolderItem = True
                        Case "UnderChange_Unavailable"
                            If (ItemStatus And FolderItemStatus_Flags.UnderChange_Unavailable) = FolderItemStatus_Flags.UnderChange_Unavailable Then bIncludeFolderItem = True
                        Case Else
                            bIncludeFolderItem = False
                    End Select
                    If bIncludeFolderItem = True Then
                        ' Node values follow the item tree's columns: the item object first (read
                        ' back as Item_Object), then ID, name, status, version, revision, source
                        ' application and source type.
                        oNewNode = tvwItems.AppendNode(New Object() {oFolderItem, oFolderItem.ID, oFolderItem.DisplayName, oFolderItem.StatusDisplayName, oFolderItem.Version, oFolderItem.Revision, oFolderItem.SourceApplication, oFolderItem.SourceType}, -1)
                        DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Item(oNewNode)
                        DFM_Core.Functions.UI.FormatTreeListNodeHasImage_Remote_Item(oNewNode)
                    End If
                Next

                tvwItems.EndUnboundLoad()
                ' Column widths are fitted to the new contents.
                tvwItems.BestFitColumns()

                oFolderItemCol3 = Nothing
                oFolderItemCol2 = Nothing
                oFolderItemCol = Nothing

                ' With more than one node the selection is cleared, so Select needs the user to
                ' pick an item first.
                If tvwItems.Nodes.Count > 1 Then tvwItems.Selection.Clear()

            End If
        Else
            ' A focused node without a folder object empties the item list.
            tvwItems.ClearNodes()
        End If

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Applies the folder colouring to every node except the focused one, which keeps the tree's
    ''' default focused look. Nothing is recoloured while no node has focus.
    ''' </summary>
    Private Sub tvwFolders_CustomDrawNodeCell(ByVal sender As Object, ByVal e As CustomDrawNodeCellEventArgs) Handles tvwFolders.CustomDrawNodeCell
        If CType(sender, TreeList).FocusedNode Is Nothing Then Exit Sub
        If e.Node.Id <> CType(sender, TreeList).FocusedNode.Id Then DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Folder(e)
    End Sub
    ''' <summary>
    ''' Records oHitInfo for the later menu and double-click handlers. A right-click with hit type
    ''' 12 focuses that node, puts its folder name into the menu captions and attaches the menu. A
    ''' left-click with hit type 15 expands the node, and any other press detaches the menu and
    ''' clears the selection.
    ''' </summary>
    Private Sub tvwFolders_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwFolders.MouseDown
        oHitInfo = tvwFolders.CalcHitInfo(New System.Drawing.Point(e.X, e.Y))
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso oHitInfo.HitInfoType = CType(12, HitInfoType) Then
            tvwFolders.SetFocusedNode(oHitInfo.Node)
            Dim oFolderMenu As MenuItem
            Dim sTemp As String
            For Each oFolderMenu In cmnuFolders.MenuItems
                ' Captions are matched by their first five characters, which the rewritten
                ' captions keep. For example "Rename Reports" still starts with "Renam", so the
                ' match works on every later right-click.
                If oFolderMenu.Text.Length >= 5 Then
                    sTemp = oFolderMenu.Text.Substring(0, 5)
                    Select Case sTemp
                        Case "Add S"
                            oFolderMenu.Text = "Add Subfolder to " + CStr(oHitInfo.Node.GetValue("Folder"))
                        Case "Renam"
                            oFolderMenu.Text = "Rename " + CStr(oHitInfo.Node.GetValue("Folder"))
                        Case "Delet"
                            oFolderMenu.Text = "Delete " + CStr(oHitInfo.Node.GetValue("Folder"))
                    End Select
                End If
            Next
            tvwFolders.ContextMenu = cmnuFolders
        ElseIf (e.Button = MouseButtons.Left AndAlso oHitInfo.HitInfoType = CType(15, HitInfoType)) Then
            oHitInfo.Node.Expanded = True
        Else
            tvwFolders.ContextMenu = Nothing
            tvwFolders.Selection.Clear()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' In folder mode a double-click selects when the last mouse-down hit type was 12.
    ''' </summary>
    Private Sub tvwFolders_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwFolders.DoubleClick
        If bSelectTypeIsFolder Then
            If oHitInfo.HitInfoType = CType(12, HitInfoType) Then btnSelect.PerformClick()
        End If
    End Sub
    Private Sub tvwItems_CustomDrawNodeCell(ByVal sender As Object, ByVal e As CustomDrawNodeCellEventArgs) Handles tvwItems.CustomDrawNodeCell
        DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Item(e, FontStyle.Regular)
    End Sub
    ''' <summary>
    ''' Item-mode counterpart, using the hit info set by tvwItems_MouseDown.
    ''' </summary>
    Private Sub tvwItems_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwItems.DoubleClick
        If bSelectTypeIsItem Then
            If oHitInfo.HitInfoType = CType(12, HitInfoType) Then btnSelect.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' Only in item mode: a press on hit type 12 or 15 focuses that node and makes it the only
    ''' selected node. A press elsewhere clears the selection, so btnSelect_Click then reports that
    ''' no document is selected.
    ''' </summary>
    Private Sub tvwItems_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwItems.MouseDown
        If bSelectTypeIsItem Then
            oHitInfo = tvwItems.CalcHitInfo(New System.Drawing.Point(e.X, e.Y))
            If oHitInfo.HitInfoType = CType(12, HitInfoType) Or oHitInfo.HitInfoType = CType(15, HitInfoType) Then
                tvwItems.SetFocusedNode(oHitInfo.Node)
                tvwItems.Selection.Clear()
                tvwItems.Selection.Add(oHitInfo.Node)
            Else
                tvwItems.ContextMenu = Nothing
                tvwItems.Selection.Clear()
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows a tooltip over the HasIcon column listing, one per line, which of discussions, markup
    ''' and links the item has. Any other position, or an item with none of them, hides the hint.
    ''' </summary>
    Private Sub tvwItems_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwItems.MouseMove
        ' The hit test uses the current cursor position converted to tree coordinates rather than
        ' the event's coordinates.
        Dim ht As TreeListHitInfo = tvwItems.CalcHitInfo(tvwItems.PointToClient(Control.MousePosition))
        If Not IsNothing(ht.Node) Then
            If ht.Column Is tvwItems.Columns("HasIcon") Then
                If TypeOf (ht.Node.GetValue("Item_Object")) Is DORVODOR_LANLAREL_FolderItem3 Then
                    Dim sFeatures As String = ""
                    Dim oFolderItem As DORVODOR_LANLAREL_FolderItem3 = CType(ht.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)

                    ' Each flag adds one line. For example, discussions plus links give two lines
                    ' and markup alone gives one.
                    If oFolderItem.HasDiscussions Then If sFeatures = "" Then sFeatures = "This document has Discussions" Else sFeatures = sFeatures + vbCrLf + "This document has Discussions"
                    If oFolderItem.HasMarkup Then If sFeatures = "" Then sFeatures = "This document has a Markup format" Else sFeatures = sFeatures + vbCrLf + "This document has a Markup format"
                    If oFolderItem.HasLinks Then If sFeatures = "" Then sFeatures = "This document has Links" Else sFeatures = sFeatures + vbCrLf + "This document has Links"
                    If sFeatures = "" Then
                        ToolTipController.DefaultController.HideHint()
                    Else
                        ToolTipController.DefaultController.ShowHint(sFeatures, "Additional Information", CType(3, ToolTipLocation), System.Windows.Forms.Control.MousePosition)
                    End If
                Else
                    ToolTipController.DefaultController.HideHint()
                End If
            Else
                ToolTipController.DefaultController.HideHint()
            End If
        Else
            ToolTipController.DefaultController.HideHint()
        End If
    End Sub
#End Region

End Class
