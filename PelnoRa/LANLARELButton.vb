''' <summary>
''' The button draws itself from one of four embedded images, picked by ColorMode and by whether the
''' mouse is over it.
''' </summary>
<System.ComponentModel.DefaultProperty("Text")> Public Class LANLARELButton

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.ResizeRedraw = True
        ' This must come before BackColor is set to Transparent, which Windows Forms rejects
        ' unless this style is on.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
        Font = New Font("Arial", 8, FontStyle.Bold)
    End Sub

    Private mblnIsMouseOver As Boolean
    Private mblnOffsetText As Boolean
    Private mblnHasFocus As Boolean
    Private mblnEnabled As Boolean = True

    Public Enum ColorModeEnum As Integer
        Blue = 0
        Grey = 1
        ' Modes the designers name. Only Blue and Grey have images; Gray is Grey's other
        ' spelling, and the setter ignores the rest, so those buttons keep their mode.
        Gray = 1
        White = 2
        Normal = 3
        Cancel = 4
        DrawingAndDesign = 5
        Signify = 6
        Microsoft = 7
        Standard = 8
        SystemColors = 9
        Warning = 10
        Highlight = 11
        Info = 12
        LANLAREL = 13
        Regular = 14
        nrmBackColor = 15
        fraBackColor = 16
        StandardColor = 17
        [Default] = 18
        Critical = 19
        GreenIE = 20
        Invert = 21
        LANLAREL_Ok = 22
        LANLAREL_Cancel = 23
        LightBlue = 24
        Colors = 25
        Caption = 26
        Submit = 27
        DrawingPrintColor = 28
    End Enum
    Private mintColorMode As ColorModeEnum = ColorModeEnum.Grey
    ''' <summary>
    ''' The default Grey matches the field's initial value. Keep them in step so the designer omits the
    ''' property when it is unchanged.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(ColorModeEnum), "Grey")> Public Property ColorMode() As ColorModeEnum
        Get
            Return mintColorMode
        End Get
        Set(ByVal Value As ColorModeEnum)
            ' Any other integer cast to the enum is ignored and the mode stays as it was.
            If Value = ColorModeEnum.Blue Or Value = ColorModeEnum.Grey Then
                mintColorMode = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        mblnHasFocus = True
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        mblnHasFocus = False
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        mblnOffsetText = True   'offset to give illusion of 3d depth
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' Refresh paints at once, so the raised look is on screen before Click handlers run.
        mblnOffsetText = False
        Me.Refresh()
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        mblnOffsetText = False
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        mblnIsMouseOver = True
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        mblnIsMouseOver = False
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Call OnPaintBackground.
        Me.InvokePaintBackground(Me, e)

        Dim sfoText As New StringFormat()
        Dim brushText As New SolidBrush(Me.ForeColor)
        Dim rect As RectangleF

        'set initial draw area
        rect = New RectangleF(0, 0, Me.Width, Me.Height)

        'draw background

        If mblnIsMouseOver = True Then
            If mintColorMode = ColorModeEnum.Blue Then
                ' Background images are stretched to the full control size.
                e.Graphics.DrawImage(picBlueActive.Image, rect)
            Else    'grey mode
                e.Graphics.DrawImage(picGrayActive.Image, rect)
            End If
        Else    'mouse is not over button
            If mintColorMode = ColorModeEnum.Blue Then
                e.Graphics.DrawImage(picBlueDefault.Image, rect)
            Else    'grey mode
                e.Graphics.DrawImage(picGrayDefault.Image, rect)
            End If
        End If

        'draw the assigned image 
        If Me.Image IsNot Nothing Then
            Dim intTop As Integer
            Dim intLeft As Integer
            If Me.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter Then
                ' These are integer halves; for example, width 90 and image width 16 give left 37.
                intLeft = (Me.Width - Me.Image.Width) \ 2
                intTop = (Me.Height - Me.Image.Height) \ 2
            Else    'MiddleLeft (default)
                ' Any alignment other than MiddleCenter is drawn 6 pixels from the left edge.
                intLeft = 6
                intTop = (Me.Height - Me.Image.Height) \ 2
            End If

            If Me.Enabled = True Then
                e.Graphics.DrawImage(Me.Image, intLeft, intTop)
            Else
                'for disabled controls display image in disabled state 
                ControlPaint.DrawImageDisabled(e.Graphics, Me.Image, intLeft, intTop, System.Drawing.Color.Transparent)

            End If
            ' The text area starts 6 pixels after the image width and loses 12 pixels of width.
            ' For example, width 90 and image 16 give X 22 and width 62. This applies whichever
            ' alignment was used.
            rect = New RectangleF(Me.Image.Width + 6, 0, Me.Width - Me.Image.Width - 12, Me.Height)
        End If

        'center align text in control 
        sfoText.Alignment = StringAlignment.Center
        sfoText.LineAlignment = StringAlignment.Center

        'offset name in rectangle for depth effect if down
        If mblnOffsetText = True Then
            ' This shifts 3 pixels right and down and shrinks by 3, so the right and bottom edges
            ' stay put.
            rect = New RectangleF(rect.X + 3, rect.Y + 3, rect.Width - 3, rect.Height - 3)

        End If

        'now display the string in rectangle and alignment 
        If Me.Enabled = False Then
            brushText.Color = Color.Gray
        End If

        e.Graphics.DrawString(Me.Text, Me.Font, brushText, rect, sfoText)
        brushText.Dispose()
        sfoText.Dispose()

        'If has focus paint dots around text (offset button size to show)
        If mblnHasFocus = True Then
            Dim pen As New Pen(Color.Black)
            pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            ' The insets are 9 left, 3 top, 9 right and 4 bottom. At 90 by 21 this gives a 72 by
            ' 14 rectangle at (9, 3).
            e.Graphics.DrawRectangle(pen, 9, 3, Me.Width - 9 - 9, Me.Height - 3 - 4)
            pen.Dispose()
        End If

    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Space mirrors the mouse press, so keyboard activation shows the same depth effect.
        If e.KeyCode = Keys.Space Then
            mblnOffsetText = True   'offset to give illusion of 3d depth
            Me.Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        If e.KeyCode = Keys.Space Then
            mblnOffsetText = False
            Me.Invalidate()
        End If

    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            ' Invalidate is needed because the text is drawn in OnPaint.
            Me.Invalidate()
        End Set
    End Property

End Class
