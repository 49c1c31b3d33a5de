Imports System.Windows.Forms

Friend Class frmShowAlert

    Private Const mciFudge As Integer = 4

#Region "Class Properties"

    ' Determines which button has the initial focus.
    ' Specify 1, 2, or 3.
    Private iDefaultButton As Integer = 1
    ''' <summary>
    ''' This is read on first activation, so set it before showing the form.
    ''' </summary>
    Public Property DefaultButton() As Integer
        Get
            Return iDefaultButton
        End Get
        Set(ByVal Value As Integer)
            iDefaultButton = Value
        End Set
    End Property

    ' If > 0 use for the user FormWidth override
    ' otherwise off
    Private iFormWidth As Integer = 0
    Public Property FormWidth() As Integer
        Get
            Return iFormWidth
        End Get
        Set(ByVal Value As Integer)
            iFormWidth = Value
        End Set
    End Property

    ' Text of the button that was clicked.
    Private sReturnValue As String = ""
    Public Property ReturnValue() As String
        Get
            Return sReturnValue
        End Get
        Set(ByVal Value As String)
            sReturnValue = Value
        End Set
    End Property

#End Region

#Region "Private Methods"

    '''*******************************************************************************************
    ''' <summary>
    ''' Place the various buttons on the form based on what buttons are visible/used.
    ''' Buttons are centered to the form.
    ''' </summary>
    Private Sub PlaceButtons()

        ' If the button names are not supplied supply default names.
        If btn1.Text = "" Then btn1.Text = "OK"

        ' If any button is not used make it invisible.
        If btn2.Text = "" Then btn2.Visible = False
        ' Hidden buttons are never shown again here and drop out of the total width and centring.
        If btn3.Text = "" Then btn3.Visible = False

        ' Calculate the total width of the buttons.
        Dim iTotalButtonWidth As Integer
        iTotalButtonWidth = btn1.Width

        If btn2.Visible Then
            iTotalButtonWidth += btn2.Width
        End If

        If btn3.Visible Then
            iTotalButtonWidth += btn3.Width
        End If

        ' Determine and set the form's width.
        If Me.Width < iTotalButtonWidth Then
            ' The form only grows here, with 40 px around the buttons.
            Me.Width = iTotalButtonWidth + 40
        End If

        ' Center the buttons to the form.
        If btn2.Visible Or btn3.Visible Then
            ' Slack is the width left after the buttons, and with two or three buttons the left
            ' margin gets 40% of it. With width 348 and three 90-px buttons the slack is 78, so
            ' btn1 starts at 31.
            btn1.Left = CInt(((GetMDIScaleWidth(Me) - iTotalButtonWidth) / 2) * 0.8)
        Else
            btn1.Left = CInt((GetMDIScaleWidth(Me) - iTotalButtonWidth) / 2)
        End If
        If btn2.Visible Then
            ' Each gap is a quarter of the left margin, or 10% of the slack, so three buttons
            ' leave equal margins: 31 + 90 + 7.75 puts btn2 near 129.
            btn2.Left = btn1.Left + btn1.Width + (btn1.Left * 1.25 * 0.2)
        End If

        If btn2.Visible Then
            btn3.Left = btn2.Left + btn2.Width + (btn1.Left * 1.25 * 0.2)
        Else
            ' With btn2 hidden the single gap doubles to 20% of the slack, keeping btn1 and btn3
            ' centred as a pair.
            btn3.Left = btn1.Left + btn1.Width + (btn1.Left * 1.25 * 0.4)
        End If
        If Not btn2.Visible And Not btn3.Visible Then
            ' Only a lone button becomes the Esc target, so Esc returns its caption; with more
            ' buttons nothing here handles Esc.
            Me.CancelButton = btn1
        End If
    End Sub

    '''*******************************************************************************************
    ''' <summary>
    ''' Sets the button width based on the maximum text width.
    ''' </summary>
    ''' <remarks>
    ''' You can call this function from outside the class.
    ''' </remarks>
    Public Sub SetButtonWidth()
        ' Set the button width based on the maximum text width.

        Dim oGrfx As Drawing.Graphics
        Dim iTextWidth As Integer
        Dim iFudge As Integer = 20

        oGrfx = btn1.CreateGraphics
        iTextWidth = CInt(oGrfx.MeasureString(btn1.Text, btn1.Font).Width)
        oGrfx.Dispose()
        ' This adds 20 px to the measured caption, so a 50-px caption gives a 70-px button and an
        ' empty one gives 20.
        btn1.Width = iTextWidth + iFudge

        oGrfx = btn2.CreateGraphics
        iTextWidth = CInt(oGrfx.MeasureString(btn2.Text, btn2.Font).Width)
        oGrfx.Dispose()
        btn2.Width = iTextWidth + iFudge

        oGrfx = btn3.CreateGraphics
        iTextWidth = CInt(oGrfx.MeasureString(btn3.Text, btn3.Font).Width)
        oGrfx.Dispose()
        btn3.Width = iTextWidth + iFudge

    End Sub

#End Region

#Region "Overloaded Methods"

    Private Function GetMDIScaleHeight(ByVal mdi As Windows.Forms.Form) As Integer
        'Returns the height of the given MDI parent's client area
        'less any docked controls
        Dim ctrl As Windows.Forms.Control
        With mdi
            GetMDIScaleHeight = .ClientSize.Height
            For Each ctrl In .Controls
                With ctrl
                    If .GetContainerControl Is mdi Then
                        If (.Dock = Windows.Forms.DockStyle.Top) _
                        Or (.Dock = Windows.Forms.DockStyle.Bottom) Then
                            GetMDIScaleHeight = _
                            GetMDIScaleHeight - .Size.Height
                        End If
                    End If
                End With
            Next
        End With
        GetMDIScaleHeight = GetMDIScaleHeight - 4
    End Function

    Private Function GetMDIScaleWidth(ByVal mdi As Windows.Forms.Form) As Integer
        'Returns the width of the given MDI parent's client area
        'less any docked controls
        Dim ctrl As Windows.Forms.Control
        With mdi
            ' This is the client width less controls docked left or right directly on the form,
            ' less 4. The designer's 352 gives 348.
            GetMDIScaleWidth = .ClientSize.Width
            For Each ctrl In .Controls
                With ctrl
                    If .GetContainerControl Is mdi Then
                        If (.Dock = Windows.Forms.DockStyle.Left) _
                        Or (.Dock = Windows.Forms.DockStyle.Right) Then
                            GetMDIScaleWidth = _
                            GetMDIScaleWidth - .Size.Width
                        End If
                    End If
                End With
            Next
        End With
        GetMDIScaleWidth = GetMDIScaleWidth - 4
    End Function

#End Region

#Region "Class Events"

    ' Size the form to its text and place the buttons.
    Private Sub frmShowAlert_Load(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles MyBase.Load

        Dim oGrfx As Drawing.Graphics
        oGrfx = txtPrompt.CreateGraphics


        Dim lTop As Integer
        Const lFudge As Integer = 16
        Dim lScale As Integer
        Dim iTextWidth As Integer

        ' Don't make the text box wider than the screen.
        Dim p As New System.Drawing.Point(Me.Left, Me.Top)
        Dim scr As System.Windows.Forms.Screen = System.Windows.Forms.Screen.FromPoint(p)

        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        ' If FormWidth is not 0 then check it for validity, otherwise
        ' calculate the FormWidth
        If FormWidth > 0 Then
            ' A FormWidth override is capped at 80% of the working area. Anything under 320 makes
            ' the text box 320 wide plus the form's frame.
            If FormWidth > scr.WorkingArea.Width * 0.8 Then
                Me.Width = CInt(scr.WorkingArea.Width * 0.8)
            ElseIf FormWidth < 320 Then
                Me.Width = 320 + (Me.Width - txtPrompt.Width)
            Else
                Me.Width = FormWidth
            End If
        Else

            ' This is measured as one unwrapped line and capped at half the working area, so long
            ' text wraps instead of widening the form.
            iTextWidth = CInt(oGrfx.MeasureString(txtPrompt.Text, _
                                txtPrompt.Font).Width)
            If iTextWidth > scr.WorkingArea.Width * 0.5 Then
                Me.Width = CInt(scr.WorkingArea.Width * 0.5)
            ElseIf iTextWidth < 320 Then
                Me.Width = 320 + (Me.Width - txtPrompt.Width)
            Else
                Me.Width = iTextWidth + Me.Width - txtPrompt.Width
            End If

        End If

        ' Set the buttons the best we can now...
        SetButtonWidth()
        ' Button widths must be set first, since placement centres on them.
        PlaceButtons()


        ' Don't let the box be taller than the screen.
        ' Get the size of the non-visible area at the bottom of the form's client area.
        lScale = Me.Height - txtPrompt.Height + lFudge

        ' Add in the height of the text measured with the current font and text box's
        ' client area width.

        lTop = CInt(oGrfx.MeasureString(txtPrompt.Text, txtPrompt.Font, txtPrompt.Width).Height + lScale)
        oGrfx.Dispose()

        ' Make window that big unless it's too big for the screen.
        If lTop < scr.WorkingArea.Height * 0.8 Then
            ' Height is measured after the width is settled, because the text wraps at the text
            ' box width, which follows the form through its anchors.
            Me.Height = lTop
            txtPrompt.ScrollBars = ScrollBars.None
        Else
            ' Too big, make it a window.
            Me.Height = CInt(scr.WorkingArea.Height * 0.8)
            ' Text that is too tall is capped at 80% of the working area height, fixed at 480 wide
            ' and given a vertical scroll bar.
            Me.Width = 480
            txtPrompt.ScrollBars = ScrollBars.Vertical
        End If

        Me.CenterToParent()
        ' This runs last so it sees the final size and centred position.
        DFM_Core.Functions.UI.ValidateFormPosition(Me)


    End Sub

    Private Sub frmShowAlert_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Every size change, including those made in Load, recentres the buttons.
        PlaceButtons()
        DFM_Core.Functions.UI.SetTextBoxVerticalScrollBar(txtPrompt)
    End Sub

    ' Determine which button was clicked by its text, and return that text
    ' to the calling procedure.
    Private Sub btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.Click
        ReturnValue = btn1.Text
        ' Closing a modal dialog does not dispose it, so ReturnValue stays readable by the caller.
        ' Duplicate captions cannot be told apart.
        Me.Close()
    End Sub
    Private Sub btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2.Click
        ReturnValue = btn2.Text
        Me.Close()
    End Sub
    Private Sub btn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn3.Click
        ReturnValue = btn3.Text
        Me.Close()
    End Sub

    ' Determine which button should get the default focus.
    Private Sub frmShowAlert_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Tag is a run-once flag, because Activated fires each time the form regains focus. A Tag
        ' set by the caller skips the default button entirely.
        If CStr(Me.Tag) = "" Then

            ' Values other than 1, 2 or 3 leave no button focused or highlighted. nrmBackColor
            ' marks the default against the fraBackColor the designer gives the others.
            Select Case DefaultButton
                Case 1
                    btn1.Focus()
                    btn1.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.nrmBackColor
                Case 2
                    btn2.Focus()
                    btn2.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.nrmBackColor
                Case 3
                    btn3.Focus()
                    btn3.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.nrmBackColor
            End Select

            Me.Tag = "something"
        End If
    End Sub

    ' Ctrl+wheel changes the text box font size.
    Private Sub frmShowAlert_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel

        If My.Computer.Keyboard.CtrlKeyDown = True Then
            ' A positive delta grows the font one unit while under 100; otherwise it shrinks one
            ' unit while above 1.
            If e.Delta > 1 AndAlso Me.txtPrompt.Font.Size < 100 Then
                Me.txtPrompt.Font = New Drawing.Font(txtPrompt.Font.FontFamily, txtPrompt.Font.Size + 1, txtPrompt.Font.Style, txtPrompt.Font.Unit)
                DFM_Core.Functions.UI.SetTextBoxVerticalScrollBar(txtPrompt)
            ElseIf Me.txtPrompt.Font.Size > 1 Then
                Me.txtPrompt.Font = New Drawing.Font(txtPrompt.Font.FontFamily, txtPrompt.Font.Size - 1, txtPrompt.Font.Style, txtPrompt.Font.Unit)
                DFM_Core.Functions.UI.SetTextBoxVerticalScrollBar(txtPrompt)
            End If
        End If

    End Sub

#End Region

End Class
