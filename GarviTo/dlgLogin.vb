' Checks credentials by appending the typed user name and password to the stored ones after a
' "[Prompt]" marker, then calling a remote admin check. Success closes the dialog with OK; failure
' cuts the stored values back at the marker and shows a failure label. DFM must be set before OK
' is clicked.
Imports PelnoRa
Partial Public Class dlgLogin
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

  Private m_DFM As DFM_Loose
  Public WriteOnly Property DFM() As DFM_Loose
    Set(ByVal Value As DFM_Loose)
      m_DFM = Value
    End Set
  End Property

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    ' Example: stored "bob" plus typed "x" becomes "bob[Prompt]x"; read-only boxes leave their
    ' stored value untouched.
    If Not txtUserName.ReadOnly Then m_DFM.Settings.Core.UserName = m_DFM.Settings.Core.UserName + "[Prompt]" + txtUserName.Text
    If Not txtPassword.ReadOnly Then m_DFM.Settings.Core.UserPassword = m_DFM.Settings.Core.UserPassword + "[Prompt]" + txtPassword.Text

    Try
      ' Any exception here counts as a failed login; the return value is ignored.
      m_DFM.Remote.UserIsAdmin()
      Me.DialogResult = DialogResult.OK
    Catch ex As Exception
      ' loggin failed, revert user name & password ...
      lblLoginFailed.Visible = True
      ' Cuts at the first marker, so "bob[Prompt]x" reverts to "bob".
      If Not txtUserName.ReadOnly Then m_DFM.Settings.Core.UserName = m_DFM.Settings.Core.UserName.Substring(0, m_DFM.Settings.Core.UserName.IndexOf("[Prompt]"))
      If Not txtPassword.ReadOnly Then m_DFM.Settings.Core.UserPassword = m_DFM.Settings.Core.UserPassword.Substring(0, m_DFM.Settings.Core.UserPassword.IndexOf("[Prompt]"))
      If txtUserName.ReadOnly Then
        txtPassword.Focus()
      Else
        txtUserName.Focus()
      End If
    End Try
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.DialogResult = DialogResult.Cancel
  End Sub

  Private Sub txtPassword_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.GotFocus
    txtPassword.SelectAll()
  End Sub

  Private Sub txtUserName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUserName.GotFocus
    txtUserName.SelectAll()
  End Sub

  Private Sub dlgLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Read-only boxes leave the tab order so focus stays on the editable one.
    If txtUserName.ReadOnly Then
      txtUserName.TabStop = False
      txtPassword.Focus()
    ElseIf txtPassword.ReadOnly Then
      txtPassword.TabStop = False
    End If
  End Sub
End Class
