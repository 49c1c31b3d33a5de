''' <summary>
''' A two-step dialog. grpBrowse and grpUnderChangeInfo sit at the same location, and only one of
''' them is visible at a time. Previous, Next and Finish are shown or hidden to match the current
''' step.
''' </summary>
Friend Class frmCheckOut

#Region "Variables"
    Private oParentClass As DFM_Remote
    Private oParentSettingsCore As DFM_CoreSettings
    ''' <summary>
    ''' Created once per form instance. Cancel and Finish set FormCancelled; Finish also fills in
    ''' the rest of the result.
    ''' </summary>
    Private oCheckOutResult As New DFM_CheckOutResult
    Private oCurrentFolderTree As PelnoRa.DORVODOR_LANLAREL_FolderTree = Nothing
    Private oFolderItem As New PelnoRa.DORVODOR_LANLAREL_FolderItem
    ''' <summary>
    ''' Passed to the LANLAREL browser and copied into the result on Finish.
    ''' </summary>
    Private sSequenceNumber As String = ""
    ''' <summary>
    ''' Downloads are on by default; the caller can turn them off through DownloadDesignFormatZIP.
    ''' </summary>
    Private bDownloadDesignFormatZIP As Boolean = True

    Private Constants As New DFM_Constants
    Private DFMex As New DFM_Exception
    Private sDummy As String

#End Region 'Variables

#Region "Properties"
    '*****************************************************************************************************
    'Procedure:     Parent Class
    'Description:   Reference to the parent class (typically DFM_Remote) that instantiated this form
    '*****************************************************************************************************
    Public Property ParentClass() As DFM_Remote
        Get
            Return Me.oParentClass
        End Get
        Set(ByVal Value As DFM_Remote)
            Me.oParentClass = Value
        End Set
    End Property

    '*****************************************************************************************************
    'Procedure:     ParentSettingsCore
    'Description:   Core settings of the parent class that instantiated this form
    '*****************************************************************************************************
    Friend Property ParentSettingsCore() As DFM_CoreSettings
        Get
            Return Me.oParentSettingsCore
        End Get
        Set(ByVal Value As DFM_CoreSettings)
            Me.oParentSettingsCore = Value
        End Set
    End Property


    '*****************************************************************************************************
    'Procedure:     CheckOutResult
    'Description:   Returns all settings selected on this form
    '*****************************************************************************************************
    Public ReadOnly Property CheckOutResult() As DFM_CheckOutResult
        Get
            Return Me.oCheckOutResult
        End Get
    End Property


    '*****************************************************************************************************
    'Procedure:     CurrentFolderTree
    'Description:   Current Folder Tree object
    '*****************************************************************************************************
    Public Property CurrentFolderTree() As PelnoRa.DORVODOR_LANLAREL_FolderTree
        Get
            Return Me.oCurrentFolderTree
        End Get
        Set(ByVal Value As PelnoRa.DORVODOR_LANLAREL_FolderTree)
            Me.oCurrentFolderTree = Value
        End Set
    End Property
    '*****************************************************************************************************
    'Procedure:     DownloadDesignFormatZIP
    'Description:   Determines whether or not to download the ZIP file (if it exists)
    '*****************************************************************************************************
    Public Property DownloadDesignFormatZIP() As Boolean
        Get
            Return Me.bDownloadDesignFormatZIP
        End Get
        Set(ByVal Value As Boolean)
            Me.bDownloadDesignFormatZIP = Value
        End Set
    End Property
    '*****************************************************************************************************
    'Procedure:     FolderItem
    'Description:   Sets the given folder item
    '*****************************************************************************************************
    Public WriteOnly Property FolderItem() As PelnoRa.DORVODOR_LANLAREL_FolderItem
        Set(ByVal Value As PelnoRa.DORVODOR_LANLAREL_FolderItem)
            Me.oFolderItem = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' ParentSettingsCore must be set before the form loads, because it is dereferenced here.
    ''' </summary>
    Private Sub frmCheckOut_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '*****************************************************************************************************
        'Procedure:   frmCheckOut.Load
        'Description: Initializes the Form
        'Inputs:        none
        'Returns:       none
        'Referenced:    none
        '*****************************************************************************************************

        'Set form background image(s) and constants
        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        'Fill controls
        Me.txtDFSserver.Text = Me.ParentSettingsCore.LANLAREL_Display_Name

        ' The FolderItem property is write-only and defaults to an empty item. An empty ID means
        ' no document was preselected, and the user starts at the browse step.
        If Not IsNothing(oFolderItem) Then
            If oFolderItem.ID <> "" Then
                Me.txtItem.Text = ""
                Me.txtFolder.Text = ""
                Me.txtProject.Text = ""

                If oFolderItem.UnderChangeStatus = "NotUnderChange" Then
                    Me.txtItem.Text = oFolderItem.DisplayName
                    Me.txtFolder.Text = oFolderItem.ParentInfo.Folder_DisplayName
                    Me.txtProject.Text = oFolderItem.ParentInfo.Product_DisplayName

                    'Set focus and show finish button
                    Me.grpBrowse.Visible = False
                    Me.grpUnderChangeInfo.Visible = True
                    Me.txtUnderChangeComment.Focus()
                    ' Finish takes Next's place. Its designer location is different and it is
                    ' hidden by default.
                    Me.btnFinish.Top = Me.btnNext.Top
                    Me.btnFinish.Left = Me.btnNext.Left
                    Me.btnFinish.Visible = True
                    ' A preselected document gives the user no browse step to go back to, so
                    ' Previous stays hidden.
                    Me.btnPrevious.Visible = False
                    Me.btnNext.Visible = False
                Else
                    sDummy = DFM_Core.Functions.ShowAlert("This Document is already being changed.", "Document Under Change", "OK", "", "", 1, 0, False)
                    ' The item is replaced with an empty one so its ID is "". Finish then reports
                    ' that a document must be browsed, and the browse step stays visible.
                    oFolderItem = Nothing
                    oFolderItem = New PelnoRa.DORVODOR_LANLAREL_FolderItem
                End If
            End If
        End If

        'Make sure the form is properly posigtioned
        DFM_Core.Functions.UI.ValidateFormPosition(Me)

    End Sub

