''' <summary>
''' Dialog for adding or editing one gateway entry. The caller sets ParentSettingsForm,
''' DesignServer, LANLARELServer and DialogType before showing it. After it hides, the caller reads
''' FormCancelled and the filled-in DesignServer.
''' </summary>
Friend Class frmManageDesignServer
    Inherits System.Windows.Forms.Form

#Region " Non-UI Declarations "

    ''' <summary>
    ''' Set by the caller before the form loads. GetNextGatewayName and btnOK_Click read its
    ''' cmbDORVODOR items, and btnTestConnection_Click uses its ParentSettingsCore and ParentCore.
    ''' </summary>
    Private oParentSettingsForm As frmManageSettings
    ''' <summary>
    ''' The default New row is used until the caller assigns DesignServer. btnOK_Click writes the
    ''' edited values into whichever row is held here, and the property getter returns that same row
    ''' to the caller.
    ''' </summary>
    Private oDesignServer As New PelnoRa.DORVODOR_Servers_Row
    ''' <summary>
    ''' Only Display_Name and LANLAREL_ID are read from this row. The connection test copies them
    ''' into the shared settings, and an empty LANLAREL_ID limits the test to the gateway.
    ''' </summary>
    Private oLANLARELServer As New PelnoRa.DORVODOR_LANLAREL_Servers_Row
    Private oDialogType As DialogTypeEnum
    Private sServerAddress As String = ""
    Private sServerName As String = ""
    ''' <summary>
    ''' Set True by btnCancel_Click and set False by a successful btnOK_Click.
    ''' </summary>
    Private bFormCancelled As Boolean = False
    Private bManageServer As Boolean = False
    Private DFMex As New DFM_Exception
    Private sDummy As String
#End Region

#Region " General Properties and Sub Routines "

    ''' <summary>
    ''' Add turns on the duplicate-name check in btnOK_Click and can move focus to the name box in
    ''' Activated. Add and Manage also choose the window title.
    ''' </summary>
    Enum DialogTypeEnum
        Add
        Manage
    End Enum

    Friend Property ParentSettingsForm() As frmManageSettings
        Get
            Return oParentSettingsForm
        End Get
        Set(ByVal Value As frmManageSettings)
            oParentSettingsForm = Value
        End Set
    End Property
    Friend Property DesignServer() As PelnoRa.DORVODOR_Servers_Row
        Get
            Return oDesignServer
        End Get
        Set(ByVal Value As PelnoRa.DORVODOR_Servers_Row)
            oDesignServer = Value
        End Set
    End Property
    Friend Property LANLARELServer() As PelnoRa.DORVODOR_LANLAREL_Servers_Row
        Get
            Return oLANLARELServer
        End Get
        Set(ByVal Value As PelnoRa.DORVODOR_LANLAREL_Servers_Row)
            oLANLARELServer = Value
        End Set
    End Property
    Public Property DialogType() As DialogTypeEnum
        Get
            Return oDialogType
        End Get
        Set(ByVal Value As DialogTypeEnum)
            oDialogType = Value
        End Set
    End Property
    ''' <summary>
    ''' Callers cannot set this. Only the OK and Cancel handlers change it.
    ''' </summary>
    Public ReadOnly Property FormCancelled() As Boolean
        Get
            Return bFormCancelled
        End Get
    End Property
    Public Property ServerAddress() As String
        Get
            Return sServerAddress
        End Get
        Set(ByVal Value As String)
            sServerAddress = Value
        End Set
    End Property
    Public Property ServerName() As String
        Get
            Return sServerName
        End Get
        Set(ByVal Value As String)
            sServerName = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns "New DFM Gateway N" for the lowest N found by repeated full passes over the names in
    ''' cmbDORVODOR. A pass can raise N past an item it has already checked, so passes repeat until one
    ''' finds no match. For example, with the items "…2" then "…1", the first pass moves N from 1 to
    ''' 2 and the second moves it to 3. The third pass finds nothing and the result is "New DFM
    ''' Gateway 3".
    ''' </summary>
    Private Function GetNextGatewayName() As String
        Dim lIndex As Integer
        Dim lNextNummber As Integer
        Dim bNameExists As Boolean
        Dim lCounter As Integer
        Dim sGatewayBasename As String
        lNextNummber = 0
        lCounter = 0
        sGatewayBasename = ""

        lNextNummber = 1
        sGatewayBasename = "New DFM Gateway "
        bNameExists = True

        ' With an empty list there is nothing to collide with, so the first number, 1, is returned
        ' without any pass.
        If ParentSettingsForm.cmbDORVODOR.Items.Count = 0 Then
            lNextNummber = 1
            GoTo CalculationFinished
        End If

        ' Ends when a full pass finds no match, or after 1001 passes as a bound. lCounter is
        ' raised before each pass and tested before the next one.
        Do Until (Not bNameExists Or lCounter > 1000)
            lCounter = lCounter + 1

            bNameExists = False
            For lIndex = 0 To ParentSettingsForm.cmbDORVODOR.Items.Count - 1
                ' A match raises N at once, so the remaining items in the same pass are compared
                ' with the new N. Items ordered "…1", "…2", "…3" are therefore all cleared in a
                ' single pass, giving 4.
                If sGatewayBasename & CStr(lNextNummber) = ParentSettingsForm.cmbDORVODOR.Items.Item(lIndex).ToString Then
                    bNameExists = True
                    lNextNummber = lNextNummber + 1
                End If
            Next lIndex

        Loop

CalculationFinished:

        GetNextGatewayName = sGatewayBasename & CStr(lNextNummber)

    End Function

    Private Sub PopulateFrmManageDesignServer()
        If DesignServer.Display_Name = "" Then
            If ServerName <> "" Then
                txtDisplayName.Text = sServerName
            Else
                txtDisplayName.Text = GetNextGatewayName()
            End If
            If ServerAddress <> "" Then
                txtServerAddress.Text = sServerAddress
            Else
                ' ValidInput rejects this placeholder on its own, so the user has to extend it
                ' before OK or the connection test will accept it.
                txtServerAddress.Text = "http://"
            End If
        Else
            txtDisplayName.Text = DesignServer.Display_Name
            txtServerAddress.Text = DesignServer.DORVODOR_URL
            txtUserName.Text = DesignServer.UserName
            txtUserPassword.Text = DesignServer.UserPassword
        End If
    End Sub
    Private Function ValidInput() As Boolean
        If txtDisplayName.Text.Trim = "" Then
            Return False
        End If
        If txtServerAddress.Text.Trim = "" Then
            Return False
        End If

        If txtServerAddress.Text.Trim = "http://" Then
            Return False
        End If

        ' Prepare address for comparison
        txtServerAddress.Text = txtServerAddress.Text.Trim.Replace("\", "/")
        If Not (txtServerAddress.Text.ToLower.StartsWith("http://") Or txtServerAddress.Text.ToLower.StartsWith("https://")) Then
            txtServerAddress.Text = "http://" & txtServerAddress.Text
        End If
        If txtServerAddress.Text.EndsWith("/") Then
            txtServerAddress.Text = txtServerAddress.Text.Remove(txtServerAddress.Text.Length - 1, 1)
        End If

        Return True
    End Function


#End Region

#Region " UI Event Handlers "

    ''' <summary>
    ''' Runs on every activation, not only the first. In Add mode without a ServerName, the name box
    ''' takes focus. In every other case, including Manage, the user name box does.
    ''' </summary>
    Private Sub frmManageDesignServer_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        If DialogType = DialogTypeEnum.Add AndAlso ServerName = "" Then
            txtDisplayName.Focus()
        Else
            txtUserName.Focus()
        End If

    End Sub

    ''' <summary>
    ''' DialogType and DesignServer must be set before the form loads, because the title and the
    ''' initial field values are decided here.
    ''' </summary>
    Private Sub frmManageDesignServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        If DialogType = DialogTypeEnum.Add Then
            Me.Text = "Add DFM Gateway"
        Else
            Me.Text = "Manage DFM Gateway"
        End If

        PopulateFrmManageDesignServer()

        DFM_Core.Functions.UI.ValidateFormPosition(Me)

    End Sub

    ''' <summary>
    ''' The test borrows the shared settings object. Its current values are saved, replaced with
    ''' this dialog's values, and the remote tests run. The Finally block then puts the saved values
    ''' back whether the tests return or throw. A test counts as successful when its call returns
    ''' without an exception; the returned strings are not used to decide the outcome.
    ''' </summary>
    Private Sub btnTestConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestConnection.Click


        If ValidInput() = False Then
            sDummy = DFM_Core.Functions.ShowAlert("Not enough information to test connection." & vbCrLf & "Enter a valid Display Name and Server Address.", "Invalid Input", "OK", "", "", 1, 0, False)
        Else

            ' Save Current Settings Information
            With ParentSettingsForm.ParentSettingsCore

                Dim sDORVODOR_Display_Name As String = .DORVODOR_Display_Name
                Dim sDORVODOR_URL As String = .DORVODOR_URL
                Dim sLANLAREL_Display_Name As String = .LANLAREL_Display_Name
                Dim sLANLAREL_ID As String = .LANLAREL_ID
                Dim sUserName As String = .UserName
                Dim sUserPassword As String = .UserPassword

                Try
                    Me.Cursor = Cursors.WaitCursor

                    ' Write New Settings Information
                    .DORVODOR_Display_Name = txtDisplayName.Text
                    .DORVODOR_URL = txtServerAddress.Text
                    .LANLAREL_Display_Name = LANLARELServer.Display_Name
                    .LANLAREL_ID = LANLARELServer.LANLAREL_ID
                    .UserName = txtUserName.Text
                    .UserPassword = txtUserPassword.Text

                    ' If this call throws, the inner Try never runs, and the outer Catch reports
                    ' both the gateway and the file server as not successful.
                    Dim sTestResult As String = ParentSettingsForm.ParentCore.Remote.TestDORVODORConnection()
                    Try
                        ' An empty LANLAREL_ID means no file server was chosen, so only the gateway
                        ' connection is tested.
                        If LANLARELServer.LANLAREL_ID = "" Then
                            Me.Cursor = Cursors.Default
                            sTestResult = "Connection to DFM Gateway : Successful" & vbCrLf
                            sDummy = DFM_Core.Functions.ShowAlert(sTestResult, "Test Results", "OK", "", "", 1, 0, False)
                        Else
                            ' If this call throws, the inner Catch reports the gateway as
                            ' successful, because the gateway test above has already returned.
                            sTestResult = ParentSettingsForm.ParentCore.Remote.TestLANLARELConnection()
                            Me.Cursor = Cursors.Default
                            sTestResult = "Connection to DFM Gateway : Successful" & vbCrLf
                            sTestResult = sTestResult & "Connection to LANLAREL Server   : Successful" & vbCrLf
                            sDummy = DFM_Core.Functions.ShowAlert(sTestResult, "Test Results", "OK", "", "", 1, 0, False)
                        End If

                    Catch ExceptionObject As Exception
                        Me.Cursor = Cursors.Default
                        sTestResult = "Connection to DFM Gateway : Successful" & vbCrLf
                        sTestResult = sTestResult & "Connection to LANLAREL Server   : NOT Successful" & vbCrLf & vbCrLf
                        sTestResult = sTestResult & "Review your user name and password, and" & vbCrLf
                        sTestResult = sTestResult & "make sure a LANLAREL server is selected on the previous screen."
                        DFM_Core.Functions.ShowMessage("Test Results", "Partial Success", sTestResult, DFMex.FormatMessage(ExceptionObject.Message) & vbCrLf & vbCrLf & ExceptionObject.ToString, True, 0, False)
                    End Try

                Catch ExceptionObject As Exception
                    Me.Cursor = Cursors.Default
                    Dim sTestResult As String = "Connection to DFM Gateway : NOT Successful" & vbCrLf
                    sTestResult = sTestResult & "Connection to LANLAREL Server   : NOT Successful" & vbCrLf & vbCrLf
                    sTestResult = sTestResult & "Review your settings and try again."
                    DFM_Core.Functions.ShowMessage("Test Results", "Test Failed", sTestResult, DFMex.FormatMessage(ExceptionObject.Message) & vbCrLf & vbCrLf & ExceptionObject.ToString, True, 0, False)
                Finally
                    ' Write Old Settings Information
                    .DORVODOR_Display_Name = sDORVODOR_Display_Name
                    .DORVODOR_URL = sDORVODOR_URL
                    .LANLAREL_Display_Name = sLANLAREL_Display_Name
                    .LANLAREL_ID = sLANLAREL_ID
                    .UserName = sUserName
                    .UserPassword = sUserPassword
                    Me.Cursor = Cursors.Default
                End Try


            End With
        End If
    End Sub

    ''' <summary>
    ''' ValidInput runs first and normalises the address box, so DesignServer.DORVODOR_URL receives
    ''' the normalised form. An invalid input or a duplicate name keeps the dialog open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim bFoundConflictingName As Boolean = False
        Dim lIndex As Integer


        ' Validate the input
        If ValidInput() = False Then

            sDummy = DFM_Core.Functions.ShowAlert("Enter a valid Display Name and Server Address.", "Invalid Input", "OK", "", "", 1, 0, False)

        Else
            ' Make sure we do not overwrite another gateway
            If DialogType = DialogTypeEnum.Add Then

                bFoundConflictingName = False
                ' Only Add mode checks for a name clash, so in Manage mode the entry can keep its
                ' own current name. The comparison is made against each item's ToString text.
                For lIndex = 0 To ParentSettingsForm.cmbDORVODOR.Items.Count - 1
                    If txtDisplayName.Text = ParentSettingsForm.cmbDORVODOR.Items.Item(lIndex).ToString Then
                        bFoundConflictingName = True
                    End If
                Next

                If bFoundConflictingName = True Then
                    sDummy = DFM_Core.Functions.ShowAlert("The Display Name you chose already exists.  Please choose another", "Invalid Input", "OK", "", "", 1, 0, False)
                    Exit Sub
                End If

            End If

            DesignServer.Display_Name = txtDisplayName.Text
            DesignServer.DORVODOR_URL = txtServerAddress.Text
            DesignServer.UserName = txtUserName.Text
            DesignServer.UserPassword = txtUserPassword.Text

            ' A row without an ID gets a new value from GetGUID. An ID that is already set is kept
            ' unchanged.
            If DesignServer.DORVODOR_ID = "" Then
                DesignServer.DORVODOR_ID = DFM_Core.Functions.GetGUID()
            End If

            bFormCancelled = False
            ' Closing a modal dialog does not dispose it, so the caller can still read FormCancelled
            ' and DesignServer.
            Me.Close()

        End If


    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Closes without writing anything to DesignServer, so the row keeps the values it had when
        ' the dialog opened.
        bFormCancelled = True
        Me.Close()

    End Sub

#End Region

End Class
