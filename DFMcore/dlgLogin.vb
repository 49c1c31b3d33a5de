''' <summary>
''' Login prompt that checks credentials against the remote connection before closing. An editable
''' text box means that value is prompted: OK appends the typed text to the stored setting after a
''' "[Prompt]" marker, then calls ParentRemote.UserIsAdmin as the credential test. On success the
''' dialog closes with OK. An exception shows the failure label, strips the prompted text back off
''' and refocuses an editable field. ParentRemote and ParentSettingsCore must be set before OK is
''' clicked.
''' </summary>
Friend Class dlgLogin

    Private oParentRemote As DFM_Remote
    Friend Property ParentRemote() As DFM_Remote
        Get

            Return oParentRemote
        End Get

        Set(ByVal Value As DFM_Remote)


            oParentRemote = Value

        End Set
    End Property
    Private oParentSettingsCore As DFM_CoreSettings
    Friend Property ParentSettingsCore() As DFM_CoreSettings
        Get

            Return oParentSettingsCore
        End Get

        Set(ByVal Value As DFM_CoreSettings)


            oParentSettingsCore = Value

        End Set
    End Property
    Private bFormCancelled As Boolean = False
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Me.txtUserName.ReadOnly = False Then
            ' Any earlier prompted suffix is cut off before appending, so retries don't stack up,
            ' for example "abc[Prompt]old" with "new" typed becomes "abc[Prompt]new".
            If ParentSettingsCore.UserName.IndexOf("[Prompt]") = -1 Then
                ParentSettingsCore.UserName &= "[Prompt]" & Me.txtUserName.Text
            Else
                ParentSettingsCore.UserName = ParentSettingsCore.UserName.Substring(0, ParentSettingsCore.UserName.IndexOf("[Prompt]"))
                ParentSettingsCore.UserName &= "[Prompt]" & Me.txtUserName.Text
            End If
        End If
        If Me.txtPassword.ReadOnly = False Then
            If ParentSettingsCore.UserPassword.IndexOf("[Prompt]") = -1 Then
                ParentSettingsCore.UserPassword &= "[Prompt]" & Me.txtPassword.Text
            Else
                ParentSettingsCore.UserPassword = ParentSettingsCore.UserPassword.Substring(0, ParentSettingsCore.UserPassword.IndexOf("[Prompt]"))
                ParentSettingsCore.UserPassword &= "[Prompt]" & Me.txtPassword.Text
            End If
        End If

        Try
            Me.Cursor = Cursors.WaitCursor
            ' The return value is ignored because the call only proves the credentials work, and
            ' any exception counts as a failed login.
            ParentRemote.UserIsAdmin()
            Me.Cursor = Cursors.Default
            Me.DialogResult = Windows.Forms.DialogResult.OK


        Catch ex As Exception
            Me.Cursor = Cursors.Default
            'Login failed somehow
            Me.lblLoginFailed.Visible = True
            If Me.txtUserName.ReadOnly = False Then
                ' The marker is always present here because the block above just appended it, so
                ' only the part before "[Prompt]" is kept.
                ParentSettingsCore.UserName = ParentSettingsCore.UserName.Substring(0, ParentSettingsCore.UserName.IndexOf("[Prompt]"))
            End If
            If Me.txtPassword.ReadOnly = False Then
                ParentSettingsCore.UserPassword = ParentSettingsCore.UserPassword.Substring(0, ParentSettingsCore.UserPassword.IndexOf("[Prompt]"))
            End If
            If Me.txtUserName.ReadOnly = True Then
                Me.txtPassword.Focus()

            Else
                Me.txtUserName.Focus()
            End If

        End Try


    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Selecting all on focus lets a retry after a failed login overwrite the old entry.
    ''' </summary>
    Private Sub txtPassword_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.GotFocus
        Me.txtPassword.SelectAll()
    End Sub

    Private Sub txtUserName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUserName.GotFocus
        Me.txtUserName.SelectAll()
    End Sub

    Private Sub dlgLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Focus()
        ' A read-only field loses its tab stop, and focus goes to whichever field the user must
        ' fill in.
        If Me.txtUserName.ReadOnly = True Then
            Me.txtUserName.TabStop = False
            Me.txtPassword.Focus()
        ElseIf Me.txtPassword.ReadOnly = True Then
            Me.txtPassword.TabStop = False
        Else
            Me.txtUserName.Focus()
        End If
        DFM_Core.Functions.UI.ValidateFormPosition(Me)
    End Sub

End Class
