Imports PelnoRa
Partial Public Class dlgAttributes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Public WithEvents pnlAttributes As System.Windows.Forms.Panel
    Friend WithEvents btnOK As LANLARELButton
    Friend WithEvents btnCancel As LANLARELButton
    Friend WithEvents fraStatus As System.Windows.Forms.GroupBox
    Public WithEvents rdoDraft As System.Windows.Forms.RadioButton
    Public WithEvents rdoActive As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgAttributes))
        Me.pnlAttributes = New System.Windows.Forms.Panel()
        Me.btnOK = New LANLARELButton()
        Me.btnCancel = New LANLARELButton()
        Me.fraStatus = New System.Windows.Forms.GroupBox()
        Me.rdoActive = New System.Windows.Forms.RadioButton()
        Me.rdoDraft = New System.Windows.Forms.RadioButton()
        Me.fraStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAttributes
        '
        Me.pnlAttributes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlAttributes.BackColor = System.Drawing.Color.Transparent
        Me.pnlAttributes.Location = New System.Drawing.Point(8, 0)
        Me.pnlAttributes.Name = "pnlAttributes"
        Me.pnlAttributes.Size = New System.Drawing.Size(328, 184)
        Me.pnlAttributes.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOK.BackColor = System.Drawing.Color.Transparent
        Me.btnOK.ColorMode = LANLARELButton.ColorModeEnum.White
        Me.btnOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnOK.Location = New System.Drawing.Point(52, 224)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(96, 21)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.ColorMode = LANLARELButton.ColorModeEnum.Gray
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(196, 224)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 21)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'fraStatus
        '
        Me.fraStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraStatus.BackColor = System.Drawing.Color.Transparent
        Me.fraStatus.Controls.Add(Me.rdoActive)
        Me.fraStatus.Controls.Add(Me.rdoDraft)
        Me.fraStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.fraStatus.Location = New System.Drawing.Point(17, 184)
        Me.fraStatus.Name = "fraStatus"
        Me.fraStatus.Size = New System.Drawing.Size(311, 32)
        Me.fraStatus.TabIndex = 1
        Me.fraStatus.TabStop = False
        Me.fraStatus.Text = "Status"
        '
        'rdoActive
        '
        Me.rdoActive.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.rdoActive.Location = New System.Drawing.Point(175, 12)
        Me.rdoActive.Name = "rdoActive"
        Me.rdoActive.Size = New System.Drawing.Size(64, 16)
        Me.rdoActive.TabIndex = 3
        Me.rdoActive.TabStop = True
        Me.rdoActive.Text = "Active"
        '
        'rdoDraft
        '
        Me.rdoDraft.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.rdoDraft.Checked = True
        Me.rdoDraft.Location = New System.Drawing.Point(71, 12)
        Me.rdoDraft.Name = "rdoDraft"
        Me.rdoDraft.Size = New System.Drawing.Size(64, 16)
        Me.rdoDraft.TabIndex = 2
        Me.rdoDraft.TabStop = True
        Me.rdoDraft.Text = "Draft"
        '
        'dlgAttributes
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(344, 262)
        Me.Controls.Add(Me.fraStatus)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnlAttributes)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "dlgAttributes"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dlgAttributes"
        Me.fraStatus.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
