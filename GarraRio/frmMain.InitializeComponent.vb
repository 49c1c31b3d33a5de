Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlLANLAREL = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.tvwItems = New DevExpress.XtraTreeList.TreeList
        Me.riThumbnail = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
        Me.riMemoEdit = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
        Me.tvwFolders = New DevExpress.XtraTreeList.TreeList
        Me.cmnuItems = New System.Windows.Forms.ContextMenu
        Me.cmnuOpen = New System.Windows.Forms.MenuItem
        Me.cmnuViewInLANLAREL = New System.Windows.Forms.MenuItem
        Me.Sep1 = New System.Windows.Forms.MenuItem
        Me.cmnuEdit = New System.Windows.Forms.MenuItem
        Me.cmnuSubmit = New System.Windows.Forms.MenuItem
        Me.cmnuUndoCheckOut = New System.Windows.Forms.MenuItem
        Me.cmnuReplace = New System.Windows.Forms.MenuItem
        Me.Sep2 = New System.Windows.Forms.MenuItem
        Me.cmnuAddViewableFormat = New System.Windows.Forms.MenuItem
        Me.cmnuExtract = New System.Windows.Forms.MenuItem
        Me.cmnuLink = New System.Windows.Forms.MenuItem
        Me.cmnuModifyStatus = New System.Windows.Forms.MenuItem
        Me.cmnuMarkup = New System.Windows.Forms.MenuItem
        Me.cmnuAddMarkup = New System.Windows.Forms.MenuItem
        Me.cmnuViewMarkup = New System.Windows.Forms.MenuItem
        Me.cmnuRFI = New System.Windows.Forms.MenuItem
        Me.cmnuCreateRFI = New System.Windows.Forms.MenuItem
        Me.cmnuModifyRFI = New System.Windows.Forms.MenuItem
        Me.cmnuCloseRFI = New System.Windows.Forms.MenuItem
        Me.cmnuURLItem = New System.Windows.Forms.MenuItem
        Me.cmnuURLGotoItem = New System.Windows.Forms.MenuItem
        Me.cmnuURLCopyItem = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.cmnuURLDFMItem = New System.Windows.Forms.MenuItem
        Me.cmnuURLDFMItemMail = New System.Windows.Forms.MenuItem
        Me.Sep3 = New System.Windows.Forms.MenuItem
        Me.cmnuPaste = New System.Windows.Forms.MenuItem
        Me.Sep4 = New System.Windows.Forms.MenuItem
        Me.cmnuRemove = New System.Windows.Forms.MenuItem
        Me.Sep5 = New System.Windows.Forms.MenuItem
        Me.cmnuRefreshItems = New System.Windows.Forms.MenuItem
        Me.cmnuClearSort = New System.Windows.Forms.MenuItem
        Me.cmnuPropertiesHeavy = New System.Windows.Forms.MenuItem
        Me.pnlMyPC = New System.Windows.Forms.Panel
        Me.tvwMyPc = New DevExpress.XtraTreeList.TreeList
        Me.tvxFullName = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.tvxName = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.tvxType = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.tvxSize = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.tvxAttributes = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.tvxCheck = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSubmitRFI = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSepRFISubmit = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuManage = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItem1_SHH = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEnvironmentSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMode = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLocal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSepMode0_SHH = New System.Windows.Forms.ToolStripSeparator
        Me.mnuListView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuThumbnailView = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItem12_SHH = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSynchronizations = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSynchronize = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStatus = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuActive = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuInactive = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDraft = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleted = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItem4_SHH = New System.Windows.Forms.ToolStripSeparator
        Me.mnuActiveFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuInactiveFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDraftFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeletedFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUnderChangeAvailableFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUnderChangeUnAvailableFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItem5_SHH = New System.Windows.Forms.ToolStripSeparator
        Me.mnuActiveProject = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuInactiveProject = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDraftProject = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeletedProject = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUnderChangeAvailableProject = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUnderChangeUnAvailableProject = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItem7_SHH = New System.Windows.Forms.ToolStripSeparator
        Me.mnuActivePortal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuInactivePortal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDraftPortal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeletedPortal = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuItem8_SHH = New System.Windows.Forms.ToolStripSeparator
        Me.mnuObserveReleaseExpireDate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLogs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGatewayActivity = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGatewayErrors = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLANLARELErrors = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLocalActivity = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuFolders = New System.Windows.Forms.ContextMenu
        Me.cmnuViewFolder = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.cmnuAddSubFolder = New System.Windows.Forms.MenuItem
        Me.cmnuEditFolder = New System.Windows.Forms.MenuItem
        Me.cmnuRenameFolder = New System.Windows.Forms.MenuItem
        Me.cmnuResequence = New System.Windows.Forms.MenuItem
        Me.cmnuUploadFiles = New System.Windows.Forms.MenuItem
        Me.cmnuSyncFolderOffline = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.cmnuRefreshFolders = New System.Windows.Forms.MenuItem
        Me.cmnuTransactionsFolder = New System.Windows.Forms.MenuItem
        Me.cmnuURLFolder = New System.Windows.Forms.MenuItem
        Me.cmnuURLGotoFolder = New System.Windows.Forms.MenuItem
        Me.cmnuURLCopyFolder = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.cmnuURLDFMFolder = New System.Windows.Forms.MenuItem
        Me.cmnuURLDFMFolderMail = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.cmnuDeleteFolder = New System.Windows.Forms.MenuItem
        Me.pnlLANLAREL_Header = New System.Windows.Forms.Panel
        Me.cboPortals = New DevExpress.XtraEditors.ImageComboBoxEdit
        Me.lblPortals = New System.Windows.Forms.Label
        Me.cboProjects = New DevExpress.XtraEditors.ImageComboBoxEdit
        Me.lblProjects = New System.Windows.Forms.Label
        Me.cboProjectView = New DevExpress.XtraEditors.ImageComboBoxEdit
        Me.lblProjectView = New System.Windows.Forms.Label
        Me.staStatus = New System.Windows.Forms.Label
        Me.cmnuProjects = New System.Windows.Forms.ContextMenu
        Me.cmnuSyncProjectOffline = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.cmnuURLProject = New System.Windows.Forms.MenuItem
        Me.cmnuURLGotoProject = New System.Windows.Forms.MenuItem
        Me.cmnuURLCopyProject = New System.Windows.Forms.MenuItem
        Me.cmnuTransactionsProject = New System.Windows.Forms.MenuItem
        Me.pnlLANLAREL.SuspendLayout()
        CType(Me.tvwItems, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riThumbnail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riMemoEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tvwFolders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMyPC.SuspendLayout()
        CType(Me.tvwMyPc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuMain.SuspendLayout()
        Me.pnlLANLAREL_Header.SuspendLayout()
        CType(Me.cboPortals.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboProjects.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboProjectView.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlLANLAREL
        '
        Me.pnlLANLAREL.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.pnlLANLAREL.Controls.Add(Me.Splitter1)
        Me.pnlLANLAREL.Controls.Add(Me.tvwItems)
        Me.pnlLANLAREL.Controls.Add(Me.tvwFolders)
        Me.pnlLANLAREL.Location = New System.Drawing.Point(8, 96)
        Me.pnlLANLAREL.Name = "pnlLANLAREL"
        Me.pnlLANLAREL.Size = New System.Drawing.Size(628, 451)
        Me.pnlLANLAREL.TabIndex = 6
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(280, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(2, 451)
        Me.Splitter1.TabIndex = 54
        Me.Splitter1.TabStop = False
        '
        'tvwItems
        '
        Me.tvwItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwItems.Location = New System.Drawing.Point(280, 0)
        Me.tvwItems.Name = "tvwItems"
        Me.tvwItems.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riThumbnail, Me.riMemoEdit})
        Me.tvwItems.Size = New System.Drawing.Size(348, 451)
        Me.tvwItems.TabIndex = 3
        '
        'riThumbnail
        '
        Me.riThumbnail.Name = "riThumbnail"
        '
        'riMemoEdit
        '
        Me.riMemoEdit.Name = "riMemoEdit"
        '
        'tvwFolders
        '
        Me.tvwFolders.AllowDrop = True
        Me.tvwFolders.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvwFolders.Location = New System.Drawing.Point(0, 0)
        Me.tvwFolders.Name = "tvwFolders"
        Me.tvwFolders.Size = New System.Drawing.Size(280, 451)
        Me.tvwFolders.TabIndex = 2
        '
        'cmnuItems
        '
        Me.cmnuItems.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuOpen, Me.cmnuViewInLANLAREL, Me.Sep1, Me.cmnuEdit, Me.cmnuSubmit, Me.cmnuUndoCheckOut, Me.cmnuReplace, Me.Sep2, Me.cmnuAddViewableFormat, Me.cmnuExtract, Me.cmnuLink, Me.cmnuModifyStatus, Me.cmnuMarkup, Me.cmnuRFI, Me.cmnuURLItem, Me.Sep3, Me.cmnuPaste, Me.Sep4, Me.cmnuRemove, Me.Sep5, Me.cmnuRefreshItems, Me.cmnuClearSort, Me.cmnuPropertiesHeavy})
        '
        'cmnuOpen
        '
        Me.cmnuOpen.Index = 0
        Me.cmnuOpen.Text = "Open"
        '
        'cmnuViewInLANLAREL
        '
        Me.cmnuViewInLANLAREL.Enabled = False
        Me.cmnuViewInLANLAREL.Index = 1
        Me.cmnuViewInLANLAREL.Text = "View in LANLAREL"
        '
        'Sep1
        '
        Me.Sep1.Index = 2
        Me.Sep1.Text = "-"
        '
        'cmnuEdit
        '
        Me.cmnuEdit.Index = 3
        Me.cmnuEdit.Text = "Edit"
        '
        'cmnuSubmit
        '
        Me.cmnuSubmit.Index = 4
        Me.cmnuSubmit.Text = "Submit Changes"
        '
        'cmnuUndoCheckOut
        '
        Me.cmnuUndoCheckOut.Index = 5
        Me.cmnuUndoCheckOut.Text = "Undo Check Out"
        '
        'cmnuReplace
        '
        Me.cmnuReplace.Enabled = False
        Me.cmnuReplace.Index = 6
        Me.cmnuReplace.Text = "Revise..."
        '
        'Sep2
        '
        Me.Sep2.Index = 7
        Me.Sep2.Text = "-"
        '
        'cmnuAddViewableFormat
        '
        Me.cmnuAddViewableFormat.Index = 8
        Me.cmnuAddViewableFormat.Text = "Add Viewable Format"
        '
        'cmnuExtract
        '
        Me.cmnuExtract.Index = 9
        Me.cmnuExtract.Text = "Extract"
        '
        'cmnuLink
        '
        Me.cmnuLink.Index = 10
        Me.cmnuLink.Text = "Link"
        '
        'cmnuModifyStatus
        '
        Me.cmnuModifyStatus.Index = 11
        Me.cmnuModifyStatus.Text = "Modify Status..."
        '
        'cmnuMarkup
        '
        Me.cmnuMarkup.Index = 12
        Me.cmnuMarkup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuAddMarkup, Me.cmnuViewMarkup})
        Me.cmnuMarkup.Text = "Markup"
        '
        'cmnuAddMarkup
        '
        Me.cmnuAddMarkup.Index = 0
        Me.cmnuAddMarkup.Text = "Add Markup"
        '
        'cmnuViewMarkup
        '
        Me.cmnuViewMarkup.Index = 1
        Me.cmnuViewMarkup.Text = "View Markup"
        '
        'cmnuRFI
        '
        Me.cmnuRFI.Index = 13
        Me.cmnuRFI.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuCreateRFI, Me.cmnuModifyRFI, Me.cmnuCloseRFI})
        Me.cmnuRFI.Text = "RFI"
        '
        'cmnuCreateRFI
        '
        Me.cmnuCreateRFI.Index = 0
        Me.cmnuCreateRFI.Text = "Create RFI ..."
        '
        'cmnuModifyRFI
        '
        Me.cmnuModifyRFI.Index = 1
        Me.cmnuModifyRFI.Text = "Modify RFI..."
        '
        'cmnuCloseRFI
        '
        Me.cmnuCloseRFI.Index = 2
        Me.cmnuCloseRFI.Text = "Close RFI..."
        '
        'cmnuURLItem
        '
        Me.cmnuURLItem.Index = 14
        Me.cmnuURLItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuURLGotoItem, Me.cmnuURLCopyItem, Me.MenuItem11, Me.cmnuURLDFMItem, Me.cmnuURLDFMItemMail})
        Me.cmnuURLItem.Text = "URL"
        '
        'cmnuURLGotoItem
        '
        Me.cmnuURLGotoItem.Index = 0
        Me.cmnuURLGotoItem.Text = "Goto Portal"
        '
        'cmnuURLCopyItem
        '
        Me.cmnuURLCopyItem.Index = 1
        Me.cmnuURLCopyItem.Text = "Copy"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 2
        Me.MenuItem11.Text = "-"
        '
        'cmnuURLDFMItem
        '
        Me.cmnuURLDFMItem.Index = 3
        Me.cmnuURLDFMItem.Text = "DFM Shortcut"
        '
        'cmnuURLDFMItemMail
        '
        Me.cmnuURLDFMItemMail.Index = 4
        Me.cmnuURLDFMItemMail.Text = "Mail Shortcut"
        '
        'Sep3
        '
        Me.Sep3.Index = 15
        Me.Sep3.Text = "-"
        '
        'cmnuPaste
        '
        Me.cmnuPaste.Index = 16
        Me.cmnuPaste.Text = "Paste"
        '
        'Sep4
        '
        Me.Sep4.Index = 17
        Me.Sep4.Text = "-"
        '
        'cmnuRemove
        '
        Me.cmnuRemove.Index = 18
        Me.cmnuRemove.Text = "Remove..."
        '
        'Sep5
        '
        Me.Sep5.Index = 19
        Me.Sep5.Text = "-"
        '
        'cmnuRefreshItems
        '
        Me.cmnuRefreshItems.Index = 20
        Me.cmnuRefreshItems.Text = "Refresh"
        '
        'cmnuClearSort
        '
        Me.cmnuClearSort.Index = 21
        Me.cmnuClearSort.Text = "Clear Sort"
        '
        'cmnuPropertiesHeavy
        '
        Me.cmnuPropertiesHeavy.Index = 22
        Me.cmnuPropertiesHeavy.Text = "Properties New"
        '
        'pnlMyPC
        '
        Me.pnlMyPC.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.pnlMyPC.Controls.Add(Me.tvwMyPc)
        Me.pnlMyPC.Location = New System.Drawing.Point(8, 88)
        Me.pnlMyPC.Name = "pnlMyPC"
        Me.pnlMyPC.Size = New System.Drawing.Size(628, 409)
        Me.pnlMyPC.TabIndex = 11
        '
        'tvwMyPc
        '
        Me.tvwMyPc.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tvxFullName, Me.tvxName, Me.tvxType, Me.tvxSize, Me.tvxAttributes, Me.tvxCheck})
        Me.tvwMyPc.Location = New System.Drawing.Point(0, 0)
        Me.tvwMyPc.Name = "tvwMyPc"
        Me.tvwMyPc.Size = New System.Drawing.Size(576, 392)
        Me.tvwMyPc.TabIndex = 0
        '
        'tvxFullName
        '
        Me.tvxFullName.Caption = "Name"
        Me.tvxFullName.FieldName = "FullName"
        Me.tvxFullName.Name = "tvxFullName"
        '
        'tvxName
        '
        Me.tvxName.AllNodesSummary = True
        Me.tvxName.Caption = "Name"
        Me.tvxName.FieldName = "Name"
        Me.tvxName.Name = "tvxName"
        Me.tvxName.SummaryFooter = DevExpress.XtraTreeList.SummaryItemType.Count
        Me.tvxName.SummaryFooterStrFormat = "Files and Folders ({0})"
        Me.tvxName.Visible = True
        Me.tvxName.VisibleIndex = 0
        Me.tvxName.Width = 250
        '
        'tvxType
        '
        Me.tvxType.Caption = "Type"
        Me.tvxType.FieldName = "Type"
        Me.tvxType.Name = "tvxType"
        Me.tvxType.Visible = True
        Me.tvxType.VisibleIndex = 1
        '
        'tvxSize
        '
        Me.tvxSize.Caption = "Size"
        Me.tvxSize.FieldName = "Size"
        Me.tvxSize.Name = "tvxSize"
        Me.tvxSize.Visible = True
        Me.tvxSize.VisibleIndex = 2
        '
        'tvxAttributes
        '
        Me.tvxAttributes.Caption = "Attributes"
        Me.tvxAttributes.FieldName = "Attributes"
        Me.tvxAttributes.Name = "tvxAttributes"
        '
        'tvxCheck
        '
        Me.tvxCheck.Caption = "Check"
        Me.tvxCheck.FieldName = "Check"
        Me.tvxCheck.Name = "tvxCheck"
        '
        'mnuMain
        '
        Me.mnuMain.BackColor = System.Drawing.Color.Transparent
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuManage, Me.mnuMode, Me.mnuStatus, Me.mnuLogs, Me.mnuHelp})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(644, 24)
        Me.mnuMain.TabIndex = 1
        Me.mnuMain.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubmitRFI, Me.mnuSepRFISubmit, Me.mnuSearch, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 20)
        Me.mnuFile.Text = "File"
        '
        'mnuSubmitRFI
        '
        Me.mnuSubmitRFI.Name = "mnuSubmitRFI"
        Me.mnuSubmitRFI.Size = New System.Drawing.Size(137, 22)
        Me.mnuSubmitRFI.Text = "Submit RFI"
        '
        'mnuSepRFISubmit
        '
        Me.mnuSepRFISubmit.Name = "mnuSepRFISubmit"
        Me.mnuSepRFISubmit.Size = New System.Drawing.Size(134, 6)
        '
        'mnuSearch
        '
        Me.mnuSearch.Name = "mnuSearch"
        Me.mnuSearch.Size = New System.Drawing.Size(137, 22)
        Me.mnuSearch.Text = "Search"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(137, 22)
        Me.mnuExit.Text = "Exit"
        '
        'mnuManage
        '
        Me.mnuManage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptions, Me.MenuItem1_SHH, Me.mnuEnvironmentSettings})
        Me.mnuManage.Name = "mnuManage"
        Me.mnuManage.Size = New System.Drawing.Size(57, 20)
        Me.mnuManage.Text = "Manage"
        '
        'mnuOptions
        '
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(187, 22)
        Me.mnuOptions.Text = "Options..."
        '
        'MenuItem1_SHH
        '
        Me.MenuItem1_SHH.Name = "MenuItem1_SHH"
        Me.MenuItem1_SHH.Size = New System.Drawing.Size(184, 6)
        '
        'mnuEnvironmentSettings
        '
        Me.mnuEnvironmentSettings.Name = "mnuEnvironmentSettings"
        Me.mnuEnvironmentSettings.Size = New System.Drawing.Size(187, 22)
        Me.mnuEnvironmentSettings.Text = "Environment Settings"
        '
        'mnuMode
        '
        Me.mnuMode.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRemote, Me.mnuLocal, Me.mnuSepMode0_SHH, Me.mnuListView, Me.mnuThumbnailView, Me.MenuItem12_SHH, Me.mnuSynchronizations, Me.mnuSynchronize})
        Me.mnuMode.Name = "mnuMode"
        Me.mnuMode.Size = New System.Drawing.Size(45, 20)
        Me.mnuMode.Text = "Mode"
        '
        'mnuRemote
        '
        Me.mnuRemote.Name = "mnuRemote"
        Me.mnuRemote.Size = New System.Drawing.Size(187, 22)
        Me.mnuRemote.Text = "Remote (Online)"
        '
        'mnuLocal
        '
        Me.mnuLocal.Name = "mnuLocal"
        Me.mnuLocal.Size = New System.Drawing.Size(187, 22)
        Me.mnuLocal.Text = "Local (Offline)"
        '
        'mnuSepMode0_SHH
        '
        Me.mnuSepMode0_SHH.Name = "mnuSepMode0_SHH"
        Me.mnuSepMode0_SHH.Size = New System.Drawing.Size(184, 6)
        '
        'mnuListView
        '
        Me.mnuListView.Checked = True
        Me.mnuListView.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuListView.Name = "mnuListView"
        Me.mnuListView.Size = New System.Drawing.Size(187, 22)
        Me.mnuListView.Text = "List View"
        '
        'mnuThumbnailView
        '
        Me.mnuThumbnailView.Name = "mnuThumbnailView"
        Me.mnuThumbnailView.Size = New System.Drawing.Size(187, 22)
        Me.mnuThumbnailView.Text = "Thumbnail View"
        '
        'MenuItem12_SHH
        '
        Me.MenuItem12_SHH.Name = "MenuItem12_SHH"
        Me.MenuItem12_SHH.Size = New System.Drawing.Size(184, 6)
        '
        'mnuSynchronizations
        '
        Me.mnuSynchronizations.Name = "mnuSynchronizations"
        Me.mnuSynchronizations.Size = New System.Drawing.Size(187, 22)
        Me.mnuSynchronizations.Text = "Edit Synchronizations"
        '
        'mnuSynchronize
        '
        Me.mnuSynchronize.Name = "mnuSynchronize"
        Me.mnuSynchronize.Size = New System.Drawing.Size(187, 22)
        Me.mnuSynchronize.Text = "Synchronize"
        '
        'mnuStatus
        '
        Me.mnuStatus.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuActive, Me.mnuInactive, Me.mnuDraft, Me.mnuDeleted, Me.MenuItem4_SHH, Me.mnuActiveFolder, Me.mnuInactiveFolder, Me.mnuDraftFolder, Me.mnuDeletedFolder, Me.mnuUnderChangeAvailableFolder, Me.mnuUnderChangeUnAvailableFolder, Me.MenuItem5_SHH, Me.mnuActiveProject, Me.mnuInactiveProject, Me.mnuDraftProject, Me.mnuDeletedProject, Me.mnuUnderChangeAvailableProject, Me.mnuUnderChangeUnAvailableProject, Me.MenuItem7_SHH, Me.mnuActivePortal, Me.mnuInactivePortal, Me.mnuDraftPortal, Me.mnuDeletedPortal, Me.MenuItem8_SHH, Me.mnuObserveReleaseExpireDate})
        Me.mnuStatus.Name = "mnuStatus"
        Me.mnuStatus.Size = New System.Drawing.Size(50, 20)
        Me.mnuStatus.Text = "Status"
        '
        'mnuActive
        '
        Me.mnuActive.Checked = True
        Me.mnuActive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuActive.Name = "mnuActive"
        Me.mnuActive.Size = New System.Drawing.Size(261, 22)
        Me.mnuActive.Text = "Active Documents"
        '
        'mnuInactive
        '
        Me.mnuInactive.Name = "mnuInactive"
        Me.mnuInactive.Size = New System.Drawing.Size(261, 22)
        Me.mnuInactive.Text = "Inactive Documents"
        '
        'mnuDraft
        '
        Me.mnuDraft.Checked = True
        Me.mnuDraft.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuDraft.Name = "mnuDraft"
        Me.mnuDraft.Size = New System.Drawing.Size(261, 22)
        Me.mnuDraft.Text = "Draft Documents"
        '
        'mnuDeleted
        '
        Me.mnuDeleted.Name = "mnuDeleted"
        Me.mnuDeleted.Size = New System.Drawing.Size(261, 22)
        Me.mnuDeleted.Text = "Deleted Documents"
        '
        'MenuItem4_SHH
        '
        Me.MenuItem4_SHH.Name = "MenuItem4_SHH"
        Me.MenuItem4_SHH.Size = New System.Drawing.Size(258, 6)
        '
        'mnuActiveFolder
        '
        Me.mnuActiveFolder.Checked = True
        Me.mnuActiveFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuActiveFolder.Name = "mnuActiveFolder"
        Me.mnuActiveFolder.Size = New System.Drawing.Size(261, 22)
        Me.mnuActiveFolder.Text = "Active Folders"
        '
        'mnuInactiveFolder
        '
        Me.mnuInactiveFolder.Name = "mnuInactiveFolder"
        Me.mnuInactiveFolder.Size = New System.Drawing.Size(261, 22)
        Me.mnuInactiveFolder.Text = "Inactive Folders"
        '
        'mnuDraftFolder
        '
        Me.mnuDraftFolder.Checked = True
        Me.mnuDraftFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuDraftFolder.Name = "mnuDraftFolder"
        Me.mnuDraftFolder.Size = New System.Drawing.Size(261, 22)
        Me.mnuDraftFolder.Text = "Draft Folders"
        '
        'mnuDeletedFolder
        '
        Me.mnuDeletedFolder.Name = "mnuDeletedFolder"
        Me.mnuDeletedFolder.Size = New System.Drawing.Size(261, 22)
        Me.mnuDeletedFolder.Text = "Deleted Folders"
        '
        'mnuUnderChangeAvailableFolder
        '
        Me.mnuUnderChangeAvailableFolder.Checked = True
        Me.mnuUnderChangeAvailableFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuUnderChangeAvailableFolder.Name = "mnuUnderChangeAvailableFolder"
        Me.mnuUnderChangeAvailableFolder.Size = New System.Drawing.Size(261, 22)
        Me.mnuUnderChangeAvailableFolder.Text = "Under Change - Available Folders"
        '
        'mnuUnderChangeUnAvailableFolder
        '
        Me.mnuUnderChangeUnAvailableFolder.Name = "mnuUnderChangeUnAvailableFolder"
        Me.mnuUnderChangeUnAvailableFolder.Size = New System.Drawing.Size(261, 22)
        Me.mnuUnderChangeUnAvailableFolder.Text = "Under Change - Unavailable Folders"
        '
        'MenuItem5_SHH
        '
        Me.MenuItem5_SHH.Name = "MenuItem5_SHH"
        Me.MenuItem5_SHH.Size = New System.Drawing.Size(258, 6)
        '
        'mnuActiveProject
        '
        Me.mnuActiveProject.Checked = True
        Me.mnuActiveProject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuActiveProject.Name = "mnuActiveProject"
        Me.mnuActiveProject.Size = New System.Drawing.Size(261, 22)
        Me.mnuActiveProject.Text = "Active Projects"
        '
        'mnuInactiveProject
        '
        Me.mnuInactiveProject.Name = "mnuInactiveProject"
        Me.mnuInactiveProject.Size = New System.Drawing.Size(261, 22)
        Me.mnuInactiveProject.Text = "Inactive Projects"
        '
        'mnuDraftProject
        '
        Me.mnuDraftProject.Checked = True
        Me.mnuDraftProject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuDraftProject.Name = "mnuDraftProject"
        Me.mnuDraftProject.Size = New System.Drawing.Size(261, 22)
        Me.mnuDraftProject.Text = "Draft Projects"
        '
        'mnuDeletedProject
        '
        Me.mnuDeletedProject.Name = "mnuDeletedProject"
        Me.mnuDeletedProject.Size = New System.Drawing.Size(261, 22)
        Me.mnuDeletedProject.Text = "Deleted Projects"
        '
        'mnuUnderChangeAvailableProject
        '
        Me.mnuUnderChangeAvailableProject.Checked = True
        Me.mnuUnderChangeAvailableProject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuUnderChangeAvailableProject.Name = "mnuUnderChangeAvailableProject"
        Me.mnuUnderChangeAvailableProject.Size = New System.Drawing.Size(261, 22)
        Me.mnuUnderChangeAvailableProject.Text = "Under Change - Available Projects"
        '
        'mnuUnderChangeUnAvailableProject
        '
        Me.mnuUnderChangeUnAvailableProject.Name = "mnuUnderChangeUnAvailableProject"
        Me.mnuUnderChangeUnAvailableProject.Size = New System.Drawing.Size(261, 22)
        Me.mnuUnderChangeUnAvailableProject.Text = "Under Change - Unavailable Projects"
        '
        'MenuItem7_SHH
        '
        Me.MenuItem7_SHH.Name = "MenuItem7_SHH"
        Me.MenuItem7_SHH.Size = New System.Drawing.Size(258, 6)
        '
        'mnuActivePortal
        '
        Me.mnuActivePortal.Checked = True
        Me.mnuActivePortal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuActivePortal.Name = "mnuActivePortal"
        Me.mnuActivePortal.Size = New System.Drawing.Size(261, 22)
        Me.mnuActivePortal.Text = "Active Portals"
        '
        'mnuInactivePortal
        '
        Me.mnuInactivePortal.Name = "mnuInactivePortal"
        Me.mnuInactivePortal.Size = New System.Drawing.Size(261, 22)
        Me.mnuInactivePortal.Text = "Inactive Portals"
        '
        'mnuDraftPortal
        '
        Me.mnuDraftPortal.Checked = True
        Me.mnuDraftPortal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuDraftPortal.Name = "mnuDraftPortal"
        Me.mnuDraftPortal.Size = New System.Drawing.Size(261, 22)
        Me.mnuDraftPortal.Text = "Draft Portals"
        '
        'mnuDeletedPortal
        '
        Me.mnuDeletedPortal.Name = "mnuDeletedPortal"
        Me.mnuDeletedPortal.Size = New System.Drawing.Size(261, 22)
        Me.mnuDeletedPortal.Text = "Deleted Portals"
        '
        'MenuItem8_SHH
        '
        Me.MenuItem8_SHH.Name = "MenuItem8_SHH"
        Me.MenuItem8_SHH.Size = New System.Drawing.Size(258, 6)
        '
        'mnuObserveReleaseExpireDate
        '
        Me.mnuObserveReleaseExpireDate.Checked = True
        Me.mnuObserveReleaseExpireDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuObserveReleaseExpireDate.Name = "mnuObserveReleaseExpireDate"
        Me.mnuObserveReleaseExpireDate.Size = New System.Drawing.Size(261, 22)
        Me.mnuObserveReleaseExpireDate.Text = "Observe Release && Expire Dates"
        '
        'mnuLogs
        '
        Me.mnuLogs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGatewayActivity, Me.mnuGatewayErrors, Me.mnuLANLARELErrors, Me.mnuLocalActivity})
        Me.mnuLogs.Name = "mnuLogs"
        Me.mnuLogs.Size = New System.Drawing.Size(41, 20)
        Me.mnuLogs.Text = "Logs"
        Me.mnuLogs.Visible = False
        '
        'mnuGatewayActivity
        '
        Me.mnuGatewayActivity.Name = "mnuGatewayActivity"
        Me.mnuGatewayActivity.Size = New System.Drawing.Size(206, 22)
        Me.mnuGatewayActivity.Text = "Gateway Activity"
        '
        'mnuGatewayErrors
        '
        Me.mnuGatewayErrors.Name = "mnuGatewayErrors"
        Me.mnuGatewayErrors.Size = New System.Drawing.Size(206, 22)
        Me.mnuGatewayErrors.Text = "Gateway Errors"
        '
        'mnuLANLARELErrors
        '
        Me.mnuLANLARELErrors.Name = "mnuLANLARELErrors"
        Me.mnuLANLARELErrors.Size = New System.Drawing.Size(206, 22)
        Me.mnuLANLARELErrors.Text = "LANLAREL Errors"
        '
        'mnuLocalActivity
        '
        Me.mnuLocalActivity.Name = "mnuLocalActivity"
        Me.mnuLocalActivity.Size = New System.Drawing.Size(206, 22)
        Me.mnuLocalActivity.Text = "Local File Sharing Activity"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(40, 20)
        Me.mnuHelp.Text = "Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(114, 22)
        Me.mnuAbout.Text = "About"
        '
        'cmnuFolders
        '
        Me.cmnuFolders.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuViewFolder, Me.MenuItem3, Me.cmnuAddSubFolder, Me.cmnuEditFolder, Me.cmnuRenameFolder, Me.cmnuResequence, Me.cmnuUploadFiles, Me.cmnuSyncFolderOffline, Me.MenuItem9, Me.cmnuRefreshFolders, Me.cmnuTransactionsFolder, Me.cmnuURLFolder, Me.MenuItem2, Me.cmnuDeleteFolder})
        '
        'cmnuViewFolder
        '
        Me.cmnuViewFolder.Enabled = False
        Me.cmnuViewFolder.Index = 0
        Me.cmnuViewFolder.Text = "View in LANLAREL"
        Me.cmnuViewFolder.Visible = False
        '
        'MenuItem3
        '
        Me.MenuItem3.Enabled = False
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "-"
        Me.MenuItem3.Visible = False
        '
        'cmnuAddSubFolder
        '
        Me.cmnuAddSubFolder.Index = 2
        Me.cmnuAddSubFolder.Text = "Add Subfolder..."
        '
        'cmnuEditFolder
        '
        Me.cmnuEditFolder.Index = 3
        Me.cmnuEditFolder.Text = "Edit ..."
        '
        'cmnuRenameFolder
        '
        Me.cmnuRenameFolder.Index = 4
        Me.cmnuRenameFolder.Text = "Rename..."
        '
        'cmnuResequence
        '
        Me.cmnuResequence.Index = 5
        Me.cmnuResequence.Text = "Resequence..."
        '
        'cmnuUploadFiles
        '
        Me.cmnuUploadFiles.Enabled = False
        Me.cmnuUploadFiles.Index = 6
        Me.cmnuUploadFiles.Text = "Upload Files"
        Me.cmnuUploadFiles.Visible = False
        '
        'cmnuSyncFolderOffline
        '
        Me.cmnuSyncFolderOffline.Index = 7
        Me.cmnuSyncFolderOffline.Text = "Synchronize"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 8
        Me.MenuItem9.Text = "-"
        '
        'cmnuRefreshFolders
        '
        Me.cmnuRefreshFolders.Index = 9
        Me.cmnuRefreshFolders.Text = "Refresh Folders"
        '
        'cmnuTransactionsFolder
        '
        Me.cmnuTransactionsFolder.Index = 10
        Me.cmnuTransactionsFolder.Text = "Transactions"
        '
        'cmnuURLFolder
        '
        Me.cmnuURLFolder.Index = 11
        Me.cmnuURLFolder.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuURLGotoFolder, Me.cmnuURLCopyFolder, Me.MenuItem10, Me.cmnuURLDFMFolder, Me.cmnuURLDFMFolderMail})
        Me.cmnuURLFolder.Text = "URL"
        '
        'cmnuURLGotoFolder
        '
        Me.cmnuURLGotoFolder.Index = 0
        Me.cmnuURLGotoFolder.Text = "Goto Portal"
        '
        'cmnuURLCopyFolder
        '
        Me.cmnuURLCopyFolder.Index = 1
        Me.cmnuURLCopyFolder.Text = "Copy"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 2
        Me.MenuItem10.Text = "-"
        '
        'cmnuURLDFMFolder
        '
        Me.cmnuURLDFMFolder.Index = 3
        Me.cmnuURLDFMFolder.Text = "DFM Shortcut"
        '
        'cmnuURLDFMFolderMail
        '
        Me.cmnuURLDFMFolderMail.Index = 4
        Me.cmnuURLDFMFolderMail.Text = "Mail Shortcut"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 12
        Me.MenuItem2.Text = "-"
        '
        'cmnuDeleteFolder
        '
        Me.cmnuDeleteFolder.Index = 13
        Me.cmnuDeleteFolder.Text = "Delete Subfolder"
        '
        'pnlLANLAREL_Header
        '
        Me.pnlLANLAREL_Header.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.pnlLANLAREL_Header.BackColor = System.Drawing.Color.Transparent
        Me.pnlLANLAREL_Header.Controls.Add(Me.cboPortals)
        Me.pnlLANLAREL_Header.Controls.Add(Me.lblPortals)
        Me.pnlLANLAREL_Header.Controls.Add(Me.cboProjects)
        Me.pnlLANLAREL_Header.Controls.Add(Me.lblProjects)
        Me.pnlLANLAREL_Header.Location = New System.Drawing.Point(8, 24)
        Me.pnlLANLAREL_Header.Name = "pnlLANLAREL_Header"
        Me.pnlLANLAREL_Header.Size = New System.Drawing.Size(628, 72)
        Me.pnlLANLAREL_Header.TabIndex = 12
        '
        'cboPortals
        '
        Me.cboPortals.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cboPortals.EditValue = "ImageComboBoxEdit1"
        Me.cboPortals.Location = New System.Drawing.Point(57, 7)
        Me.cboPortals.Name = "cboPortals"
        Me.cboPortals.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboPortals.Size = New System.Drawing.Size(571, 20)
        Me.cboPortals.TabIndex = 0
        '
        'lblPortals
        '
        Me.lblPortals.AutoSize = True
        Me.lblPortals.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPortals.Location = New System.Drawing.Point(3, 7)
        Me.lblPortals.Name = "lblPortals"
        Me.lblPortals.Size = New System.Drawing.Size(41, 15)
        Me.lblPortals.TabIndex = 58
        Me.lblPortals.Text = "Portal"
        '
        'cboProjects
        '
        Me.cboProjects.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cboProjects.EditValue = "ImageComboBoxEdit1"
        Me.cboProjects.Location = New System.Drawing.Point(57, 37)
        Me.cboProjects.Name = "cboProjects"
        Me.cboProjects.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboProjects.Size = New System.Drawing.Size(571, 20)
        Me.cboProjects.TabIndex = 1
        '
        'lblProjects
        '
        Me.lblProjects.AutoSize = True
        Me.lblProjects.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjects.Location = New System.Drawing.Point(3, 37)
        Me.lblProjects.Name = "lblProjects"
        Me.lblProjects.Size = New System.Drawing.Size(48, 15)
        Me.lblProjects.TabIndex = 57
        Me.lblProjects.Text = "Project"
        '
        'cboProjectView
        '
        Me.cboProjectView.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cboProjectView.EditValue = "ImageComboBoxEdit1"
        Me.cboProjectView.Location = New System.Drawing.Point(423, 6)
        Me.cboProjectView.Name = "cboProjectView"
        Me.cboProjectView.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboProjectView.Size = New System.Drawing.Size(216, 20)
        Me.cboProjectView.TabIndex = 61
        Me.cboProjectView.Visible = False
        '
        'lblProjectView
        '
        Me.lblProjectView.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.lblProjectView.AutoSize = True
        Me.lblProjectView.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjectView.Location = New System.Drawing.Point(420, 15)
        Me.lblProjectView.Name = "lblProjectView"
        Me.lblProjectView.Size = New System.Drawing.Size(79, 15)
        Me.lblProjectView.TabIndex = 62
        Me.lblProjectView.Text = "Project View"
        Me.lblProjectView.Visible = False
        '
        'staStatus
        '
        Me.staStatus.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.staStatus.BackColor = System.Drawing.Color.WhiteSmoke
        Me.staStatus.CausesValidation = False
        Me.staStatus.Location = New System.Drawing.Point(0, 554)
        Me.staStatus.Name = "staStatus"
        Me.staStatus.Size = New System.Drawing.Size(644, 16)
        Me.staStatus.TabIndex = 63
        Me.staStatus.Text = "staStatus"
        Me.staStatus.UseMnemonic = False
        '
        'cmnuProjects
        '
        Me.cmnuProjects.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuSyncProjectOffline, Me.MenuItem6, Me.cmnuURLProject, Me.cmnuTransactionsProject})
        '
        'cmnuSyncProjectOffline
        '
        Me.cmnuSyncProjectOffline.Index = 0
        Me.cmnuSyncProjectOffline.Text = "Synchronize"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "-"
        '
        'cmnuURLProject
        '
        Me.cmnuURLProject.Index = 2
        Me.cmnuURLProject.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuURLGotoProject, Me.cmnuURLCopyProject})
        Me.cmnuURLProject.Text = "URL"
        '
        'cmnuURLGotoProject
        '
        Me.cmnuURLGotoProject.Index = 0
        Me.cmnuURLGotoProject.Text = "Goto Portal"
        '
        'cmnuURLCopyProject
        '
        Me.cmnuURLCopyProject.Index = 1
        Me.cmnuURLCopyProject.Text = "Copy"
        '
        'cmnuTransactionsProject
        '
        Me.cmnuTransactionsProject.Index = 3
        Me.cmnuTransactionsProject.Text = "Transactions"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(644, 570)
        Me.Controls.Add(Me.mnuMain)
        Me.Controls.Add(Me.staStatus)
        Me.Controls.Add(Me.pnlLANLAREL_Header)
        Me.Controls.Add(Me.pnlLANLAREL)
        Me.Controls.Add(Me.pnlMyPC)
        Me.Controls.Add(Me.cboProjectView)
        Me.Controls.Add(Me.lblProjectView)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GarraRio"
        Me.pnlLANLAREL.ResumeLayout(False)
        CType(Me.tvwItems, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riThumbnail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riMemoEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tvwFolders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMyPC.ResumeLayout(False)
        CType(Me.tvwMyPc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.pnlLANLAREL_Header.ResumeLayout(False)
        Me.pnlLANLAREL_Header.PerformLayout()
        CType(Me.cboPortals.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboProjects.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboProjectView.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
