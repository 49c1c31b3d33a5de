<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManageSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblDORVODOR As System.Windows.Forms.Label
    Friend WithEvents cmbDORVODOR As System.Windows.Forms.ComboBox
    Friend WithEvents btnAdd As PelnoRa.LANLARELButton
    Friend WithEvents btnEdit As PelnoRa.LANLARELButton
    Friend WithEvents btnDelete As PelnoRa.LANLARELButton
    Friend WithEvents lblLANLAREL As System.Windows.Forms.Label
    Friend WithEvents cmbLANLAREL As System.Windows.Forms.ComboBox
    Friend WithEvents btnTestConnection As PelnoRa.LANLARELButton
    Friend WithEvents btnOK As PelnoRa.LANLARELButton
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDORVODOR = New System.Windows.Forms.Label
        Me.cmbDORVODOR = New System.Windows.Forms.ComboBox
        Me.btnAdd = New PelnoRa.LANLARELButton
        Me.btnEdit = New PelnoRa.LANLARELButton
        Me.btnDelete = New PelnoRa.LANLARELButton
        Me.lblLANLAREL = New System.Windows.Forms.Label
        Me.cmbLANLAREL = New System.Windows.Forms.ComboBox
        Me.btnTestConnection = New PelnoRa.LANLARELButton
        Me.btnOK = New PelnoRa.LANLARELButton
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.SuspendLayout()
        '
        'lblDORVODOR
        '
        Me.lblDORVODOR.BackColor = System.Drawing.Color.Transparent
        Me.lblDORVODOR.Location = New System.Drawing.Point(12, 16)
        Me.lblDORVODOR.Name = "lblDORVODOR"
        Me.lblDORVODOR.Size = New System.Drawing.Size(100, 16)
        Me.lblDORVODOR.TabIndex = 0
        Me.lblDORVODOR.Text = "DFM Gateway"
        '
        'cmbDORVODOR
        '
        Me.cmbDORVODOR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDORVODOR.Location = New System.Drawing.Point(116, 12)
        Me.cmbDORVODOR.Name = "cmbDORVODOR"
        Me.cmbDORVODOR.Size = New System.Drawing.Size(280, 21)
        Me.cmbDORVODOR.TabIndex = 1
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(116, 40)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(88, 21)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "Add..."
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(212, 40)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(88, 21)
        Me.btnEdit.TabIndex = 3
        Me.btnEdit.Text = "Edit..."
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(308, 40)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(88, 21)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "Delete"
        '
        'lblLANLAREL
        '
        Me.lblLANLAREL.BackColor = System.Drawing.Color.Transparent
        Me.lblLANLAREL.Location = New System.Drawing.Point(12, 80)
        Me.lblLANLAREL.Name = "lblLANLAREL"
        Me.lblLANLAREL.Size = New System.Drawing.Size(100, 16)
        Me.lblLANLAREL.TabIndex = 5
        Me.lblLANLAREL.Text = "LANLAREL Server"
        '
        'cmbLANLAREL
        '
        Me.cmbLANLAREL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLANLAREL.Location = New System.Drawing.Point(116, 76)
        Me.cmbLANLAREL.Name = "cmbLANLAREL"
        Me.cmbLANLAREL.Size = New System.Drawing.Size(280, 21)
        Me.cmbLANLAREL.TabIndex = 6
        '
        'btnTestConnection
        '
        Me.btnTestConnection.Location = New System.Drawing.Point(116, 104)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Size = New System.Drawing.Size(184, 21)
        Me.btnTestConnection.TabIndex = 7
        Me.btnTestConnection.Text = "Test Connection / Get Servers"
        '
        'btnOK
        '
        Me.btnOK.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Blue
        Me.btnOK.Location = New System.Drawing.Point(212, 144)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 21)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(308, 144)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 21)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        '
        'frmManageSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(412, 180)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnTestConnection)
        Me.Controls.Add(Me.cmbLANLAREL)
        Me.Controls.Add(Me.lblLANLAREL)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.cmbDORVODOR)
        Me.Controls.Add(Me.lblDORVODOR)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmManageSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Environment Settings"
        Me.ResumeLayout(False)

    End Sub
End Class
