Partial Public Class dlgLogin
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
  Friend WithEvents lblLoginFailed As System.Windows.Forms.Label
  Friend WithEvents lblPassword As System.Windows.Forms.Label
  Friend WithEvents lblUserName As System.Windows.Forms.Label
  Friend WithEvents btnOK As PelnoRa.LANLARELButton
  Friend WithEvents btnCancel As PelnoRa.LANLARELButton
  Friend WithEvents picDFM As System.Windows.Forms.PictureBox
  Public WithEvents lblApplication As System.Windows.Forms.Label
  Public WithEvents txtPassword As System.Windows.Forms.TextBox
  Public WithEvents txtUserName As System.Windows.Forms.TextBox
  Public WithEvents lblCopyright As System.Windows.Forms.Label
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgLogin))
    Me.lblApplication = New System.Windows.Forms.Label
    Me.lblLoginFailed = New System.Windows.Forms.Label
    Me.lblPassword = New System.Windows.Forms.Label
    Me.lblUserName = New System.Windows.Forms.Label
    Me.txtPassword = New System.Windows.Forms.TextBox
    Me.txtUserName = New System.Windows.Forms.TextBox
    Me.lblCopyright = New System.Windows.Forms.Label
    Me.btnOK = New PelnoRa.LANLARELButton
    Me.btnCancel = New PelnoRa.LANLARELButton
    Me.picDFM = New System.Windows.Forms.PictureBox
    Me.SuspendLayout()
    '
    'lblApplication
    '
    Me.lblApplication.BackColor = System.Drawing.Color.Transparent
    Me.lblApplication.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblApplication.ForeColor = System.Drawing.Color.FromArgb(CType(15, Byte), CType(52, Byte), CType(139, Byte))
    Me.lblApplication.Location = New System.Drawing.Point(140, 40)
    Me.lblApplication.Name = "lblApplication"
    Me.lblApplication.Size = New System.Drawing.Size(312, 16)
    Me.lblApplication.TabIndex = 41
    Me.lblApplication.Text = "Application Name"
    Me.lblApplication.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblLoginFailed
    '
    Me.lblLoginFailed.BackColor = System.Drawing.Color.Transparent
    Me.lblLoginFailed.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLoginFailed.ForeColor = System.Drawing.Color.Red
    Me.lblLoginFailed.Location = New System.Drawing.Point(264, 200)
    Me.lblLoginFailed.Name = "lblLoginFailed"
    Me.lblLoginFailed.Size = New System.Drawing.Size(184, 20)
    Me.lblLoginFailed.TabIndex = 46
    Me.lblLoginFailed.Text = "Invalid Login..."
    Me.lblLoginFailed.Visible = False
    '
    'lblPassword
    '
    Me.lblPassword.AutoSize = True
    Me.lblPassword.BackColor = System.Drawing.Color.Transparent
    Me.lblPassword.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblPassword.Location = New System.Drawing.Point(264, 152)
    Me.lblPassword.Name = "lblPassword"
    Me.lblPassword.Size = New System.Drawing.Size(58, 16)
    Me.lblPassword.TabIndex = 45
    Me.lblPassword.Text = "Password"
    Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblUserName
    '
    Me.lblUserName.AutoSize = True
    Me.lblUserName.BackColor = System.Drawing.Color.Transparent
    Me.lblUserName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblUserName.Location = New System.Drawing.Point(264, 104)
    Me.lblUserName.Name = "lblUserName"
    Me.lblUserName.Size = New System.Drawing.Size(63, 16)
    Me.lblUserName.TabIndex = 44
    Me.lblUserName.Text = "User Name"
    Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtPassword
    '
    Me.txtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtPassword.Location = New System.Drawing.Point(264, 168)
    Me.txtPassword.Name = "txtPassword"
    Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.txtPassword.Size = New System.Drawing.Size(184, 21)
    Me.txtPassword.TabIndex = 43
    Me.txtPassword.Text = ""
    '
    'txtUserName
    '
    Me.txtUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtUserName.Location = New System.Drawing.Point(264, 120)
    Me.txtUserName.Name = "txtUserName"
    Me.txtUserName.Size = New System.Drawing.Size(184, 21)
    Me.txtUserName.TabIndex = 42
    Me.txtUserName.Text = ""
    '
    'lblCopyright
    '
    Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
    Me.lblCopyright.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblCopyright.Location = New System.Drawing.Point(16, 204)
    Me.lblCopyright.Name = "lblCopyright"
    Me.lblCopyright.Size = New System.Drawing.Size(228, 44)
    Me.lblCopyright.TabIndex = 47
    Me.lblCopyright.Text = "lblCopyright"
    Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'btnOK
    '
    Me.btnOK.BackColor = System.Drawing.Color.Transparent
    Me.btnOK.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Standard
    Me.btnOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
    Me.btnOK.Location = New System.Drawing.Point(264, 224)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(70, 21)
    Me.btnOK.TabIndex = 48
    Me.btnOK.Text = "Ok"
    '
    'btnCancel
    '
    Me.btnCancel.BackColor = System.Drawing.Color.Transparent
    Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Invert
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
    Me.btnCancel.Location = New System.Drawing.Point(378, 224)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(70, 21)
    Me.btnCancel.TabIndex = 49
    Me.btnCancel.Text = "Cancel"
    '
    'picDFM
    '
    Me.picDFM.BackColor = System.Drawing.SystemColors.Control
    Me.picDFM.Image = CType(resources.GetObject("picDFM.Image"), System.Drawing.Image)
    Me.picDFM.Location = New System.Drawing.Point(12, 69)
    Me.picDFM.Name = "picDFM"
    Me.picDFM.Size = New System.Drawing.Size(229, 118)
    Me.picDFM.TabIndex = 50
    Me.picDFM.TabStop = False
    '
    'dlgLogin
    '
    Me.AcceptButton = Me.btnOK
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(468, 252)
    Me.Controls.Add(Me.picDFM)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnOK)
    Me.Controls.Add(Me.lblCopyright)
    Me.Controls.Add(Me.lblLoginFailed)
    Me.Controls.Add(Me.lblPassword)
    Me.Controls.Add(Me.lblUserName)
    Me.Controls.Add(Me.txtPassword)
    Me.Controls.Add(Me.txtUserName)
    Me.Controls.Add(Me.lblApplication)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.Name = "dlgLogin"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Design File Management"
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
