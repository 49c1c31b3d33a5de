Partial Public Class dlgResequence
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents tlbSequence As System.Windows.Forms.ToolBar
    Friend WithEvents btnUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnDown As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnBottom As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnApply As PelnoRa.LANLARELButton
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton
    Friend WithEvents tvwItems As DevExpress.XtraTreeList.TreeList
    Friend WithEvents btnTop As System.Windows.Forms.ToolBarButton
    Public WithEvents lblFolder As System.Windows.Forms.Label
    Friend WithEvents btnSortAsc As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSortDec As System.Windows.Forms.ToolBarButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tlbSequence = New System.Windows.Forms.ToolBar
        Me.btnSortAsc = New System.Windows.Forms.ToolBarButton
        Me.btnSortDec = New System.Windows.Forms.ToolBarButton
        Me.btnTop = New System.Windows.Forms.ToolBarButton
        Me.btnUp = New System.Windows.Forms.ToolBarButton
        Me.btnDown = New System.Windows.Forms.ToolBarButton
        Me.btnBottom = New System.Windows.Forms.ToolBarButton
        Me.tvwItems = New DevExpress.XtraTreeList.TreeList
        Me.btnApply = New PelnoRa.LANLARELButton
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.lblFolder = New System.Windows.Forms.Label
        CType(Me.tvwItems, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.btnSortAsc.ToolTipText = "Alphabetical Sort - Ascending"
        '
        'btnSortDec
        '
        Me.btnSortDec.ToolTipText = "Alphabetical Sort - Descending"
        '
        'btnTop
        '
        Me.btnTop.ToolTipText = "Top"
        '
        'btnUp
        '
        Me.btnUp.ToolTipText = "Up"
        '
        'btnDown
        '
        Me.btnDown.ToolTipText = "Down"
        '
        'btnBottom
        '
        Me.btnBottom.ToolTipText = "Bottom"
        '
        'tvwItems
        '
        Me.tvwItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwItems.Location = New System.Drawing.Point(8, 28)
        Me.tvwItems.LookAndFeel.UseWindowsXPTheme = False
        Me.tvwItems.Name = "tvwItems"
        Me.tvwItems.Size = New System.Drawing.Size(616, 340)
        Me.tvwItems.TabIndex = 1
        Me.tvwItems.Text = "tvwItems"
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.BackColor = System.Drawing.Color.Transparent
        Me.btnApply.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.blue
        Me.btnApply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnApply.Location = New System.Drawing.Point(446, 374)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 21)
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "Apply"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.gray
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(548, 374)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 21)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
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
        Me.Controls.Add(Me.tvwItems)
        Me.Controls.Add(Me.tlbSequence)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgResequence"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dlgResequence"
        CType(Me.tvwItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
