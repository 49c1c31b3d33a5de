''' <summary>
''' Environment settings: the list of DFM gateways (cmbDORVODOR), added, edited and deleted through
''' frmManageDesignServer, and the LANLAREL server of the chosen gateway, listed by Test
''' Connection. OK makes the chosen gateway and server current and saves the settings through
''' SaveSettingsXML; Cancel, or closing the form, puts the settings back as they were.
''' </summary>
Friend Class frmManageSettings

#Region " Non-UI Declarations "

    Private oParentCore As DFM_Core
    Private oParentSettingsCore As DFM_CoreSettings
    Private oParentFileOpsCore As DFM_CoreFileOps
    ''' <summary>
    ''' Deep copy taken on Load. It serves as the restore point for Cancel and closing, and as the
    ''' baseline that btnOK_Click compares against.
    ''' </summary>
    Private oSettingsBackup As DFM_CoreSettings
    ''' <summary>
    ''' Set by OK and Cancel so FormClosing does not restore a second time. After a successful OK
    ''' this keeps the saved settings from being rolled back.
    ''' </summary>
    Private bFinished As Boolean = False
    Private bServerChanged As Boolean = False
    Private DFMex As New DFM_Exception
    ''' <summary>
    ''' Receives the button text from ShowAlert calls whose answer is not needed.
    ''' </summary>
    Private sDummy As String

    ' A gateway handed in by the caller (a link to a gateway not yet in the list).
    Friend NewServerURL As String = ""
    Friend NewServerName As String = ""
    Friend NewLANLAREL_ID As String = ""
    Friend NewUserName As String = ""
    Friend NewUserPassword As String = ""

#End Region

#Region " General Properties and Sub Routines "

    Friend Property ParentCore() As DFM_Core
        Get
            Return oParentCore
        End Get
        Set(ByVal Value As DFM_Core)
            oParentCore = Value
        End Set
    End Property

    Friend Property ParentSettingsCore() As DFM_CoreSettings
        Get
            Return oParentSettingsCore
        End Get
        Set(ByVal Value As DFM_CoreSettings)
            oParentSettingsCore = Value
        End Set
    End Property

    Friend Property ParentFileOpsCore() As DFM_CoreFileOps
        Get
            Return oParentFileOpsCore
        End Get
        Set(ByVal Value As DFM_CoreFileOps)
            oParentFileOpsCore = Value
        End Set
    End Property

    ''' <summary>
    ''' True after OK when the gateway, the LANLAREL server or the user differs from before.
    ''' </summary>
    Friend ReadOnly Property ServerChanged() As Boolean
        Get
            Return bServerChanged
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the gateway list is empty; callers check for that before using it.
    ''' </summary>
    Private ReadOnly Property SelectedServer() As PelnoRa.DORVODOR_Servers_Row
        Get
            Return CType(cmbDORVODOR.SelectedItem, PelnoRa.DORVODOR_Servers_Row)
        End Get
    End Property

    Private ReadOnly Property SelectedLANLARELServer() As PelnoRa.DORVODOR_LANLAREL_Servers_Row
        Get
            ' Returns an empty row rather than Nothing, so callers can read LANLAREL_ID and
            ' Display_Name without a null check.
            If cmbLANLAREL.SelectedItem Is Nothing Then Return New PelnoRa.DORVODOR_LANLAREL_Servers_Row
            Return CType(cmbLANLAREL.SelectedItem, PelnoRa.DORVODOR_LANLAREL_Servers_Row)
        End Get
    End Property

    ''' <summary>
    ''' Makes the chosen gateway the current one in the settings.
    ''' </summary>
    Private Sub ApplySelectedServer()
        ' With no gateway selected the current settings are left untouched.
        If SelectedServer Is Nothing Then Exit Sub
        With ParentSettingsCore
            .DORVODOR_Display_Name = SelectedServer.Display_Name
            .DORVODOR_URL = SelectedServer.DORVODOR_URL
            .UserName = SelectedServer.UserName
            .UserPassword = SelectedServer.UserPassword
        End With
    End Sub

    Private Sub RestoreSettings()
        ParentSettingsCore.SetObject(oSettingsBackup)
    End Sub

    Private Sub ShowDesignServer(ByVal oServer As PelnoRa.DORVODOR_Servers_Row, ByVal oDialogType As frmManageDesignServer.DialogTypeEnum, Optional ByVal sServerName As String = "", Optional ByVal sServerAddress As String = "")
        Dim frmServer As New frmManageDesignServer

        frmServer.ParentSettingsForm = Me
        frmServer.DesignServer = oServer
        ' The dialog also receives the current LANLAREL choice; with none selected it gets an
        ' empty row.
        frmServer.LANLARELServer = SelectedLANLARELServer
        frmServer.DialogType = oDialogType
        frmServer.ServerName = sServerName
        frmServer.ServerAddress = sServerAddress
        frmServer.ShowDialog()

        ' OK gives every gateway an ID; a form closed from its title bar leaves a new one without.
        If Not frmServer.FormCancelled AndAlso frmServer.DesignServer.DORVODOR_ID <> "" Then
            If oDialogType = frmManageDesignServer.DialogTypeEnum.Add Then
                ' The new gateway goes into both the settings list and the combo. Selecting it
                ' raises SelectedIndexChanged, which clears the LANLAREL list if its name differs
                ' from the current gateway.
                ParentSettingsCore.DORVODOR_Servers.Add(frmServer.DesignServer)
                cmbDORVODOR.Items.Add(frmServer.DesignServer)
                cmbDORVODOR.SelectedItem = frmServer.DesignServer
            Else
                ' Setting the item again shows its new name.
                cmbDORVODOR.Items(cmbDORVODOR.SelectedIndex) = frmServer.DesignServer
            End If
        End If

        ' ShowDialog does not dispose the form, so it is disposed here once its values have been
        ' read.
        frmServer.Dispose()
    End Sub

