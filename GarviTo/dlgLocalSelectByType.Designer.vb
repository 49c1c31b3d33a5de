<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLocalSelectByType
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblProjects As System.Windows.Forms.Label
    Friend WithEvents btnSelect As PelnoRa.LANLARELButton
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton
    Friend WithEvents pnlSelect As System.Windows.Forms.Panel
    Friend WithEvents tvwItems As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tvwCol1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents splSplitter As System.Windows.Forms.Splitter
    Friend WithEvents tvwFolders As DevExpress.XtraTreeList.TreeList
    Friend WithEvents cboProjects As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents cmnuFolders As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuViewFolder As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuAddSubFolder As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuRenameFolder As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuDeleteFolder As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblProjects = New System.Windows.Forms.Label
        Me.btnSelect = New PelnoRa.LANLARELButton
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.pnlSelect = New System.Windows.Forms.Panel
        Me.splSplitter = New System.Windows.Forms.Splitter
        Me.tvwItems = New DevExpress.XtraTreeList.TreeList
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn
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
        Me.pnlSelect.SuspendLayout()
        CType(Me.tvwItems, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tvwFolders, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboProjects.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProjects
        '
        Me.lblProjects.BackColor = System.Drawing.Color.Transparent
        Me.lblProjects.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjects.Location = New System.Drawing.Point(8, 8)
        Me.lblProjects.Name = "lblProjects"
        Me.lblProjects.Size = New System.Drawing.Size(100, 24)
        Me.lblProjects.TabIndex = 2
        Me.lblProjects.Text = "LANLAREL Project"
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelect.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.[Default]
        Me.btnSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnSelect.Location = New System.Drawing.Point(592, 520)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(80, 21)
        Me.btnSelect.TabIndex = 42
        Me.btnSelect.Text = "Select"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Critical
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(688, 520)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 21)
        Me.btnCancel.TabIndex = 43
        Me.btnCancel.Text = "Cancel"
        '
        'pnlSelect
        '
        Me.pnlSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSelect.Controls.Add(Me.splSplitter)
        Me.pnlSelect.Controls.Add(Me.tvwItems)
        Me.pnlSelect.Controls.Add(Me.tvwFolders)
        Me.pnlSelect.Location = New System.Drawing.Point(8, 64)
        Me.pnlSelect.Name = "pnlSelect"
        Me.pnlSelect.Size = New System.Drawing.Size(760, 440)
        Me.pnlSelect.TabIndex = 53
        '
        'splSplitter
        '
        Me.splSplitter.Location = New System.Drawing.Point(264, 0)
        Me.splSplitter.Name = "splSplitter"
        Me.splSplitter.Size = New System.Drawing.Size(3, 440)
        Me.splSplitter.TabIndex = 57
        Me.splSplitter.TabStop = False
        '
        'tvwItems
        '
        Me.tvwItems.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2, Me.TreeListColumn3})
        Me.tvwItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwItems.Location = New System.Drawing.Point(264, 0)
        Me.tvwItems.Name = "tvwItems"
        Me.tvwItems.Size = New System.Drawing.Size(496, 440)
        Me.tvwItems.TabIndex = 56
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "Name"
        Me.TreeListColumn1.FieldName = "Name"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "Description"
        Me.TreeListColumn2.FieldName = "Description"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.VisibleIndex = 1
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.Caption = "Status"
        Me.TreeListColumn3.FieldName = "Status"
        Me.TreeListColumn3.Name = "TreeListColumn3"
        Me.TreeListColumn3.VisibleIndex = 2
        '
        'tvwFolders
        '
        Me.tvwFolders.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.tvwCol1})
        Me.tvwFolders.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvwFolders.Location = New System.Drawing.Point(0, 0)
        Me.tvwFolders.Name = "tvwFolders"
        Me.tvwFolders.Size = New System.Drawing.Size(264, 440)
        Me.tvwFolders.TabIndex = 55
        '
        'tvwCol1
        '
        Me.tvwCol1.Caption = "Folders"
        Me.tvwCol1.FieldName = "Folders"
        Me.tvwCol1.Name = "tvwCol1"
        Me.tvwCol1.VisibleIndex = 0
        '
        'cboProjects
        '
        Me.cboProjects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboProjects.EditValue = ""
        Me.cboProjects.Location = New System.Drawing.Point(8, 32)
        Me.cboProjects.Name = "cboProjects"
        Me.cboProjects.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboProjects.Size = New System.Drawing.Size(760, 20)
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
        'dlgLocalSelectByType
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(776, 550)
        Me.ControlBox = False
        Me.Controls.Add(Me.cboProjects)
        Me.Controls.Add(Me.pnlSelect)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblProjects)
        Me.Name = "dlgLocalSelectByType"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select LANLAREL Document"
        Me.pnlSelect.ResumeLayout(False)
        CType(Me.tvwItems, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tvwFolders, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboProjects.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
