Partial Class dlgConnecting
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

	Public WithEvents lblConnecting As System.Windows.Forms.Label
	Public WithEvents lblDesginServer As System.Windows.Forms.Label
	Public WithEvents lblStatus As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgConnecting))
		Me.lblConnecting = New System.Windows.Forms.Label()
		Me.lblDesginServer = New System.Windows.Forms.Label()
		Me.lblStatus = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'lblConnecting
		'
		Me.lblConnecting.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right))
		Me.lblConnecting.BackColor = System.Drawing.Color.Transparent
		Me.lblConnecting.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblConnecting.Location = New System.Drawing.Point(0, 0)
		Me.lblConnecting.Name = "lblConnecting"
		Me.lblConnecting.Size = New System.Drawing.Size(408, 32)
		Me.lblConnecting.TabIndex = 0
		Me.lblConnecting.Text = "Connecting to Remote Design Server"
		Me.lblConnecting.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblDesginServer
		'
		Me.lblDesginServer.BackColor = System.Drawing.Color.Transparent
		Me.lblDesginServer.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDesginServer.Location = New System.Drawing.Point(0, 32)
		Me.lblDesginServer.Name = "lblDesginServer"
		Me.lblDesginServer.Size = New System.Drawing.Size(408, 21)
		Me.lblDesginServer.TabIndex = 1
		Me.lblDesginServer.Text = "lblDesginServer"
		Me.lblDesginServer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblStatus
		'
		Me.lblStatus.BackColor = System.Drawing.Color.Transparent
		Me.lblStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStatus.Location = New System.Drawing.Point(0, 53)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.Size = New System.Drawing.Size(408, 21)
		Me.lblStatus.TabIndex = 2
		Me.lblStatus.Text = "lblStatus"
		Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'dlgConnecting
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.Color.WhiteSmoke
		Me.ClientSize = New System.Drawing.Size(408, 80)
		Me.Controls.Add(Me.lblStatus)
		Me.Controls.Add(Me.lblDesginServer)
		Me.Controls.Add(Me.lblConnecting)
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgConnecting"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "dlgConnecting"
		Me.ResumeLayout(False)

	End Sub

End Class