#Region "Event Handlers"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        '*****************************************************************************************************
        'Procedure:   frmCheckOut.btnCancel_Click
        'Description: Hides the form
        'Inputs:        none
        'Returns:       none
        'Referenced:    none
        '*****************************************************************************************************
        Me.CheckOutResult.FormCancelled = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' ParentClass must be set before Browse is clicked.
    ''' </summary>
    Private Sub btnBrowseLANLAREL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseLANLAREL.Click
        '*****************************************************************************************************
        'Procedure:   frmCheckOut.btnBrowseDFSclick
        'Description: Shows a form so the user can search the LANLAREL
        'Inputs:      none
        'Returns:     none
        'Referenced:  none
        '*****************************************************************************************************
        'Get the new item
        oFolderItem = ParentClass.SelectLANLARELItem("", "", "DFM_AUTOCAD", False, oCurrentFolderTree, sSequenceNumber, Nothing, "", 3, 19, 19, 3, True, True)

        'Set the form info
        Me.txtItem.Text = ""
        Me.txtFolder.Text = ""
        Me.txtProject.Text = ""
        ' Next stays hidden until a browsed document passes the status check.
        Me.btnNext.Visible = False
        ' An empty ID means no document was chosen in the browser.
        If oFolderItem.ID <> "" Then
            If oFolderItem.UnderChangeStatus = "NotUnderChange" Then
                Me.txtItem.Text = oFolderItem.DisplayName
                Me.txtFolder.Text = oFolderItem.ParentInfo.Folder_DisplayName
                Me.txtProject.Text = oFolderItem.ParentInfo.Product_DisplayName
                Me.btnNext.Visible = True
            Else
                sDummy = DFM_Core.Functions.ShowAlert("This Document is already being changed by another user.", "Document Under Change", "OK", "", "", 1, 0, False)
                ' Resetting to an empty item keeps Finish from using a document that is already
                ' under change.
                oFolderItem = Nothing
                oFolderItem = New PelnoRa.DORVODOR_LANLAREL_FolderItem
            End If
        End If

    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        '*****************************************************************************************************
        'Procedure:   frmCheckOut.btnPrevious_Click
        'Description: Returns to the document selection step
        'Inputs:        none
        'Returns:       none
        'Referenced:    none
        '*****************************************************************************************************
        Me.grpUnderChangeInfo.Visible = False
        ' Returning keeps the chosen document, so Next can be shown straight away.
        Me.grpBrowse.Visible = True
        Me.btnPrevious.Visible = False
        Me.btnNext.Visible = True
        Me.btnFinish.Visible = False

    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        '*****************************************************************************************************
        'Procedure:   frmCheckOut.btnNext_Click
        'Description: Moves on to the under change information step
        'Inputs:        none
        'Returns:       none
        'Referenced:    none
        '*****************************************************************************************************
        Me.grpBrowse.Visible = False
        Me.grpUnderChangeInfo.Visible = True
        Me.txtUnderChangeComment.Focus()
        Me.btnFinish.Top = Me.btnNext.Top
        Me.btnFinish.Left = Me.btnNext.Left
        Me.btnFinish.Visible = True
        ' Previous is shown only on this path, because the user reached this step from the browse
        ' step.
        Me.btnPrevious.Visible = True
        Me.btnNext.Visible = False
    End Sub

    ''' <summary>
    ''' Validates the input, re-checks the document's status on the server, marks it under change,
    ''' then optionally downloads its Design Format. Results go into CheckOutResult; any exception
    ''' cancels the checkout through btnCancel.
    ''' </summary>
    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        '*****************************************************************************************************
        'Procedure:   frmCheckOut.btnFinish_Click
        'Description: Attempts to check out a Document
        'Inputs:        none
        'Returns:       none
        'Referenced:    none
        '*****************************************************************************************************
        Dim bPostUnderChangeAvailable As Boolean
        Dim bDownloadOK As Boolean
        Dim bMarkedUnderChange As Boolean = False
        Dim oItemFromDB As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = Nothing
        Dim sReturnMessage, sCachedFile As String
        Dim sDocumentChangeScript As String = ""
        sReturnMessage = ""
        sCachedFile = ""
        Try
            'Check if fields have valid data, if not, exit the function
            Dim sMessage As String
            sMessage = ""
            'Item
            If oFolderItem.ID = "" Then
                sMessage = sMessage & "You must browse a Document to continue." & vbNewLine
            End If
            'Under change status
            If rdoUnderChangeAvailable.Checked = False And rdoUnderChangeUnavailable.Checked = False Then
                sMessage = sMessage & "You must choose an Under Change Status." & vbNewLine
            End If
            'Comment
            If Me.txtUnderChangeComment.Text.Trim = "" Then
                sMessage = sMessage & "You must enter an Under Change Comment." & vbNewLine
            End If
            ' All missing fields are collected first so that one alert lists every problem.
            If sMessage <> "" Then
                sDummy = DFM_Core.Functions.ShowAlert("The following information is required.  Please correct and try again." & vbNewLine & sMessage, "Missing Information Required", "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            'Get the latest details from the database
            'If the Document is already Under change, stop this procedure
            oItemFromDB = ParentClass.GetItemDetails(oFolderItem.ID)
            ' The status shown at browse time can be stale, so it is read again just before the
            ' change. If another user finished first, the checkout stops here and the document is
            ' left untouched.
            If oItemFromDB.UnderChangeStatus <> "NotUnderChange" Then
                sDummy = "This Document is already being changed by another user."
                sDummy = sDummy & vbNewLine & oItemFromDB.UnderChangeEntityName & " must have started a change at the same time that you did, and pressed 'Finish' first."
                sDummy = sDummy & vbNewLine & oItemFromDB.UnderChangeEntityName & " gave the following reason for changing the document : " & oItemFromDB.UnderChangeComment
                sDummy = sDummy & vbNewLine & "Please contact " & oItemFromDB.UnderChangeEntityName & " to coordinate the change to this document."
                sDummy = DFM_Core.Functions.ShowAlert(sDummy, "Document Under Change", "OK", "", "", 1, 0, False)
                ' PerformClick runs btnCancel_Click, which sets FormCancelled and hides the form.
                Me.btnCancel.PerformClick()
                Exit Sub
            End If

            ' Every exit path after this point resets the cursor: the failed download, the normal
            ' finish and the Catch block.
            Me.Cursor = Cursors.WaitCursor

            'Run procedure to set item under change
            bPostUnderChangeAvailable = rdoUnderChangeAvailable.Checked
            sDocumentChangeScript = "DFM Document Change " & vbNewLine & txtUnderChangeComment.Text
            ' A non-empty return is treated as "a Design Format was found" and is passed on as the
            ' download queue input. The untrimmed comment text is what gets stored.
            sReturnMessage = ParentClass.UpdateItemUnderChange(oFolderItem.ID, True, bPostUnderChangeAvailable, txtUnderChangeComment.Text, False, sDocumentChangeScript)
            bMarkedUnderChange = True

            ' When this flag is off, nothing is downloaded and sCachedFile stays empty, but the
            ' item is still marked under change.
            If Me.DownloadDesignFormatZIP = True Then
                'If a Design Format was found
                If sReturnMessage <> "" Then
                    'download the file
                    sCachedFile = ParentClass.AddLANLARELFilesToDownloadQueue(sReturnMessage)
                End If
            Else
                sCachedFile = ""
            End If

            'Now Download the file
            If sCachedFile <> "" Then
                'If the cached file is a ZIP, strip off anything else
                If sCachedFile.Contains("|") Then
                    ' Only the text before the first "|" is kept as the file name, e.g.
                    ' "abc.zip|x" becomes "abc.zip".
                    sCachedFile = sCachedFile.Substring(0, sCachedFile.IndexOf("|"))
                End If
                bDownloadOK = False
                'Make sure the correct path exists
                If IO.Directory.Exists(IO.Path.Combine(IO.Path.GetTempPath(), "DFM Storage", "Temp")) = False Then
                    IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "DFM Storage", "Temp"))
                End If
                bDownloadOK = ParentClass.FileDownload(IO.Path.Combine(IO.Path.GetTempPath(), "DFM Storage", "Temp", sCachedFile), "Remote Download", "Downloading Design Format from server", True, False, False, "")

                If bDownloadOK = False Then
                    'The download failed, set the item back to not under change
                    sReturnMessage = ParentClass.UpdateItemUnderChange(oFolderItem.ID, False, True, "", False, "DFM Document Change Cancelled")
                    Me.Cursor = Cursors.Default
                    CheckOutResult.FormCancelled = True
                    Me.Close()
                    Exit Sub
                End If

            End If

            'Get the return message
            Dim sMyMsg As String
            sMyMsg = vbNewLine & "The status for " & oFolderItem.DisplayName & " has been changed."
            If sReturnMessage <> "" Then
                sMyMsg = sMyMsg & vbNewLine & vbNewLine & "A Design Format was found for " & oFolderItem.DisplayName & "."
            End If
            If sCachedFile <> "" Then
                sMyMsg = sMyMsg & vbNewLine & vbNewLine & "The Design Format was successfully downloaded."
            End If
            sMyMsg = sMyMsg & vbNewLine & vbNewLine & "Click the OK button to process the Design Format."
            'Process results
            CheckOutResult.CachedFile = sCachedFile
            CheckOutResult.FormCancelled = False
            CheckOutResult.Item = oFolderItem
            CheckOutResult.NewUnderChangeComment = txtUnderChangeComment.Text
            If rdoUnderChangeAvailable.Checked = True Then
                CheckOutResult.NewUnderChangeStatus = "UnderChangeAvailable"
            Else
                CheckOutResult.NewUnderChangeStatus = "UnderChangeUnavailable"
            End If
            CheckOutResult.SequenceNumber = sSequenceNumber
            ' A new GUID is generated for every successful checkout.
            CheckOutResult.NewDesignID = DFM_Core.Functions.GetGUID

            'Close the form
            Me.Cursor = Cursors.Default
            sDummy = DFM_Core.Functions.ShowAlert(sMyMsg, "Document Change", "OK", "", "", 1, 0, False)
            ' Closing a modal dialog does not dispose it: its results are read through
            ' CheckOutResult.
            Me.Close()

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            DFM_Core.Functions.ShowMessage("Document Change Error", "Could not complete Document Change", "Contact your administrator." & vbNewLine & vbNewLine & DFMex.FormatMessage(ex.Message), ex.ToString, True, 0, False)
            ' Any failure is reported and then handled as a cancel.
            If bMarkedUnderChange Then
                Try
                    'Set the item back to not under change
                    ParentClass.UpdateItemUnderChange(oFolderItem.ID, False, True, "", False, "DFM Document Change Cancelled")
                Catch
                End Try
            End If
            Me.btnCancel.PerformClick()
        Finally
            oItemFromDB = Nothing
        End Try

    End Sub

#End Region 'Event Handlers


End Class
