' Stand-in for the DevExpress WinForms control library (DevExpress.Utils part), written from the
' callers in DFMcore, GarraRio and GarviTo. It is not the DevExpress library: only the members those callers
' use, doing plain Windows Forms work.

Imports System.Drawing.Drawing2D

Namespace DevExpress.Utils

    Public Enum FormatType
        None = 0
        Numeric = 1
        DateTime = 2
        Custom = 3
    End Enum

    Public Enum HorzAlignment
        [Default] = 0
        Near = 1
        Center = 2
        Far = 3
    End Enum

    Public Enum VertAlignment
        [Default] = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum

    <Flags()> Public Enum StyleOptions
        None = 0
        StyleEnabled = 1
    End Enum

    ''' <summary>
    ''' Where a hint appears relative to the point passed to ShowHint. DFMcore passes CType(3, ...)
    ''' and GarraRio passes BottomRight for the same kind of hint, so 3 is BottomRight.
    ''' </summary>
    Public Enum ToolTipLocation
        [Default] = 0
        BottomLeft = 1
        BottomCenter = 2
        BottomRight = 3
        TopLeft = 4
        TopCenter = 5
        TopRight = 6
    End Enum

    ''' <summary>
    ''' How a column shows its values: a DateTime or Numeric value is written with FormatString.
    ''' </summary>
    Public Class FormatInfo
        Private eFormatType As FormatType = FormatType.None
        Private sFormatString As String = ""

        Public Property FormatType() As FormatType
            Get
                Return eFormatType
            End Get
            Set(ByVal Value As FormatType)
                eFormatType = Value
            End Set
        End Property

        Public Property FormatString() As String
            Get
                Return sFormatString
            End Get
            Set(ByVal Value As String)
                sFormatString = Value
            End Set
        End Property

        Public Function GetDisplayText(ByVal oValue As Object) As String
            If oValue Is Nothing OrElse oValue Is DBNull.Value Then Return ""
            If eFormatType <> FormatType.None AndAlso sFormatString <> "" AndAlso TypeOf oValue Is IFormattable Then
                Return CType(oValue, IFormattable).ToString(sFormatString, Nothing)
            End If
            Return oValue.ToString()
        End Function
    End Class

    Public Class TextOptions
        Private eHAlignment As HorzAlignment = HorzAlignment.Default
        Private eVAlignment As VertAlignment = VertAlignment.Default

        Public Property HAlignment() As HorzAlignment
            Get
                Return eHAlignment
            End Get
            Set(ByVal Value As HorzAlignment)
                eHAlignment = Value
            End Set
        End Property

        Public Property VAlignment() As VertAlignment
            Get
                Return eVAlignment
            End Get
            Set(ByVal Value As VertAlignment)
                eVAlignment = Value
            End Set
        End Property

        ''' <summary>
        ''' Default horizontal alignment is Near and default vertical alignment is Center.
        ''' </summary>
        Public Function GetStringFormat() As StringFormat
            Dim oFormat As New StringFormat()
            Select Case eHAlignment
                Case HorzAlignment.Center : oFormat.Alignment = StringAlignment.Center
                Case HorzAlignment.Far : oFormat.Alignment = StringAlignment.Far
                Case Else : oFormat.Alignment = StringAlignment.Near
            End Select
            Select Case eVAlignment
                Case VertAlignment.Top : oFormat.LineAlignment = StringAlignment.Near
                Case VertAlignment.Bottom : oFormat.LineAlignment = StringAlignment.Far
                Case Else : oFormat.LineAlignment = StringAlignment.Center
            End Select
            oFormat.Trimming = StringTrimming.EllipsisCharacter
            Return oFormat
        End Function

        Public Sub Assign(ByVal oSource As TextOptions)
            eHAlignment = oSource.HAlignment
            eVAlignment = oSource.VAlignment
        End Sub
    End Class

    ''' <summary>
    ''' Colours and font of one painted element. An unset colour is Color.Empty and an unset font
    ''' is Nothing; the painter then uses its own default. The old Styles("...") API returns the
    ''' same objects, so Options is kept here too.
    ''' </summary>
    Public Class AppearanceObject
        Private cBackColor As Color = Color.Empty
        Private cBackColor2 As Color = Color.Empty
        Private cForeColor As Color = Color.Empty
        Private oFont As Font = Nothing
        Private eGradientMode As LinearGradientMode = LinearGradientMode.Horizontal
        Private eOptions As StyleOptions = StyleOptions.None
        Private oTextOptions As New TextOptions()

        Public Event Changed As EventHandler

        Public Property BackColor() As Color
            Get
                Return cBackColor
            End Get
            Set(ByVal Value As Color)
                cBackColor = Value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property BackColor2() As Color
            Get
                Return cBackColor2
            End Get
            Set(ByVal Value As Color)
                cBackColor2 = Value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ForeColor() As Color
            Get
                Return cForeColor
            End Get
            Set(ByVal Value As Color)
                cForeColor = Value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return oFont
            End Get
            Set(ByVal Value As Font)
                oFont = Value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property GradientMode() As LinearGradientMode
            Get
                Return eGradientMode
            End Get
            Set(ByVal Value As LinearGradientMode)
                eGradientMode = Value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Options() As StyleOptions
            Get
                Return eOptions
            End Get
            Set(ByVal Value As StyleOptions)
                eOptions = Value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public ReadOnly Property TextOptions() As TextOptions
            Get
                Return oTextOptions
            End Get
        End Property

        Public Function GetBackBrush(ByVal oCache As DevExpress.Utils.Drawing.GraphicsCache) As Brush
            Return oCache.GetSolidBrush(cBackColor)
        End Function

        Public Function GetForeBrush(ByVal oCache As DevExpress.Utils.Drawing.GraphicsCache) As Brush
            Return oCache.GetSolidBrush(cForeColor)
        End Function

        ''' <summary>
        ''' Copies every setting of oSource that is set (colour not Empty, font not Nothing).
        ''' </summary>
        Public Sub Combine(ByVal oSource As AppearanceObject)
            If oSource Is Nothing Then Exit Sub
            If Not oSource.BackColor.IsEmpty Then cBackColor = oSource.BackColor
            If Not oSource.BackColor2.IsEmpty Then cBackColor2 = oSource.BackColor2
            If Not oSource.ForeColor.IsEmpty Then cForeColor = oSource.ForeColor
            If Not oSource.Font Is Nothing Then oFont = oSource.Font
            If oSource.TextOptions.HAlignment <> HorzAlignment.Default Then oTextOptions.HAlignment = oSource.TextOptions.HAlignment
            If oSource.TextOptions.VAlignment <> VertAlignment.Default Then oTextOptions.VAlignment = oSource.TextOptions.VAlignment
        End Sub
    End Class

    ''' <summary>
    ''' Shows a hint (a bold title over the text) in a small borderless window near a screen point.
    ''' DefaultController is one shared controller, and its Appearance colours every hint it shows.
    ''' </summary>
    Public Class ToolTipController
        Private Shared oDefaultController As ToolTipController
        Private oAppearance As New AppearanceObject()
        Private frmHint As HintWindow

        Public Shared ReadOnly Property DefaultController() As ToolTipController
            Get
                If oDefaultController Is Nothing Then oDefaultController = New ToolTipController()
                Return oDefaultController
            End Get
        End Property

        Public ReadOnly Property Appearance() As AppearanceObject
            Get
                Return oAppearance
            End Get
        End Property

        Public Sub ShowHint(ByVal sText As String, ByVal sTitle As String, ByVal eLocation As ToolTipLocation, ByVal oScreenPoint As Point)
            If frmHint Is Nothing OrElse frmHint.IsDisposed Then frmHint = New HintWindow()
            frmHint.SetHint(sText, sTitle, oAppearance)
            Dim oLocation As Point
            Select Case eLocation
                Case ToolTipLocation.TopLeft : oLocation = New Point(oScreenPoint.X - frmHint.Width, oScreenPoint.Y - frmHint.Height)
                Case ToolTipLocation.TopCenter : oLocation = New Point(oScreenPoint.X - frmHint.Width \ 2, oScreenPoint.Y - frmHint.Height)
                Case ToolTipLocation.TopRight : oLocation = New Point(oScreenPoint.X, oScreenPoint.Y - frmHint.Height)
                Case ToolTipLocation.BottomLeft : oLocation = New Point(oScreenPoint.X - frmHint.Width, oScreenPoint.Y + 20)
                Case ToolTipLocation.BottomCenter : oLocation = New Point(oScreenPoint.X - frmHint.Width \ 2, oScreenPoint.Y + 20)
                Case Else : oLocation = New Point(oScreenPoint.X + 12, oScreenPoint.Y + 20)
            End Select
            frmHint.Location = oLocation
            If Not frmHint.Visible Then frmHint.Show()
            frmHint.Invalidate()
        End Sub

        Public Sub HideHint()
            If Not frmHint Is Nothing AndAlso Not frmHint.IsDisposed AndAlso frmHint.Visible Then frmHint.Hide()
        End Sub

        Private Class HintWindow
            Inherits Form

            Private sText As String = ""
            Private sTitle As String = ""
            Private oAppearance As AppearanceObject

            Public Sub New()
                Me.FormBorderStyle = FormBorderStyle.None
                Me.ShowInTaskbar = False
                Me.StartPosition = FormStartPosition.Manual
                Me.TopMost = True
                Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
            End Sub

            Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
                Get
                    Return True
                End Get
            End Property

            Public Sub SetHint(ByVal sNewText As String, ByVal sNewTitle As String, ByVal oNewAppearance As AppearanceObject)
                sText = sNewText
                sTitle = sNewTitle
                oAppearance = oNewAppearance
                Using g As Graphics = Me.CreateGraphics(), oTitleFont As Font = TitleFont
                    Dim oTitleSize As SizeF = g.MeasureString(sTitle, oTitleFont)
                    Dim oTextSize As SizeF = g.MeasureString(sText, Me.Font)
                    Me.ClientSize = New Size(CInt(Math.Max(oTitleSize.Width, oTextSize.Width)) + 10, CInt(oTitleSize.Height + oTextSize.Height) + 12)
                End Using
            End Sub

            Private ReadOnly Property TitleFont() As Font
                Get
                    Return New Font(Me.Font, FontStyle.Bold)
                End Get
            End Property

            Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
                Dim cBack As Color = If(oAppearance Is Nothing OrElse oAppearance.BackColor.IsEmpty, SystemColors.Info, oAppearance.BackColor)
                Dim cBack2 As Color = If(oAppearance Is Nothing OrElse oAppearance.BackColor2.IsEmpty, cBack, oAppearance.BackColor2)
                Dim cFore As Color = If(oAppearance Is Nothing OrElse oAppearance.ForeColor.IsEmpty, SystemColors.InfoText, oAppearance.ForeColor)
                Dim oRect As Rectangle = Me.ClientRectangle
                Using oBack As New LinearGradientBrush(oRect, cBack, cBack2, If(oAppearance Is Nothing, LinearGradientMode.Vertical, oAppearance.GradientMode))
                    e.Graphics.FillRectangle(oBack, oRect)
                End Using
                e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, oRect.Width - 1, oRect.Height - 1)
                Using oTitleFont As Font = TitleFont, oFore As New SolidBrush(cFore)
                    Dim fTitleHeight As Single = e.Graphics.MeasureString(sTitle, oTitleFont).Height
                    e.Graphics.DrawString(sTitle, oTitleFont, oFore, 5, 4)
                    e.Graphics.DrawString(sText, Me.Font, oFore, 5, 8 + fTitleHeight)
                End Using
            End Sub
        End Class
    End Class

