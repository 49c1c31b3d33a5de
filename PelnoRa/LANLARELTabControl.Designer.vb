Partial Class LANLARELTabControl
    Inherits System.Windows.Forms.TabControl

    'LANLARELTabControl overrides dispose to clean up the component list.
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

    Friend WithEvents picBackground As System.Windows.Forms.PictureBox
    Friend WithEvents picTabLine As System.Windows.Forms.PictureBox
    Friend WithEvents picBlueTab As System.Windows.Forms.PictureBox
    Friend WithEvents picGrayTab As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LANLARELTabControl))
        Me.picBackground = New System.Windows.Forms.PictureBox
        Me.picTabLine = New System.Windows.Forms.PictureBox
        Me.picBlueTab = New System.Windows.Forms.PictureBox
        Me.picGrayTab = New System.Windows.Forms.PictureBox
        '
        'picBackground
        '
        Me.picBackground.Image = CType(resources.GetObject("picBackground.Image"), System.Drawing.Bitmap)
        Me.picBackground.Location = New System.Drawing.Point(339, 13)
        Me.picBackground.Name = "picBackground"
        Me.picBackground.TabIndex = 0
        Me.picBackground.TabStop = False
        '
        'picTabLine
        '
        Me.picTabLine.Image = CType(resources.GetObject("picTabLine.Image"), System.Drawing.Bitmap)
        Me.picTabLine.Location = New System.Drawing.Point(20, 12)
        Me.picTabLine.Name = "picTabLine"
        Me.picTabLine.TabIndex = 0
        Me.picTabLine.TabStop = False
        '
        'picBlueTab
        '
        Me.picBlueTab.Image = CType(resources.GetObject("picBlueTab.Image"), System.Drawing.Bitmap)
        Me.picBlueTab.Location = New System.Drawing.Point(125, 12)
        Me.picBlueTab.Name = "picBlueTab"
        Me.picBlueTab.TabIndex = 0
        Me.picBlueTab.TabStop = False
        '
        'picGrayTab
        '
        Me.picGrayTab.Image = CType(resources.GetObject("picGrayTab.Image"), System.Drawing.Bitmap)
        Me.picGrayTab.Location = New System.Drawing.Point(235, 12)
        Me.picGrayTab.Name = "picGrayTab"
        Me.picGrayTab.Size = New System.Drawing.Size(91, 23)
        Me.picGrayTab.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picGrayTab.TabIndex = 0
        Me.picGrayTab.TabStop = False

    End Sub

End Class
