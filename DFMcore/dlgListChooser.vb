''' <summary>
''' Lets the user pick one entry from a list and reports the choice through DialogResult. OK closes
''' the dialog only when an item is selected, a double-click on the list goes through the same
''' check, and Cancel always closes with Cancel.
''' </summary>
Public Class dlgListChooser


    Private Sub dlgDocumentType_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
        DFM_Core.Functions.UI.ValidateFormPosition(Me)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A SelectedIndex of -1 means nothing is selected, and returning without setting
        ' DialogResult keeps the dialog open.
        If Me.lstList.SelectedIndex = -1 Then
            DFM_Core.Functions.ShowAlert("You must select an item from the list to continue.", "Invalid Input", "OK", "", "", 1, 0, False)
            Me.lstList.Focus()
            Return
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub lstList_DoubleClick(sender As Object, e As System.EventArgs) Handles lstList.DoubleClick
        ' Reuses the OK handler so a double-click gets the same selection check.
        btnOK.PerformClick()
    End Sub
End Class
