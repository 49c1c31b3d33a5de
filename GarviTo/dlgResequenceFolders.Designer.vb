<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgResequenceFolders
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

    Friend WithEvents tlbSequence As System.Windows.Forms.ToolBar
    Friend WithEvents btnUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnDown As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnBottom As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnApply As PelnoRa.LANLARELButton
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton
    Friend WithEvents tvwFolders As DevExpress.XtraTreeList.TreeList
    Friend WithEvents btnTop As System.Windows.Forms.ToolBarButton
    Public WithEvents lblFolder As System.Windows.Forms.Label
    Friend WithEvents btnSortAsc As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSortDec As System.Windows.Forms.ToolBarButton

    'This method is required for Windows Forms designer support.
    'Do not change the method contents inside the source code editor. The Forms designer might
    'not be able to load this method if it was changed manually.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tlbSequence = New System.Windows.Forms.ToolBar
        Me.btnSortAsc = New System.Windows.Forms.ToolBarButton
        Me.btnSortDec = New System.Windows.Forms.ToolBarButton
        Me.btnTop = New System.Windows.Forms.ToolBarButton
        Me.btnUp = New System.Windows.Forms.ToolBarButton
        Me.btnDown = New System.Windows.Forms.ToolBarButton
        Me.btnBottom = New System.Windows.Forms.ToolBarButton
        Me.tvwFolders = New DevExpress.XtraTreeList.TreeList
        Me.btnApply = New PelnoRa.LANLARELButton
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.lblFolder = New System.Windows.Forms.Label
        CType(Me.tvwFolders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlbSequence
        '
        Me.tlbSequence.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbSequence.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnSortAsc, Me.btnSortDec, Me.btnTop, Me.btnUp, Me.btnDown, Me.btnBottom})
        Me.tlbSequence.ButtonSize = New System.Drawing.Size(20, 16)
        Me.tlbSequence.DropDownArrows = True
        Me.tlbSequence.Location = New System.Drawing.Point(0, 0)
        Me.tlbSequence.Name = "tlbSequence"
        Me.tlbSequence.ShowToolTips = True
        Me.tlbSequence.Size = New System.Drawing.Size(632, 28)
        Me.tlbSequence.TabIndex = 0
        '
        'btnSortAsc
        '
        Me.btnSortAsc.Name = "btnSortAsc"
        Me.btnSortAsc.ToolTipText = "Alphabetical Sort - Ascending"
        '
        'btnSortDec
        '
        Me.btnSortDec.Name = "btnSortDec"
        Me.btnSortDec.ToolTipText = "Alphabetical Sort - Descending"
        '
        'btnTop
        '
        Me.btnTop.Name = "btnTop"
        Me.btnTop.ToolTipText = "Top"
        '
        'btnUp
        '
        Me.btnUp.Name = "btnUp"
        Me.btnUp.ToolTipText = "Up"
        '
        'btnDown
        '
        Me.btnDown.Name = "btnDown"
        Me.btnDown.ToolTipText = "Down"
        '
        'btnBottom
        '
        Me.btnBottom.Name = "btnBottom"
        Me.btnBottom.ToolTipText = "Bottom"
        '
        'tvwFolders
        '
        Me.tvwFolders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvwFolders.Location = New System.Drawing.Point(8, 28)
        Me.tvwFolders.LookAndFeel.UseWindowsXPTheme = False
        Me.tvwFolders.Name = "tvwFolders"
        Me.tvwFolders.Size = New System.Drawing.Size(616, 340)
        Me.tvwFolders.TabIndex = 1
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.BackColor = System.Drawing.Color.Transparent
        Me.btnApply.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Standard
        Me.btnApply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnApply.Location = New System.Drawing.Point(446, 374)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 21)
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Cancel
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(548, 374)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 21)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'lblFolder
        '
        Me.lblFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFolder.BackColor = System.Drawing.Color.Transparent
        Me.lblFolder.Location = New System.Drawing.Point(8, 374)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(432, 16)
        Me.lblFolder.TabIndex = 4
        Me.lblFolder.Text = "lblFolder"
        '
        'dlgResequence
        '
        Me.AcceptButton = Me.btnApply
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(632, 406)
        Me.Controls.Add(Me.lblFolder)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.tvwFolders)
        Me.Controls.Add(Me.tlbSequence)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgResequence"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dlgResequenceFolders"
        CType(Me.tvwFolders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
