Public Class dlgProperties

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

    Private myTabRect As RectangleF
    Private myTabArea As RectangleF
    Private colData As New Collection
    Private iPixelsColumn1 As Integer
    Private iPixelsColumn2 As Integer

    Private Class PropertyNameValuePair
        ' Create Read-only properties for Name and Value, as Values are not modified
        ' in this dialog; just used for settings display.

        Public ReadOnly Property Name() As String
            Get
                Return myName
            End Get
        End Property
        Public ReadOnly Property Value() As String
            Get
                Return myValue
            End Get
        End Property

        Private myName As String
        Private myValue As String

        Public Sub New(ByVal Name As String, ByVal Value As String)
            myName = Name
            myValue = Value
        End Sub
    End Class

    Public Sub AddSetting(ByVal KeyPropertyName As String, ByVal PropertyValue As String)
        ' Rows are drawn in the order they are added, and a repeated name is drawn again.
        colData.Add(New PropertyNameValuePair(KeyPropertyName, PropertyValue))
    End Sub

    Public Property PixelsColumn1() As Integer
        Get
            Return iPixelsColumn1
        End Get
        Set(ByVal Value As Integer)
            iPixelsColumn1 = Value
        End Set
    End Property
    Public Property PixelsColumn2() As Integer
        Get
            Return iPixelsColumn2
        End Get
        Set(ByVal Value As Integer)
            iPixelsColumn2 = Value
        End Set
    End Property

    Private Sub OnDrawItem(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim bkPen As New Pen(Me.BackColor)
        Dim R As New RectangleF
        Dim brhTabBack As Brush = New SolidBrush(Color.White)
        Dim brhTabRect As Brush = New SolidBrush(ColorTranslator.FromOle(&H66667E))
        Dim brhText As Brush = New SolidBrush(Me.ForeColor)

        'Draw tab (rectangle labeled General)
        g.FillRectangle(brhTabRect, myTabRect.X - 1, myTabRect.Y - 1, myTabRect.Width + 2, myTabRect.Height + 2)
        ' These fills are 1 pixel larger on each side, so the white fills drawn after them leave a
        ' 1-pixel border.
        g.FillRectangle(brhTabRect, myTabArea.X - 1, myTabArea.Y - 1, myTabArea.Width + 2, myTabArea.Height + 2)

        'draw white backdrop
        g.FillRectangle(brhTabBack, myTabRect)
        g.FillRectangle(brhTabBack, myTabArea)
        g.DrawString("General", Me.Font, brhText, 12, 9)

        'Now for settings text/values:
        'There is no current support for toggling display values, so existing values
        'are shown in 2 columns, Name and Value.
        Dim i As Integer
        Dim filter As PropertyNameValuePair

        ' The Collection is 1-based, so the first row has i = 1 and sits at y = 31 rather than at
        ' the header text.
        For i = 1 To colData.Count
            filter = colData(i)
            ' Only a value of exactly "-" makes a divider, and its name is never drawn.
            If filter.Value = "-" Then
                'instead draw spacer line
                g.DrawLine(bkPen, iPixelsColumn1, (i * 16 + 23), myTabArea.Width - iPixelsColumn1 + myTabArea.X, (i * 16 + 23))
            Else
                'draw text
                R.X = iPixelsColumn1
                ' Rows are 16 pixels apart and 15 pixels high, which leaves a 1-pixel gap between
                ' them.
                R.Y = 15 + (i * 16)
                R.Width = iPixelsColumn2
                R.Height = 15
                g.DrawString(filter.Name & ":", Me.Font, brhText, R)

                R.X = iPixelsColumn2
                R.Y = 15 + (i * 16)
                R.Width = myTabArea.Width - iPixelsColumn2 + 10
                R.Height = 15

                g.DrawString(filter.Value, Me.Font, brhText, R)
            End If
        Next

        g = Nothing
        bkPen.Dispose()
        brhTabBack.Dispose()
        brhTabRect.Dispose()
        brhText.Dispose()
        filter = Nothing
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Closing a modal dialog does not dispose it, so its added settings are still there if it is
        ' shown again.
        Me.Close()
    End Sub

    Private Sub dlgProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        DFMcore.DFM_Core.Functions.UI.ValidateFormPosition(Me)
    End Sub
End Class
