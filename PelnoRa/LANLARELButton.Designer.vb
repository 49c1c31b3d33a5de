Partial Class LANLARELButton
    Inherits System.Windows.Forms.Button

    'LANLARELButton overrides dispose to clean up the component list.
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

    Friend WithEvents picBlueDefault As System.Windows.Forms.PictureBox
    Friend WithEvents picBlueActive As System.Windows.Forms.PictureBox
    Friend WithEvents picGrayDefault As System.Windows.Forms.PictureBox
    Friend WithEvents picGrayActive As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PelnoRa.LANLARELButton))
        Me.picBlueDefault = New System.Windows.Forms.PictureBox
        Me.picBlueActive = New System.Windows.Forms.PictureBox
        Me.picGrayDefault = New System.Windows.Forms.PictureBox
        Me.picGrayActive = New System.Windows.Forms.PictureBox
        '
        'picBlueDefault
        '
        Me.picBlueDefault.Image = CType(resources.GetObject("picBlueDefault.Image"), System.Drawing.Image)
        Me.picBlueDefault.Location = New System.Drawing.Point(12, 25)
        Me.picBlueDefault.Name = "picBlueDefault"
        Me.picBlueDefault.Size = New System.Drawing.Size(90, 21)
        Me.picBlueDefault.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBlueDefault.TabIndex = 0
        Me.picBlueDefault.TabStop = False
        '
        'picBlueActive
        '
        Me.picBlueActive.Image = CType(resources.GetObject("picBlueActive.Image"), System.Drawing.Image)
        Me.picBlueActive.Location = New System.Drawing.Point(135, 25)
        Me.picBlueActive.Name = "picBlueActive"
        Me.picBlueActive.Size = New System.Drawing.Size(90, 21)
        Me.picBlueActive.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBlueActive.TabIndex = 0
        Me.picBlueActive.TabStop = False
        '
        'picGrayDefault
        '
        Me.picGrayDefault.Image = CType(resources.GetObject("picGrayDefault.Image"), System.Drawing.Image)
        Me.picGrayDefault.Location = New System.Drawing.Point(252, 25)
        Me.picGrayDefault.Name = "picGrayDefault"
        Me.picGrayDefault.Size = New System.Drawing.Size(90, 21)
        Me.picGrayDefault.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picGrayDefault.TabIndex = 0
        Me.picGrayDefault.TabStop = False
        '
        'picGrayActive
        '
        Me.picGrayActive.Image = CType(resources.GetObject("picGrayActive.Image"), System.Drawing.Image)
        Me.picGrayActive.Location = New System.Drawing.Point(376, 25)
        Me.picGrayActive.Name = "picGrayActive"
        Me.picGrayActive.Size = New System.Drawing.Size(90, 21)
        Me.picGrayActive.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picGrayActive.TabIndex = 0
        Me.picGrayActive.TabStop = False
        '
        'LANLARELButton
        '
        Me.Size = New System.Drawing.Size(90, 21)

    End Sub

End Class
