<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents txtResponse As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As PelnoRa.LANLARELButton
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPrompt = New System.Windows.Forms.Label
        Me.txtResponse = New System.Windows.Forms.TextBox
        Me.btnOK = New PelnoRa.LANLARELButton
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.SuspendLayout()
        '
        'lblPrompt
        '
        Me.lblPrompt.BackColor = System.Drawing.Color.Transparent
        Me.lblPrompt.Location = New System.Drawing.Point(12, 12)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(270, 60)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "lblPrompt"
        '
        'txtResponse
        '
        Me.txtResponse.Location = New System.Drawing.Point(12, 80)
        Me.txtResponse.Name = "txtResponse"
        Me.txtResponse.Size = New System.Drawing.Size(364, 20)
        Me.txtResponse.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Blue
        Me.btnOK.Location = New System.Drawing.Point(296, 12)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 21)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Grey
        Me.btnCancel.Location = New System.Drawing.Point(296, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 21)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'frmInputBox
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(388, 112)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtResponse)
        Me.Controls.Add(Me.lblPrompt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInputBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmInputBox"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
