Option Strict On

Imports PelnoRa

''' <summary>
''' Modal dialog for a handled error. Message, Details and FormWidth are read only in Load, so set
''' them before showing the form. "||" in either text becomes a line break.
''' </summary>
Friend Class frmShowMessage
    Inherits System.Windows.Forms.Form

#Region "Declarations, Constants, Enumerations"
    Private sMessage As String = ""
    Private sDetails As String = ""
    Private iFormWidth As Integer = 0
    ''' <summary>
    ''' Margin subtracted from the usable height and width so sized controls stay clear of the
    ''' form's bottom and right edges.
    ''' </summary>
    Private Const mciFudge As Integer = 4
#End Region


#Region " Properties "
    Public Property Message() As String
        Get
            Return Me.sMessage
        End Get
        Set(ByVal value As String)
            Me.sMessage = value
        End Set
    End Property
    Public Property Details() As String
        Get
            Return Me.sDetails
        End Get
        Set(ByVal value As String)
            Me.sDetails = value
        End Set
    End Property
    Public Property FormWidth() As Integer
        Get
            Return Me.iFormWidth
        End Get
        Set(ByVal value As Integer)
            Me.iFormWidth = value
        End Set
    End Property


#End Region

#Region " Methods "
    ''' <summary>
    ''' Client height left after removing controls docked top or bottom on this form. Example:
    ''' client height 300 with a 25 px top strip gives 300 - 25 - 4 = 271.
    ''' </summary>
    Private Function GetMDIScaleHeight(ByVal mdi As Form) As Integer
        ' Intention:    Measure MDI parent space available. 
        '               Account for docked tool bars etc.
        ' Inputs:       mdi:    Ref to MDI form (Me usually)
        ' Returns:      Z units avail.

        Dim ctl As Control
        Dim i As Integer

        i = mdi.ClientSize.Height

        For Each ctl In mdi.Controls
            With ctl
                ' Only controls whose container control is the form itself are counted.
                If .GetContainerControl Is mdi Then
                    If .Dock = DockStyle.Top Or .Dock = DockStyle.Bottom Then
                        i -= .Size.Height
                    End If
                End If
            End With
        Next ctl
        GetMDIScaleHeight = i - mciFudge

    End Function
    ''' <summary>
    ''' Width counterpart of GetMDIScaleHeight, removing controls docked left or right.
    ''' </summary>
    Private Function GetMDIScaleWidth(ByVal mdi As Form) As Integer
        ' Intention:    Measure MDI parent space available. 
        '               Account for docked tool bars etc.
        ' Inputs:       mdi:    Ref to MDI form (Me usually)
        ' Returns:      Z units avail.

        Dim ctl As Control
        Dim i As Integer

        i = mdi.ClientSize.Width

        For Each ctl In mdi.Controls
            With ctl
                If .GetContainerControl Is mdi Then
                    If .Dock = DockStyle.Left Or .Dock = DockStyle.Right Then
                        i -= .Size.Width
                    End If
                End If
            End With
        Next ctl
        GetMDIScaleWidth = i - mciFudge

    End Function
#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' btnOne is also the CancelButton, so Esc ends up here too. The form is disposed after closing
    ''' and must not be used again.
    ''' </summary>
    Private Sub btnOne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOne.Click
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' The toggle is keyed on the button text, so it must match the designer text "Details
    ''' &gt;&gt;" exactly.
    ''' </summary>
    Private Sub btnDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetails.Click

        ' Show or hide the Details of the Error Message
        If btnDetails.Text = "Details >>" Then
            Dim grMeasureText As Graphics
            Dim iRqdHeight As Integer
            Dim iTempWidth As Integer
            grMeasureText = txtDetails.CreateGraphics
            Dim scrDetails As System.Windows.Forms.Screen = System.Windows.Forms.Screen.FromPoint(New Point(Me.Left, Me.Top))

            ' Unwrapped width of the details. Wide text is capped at 70% of the working area.
            ' Narrower text that still overflows widens the form by the overflow plus 10 px,
            ' keeping the current margin around txtDetails.
            iTempWidth = CInt(grMeasureText.MeasureString(txtDetails.Text, txtDetails.Font).Width)
            If iTempWidth > (scrDetails.WorkingArea.Width * 0.7) Then
                Me.Width = CInt(scrDetails.WorkingArea.Width * 0.7)
            ElseIf iTempWidth > txtDetails.Width Then
                Me.Width = (iTempWidth + (Me.Width - txtDetails.Width) + 10)
            End If

            ' There is a bug in Measure String. Must account for the false bottom presented by an empty line
            iRqdHeight = CInt(grMeasureText.MeasureString(txtDetails.Text, txtDetails.Font, txtDetails.Width).Height + _
                txtDetails.Top + Me.Height - GetMDIScaleHeight(Me) + 25)
            grMeasureText.Dispose()
            ' If the required height is less than 80% of the screen, resize to the required height.
            If iRqdHeight < scrDetails.WorkingArea.Height * 0.8 Then
                ' Required height is the wrapped text height, plus txtDetails.Top, plus the form's
                ' non-client height (Me.Height minus usable client height), plus 25 px padding. It
                ' is capped at 80% of the working area.
                Me.Height = iRqdHeight
            Else
                Me.Height = CInt(scrDetails.WorkingArea.Height * 0.8)
            End If

            ' Back to the designer height and unanchored from the bottom, so extra form height
            ' goes to txtDetails.
            txtMessage.Height = 112
            txtMessage.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

            ' Must follow the height change, because GetMDIScaleHeight reads the new client size.
            ' The box fills down to 6 px above the usable bottom.
            txtDetails.Height = GetMDIScaleHeight(Me) - txtDetails.Top - 6
            txtDetails.Visible = True

            ' Toggle the text of the details button
            btnDetails.Text = "<< Details"

            ' Ensure Form Stays Within MDI Parent
            DFM_Core.Functions.UI.ValidateFormPosition(Me)
        Else
            txtDetails.Visible = False
            ' Fixed collapsed height. The width is not restored, and txtMessage is anchored to the
            ' bottom again so it stretches.
            Me.Height = 216
            txtMessage.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            btnDetails.Text = "Details >>"
        End If


    End Sub
    Private Sub frmShowException_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Screen is taken from the form's position before centring.
        Dim scrMessage As System.Windows.Forms.Screen = System.Windows.Forms.Screen.FromPoint(New Point(Me.Left, Me.Top))

        ' set the background image of the form
        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        ' Populate the message page, display vars set before Show() or used for design.
        txtMessage.Text = Replace(sMessage, "||", vbCrLf)
        ' ThrowEx joins message and stack text with " || " for COM callers, so they appear here on
        ' separate lines.
        txtDetails.Text = Replace(sDetails, "||", vbCrLf)

        ' If we have no details we do not display the btnDetails button
        If txtDetails.Text = "" Then btnDetails.Visible = False

        ' If FormWidth has been set by the calling function, use it to set the width
        If Me.FormWidth > 0 Then
            ' The max allowed Form width set by FormWidth is 70% of screen width
            If Me.FormWidth > (scrMessage.WorkingArea.Width * 0.7) Then
                ' An explicit FormWidth is clamped to 70% of the working area. Below 250 it is
                ' treated as a message box width, not a form width.
                Me.Width = CInt(scrMessage.WorkingArea.Width * 0.7)
            ElseIf Me.FormWidth < 250 Then
                Me.Width = (250 + (Me.Width - txtMessage.Width) + 10)
            Else
                Me.Width = Me.FormWidth
            End If
        Else
            ' Measure the Length of the message and increase the width based on this length
            Dim grMeasureText As Graphics = txtMessage.CreateGraphics
            ' Measured as one unwrapped line. The automatic width is capped at 60%, with a 250 px
            ' minimum for the message box.
            Dim TempWidth As Integer = CInt(grMeasureText.MeasureString(txtMessage.Text, txtMessage.Font).Width)
            grMeasureText.Dispose()
            If TempWidth > (scrMessage.WorkingArea.Width * 0.6) Then
                Me.Width = CInt(scrMessage.WorkingArea.Width * 0.6)
            ElseIf TempWidth < 250 Then
                Me.Width = (250 + (Me.Width - txtMessage.Width) + 10)
            Else
                Me.Width = (TempWidth + (Me.Width - txtMessage.Width) + 10)
            End If
        End If

        ' Center the form based on its width
        Me.CenterToParent()

        ' Ensure Form Stays Within MDI Parent
        DFM_Core.Functions.UI.ValidateFormPosition(Me)

    End Sub
    Private Sub frmShowMessage_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Ctrl+wheel zooms both boxes one point per notch. Each size stays between 1 and 100,
        ' checked per box.
        If My.Computer.Keyboard.CtrlKeyDown Then
            'Control is being held down
            If e.Delta > 1 Then
                ' Forward scroll detected
                If txtDetails.Font.Size < 100 Then
                    txtDetails.Font = New Font(txtDetails.Font.FontFamily, txtDetails.Font.Size + 1, txtDetails.Font.Style, txtDetails.Font.Unit)
                    DFM_Core.Functions.UI.SetTextBoxVerticalScrollBar(txtDetails)
                End If
                If txtMessage.Font.Size < 100 Then
                    txtMessage.Font = New Font(txtMessage.Font.FontFamily, txtMessage.Font.Size + 1, txtMessage.Font.Style, txtMessage.Font.Unit)
                    DFM_Core.Functions.UI.SetTextBoxVerticalScrollBar(txtMessage)
                End If
            Else
                ' Reverse scroll detected
                If txtDetails.Font.Size > 1 Then
                    txtDetails.Font = New Font(txtDetails.Font.FontFamily, txtDetails.Font.Size - 1, txtDetails.Font.Style, txtDetails.Font.Unit)
                    DFM_Core.Functions.UI.SetTextBoxVerticalScrollBar(txtDetails)
                End If
                If txtMessage.Font.Size > 1 Then
                    txtMessage.Font = New Font(txtMessage.Font.FontFamily, txtMessage.Font.Size - 1, txtMessage.Font.Style, txtMessage.Font.Unit)
                    DFM_Core.Functions.UI.SetTextBoxVerticalScrollBar(txtMessage)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scroll bars are refreshed after every resize, as after every font change.
    ''' </summary>
    Private Sub frmShowMessage_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        DFM_Core.Functions.UI.SetTextBoxVerticalScrollBar(txtMessage)
        DFM_Core.Functions.UI.SetTextBoxVerticalScrollBar(txtDetails)
    End Sub
#End Region

End Class
