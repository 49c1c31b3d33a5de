''' <summary>
''' Folder-editing dialog that gets a textured backdrop and a position check when it loads, and
''' reports the user's choice to the caller through DialogResult.
''' </summary>
Public Class dlgEditFolder

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

    Private Sub dlgEditFolder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
        Call DFMcore.DFM_Core.Functions.UI.ValidateFormPosition(Me)
    End Sub

	Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
		' Setting DialogResult closes a form shown with ShowDialog and returns this value to the
		' caller.
		Me.DialogResult = DialogResult.OK
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.DialogResult = DialogResult.Cancel
	End Sub
End Class
