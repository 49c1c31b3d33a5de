<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgFindOfflineDocument
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Me.components = New System.ComponentModel.Container
        Me.btnOk = New PelnoRa.LANLARELButton
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.cmnuSyncs = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.tabFind = New PelnoRa.LANLARELTabControl
        Me.pnlFind = New System.Windows.Forms.TabPage
        Me.tvwFind = New DevExpress.XtraTreeList.TreeList
        Me.pnlSearch = New System.Windows.Forms.TabPage
        Me.btnSearch = New System.Windows.Forms.Button
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.tvwSearch = New DevExpress.XtraTreeList.TreeList
        Me.cmnuSyncs.SuspendLayout()
        Me.tabFind.SuspendLayout()
        Me.pnlFind.SuspendLayout()
        CType(Me.tvwFind, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSearch.SuspendLayout()
        CType(Me.tvwSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.[Default]
        Me.btnOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnOk.Location = New System.Drawing.Point(156, 435)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 21)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Cancel
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(273, 435)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 21)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'cmnuSyncs
        '
        Me.cmnuSyncs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuDelete})
        Me.cmnuSyncs.Name = "cmnuSyncs"
        Me.cmnuSyncs.Size = New System.Drawing.Size(117, 26)
        '
        'cmnuDelete
        '
        Me.cmnuDelete.Image = Global.GarviTo.My.Resources.Resources.Delete
        Me.cmnuDelete.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.cmnuDelete.Name = "cmnuDelete"
        Me.cmnuDelete.Size = New System.Drawing.Size(116, 22)
        Me.cmnuDelete.Text = "&Delete"
        '
        'tabFind
        '
        Me.tabFind.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabFind.Controls.Add(Me.pnlFind)
        Me.tabFind.Controls.Add(Me.pnlSearch)
        Me.tabFind.LANLARELBackColor = System.Drawing.Color.WhiteSmoke
        Me.tabFind.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabFind.Location = New System.Drawing.Point(12, 5)
        Me.tabFind.Name = "tabFind"
        Me.tabFind.SelectedIndex = 0
        Me.tabFind.Size = New System.Drawing.Size(495, 413)
        Me.tabFind.TabIndex = 6
        '
        'pnlFind
        '
        Me.pnlFind.Controls.Add(Me.tvwFind)
        Me.pnlFind.Location = New System.Drawing.Point(4, 22)
        Me.pnlFind.Name = "pnlFind"
        Me.pnlFind.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlFind.Size = New System.Drawing.Size(487, 387)
        Me.pnlFind.TabIndex = 0
        Me.pnlFind.Text = " Status "
        Me.pnlFind.UseVisualStyleBackColor = True
        '
        'tvwFind
        '
        Me.tvwFind.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwFind.Location = New System.Drawing.Point(3, 3)
        Me.tvwFind.Name = "tvwFind"
        Me.tvwFind.Size = New System.Drawing.Size(481, 381)
        Me.tvwFind.TabIndex = 5
        '
        'pnlSearch
        '
        Me.pnlSearch.Controls.Add(Me.btnSearch)
        Me.pnlSearch.Controls.Add(Me.txtName)
        Me.pnlSearch.Controls.Add(Me.lblName)
        Me.pnlSearch.Controls.Add(Me.tvwSearch)
        Me.pnlSearch.Location = New System.Drawing.Point(4, 22)
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlSearch.Size = New System.Drawing.Size(487, 387)
        Me.pnlSearch.TabIndex = 1
        Me.pnlSearch.Text = "Search"
        Me.pnlSearch.UseVisualStyleBackColor = True
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.Location = New System.Drawing.Point(417, 14)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(64, 19)
        Me.btnSearch.TabIndex = 1
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(66, 14)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(345, 20)
        Me.txtName.TabIndex = 0
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(20, 19)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(40, 15)
        Me.lblName.TabIndex = 7
        Me.lblName.Text = "Name"
        '
        'tvwSearch
        '
        Me.tvwSearch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwSearch.Location = New System.Drawing.Point(0, 46)
        Me.tvwSearch.Name = "tvwSearch"
        Me.tvwSearch.Size = New System.Drawing.Size(487, 341)
        Me.tvwSearch.TabIndex = 2
        '
        'dlgFindOfflineDocument
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(519, 468)
        Me.Controls.Add(Me.tabFind)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgFindOfflineDocument"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dlgFindOfflineDocument"
        Me.cmnuSyncs.ResumeLayout(False)
        Me.tabFind.ResumeLayout(False)
        Me.pnlFind.ResumeLayout(False)
        CType(Me.tvwFind, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSearch.ResumeLayout(False)
        Me.pnlSearch.PerformLayout()
        CType(Me.tvwSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOk As PelnoRa.LANLARELButton
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton
    Friend WithEvents cmnuSyncs As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tabFind As PelnoRa.LANLARELTabControl
    Friend WithEvents pnlFind As System.Windows.Forms.TabPage
    Friend WithEvents pnlSearch As System.Windows.Forms.TabPage
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents tvwSearch As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tvwFind As DevExpress.XtraTreeList.TreeList
End Class