End Namespace

Namespace DevExpress.Utils.Drawing

    ''' <summary>
    ''' The Graphics of one paint pass with the brushes and pens made during it; Dispose frees them.
    ''' </summary>
    Public Class GraphicsCache
        Implements IDisposable

        Private oGraphics As Graphics
        Private oBrushes As New Dictionary(Of Color, SolidBrush)
        Private oPens As New Dictionary(Of Color, Pen)

        Public Sub New(ByVal g As Graphics)
            oGraphics = g
        End Sub

        Public ReadOnly Property Graphics() As Graphics
            Get
                Return oGraphics
            End Get
        End Property

        Public Function GetSolidBrush(ByVal cColor As Color) As Brush
            Dim oBrush As SolidBrush = Nothing
            If Not oBrushes.TryGetValue(cColor, oBrush) Then
                oBrush = New SolidBrush(cColor)
                oBrushes.Add(cColor, oBrush)
            End If
            Return oBrush
        End Function

        ''' <summary>
        ''' Declared Friend in this stub, unlike DevExpress, where GraphicsCache.GetPen is public.
        ''' </summary>
        Friend Function GetPen(ByVal cColor As Color) As Pen
            Dim oPen As Pen = Nothing
            If Not oPens.TryGetValue(cColor, oPen) Then
                oPen = New Pen(cColor)
                oPens.Add(cColor, oPen)
            End If
            Return oPen
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each oBrush As SolidBrush In oBrushes.Values
                oBrush.Dispose()
            Next
            For Each oPen As Pen In oPens.Values
                oPen.Dispose()
            Next
            oBrushes.Clear()
            oPens.Clear()
        End Sub
    End Class

End Namespace
