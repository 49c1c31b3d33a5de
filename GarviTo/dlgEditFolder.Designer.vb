Partial Class dlgEditFolder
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

	Friend WithEvents lblDisplayName As System.Windows.Forms.Label
	Friend WithEvents lblStatus As System.Windows.Forms.Label
	Friend WithEvents lblChangeStyle As System.Windows.Forms.Label
	Friend WithEvents btnCancel As PelnoRa.LANLARELButton
	Friend WithEvents btnOk As PelnoRa.LANLARELButton
	Public WithEvents txtDisplayName As System.Windows.Forms.TextBox
	Public WithEvents cmbStatus As System.Windows.Forms.ComboBox
	Public WithEvents cmbChangeStyle As System.Windows.Forms.ComboBox

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.lblDisplayName = New System.Windows.Forms.Label()
		Me.txtDisplayName = New System.Windows.Forms.TextBox()
		Me.lblStatus = New System.Windows.Forms.Label()
		Me.lblChangeStyle = New System.Windows.Forms.Label()
		Me.cmbStatus = New System.Windows.Forms.ComboBox()
		Me.cmbChangeStyle = New System.Windows.Forms.ComboBox()
		Me.btnCancel = New PelnoRa.LANLARELButton()
		Me.btnOk = New PelnoRa.LANLARELButton()
		Me.SuspendLayout()
		'
		'lblDisplayName
		'
		Me.lblDisplayName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDisplayName.Location = New System.Drawing.Point(8, 8)
		Me.lblDisplayName.Name = "lblDisplayName"
		Me.lblDisplayName.Size = New System.Drawing.Size(88, 16)
		Me.lblDisplayName.TabIndex = 0
		Me.lblDisplayName.Text = "Display Name"
		'
		'txtDisplayName
		'
		Me.txtDisplayName.Location = New System.Drawing.Point(8, 24)
		Me.txtDisplayName.Name = "txtDisplayName"
		Me.txtDisplayName.Size = New System.Drawing.Size(408, 20)
		Me.txtDisplayName.TabIndex = 1
		Me.txtDisplayName.Text = "txtDisplayName"
		'
		'lblStatus
		'
		Me.lblStatus.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStatus.Location = New System.Drawing.Point(8, 56)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.Size = New System.Drawing.Size(88, 16)
		Me.lblStatus.TabIndex = 2
		Me.lblStatus.Text = "Status"
		'
		'lblChangeStyle
		'
		Me.lblChangeStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblChangeStyle.Location = New System.Drawing.Point(8, 104)
		Me.lblChangeStyle.Name = "lblChangeStyle"
		Me.lblChangeStyle.Size = New System.Drawing.Size(160, 16)
		Me.lblChangeStyle.TabIndex = 3
		Me.lblChangeStyle.Text = "Content Change Style"
		'
		'cmbStatus
		'
		Me.cmbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbStatus.Location = New System.Drawing.Point(8, 72)
		Me.cmbStatus.Name = "cmbStatus"
		Me.cmbStatus.Size = New System.Drawing.Size(168, 21)
		Me.cmbStatus.TabIndex = 4
		'
		'cmbChangeStyle
		'
		Me.cmbChangeStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbChangeStyle.Location = New System.Drawing.Point(8, 120)
		Me.cmbChangeStyle.Name = "cmbChangeStyle"
		Me.cmbChangeStyle.Size = New System.Drawing.Size(168, 21)
		Me.cmbChangeStyle.TabIndex = 5
		'
		'btnCancel
		'
		Me.btnCancel.BackColor = System.Drawing.Color.Transparent
		Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Gray
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
		Me.btnCancel.Location = New System.Drawing.Point(344, 152)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(72, 21)
		Me.btnCancel.TabIndex = 6
		Me.btnCancel.Text = "Cancel"
		'
		'btnOk
		'
		Me.btnOk.BackColor = System.Drawing.Color.Transparent
		Me.btnOk.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.GreenIE
		Me.btnOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
		Me.btnOk.Location = New System.Drawing.Point(248, 152)
		Me.btnOk.Name = "btnOk"
		Me.btnOk.Size = New System.Drawing.Size(72, 21)
		Me.btnOk.TabIndex = 7
		Me.btnOk.Text = "Ok"
		'
		'dlgEditFolder
		'
		Me.AcceptButton = Me.btnOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.Color.WhiteSmoke
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(424, 190)
		Me.Controls.Add(Me.btnOk)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.cmbChangeStyle)
		Me.Controls.Add(Me.cmbStatus)
		Me.Controls.Add(Me.lblChangeStyle)
		Me.Controls.Add(Me.lblStatus)
		Me.Controls.Add(Me.txtDisplayName)
		Me.Controls.Add(Me.lblDisplayName)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "dlgEditFolder"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "dlgEditFolder"
		Me.ResumeLayout(False)

	End Sub

End Class
