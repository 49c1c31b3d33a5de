Imports System.ComponentModel
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports PelnoRa

Partial Friend Class frmRemoteSelectByType
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRemoteSelectByType))
        Me.lblPortals = New System.Windows.Forms.Label
        Me.btnSelect = New PelnoRa.LANLARELButton
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.pnlSelect = New System.Windows.Forms.Panel
        Me.splSplitter = New System.Windows.Forms.Splitter
        Me.tvwItems = New DevExpress.XtraTreeList.TreeList
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.riThumbnail = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
        Me.tvwFolders = New DevExpress.XtraTreeList.TreeList
        Me.tvwCol1 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.cboProjects = New DevExpress.XtraEditors.ImageComboBoxEdit
        Me.cmnuFolders = New System.Windows.Forms.ContextMenu
        Me.cmnuViewFolder = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.cmnuAddSubFolder = New System.Windows.Forms.MenuItem
        Me.cmnuRenameFolder = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.cmnuDeleteFolder = New System.Windows.Forms.MenuItem
        Me.cboPortals = New DevExpress.XtraEditors.ImageComboBoxEdit
        Me.lblProjects = New System.Windows.Forms.Label
        Me.pnlSelect.SuspendLayout()
        CType(Me.tvwItems, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riThumbnail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tvwFolders, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboProjects.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboPortals.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPortals
        '
        Me.lblPortals.BackColor = System.Drawing.Color.Transparent
        Me.lblPortals.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPortals.Location = New System.Drawing.Point(8, 13)
        Me.lblPortals.Name = "lblPortals"
        Me.lblPortals.Size = New System.Drawing.Size(66, 24)
        Me.lblPortals.TabIndex = 2
        Me.lblPortals.Text = "Portal"
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelect.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Regular
        Me.btnSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnSelect.Location = New System.Drawing.Point(592, 550)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(80, 21)
        Me.btnSelect.TabIndex = 42
        Me.btnSelect.Text = "Select"
        Me.btnSelect.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Highlight
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(688, 550)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 21)
        Me.btnCancel.TabIndex = 43
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'pnlSelect
        '
        Me.pnlSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSelect.Controls.Add(Me.splSplitter)
        Me.pnlSelect.Controls.Add(Me.tvwItems)
        Me.pnlSelect.Controls.Add(Me.tvwFolders)
        Me.pnlSelect.Location = New System.Drawing.Point(8, 83)
        Me.pnlSelect.Name = "pnlSelect"
        Me.pnlSelect.Size = New System.Drawing.Size(760, 461)
        Me.pnlSelect.TabIndex = 53
        '
        'splSplitter
        '
        Me.splSplitter.Location = New System.Drawing.Point(264, 0)
        Me.splSplitter.Name = "splSplitter"
        Me.splSplitter.Size = New System.Drawing.Size(3, 461)
        Me.splSplitter.TabIndex = 57
        Me.splSplitter.TabStop = False
        '
        'tvwItems
        '
        Me.tvwItems.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2, Me.TreeListColumn3})
        Me.tvwItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwItems.Location = New System.Drawing.Point(264, 0)
        Me.tvwItems.Name = "tvwItems"
        Me.tvwItems.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riThumbnail})
        Me.tvwItems.Size = New System.Drawing.Size(496, 461)
        Me.tvwItems.TabIndex = 56
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "Name"
        Me.TreeListColumn1.FieldName = "Name"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.OptionsColumn.ReadOnly = True
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "Description"
        Me.TreeListColumn2.FieldName = "Description"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 1
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.Caption = "Status"
        Me.TreeListColumn3.FieldName = "Status"
        Me.TreeListColumn3.Name = "TreeListColumn3"
        Me.TreeListColumn3.Visible = True
        Me.TreeListColumn3.VisibleIndex = 2
        '
        'riThumbnail
        '
        Me.riThumbnail.Name = "riThumbnail"
        '
        'tvwFolders
        '
        Me.tvwFolders.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tvwCol1})
        Me.tvwFolders.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvwFolders.Location = New System.Drawing.Point(0, 0)
        Me.tvwFolders.Name = "tvwFolders"
        Me.tvwFolders.Size = New System.Drawing.Size(264, 461)
        Me.tvwFolders.TabIndex = 55
        '
        'tvwCol1
        '
        Me.tvwCol1.Caption = "Folders"
        Me.tvwCol1.FieldName = "Folders"
        Me.tvwCol1.Name = "tvwCol1"
        Me.tvwCol1.OptionsColumn.ReadOnly = True
        Me.tvwCol1.Visible = True
        Me.tvwCol1.VisibleIndex = 0
        '
        'cboProjects
        '
        Me.cboProjects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboProjects.EditValue = ""
        Me.cboProjects.Location = New System.Drawing.Point(80, 42)
        Me.cboProjects.Name = "cboProjects"
        Me.cboProjects.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboProjects.Size = New System.Drawing.Size(688, 20)
        Me.cboProjects.TabIndex = 54
        '
        'cmnuFolders
        '
        Me.cmnuFolders.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuViewFolder, Me.MenuItem3, Me.cmnuAddSubFolder, Me.cmnuRenameFolder, Me.MenuItem1, Me.cmnuDeleteFolder})
        '
        'cmnuViewFolder
        '
        Me.cmnuViewFolder.Index = 0
        Me.cmnuViewFolder.Text = "View in LANLAREL"
        Me.cmnuViewFolder.Visible = False
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "-"
        Me.MenuItem3.Visible = False
        '
        'cmnuAddSubFolder
        '
        Me.cmnuAddSubFolder.Index = 2
        Me.cmnuAddSubFolder.Text = "Add Subfolder..."
        '
        'cmnuRenameFolder
        '
        Me.cmnuRenameFolder.Index = 3
        Me.cmnuRenameFolder.Text = "Rename Folder..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 4
        Me.MenuItem1.Text = "-"
        '
        'cmnuDeleteFolder
        '
        Me.cmnuDeleteFolder.Index = 5
        Me.cmnuDeleteFolder.Text = "Delete Folder..."
        '
        'cboPortals
        '
        Me.cboPortals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPortals.EditValue = ""
        Me.cboPortals.Location = New System.Drawing.Point(80, 12)
        Me.cboPortals.Name = "cboPortals"
        Me.cboPortals.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboPortals.Size = New System.Drawing.Size(688, 20)
        Me.cboPortals.TabIndex = 55
        '
        'lblProjects
        '
        Me.lblProjects.BackColor = System.Drawing.Color.Transparent
        Me.lblProjects.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjects.Location = New System.Drawing.Point(8, 43)
        Me.lblProjects.Name = "lblProjects"
        Me.lblProjects.Size = New System.Drawing.Size(66, 24)
        Me.lblProjects.TabIndex = 56
        Me.lblProjects.Text = "Project"
        '
        'frmRemoteSelectByType
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(776, 580)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblProjects)
        Me.Controls.Add(Me.cboPortals)
        Me.Controls.Add(Me.cboProjects)
        Me.Controls.Add(Me.pnlSelect)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblPortals)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmRemoteSelectByType"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select LANLAREL Document"
        Me.pnlSelect.ResumeLayout(False)
        CType(Me.tvwItems, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riThumbnail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tvwFolders, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboProjects.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboPortals.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPortals As System.Windows.Forms.Label
    Friend WithEvents lblProjects As System.Windows.Forms.Label
    Friend WithEvents btnSelect As LANLARELButton
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton
    Friend WithEvents pnlSelect As System.Windows.Forms.Panel
    Friend WithEvents tvwItems As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tvwCol1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents splSplitter As System.Windows.Forms.Splitter
    Friend WithEvents tvwFolders As DevExpress.XtraTreeList.TreeList
    Friend WithEvents cboPortals As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents cboProjects As DevExpress.XtraEditors.ImageComboBoxEdit

    Friend WithEvents cmnuFolders As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuViewFolder As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuAddSubFolder As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuRenameFolder As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuDeleteFolder As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents riThumbnail As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
End Class