#End Region

#Region " UI Event Handlers "

    Private Sub frmManageSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        ' Edit hands the stored row itself to the dialog, so changes land in the live settings at
        ' once. This copy is what lets Cancel undo them.
        oSettingsBackup = CType(DFM_Core.Functions.Serialization.CloneObject(ParentSettingsCore), DFM_CoreSettings)

        For Each oServer As PelnoRa.DORVODOR_Servers_Row In ParentSettingsCore.DORVODOR_Servers
            cmbDORVODOR.Items.Add(oServer)
            ' Matches by display name. If names repeat, the last match in the list stays selected.
            If oServer.Display_Name = ParentSettingsCore.DORVODOR_Display_Name Then cmbDORVODOR.SelectedItem = oServer
        Next
        ' When no saved name matches, the first gateway is chosen so that SelectedServer is not
        ' Nothing.
        If cmbDORVODOR.SelectedIndex < 0 AndAlso cmbDORVODOR.Items.Count > 0 Then cmbDORVODOR.SelectedIndex = 0

        ' Until Test Connection fetches the full list, only the saved LANLAREL server is shown.
        If ParentSettingsCore.LANLAREL_ID <> "" Then
            Dim oLANLARELServer As New PelnoRa.DORVODOR_LANLAREL_Servers_Row
            oLANLARELServer.LANLAREL_ID = ParentSettingsCore.LANLAREL_ID
            oLANLARELServer.Display_Name = ParentSettingsCore.LANLAREL_Display_Name
            cmbLANLAREL.Items.Add(oLANLARELServer)
            cmbLANLAREL.SelectedIndex = 0
        End If

        DFM_Core.Functions.UI.ValidateFormPosition(Me)
    End Sub

    Private Sub frmManageSettings_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' A gateway handed in by the caller is offered as a new one, with its credentials.
        If NewServerURL <> "" Then
            Dim oServer As New PelnoRa.DORVODOR_Servers_Row
            ' The count taken before the dialog tells whether the Add was confirmed: if the combo
            ' grew, a gateway was added.
            Dim iCount As Integer = cmbDORVODOR.Items.Count
            ShowDesignServer(oServer, frmManageDesignServer.DialogTypeEnum.Add, NewServerName, NewServerURL)
            If cmbDORVODOR.Items.Count > iCount Then
                ' Credentials from the caller fill only the fields the dialog left blank.
                If oServer.UserName = "" Then oServer.UserName = NewUserName
                If oServer.UserPassword = "" Then oServer.UserPassword = NewUserPassword
                ' The caller's LANLAREL ID replaces the list with a single row that has no display
                ' name, so OK saves an empty LANLAREL_Display_Name for it.
                If NewLANLAREL_ID <> "" Then
                    Dim oLANLARELServer As New PelnoRa.DORVODOR_LANLAREL_Servers_Row
                    oLANLARELServer.LANLAREL_ID = NewLANLAREL_ID
                    cmbLANLAREL.Items.Clear()
                    cmbLANLAREL.Items.Add(oLANLARELServer)
                    cmbLANLAREL.SelectedIndex = 0
                End If
            End If
        End If
    End Sub

    Private Sub cmbDORVODOR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDORVODOR.SelectedIndexChanged
        ' The LANLAREL servers belong to a gateway; Test Connection lists those of the new one.
        If SelectedServer IsNot Nothing AndAlso SelectedServer.Display_Name <> ParentSettingsCore.DORVODOR_Display_Name Then
            cmbLANLAREL.Items.Clear()
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ShowDesignServer(New PelnoRa.DORVODOR_Servers_Row, frmManageDesignServer.DialogTypeEnum.Add)
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If SelectedServer Is Nothing Then Exit Sub
        ' Manage edits the row in place; Cancel on this form undoes the change through the
        ' snapshot.
        ShowDesignServer(SelectedServer, frmManageDesignServer.DialogTypeEnum.Manage)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If SelectedServer Is Nothing Then Exit Sub
        ' ShowAlert returns the caption of the button pressed, so only "Delete" goes ahead.
        If DFM_Core.Functions.ShowAlert("Delete the DFM Gateway '" & SelectedServer.Display_Name & "'?", "Delete DFM Gateway", "Delete", "Cancel") = "Delete" Then
            ParentSettingsCore.DORVODOR_Servers.Remove(SelectedServer)
            cmbDORVODOR.Items.Remove(SelectedServer)
            ' LANLAREL servers belong to the removed gateway, so the list is emptied. When no
            ' gateway remains, nothing is selected.
            cmbLANLAREL.Items.Clear()
            If cmbDORVODOR.Items.Count > 0 Then cmbDORVODOR.SelectedIndex = 0
        End If
    End Sub

    Private Sub btnTestConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestConnection.Click
        ' Read before the list is cleared, so the previous choice can be reselected among the
        ' fetched servers.
        Dim sLANLAREL_ID As String = SelectedLANLARELServer.LANLAREL_ID

        If SelectedServer Is Nothing Then
            sDummy = DFM_Core.Functions.ShowAlert("Add a DFM Gateway first.", "Test Results", "OK")
            Exit Sub
        End If

        Try
            Me.Cursor = Cursors.WaitCursor
            ' The remote calls use the current settings, so the selection is applied first. This
            ' changes the live settings before OK, which is why Cancel restores them.
            ApplySelectedServer()
            ParentCore.Remote.TestDORVODORConnection()

            cmbLANLAREL.Items.Clear()
            For Each oLANLARELServer As PelnoRa.DORVODOR_LANLAREL_Servers_Row In ParentCore.Remote.GetLANLARELServersForUser()
                cmbLANLAREL.Items.Add(oLANLARELServer)
                If String.Equals(oLANLARELServer.LANLAREL_ID, sLANLAREL_ID, StringComparison.OrdinalIgnoreCase) Then cmbLANLAREL.SelectedItem = oLANLARELServer
            Next
            If cmbLANLAREL.SelectedIndex < 0 AndAlso cmbLANLAREL.Items.Count > 0 Then cmbLANLAREL.SelectedIndex = 0

            Me.Cursor = Cursors.Default
            ' A successful test with zero servers still reports success, with a count of 0.
            sDummy = DFM_Core.Functions.ShowAlert("Connection to DFM Gateway : Successful" & vbCrLf & cmbLANLAREL.Items.Count & " LANLAREL server(s) found.", "Test Results", "OK")
        Catch ExceptionObject As Exception
            ' The cursor is reset in both branches, because an exception skips the reset on the
            ' success path.
            Me.Cursor = Cursors.Default
            DFM_Core.Functions.ShowMessage("Test Results", "Test Failed", "Connection to DFM Gateway : NOT Successful" & vbCrLf & vbCrLf & "Review your settings and try again.", DFMex.FormatMessage(ExceptionObject.Message) & vbCrLf & vbCrLf & ExceptionObject.ToString, True, 0, False)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ApplySelectedServer()
        ' Without a LANLAREL selection the previously saved ID and name are kept.
        If cmbLANLAREL.SelectedItem IsNot Nothing Then
            ParentSettingsCore.LANLAREL_ID = SelectedLANLARELServer.LANLAREL_ID
            ParentSettingsCore.LANLAREL_Display_Name = SelectedLANLARELServer.Display_Name
        End If

        Try
            ' If saving fails the form stays open with bFinished still False, so a later close
            ' restores the snapshot.
            ParentFileOpsCore.SaveSettingsXML()
        Catch ExceptionObject As Exception
            DFM_Core.Functions.ShowMessage("Environment Settings", "Settings not saved", DFMex.FormatMessage(ExceptionObject.Message), ExceptionObject.ToString, True, 0, False)
            Exit Sub
        End Try

        ' Only the URL, LANLAREL ID, user name and password count as a change. A gateway whose
        ' display name alone was changed does not set ServerChanged.
        bServerChanged = ParentSettingsCore.DORVODOR_URL <> oSettingsBackup.DORVODOR_URL _
                         OrElse ParentSettingsCore.LANLAREL_ID <> oSettingsBackup.LANLAREL_ID _
                         OrElse ParentSettingsCore.UserName <> oSettingsBackup.UserName _
                         OrElse ParentSettingsCore.UserPassword <> oSettingsBackup.UserPassword
        bFinished = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Undoes every change made in this form and its dialogs, including Test Connection's
        ' apply.
        RestoreSettings()
        bFinished = True
        Me.Close()
    End Sub

    Private Sub frmManageSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Covers the title-bar close and any other close not routed through OK or Cancel; all of
        ' these restore the snapshot.
        If Not bFinished Then
            RestoreSettings()
            bFinished = True
        End If
    End Sub

#End Region

End Class
