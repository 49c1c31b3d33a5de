<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShowAlert
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txtPrompt As System.Windows.Forms.TextBox
    Friend WithEvents btn1 As PelnoRa.LANLARELButton
    Friend WithEvents btn2 As PelnoRa.LANLARELButton
    Friend WithEvents btn3 As PelnoRa.LANLARELButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShowAlert))
        Me.txtPrompt = New System.Windows.Forms.TextBox
        Me.btn1 = New PelnoRa.LANLARELButton
        Me.btn2 = New PelnoRa.LANLARELButton
        Me.btn3 = New PelnoRa.LANLARELButton
        Me.SuspendLayout()
        '
        'txtPrompt
        '
        Me.txtPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.txtPrompt.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtPrompt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPrompt.Location = New System.Drawing.Point(16, 16)
        Me.txtPrompt.Multiline = True
        Me.txtPrompt.Name = "txtPrompt"
        Me.txtPrompt.ReadOnly = True
        Me.txtPrompt.Size = New System.Drawing.Size(320, 144)
        Me.txtPrompt.TabIndex = 0
        Me.txtPrompt.TabStop = False
        '
        'btn1
        '
        Me.btn1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn1.BackColor = System.Drawing.SystemColors.Control
        Me.btn1.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.fraBackColor
        Me.btn1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btn1.Location = New System.Drawing.Point(32, 168)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(90, 21)
        Me.btn1.TabIndex = 1
        Me.btn1.Text = "btn1"
        Me.btn1.UseVisualStyleBackColor = False
        '
        'btn2
        '
        Me.btn2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn2.BackColor = System.Drawing.SystemColors.Control
        Me.btn2.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.fraBackColor
        Me.btn2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btn2.Location = New System.Drawing.Point(136, 168)
        Me.btn2.Name = "btn2"
        Me.btn2.Size = New System.Drawing.Size(90, 21)
        Me.btn2.TabIndex = 2
        Me.btn2.Text = "btn2"
        Me.btn2.UseVisualStyleBackColor = False
        '
        'btn3
        '
        Me.btn3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn3.BackColor = System.Drawing.SystemColors.Control
        Me.btn3.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.fraBackColor
        Me.btn3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btn3.Location = New System.Drawing.Point(236, 168)
        Me.btn3.Name = "btn3"
        Me.btn3.Size = New System.Drawing.Size(90, 21)
        Me.btn3.TabIndex = 3
        Me.btn3.Text = "btn3"
        Me.btn3.UseVisualStyleBackColor = False
        '
        'frmShowAlert
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(352, 198)
        Me.ControlBox = False
        Me.Controls.Add(Me.btn3)
        Me.Controls.Add(Me.btn2)
        Me.Controls.Add(Me.btn1)
        Me.Controls.Add(Me.txtPrompt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmShowAlert"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Show Alert"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
