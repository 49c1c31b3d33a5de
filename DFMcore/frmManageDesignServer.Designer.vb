<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManageDesignServer
#Region "Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmManageDesignServer))
        Me.txtDisplayName = New System.Windows.Forms.TextBox
        Me.lblDisplayName = New System.Windows.Forms.Label
        Me.txtServerAddress = New System.Windows.Forms.TextBox
        Me.lblServerAddress = New System.Windows.Forms.Label
        Me.txtUserPassword = New System.Windows.Forms.TextBox
        Me.lblUserpassword = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.lblUserName = New System.Windows.Forms.Label
        Me.btnTestConnection = New PelnoRa.LANLARELButton
        Me.btnOK = New PelnoRa.LANLARELButton
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.SuspendLayout()
        '
        'txtDisplayName
        '
        Me.txtDisplayName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDisplayName.Location = New System.Drawing.Point(152, 24)
        Me.txtDisplayName.Name = "txtDisplayName"
        Me.txtDisplayName.Size = New System.Drawing.Size(248, 20)
        Me.txtDisplayName.TabIndex = 7
        '
        'lblDisplayName
        '
        Me.lblDisplayName.BackColor = System.Drawing.Color.Transparent
        Me.lblDisplayName.Location = New System.Drawing.Point(16, 25)
        Me.lblDisplayName.Name = "lblDisplayName"
        Me.lblDisplayName.Size = New System.Drawing.Size(128, 23)
        Me.lblDisplayName.TabIndex = 8
        Me.lblDisplayName.Text = "Display Name"
        '
        'txtServerAddress
        '
        Me.txtServerAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServerAddress.Location = New System.Drawing.Point(152, 64)
        Me.txtServerAddress.Name = "txtServerAddress"
        Me.txtServerAddress.Size = New System.Drawing.Size(248, 20)
        Me.txtServerAddress.TabIndex = 9
        '
        'lblServerAddress
        '
        Me.lblServerAddress.BackColor = System.Drawing.Color.Transparent
        Me.lblServerAddress.Location = New System.Drawing.Point(16, 69)
        Me.lblServerAddress.Name = "lblServerAddress"
        Me.lblServerAddress.Size = New System.Drawing.Size(128, 23)
        Me.lblServerAddress.TabIndex = 10
        Me.lblServerAddress.Text = "Server Address"
        '
        'txtUserPassword
        '
        Me.txtUserPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserPassword.Location = New System.Drawing.Point(152, 144)
        Me.txtUserPassword.Name = "txtUserPassword"
        Me.txtUserPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUserPassword.Size = New System.Drawing.Size(248, 20)
        Me.txtUserPassword.TabIndex = 23
        '
        'lblUserpassword
        '
        Me.lblUserpassword.BackColor = System.Drawing.Color.Transparent
        Me.lblUserpassword.Location = New System.Drawing.Point(16, 149)
        Me.lblUserpassword.Name = "lblUserpassword"
        Me.lblUserpassword.Size = New System.Drawing.Size(128, 23)
        Me.lblUserpassword.TabIndex = 21
        Me.lblUserpassword.Text = "User Password"
        '
        'txtUserName
        '
        Me.txtUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserName.Location = New System.Drawing.Point(152, 104)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(248, 20)
        Me.txtUserName.TabIndex = 22
        '
        'lblUserName
        '
        Me.lblUserName.BackColor = System.Drawing.Color.Transparent
        Me.lblUserName.Location = New System.Drawing.Point(16, 109)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(128, 23)
        Me.lblUserName.TabIndex = 20
        Me.lblUserName.Text = "User Name"
        '
        'btnTestConnection
        '
        Me.btnTestConnection.BackColor = System.Drawing.SystemColors.Control
        Me.btnTestConnection.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Signify
        Me.btnTestConnection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnTestConnection.Location = New System.Drawing.Point(24, 192)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Size = New System.Drawing.Size(104, 21)
        Me.btnTestConnection.TabIndex = 24
        Me.btnTestConnection.Text = "Test Connection"
        Me.btnTestConnection.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.LANLAREL
        Me.btnOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnOK.Location = New System.Drawing.Point(152, 192)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(104, 21)
        Me.btnOK.TabIndex = 25
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Signify
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(280, 192)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 21)
        Me.btnCancel.TabIndex = 26
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'frmManageDesignServer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(416, 230)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnTestConnection)
        Me.Controls.Add(Me.txtUserPassword)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.txtServerAddress)
        Me.Controls.Add(Me.txtDisplayName)
        Me.Controls.Add(Me.lblUserpassword)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.lblServerAddress)
        Me.Controls.Add(Me.lblDisplayName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmManageDesignServer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DFM Gateway Details"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents lblDisplayName As System.Windows.Forms.Label
    Friend WithEvents txtServerAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblServerAddress As System.Windows.Forms.Label
    Friend WithEvents lblUserpassword As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents btnTestConnection As PelnoRa.LANLARELButton
    Friend WithEvents btnOK As PelnoRa.LANLARELButton
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton
    Friend WithEvents txtUserPassword As System.Windows.Forms.TextBox
#End Region
End Class
