<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgItemProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnOK As PelnoRa.LANLARELButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents cmnuPropContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuTransactions As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuProperties As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New PelnoRa.LANLARELButton
        Me.cmnuPropContextMenu = New System.Windows.Forms.ContextMenu
        Me.cmnuView = New System.Windows.Forms.MenuItem
        Me.cmnuTransactions = New System.Windows.Forms.MenuItem
        Me.cmnuWhereUsed = New System.Windows.Forms.MenuItem
        Me.cmnuProperties = New System.Windows.Forms.MenuItem
        Me.cmnuPromptForGUID = New System.Windows.Forms.MenuItem
        Me.pnlFormats = New System.Windows.Forms.TabPage
        Me.tvwFormats = New DevExpress.XtraTreeList.TreeList
        Me.pnlVersions = New System.Windows.Forms.TabPage
        Me.tvwVersions = New DevExpress.XtraTreeList.TreeList
        Me.pnlProperties = New System.Windows.Forms.TabPage
        Me.tvwProperties = New DevExpress.XtraTreeList.TreeList
        Me.pnlAttributes = New System.Windows.Forms.TabPage
        Me.tvwAttributes = New DevExpress.XtraTreeList.TreeList
        Me.tabProperties = New PelnoRa.LANLARELTabControl
        Me.pnlTransactions = New System.Windows.Forms.TabPage
        Me.tvwTransactions = New DevExpress.XtraTreeList.TreeList
        Me.riMemoEdit = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
        Me.pnlHistory = New System.Windows.Forms.TabPage
        Me.tvwHistory = New DevExpress.XtraTreeList.TreeList
        Me.pnlAccess = New System.Windows.Forms.TabPage
        Me.tvwAccess = New DevExpress.XtraTreeList.TreeList
        Me.pnlFormats.SuspendLayout()
        CType(Me.tvwFormats, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlVersions.SuspendLayout()
        CType(Me.tvwVersions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProperties.SuspendLayout()
        CType(Me.tvwProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAttributes.SuspendLayout()
        CType(Me.tvwAttributes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabProperties.SuspendLayout()
        Me.pnlTransactions.SuspendLayout()
        CType(Me.tvwTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riMemoEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHistory.SuspendLayout()
        CType(Me.tvwHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAccess.SuspendLayout()
        CType(Me.tvwAccess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOK.BackColor = System.Drawing.Color.Transparent
        Me.btnOK.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Standard
        Me.btnOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnOK.Location = New System.Drawing.Point(251, 540)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 21)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "Ok"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'cmnuPropContextMenu
        '
        Me.cmnuPropContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuView, Me.cmnuTransactions, Me.cmnuWhereUsed, Me.cmnuProperties, Me.cmnuPromptForGUID})
        '
        'cmnuView
        '
        Me.cmnuView.Index = 0
        Me.cmnuView.Text = "View"
        '
        'cmnuTransactions
        '
        Me.cmnuTransactions.Index = 1
        Me.cmnuTransactions.Text = "Transactions"
        '
        'cmnuWhereUsed
        '
        Me.cmnuWhereUsed.Index = 2
        Me.cmnuWhereUsed.Text = "Where Used"
        '
        'cmnuProperties
        '
        Me.cmnuProperties.Index = 3
        Me.cmnuProperties.Text = "Properties"
        '
        'cmnuPromptForGUID
        '
        Me.cmnuPromptForGUID.Index = 4
        Me.cmnuPromptForGUID.Text = "Prompt For GUID"
        Me.cmnuPromptForGUID.Visible = False
        '
        'pnlFormats
        '
        Me.pnlFormats.Controls.Add(Me.tvwFormats)
        Me.pnlFormats.Location = New System.Drawing.Point(4, 22)
        Me.pnlFormats.Name = "pnlFormats"
        Me.pnlFormats.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlFormats.Size = New System.Drawing.Size(568, 500)
        Me.pnlFormats.TabIndex = 3
        Me.pnlFormats.Text = " Formats "
        Me.pnlFormats.UseVisualStyleBackColor = True
        '
        'tvwFormats
        '
        Me.tvwFormats.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwFormats.Location = New System.Drawing.Point(3, 3)
        Me.tvwFormats.Name = "tvwFormats"
        Me.tvwFormats.Size = New System.Drawing.Size(562, 494)
        Me.tvwFormats.TabIndex = 4
        '
        'pnlVersions
        '
        Me.pnlVersions.Controls.Add(Me.tvwVersions)
        Me.pnlVersions.Location = New System.Drawing.Point(4, 22)
        Me.pnlVersions.Name = "pnlVersions"
        Me.pnlVersions.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlVersions.Size = New System.Drawing.Size(568, 500)
        Me.pnlVersions.TabIndex = 2
        Me.pnlVersions.Text = " Versions "
        Me.pnlVersions.UseVisualStyleBackColor = True
        '
        'tvwVersions
        '
        Me.tvwVersions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwVersions.Location = New System.Drawing.Point(3, 3)
        Me.tvwVersions.Name = "tvwVersions"
        Me.tvwVersions.Size = New System.Drawing.Size(562, 494)
        Me.tvwVersions.TabIndex = 4
        '
        'pnlProperties
        '
        Me.pnlProperties.Controls.Add(Me.tvwProperties)
        Me.pnlProperties.Location = New System.Drawing.Point(4, 22)
        Me.pnlProperties.Name = "pnlProperties"
        Me.pnlProperties.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlProperties.Size = New System.Drawing.Size(568, 500)
        Me.pnlProperties.TabIndex = 1
        Me.pnlProperties.Text = " Properties "
        Me.pnlProperties.UseVisualStyleBackColor = True
        '
        'tvwProperties
        '
        Me.tvwProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwProperties.Location = New System.Drawing.Point(3, 3)
        Me.tvwProperties.Name = "tvwProperties"
        Me.tvwProperties.Size = New System.Drawing.Size(562, 494)
        Me.tvwProperties.TabIndex = 3
        '
        'pnlAttributes
        '
        Me.pnlAttributes.Controls.Add(Me.tvwAttributes)
        Me.pnlAttributes.Location = New System.Drawing.Point(4, 22)
        Me.pnlAttributes.Name = "pnlAttributes"
        Me.pnlAttributes.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlAttributes.Size = New System.Drawing.Size(568, 500)
        Me.pnlAttributes.TabIndex = 0
        Me.pnlAttributes.Text = " Attributes "
        Me.pnlAttributes.UseVisualStyleBackColor = True
        '
        'tvwAttributes
        '
        Me.tvwAttributes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwAttributes.Location = New System.Drawing.Point(3, 3)
        Me.tvwAttributes.Name = "tvwAttributes"
        Me.tvwAttributes.Size = New System.Drawing.Size(562, 494)
        Me.tvwAttributes.TabIndex = 4
        '
        'tabProperties
        '
        Me.tabProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabProperties.Controls.Add(Me.pnlAttributes)
        Me.tabProperties.Controls.Add(Me.pnlProperties)
        Me.tabProperties.Controls.Add(Me.pnlVersions)
        Me.tabProperties.Controls.Add(Me.pnlFormats)
        Me.tabProperties.Controls.Add(Me.pnlTransactions)
        Me.tabProperties.Controls.Add(Me.pnlAccess)
        Me.tabProperties.Controls.Add(Me.pnlHistory)
        Me.tabProperties.LANLARELBackColor = System.Drawing.Color.WhiteSmoke
        Me.tabProperties.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabProperties.Location = New System.Drawing.Point(8, 8)
        Me.tabProperties.Name = "tabProperties"
        Me.tabProperties.SelectedIndex = 0
        Me.tabProperties.Size = New System.Drawing.Size(576, 526)
        Me.tabProperties.TabIndex = 2
        '
        'pnlTransactions
        '
        Me.pnlTransactions.Controls.Add(Me.tvwTransactions)
        Me.pnlTransactions.Location = New System.Drawing.Point(4, 22)
        Me.pnlTransactions.Name = "pnlTransactions"
        Me.pnlTransactions.Size = New System.Drawing.Size(568, 500)
        Me.pnlTransactions.TabIndex = 4
        Me.pnlTransactions.Text = " Transactions "
        Me.pnlTransactions.UseVisualStyleBackColor = True
        '
        'tvwTransactions
        '
        Me.tvwTransactions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwTransactions.Location = New System.Drawing.Point(0, 0)
        Me.tvwTransactions.Name = "tvwTransactions"
        Me.tvwTransactions.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riMemoEdit})
        Me.tvwTransactions.Size = New System.Drawing.Size(568, 500)
        Me.tvwTransactions.TabIndex = 5
        '
        'riMemoEdit
        '
        Me.riMemoEdit.Name = "riMemoEdit"
        '
        'pnlHistory
        '
        Me.pnlHistory.Controls.Add(Me.tvwHistory)
        Me.pnlHistory.Location = New System.Drawing.Point(4, 22)
        Me.pnlHistory.Name = "pnlHistory"
        Me.pnlHistory.Size = New System.Drawing.Size(568, 500)
        Me.pnlHistory.TabIndex = 5
        Me.pnlHistory.Text = " History "
        Me.pnlHistory.UseVisualStyleBackColor = True
        '
        'tvwHistory
        '
        Me.tvwHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwHistory.Location = New System.Drawing.Point(0, 0)
        Me.tvwHistory.Name = "tvwHistory"
        Me.tvwHistory.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riMemoEdit})
        Me.tvwHistory.Size = New System.Drawing.Size(568, 500)
        Me.tvwHistory.TabIndex = 6
        '
        'pnlAccess
        '
        Me.pnlAccess.Controls.Add(Me.tvwAccess)
        Me.pnlAccess.Location = New System.Drawing.Point(4, 22)
        Me.pnlAccess.Name = "pnlAccess"
        Me.pnlAccess.Size = New System.Drawing.Size(568, 500)
        Me.pnlAccess.TabIndex = 6
        Me.pnlAccess.Text = " Access "
        Me.pnlAccess.UseVisualStyleBackColor = True
        '
        'tvwAccess
        '
        Me.tvwAccess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwAccess.Location = New System.Drawing.Point(0, 0)
        Me.tvwAccess.Name = "tvwAccess"
        Me.tvwAccess.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riMemoEdit})
        Me.tvwAccess.Size = New System.Drawing.Size(568, 500)
        Me.tvwAccess.TabIndex = 7
        '
        'dlgItemProperties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(592, 566)
        Me.Controls.Add(Me.tabProperties)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgItemProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dlgItemProperties"
        Me.pnlFormats.ResumeLayout(False)
        CType(Me.tvwFormats, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlVersions.ResumeLayout(False)
        CType(Me.tvwVersions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProperties.ResumeLayout(False)
        CType(Me.tvwProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAttributes.ResumeLayout(False)
        CType(Me.tvwAttributes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabProperties.ResumeLayout(False)
        Me.pnlTransactions.ResumeLayout(False)
        CType(Me.tvwTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riMemoEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHistory.ResumeLayout(False)
        CType(Me.tvwHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAccess.ResumeLayout(False)
        CType(Me.tvwAccess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmnuWhereUsed As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuPromptForGUID As System.Windows.Forms.MenuItem
    Friend WithEvents pnlFormats As System.Windows.Forms.TabPage
    Friend WithEvents tvwFormats As DevExpress.XtraTreeList.TreeList
    Friend WithEvents pnlVersions As System.Windows.Forms.TabPage
    Friend WithEvents tvwVersions As DevExpress.XtraTreeList.TreeList
    Friend WithEvents pnlProperties As System.Windows.Forms.TabPage
    Friend WithEvents tvwProperties As DevExpress.XtraTreeList.TreeList
    Friend WithEvents pnlAttributes As System.Windows.Forms.TabPage
    Friend WithEvents tvwAttributes As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tabProperties As PelnoRa.LANLARELTabControl
    Friend WithEvents pnlTransactions As System.Windows.Forms.TabPage
    Friend WithEvents tvwTransactions As DevExpress.XtraTreeList.TreeList
    Friend WithEvents riMemoEdit As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents pnlHistory As System.Windows.Forms.TabPage
    Friend WithEvents tvwHistory As DevExpress.XtraTreeList.TreeList
    Friend WithEvents cmnuView As System.Windows.Forms.MenuItem
    Friend WithEvents pnlAccess As System.Windows.Forms.TabPage
    Friend WithEvents tvwAccess As DevExpress.XtraTreeList.TreeList
End Class
