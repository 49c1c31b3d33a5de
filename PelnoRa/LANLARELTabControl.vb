''' <summary>
''' TabControl raises DrawItem, handled below, only when DrawMode is an owner-draw mode.
''' </summary>
Public Class LANLARELTabControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.ResizeRedraw = True
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

    End Sub

    Private mblnLANLARELDrawBackground As Boolean = True
    <System.ComponentModel.Browsable(True)> <System.ComponentModel.Category("LANLAREL")> <System.ComponentModel.DefaultValue(True)> _
        Public Property LANLARELDrawBackground() As Boolean
        Get
            Return mblnLANLARELDrawBackground
        End Get
        Set(ByVal Value As Boolean)
            If Not mblnLANLARELDrawBackground = Value Then
                mblnLANLARELDrawBackground = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private mBackColor As Color = SystemColors.Control
    <System.ComponentModel.Browsable(True)> <System.ComponentModel.Category("LANLAREL")> Public Property LANLARELBackColor() As Color
        Get
            Return mBackColor
        End Get
        Set(ByVal Value As Color)
            If Not mBackColor.Equals(Value) Then
                mBackColor = Value
                Me.Invalidate()
            End If

        End Set
    End Property

    Private Sub LANLARELTabControl_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Me.DrawItem
        'get the tab name
        Dim strText As String = Me.TabPages(e.Index).Text.Trim
        Dim brushText As Brush = New SolidBrush(Me.ForeColor)
        Dim sfoText As New StringFormat()
        Dim fonText As Font
        Dim gfxTabBack As Graphics

        'center align text in control 
        sfoText.Alignment = StringAlignment.Center
        sfoText.LineAlignment = StringAlignment.Center

        ' This matches whenever the state includes Selected, even combined with other flags
        ' such as Focus.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            'Draw the tab background using the selected image name tab
            e.Graphics.DrawImage(picBlueTab.Image, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            'create font for when tab selected 
            fonText = New Font(Me.Font, FontStyle.Bold)
        Else    ' State does not include DrawItemState.Selected
            'Draw the tab background using the gray image (for inactive tabs)
            e.Graphics.DrawImage(picGrayTab.Image, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            'create font for when tab NOT selected 
            fonText = New Font(Me.Font, Me.Font.Style)

        End If
        'now display the tab name in rectangle and alignment 
        e.Graphics.DrawString(strText, fonText, brushText, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height), sfoText)
        e.DrawFocusRectangle()

        'MUST now draw background over full width of form
        gfxTabBack = Me.CreateGraphics
        ' The strip is drawn once per pass, starting 2 pixels past the last tab's right edge.
        If e.Index = Me.TabCount - 1 Then 'at the last tab - draw back across the entire control width 
            If mblnLANLARELDrawBackground = True Then
                ' A 100 by 19 slice is stretched over twice the control width, so the strip
                ' reaches the right edge wherever the last tab ends. The height of 19 stops where
                ' the tab line begins.
                gfxTabBack.DrawImage(Me.picBackground.Image, New RectangleF(e.Bounds.X + e.Bounds.Width + 2, 0, Me.Width * 2, 19), New RectangleF(0, 0, 100, 19), GraphicsUnit.Pixel)
            Else
                Using brushBack As New SolidBrush(Me.LANLARELBackColor)
                    gfxTabBack.FillRectangle(brushBack, New RectangleF(e.Bounds.X + e.Bounds.Width + 2, 0, Me.Width * 2, 19))
                End Using
            End If
        End If

        'now add tabline
        gfxTabBack.DrawImage(picTabLine.Image, New RectangleF(0, 19, Me.Width, 3))

        gfxTabBack.Dispose()
        fonText.Dispose()
        sfoText.Dispose()
        brushText.Dispose()

    End Sub
End Class
