<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemoteDownload
     Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents lblTransferedTitle As System.Windows.Forms.Label
    Friend WithEvents lblTimeRemainingTitle As System.Windows.Forms.Label
    Friend WithEvents lblTimeRemaining As System.Windows.Forms.Label
    Friend WithEvents lblTransfered As System.Windows.Forms.Label
    Friend WithEvents pbDownload As System.Windows.Forms.ProgressBar
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRemoteDownload))
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.pbDownload = New System.Windows.Forms.ProgressBar
        Me.lblPrompt = New System.Windows.Forms.Label
        Me.lblTransferedTitle = New System.Windows.Forms.Label
        Me.lblTimeRemainingTitle = New System.Windows.Forms.Label
        Me.lblTimeRemaining = New System.Windows.Forms.Label
        Me.lblTransfered = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Standard
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(320, 112)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 21)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.Visible = False
        '
        'pbDownload
        '
        Me.pbDownload.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbDownload.Location = New System.Drawing.Point(8, 72)
        Me.pbDownload.Name = "pbDownload"
        Me.pbDownload.Size = New System.Drawing.Size(400, 16)
        Me.pbDownload.TabIndex = 1
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.BackColor = System.Drawing.Color.Transparent
        Me.lblPrompt.Location = New System.Drawing.Point(8, 16)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(400, 48)
        Me.lblPrompt.TabIndex = 2
        '
        'lblTransferedTitle
        '
        Me.lblTransferedTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTransferedTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTransferedTitle.Location = New System.Drawing.Point(8, 96)
        Me.lblTransferedTitle.Name = "lblTransferedTitle"
        Me.lblTransferedTitle.Size = New System.Drawing.Size(104, 16)
        Me.lblTransferedTitle.TabIndex = 4
        Me.lblTransferedTitle.Text = "Transfered : "
        '
        'lblTimeRemainingTitle
        '
        Me.lblTimeRemainingTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTimeRemainingTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTimeRemainingTitle.Location = New System.Drawing.Point(8, 120)
        Me.lblTimeRemainingTitle.Name = "lblTimeRemainingTitle"
        Me.lblTimeRemainingTitle.Size = New System.Drawing.Size(104, 16)
        Me.lblTimeRemainingTitle.TabIndex = 5
        Me.lblTimeRemainingTitle.Text = "Time Remaining :"
        '
        'lblTimeRemaining
        '
        Me.lblTimeRemaining.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTimeRemaining.BackColor = System.Drawing.Color.Transparent
        Me.lblTimeRemaining.Location = New System.Drawing.Point(104, 120)
        Me.lblTimeRemaining.Name = "lblTimeRemaining"
        Me.lblTimeRemaining.Size = New System.Drawing.Size(208, 16)
        Me.lblTimeRemaining.TabIndex = 7
        '
        'lblTransfered
        '
        Me.lblTransfered.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTransfered.BackColor = System.Drawing.Color.Transparent
        Me.lblTransfered.Location = New System.Drawing.Point(104, 96)
        Me.lblTransfered.Name = "lblTransfered"
        Me.lblTransfered.Size = New System.Drawing.Size(296, 16)
        Me.lblTransfered.TabIndex = 6
        '
        'frmRemoteDownload
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(416, 142)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTimeRemaining)
        Me.Controls.Add(Me.lblTransfered)
        Me.Controls.Add(Me.lblTimeRemainingTitle)
        Me.Controls.Add(Me.lblTransferedTitle)
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.pbDownload)
        Me.Controls.Add(Me.btnCancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRemoteDownload"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Remote File Download"
        Me.ResumeLayout(False)

    End Sub

End Class
