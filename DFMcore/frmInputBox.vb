''' <summary>
''' One-line text prompt for DFM_Functions.ShowInputBox. ReturnValue is the text on OK and ""
''' on Cancel or when the form is closed.
''' </summary>
Public Class frmInputBox

    Private sReturnValue As String = ""
    Private bEnterTextAsPassword As Boolean = False
    Private bLowTextAlignment As Boolean = False

    Public ReadOnly Property ReturnValue() As String
        Get
            Return sReturnValue
        End Get
    End Property

    ''' <summary>
    ''' Masks the typed text.
    ''' </summary>
    Public Property EnterTextAsPassword() As Boolean
        Get
            Return bEnterTextAsPassword
        End Get
        Set(ByVal Value As Boolean)
            bEnterTextAsPassword = Value
            txtResponse.UseSystemPasswordChar = Value
        End Set
    End Property

    ''' <summary>
    ''' Gives a long prompt more room: the prompt takes the full width and the text box sits
    ''' below it, under the buttons.
    ''' </summary>
    Public Property LowTextAlignment() As Boolean
        Get
            Return bLowTextAlignment
        End Get
        Set(ByVal Value As Boolean)
            bLowTextAlignment = Value
            If Value Then
                lblPrompt.Height = 120
                txtResponse.Top = lblPrompt.Bottom + 8
                Me.ClientSize = New Size(Me.ClientSize.Width, txtResponse.Bottom + 12)
            End If
        End Set
    End Property

    Private Sub frmInputBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
        txtResponse.SelectAll()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        sReturnValue = txtResponse.Text
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        sReturnValue = ""
        Me.Close()
    End Sub

End Class
