' A dialog that loads user preferences from DFM_Settings into its controls, saves them back on OK,
' and can wipe the local offline design cache. Load copies each stored setting into a control.
' Restore Defaults only sets control states, so nothing is stored until OK runs. OK writes a
' setting only when its control differs from the stored value, and skips the folder and
' context-menu settings while server override is checked. Delete warns about edits in progress,
' backs up the local log, deletes and recreates the design space folder, then clears the design
' index.
Imports DFMcore
Imports System.IO

Public Class dlgManageDefaults

    ''' <summary>
    ''' Parent window, passed to the constructor; the Delete handler gets its document table, folder
    ''' paths, application name and exception display from it.
    ''' </summary>
    Private oParent As DFM_Loose

    Public Sub New(ByVal DFM As DFM_Loose)
        InitializeComponent()
        oParent = DFM
    End Sub

    Private Sub dlgManageDefaults_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        'Checks the checkboxes based off the local settings values
        chkAutoExpandFolders.Checked = DFM_Settings.AutoExpandFolders
        chkShowAllDocuments.Checked = DFM_Settings.ShowAllDocuments
        chkAllowServerOverRide.Checked = DFM_Settings.AllowServerOverride

        chkOpen.Checked = DFM_Settings.cMenuShowOpen
        chkEdit.Checked = DFM_Settings.cMenuShowEdit
        chkExtract.Checked = DFM_Settings.cMenuShowExtract
        chkSubmitChanges.Checked = DFM_Settings.cMenuShowSubmitChanges
        chkUndoCheckout.Checked = DFM_Settings.cMenuShowUndoCheckOut
        chkRevise.Checked = DFM_Settings.cMenuShowRevise
        chkView.Checked = DFM_Settings.cMenuShowView

        chkAdvancedViewAction.Checked = DFM_Settings.ViewActionIncludeAdvanced

        ' When advanced actions are off, this changes the stored ViewAction to Automatic as soon
        ' as the dialog loads, not when OK is clicked.
        If DFM_Settings.ViewActionIncludeAdvanced Then
            ' The Count = 1 test stops the two advanced entries from being added again if the list
            ' already holds them.
            If cboViewableAction.Items.Count = 1 Then
                cboViewableAction.Items.Add(DFM_Settings.ViewActionType.Printable_Format.ToString)
                cboViewableAction.Items.Add(DFM_Settings.ViewActionType.Design_Format.ToString)
            End If
        Else
            DFM_Settings.ViewAction = DFM_Settings.ViewActionType.Automatic
        End If

        cboThumbnailSize.SelectedItem = DFM_Settings.ThumbnailSize()
        cboViewableAction.SelectedItem = DFM_Settings.ViewAction().ToString
        chkViewableFormat.Checked = DFM_Settings.SyncViewable
        chkPrintableFormat.Checked = DFM_Settings.SyncPrintable
        chkDesignFormat.Checked = DFM_Settings.SyncDesign
        chkPromptToSaveSyncs.Checked = DFM_Settings.PromptSaveSync

        chkDeferErrors.Checked = DFM_Settings.AccumulateErrors
        cboErrorAbortLevel.SelectedItem = DFM_Settings.MaxErrors.ToString
    End Sub

    ''' <summary>
    ''' Only the controls change here; the stored values are updated later by btnOk_Click, and only
    ''' if the user clicks OK.
    ''' </summary>
    Private Sub btnRestoreDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreDefaults.Click
        chkAutoExpandFolders.Checked = False
        chkShowAllDocuments.Checked = False
        chkAllowServerOverRide.Checked = True
        chkOpen.Checked = True
        chkEdit.Checked = True
        chkExtract.Checked = True
        chkSubmitChanges.Checked = True
        chkUndoCheckout.Checked = True
        chkRevise.Checked = False
        chkView.Checked = False
        cboThumbnailSize.SelectedItem = "100%"

        ' Unchecking the advanced box on the next line fires its CheckedChanged handler, which
        ' selects Automatic again, so this selection stays the same either way.
        cboViewableAction.SelectedItem = "Automatic"
        chkAdvancedViewAction.Checked = False
        chkViewableFormat.Checked = True
        chkPrintableFormat.Checked = False
        chkDesignFormat.Checked = True
        chkPromptToSaveSyncs.Checked = True

        chkDeferErrors.Checked = True
        cboErrorAbortLevel.SelectedItem = "5"
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        'If the allow server values do not match, set them
        If chkAllowServerOverRide.Checked <> DFM_Settings.AllowServerOverride Then
            DFM_Settings.AllowServerOverride = chkAllowServerOverRide.Checked
        End If

        'If the allow server checkbox isn't checked, we update all of the manual settings
        If Not chkAllowServerOverRide.Checked Then

            'If the auto expand value does not match the check box state, set it
            If chkAutoExpandFolders.Checked <> DFM_Settings.AutoExpandFolders Then
                DFM_Settings.AutoExpandFolders = chkAutoExpandFolders.Checked
            End If

            If chkShowAllDocuments.Checked <> DFM_Settings.ShowAllDocuments Then
                DFM_Settings.ShowAllDocuments = chkShowAllDocuments.Checked
            End If

            'If the revise setting does not match the revise checkbox state, set it
            If chkRevise.Checked <> DFM_Settings.cMenuShowRevise Then
                DFM_Settings.cMenuShowRevise = chkRevise.Checked
            End If

            If chkOpen.Checked <> DFM_Settings.cMenuShowOpen Then
                DFM_Settings.cMenuShowOpen = chkOpen.Checked
            End If

            If chkEdit.Checked <> DFM_Settings.cMenuShowEdit Then
                DFM_Settings.cMenuShowEdit = chkEdit.Checked
            End If

            If chkExtract.Checked <> DFM_Settings.cMenuShowExtract Then
                DFM_Settings.cMenuShowExtract = chkExtract.Checked
            End If

            If chkSubmitChanges.Checked <> DFM_Settings.cMenuShowSubmitChanges Then
                DFM_Settings.cMenuShowSubmitChanges = chkSubmitChanges.Checked
            End If

            If chkUndoCheckout.Checked <> DFM_Settings.cMenuShowUndoCheckOut Then
                DFM_Settings.cMenuShowUndoCheckOut = chkUndoCheckout.Checked
            End If

            If chkView.Checked <> DFM_Settings.cMenuShowView Then
                DFM_Settings.cMenuShowView = chkView.Checked
            End If
        End If

        ' The thumbnail size is compared and stored as text, so a stored value of "100%" matches
        ' the combo item "100%".
        If cboThumbnailSize.SelectedItem IsNot Nothing AndAlso cboThumbnailSize.SelectedItem.ToString <> DFM_Settings.ThumbnailSize().ToString Then
            DFM_Settings.ThumbnailSize = cboThumbnailSize.SelectedItem.ToString
        End If

        If cboViewableAction.SelectedItem.ToString <> DFM_Settings.ViewAction().ToString Then
            ' The combo holds enum names as text, so ViewActionFromString turns the chosen name
            ' back into a ViewActionType before it is stored.
            DFM_Settings.ViewAction = DFM_Settings.ViewActionFromString(cboViewableAction.SelectedItem.ToString)
        End If

        If chkAdvancedViewAction.Checked <> DFM_Settings.ViewActionIncludeAdvanced Then
            DFM_Settings.ViewActionIncludeAdvanced = chkAdvancedViewAction.Checked
        End If

        If chkViewableFormat.Checked <> DFM_Settings.SyncViewable Then
            DFM_Settings.SyncViewable = chkViewableFormat.Checked
        End If

        If chkPrintableFormat.Checked <> DFM_Settings.SyncPrintable Then
            DFM_Settings.SyncPrintable = chkPrintableFormat.Checked
        End If

        If chkDesignFormat.Checked <> DFM_Settings.SyncDesign Then
            DFM_Settings.SyncDesign = chkDesignFormat.Checked
        End If

        If chkPromptToSaveSyncs.Checked <> DFM_Settings.PromptSaveSync Then
            DFM_Settings.PromptSaveSync = chkPromptToSaveSyncs.Checked
        End If

        If chkDeferErrors.Checked <> DFM_Settings.AccumulateErrors Then
            DFM_Settings.AccumulateErrors = chkDeferErrors.Checked
        End If

        ' Abort level: with no selection the stored value is kept; text that parses, such as "10",
        ' is stored if it differs; any other text falls back to 5.
        Dim iMaxErrors As Integer
        If cboErrorAbortLevel.SelectedItem Is Nothing Then
            ' Nothing is selected, so the stored value is kept.
        ElseIf Integer.TryParse(cboErrorAbortLevel.SelectedItem.ToString, iMaxErrors) Then
            If iMaxErrors <> DFM_Settings.MaxErrors Then
                DFM_Settings.MaxErrors = iMaxErrors
            End If
        Else
            If 5 <> DFM_Settings.MaxErrors Then
                DFM_Settings.MaxErrors = 5
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when focus leaves one of the server-controllable checkboxes. It only shows an alert and
    ''' never sets e.Cancel, so focus still moves on; while override is checked, btnOk_Click ignores
    ''' these boxes anyway.
    ''' </summary>
    Private Sub chk_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles chkRevise.Validating, chkShowAllDocuments.Validating, chkOpen.Validating, chkEdit.Validating, chkExtract.Validating, chkSubmitChanges.Validating, chkUndoCheckout.Validating, chkView.Validating, chkAutoExpandFolders.Validating
        If chkAllowServerOverRide.Checked Then
            DFM_Core.Functions.ShowAlert("Settings are currently controlled by the server.  Uncheck 'Check Server for Preferences' if you would like to control your settings yourself.", "Settings are controlled by the LANLAREL Server", "OK", "", "", 1, 0, False)
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try

            ' The list returned for these arguments is treated as the documents that have an edit
            ' in progress on this computer.
            Dim iBuild As Integer = 0
            Dim iCurrentIndex As Integer = 0
            Dim oList As New DFM_ListDesign

            iBuild += 1024

            Dim sEditInProgress As String = ""
            oList = oParent.Tables.DesignIndex.Documents.GetDocumentList(iBuild, iCurrentIndex, "", "", "")

            ' With an empty list there is no prompt and the cache is deleted at once. ShowAlert
            ' returns the caption of the clicked button, so "Cancel" ends the handler before
            ' anything is deleted.
            If oList.Count > 0 Then
                For Each document As DFM_TablesDocumentsRow In oList
                    sEditInProgress &= document.Design_Name & " " & document.Last_Activity_Date & vbCrLf
                Next

                If DFM_Core.Functions.ShowAlert("Warning - The following files have an Edit in progress on this computer.  If you delete the cache, you will lose any changes you have made to these files:" & vbCrLf & vbCrLf & sEditInProgress, "Edits were found", "OK", "Cancel", "", 1, 0, False) = "Cancel" Then Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            ' The log lives inside the folder that is about to be deleted, so it is first zipped
            ' into the storage path. Now.ToOADate names the file, giving for example
            ' Backup_DFMLocalLog_45123.5.zip.
            If IO.File.Exists(IO.Path.Combine(oParent.FileOps.DesignSpacePath, "DFMLocalLog.txt")) Then

                ' This Try has no Catch, so a zip failure goes to the outer Catch, and the folder
                ' is then neither deleted nor recreated.
                Try

                    Dim zipCollection As New ArrayList
                    zipCollection.Add(IO.Path.Combine(oParent.FileOps.DesignSpacePath, "DFMLocalLog.txt"))

                    DFM_Core.Functions.ZipFiles(zipCollection, oParent.FileOps.DesignSpacePath, IO.Path.Combine(oParent.DFMStoragePath(), "Backup_DFMLocalLog_" & Now.ToOADate & ".zip"), "", False)

                Finally

                End Try
            End If

            ' On a partial delete the handler stops here, so the folder is not recreated and the
            ' design index keeps its rows.
            If Not DFM_Core.Functions.DeleteDirectory(oParent.FileOps.DesignSpacePath, True) Then
                Me.Cursor = Cursors.Default
                DFM_Core.Functions.ShowAlert("Warning - Some files could not be deleted.  They may have been open or in use.", oParent.ApplicationName, "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            Me.Cursor = Cursors.Default

            ' The delete removed the folder itself, so an empty one is created again for later
            ' file operations.
            System.IO.Directory.CreateDirectory(oParent.FileOps.DesignSpacePath)

            DFM_Core.Functions.ShowAlert("All offline content has been deleted", oParent.ApplicationName, "OK", "", "", 1, 0, False)

            ' The index is cleared only after the folder was fully deleted and recreated, and
            ' after the user has closed the success alert.
            oParent.Tables.DesignIndex.ClearAll()

        Catch ex As Exception
            ' The cursor is reset before the exception dialog opens, so the wait cursor does not
            ' stay up while the error is shown; Finally resets it again on every path.
            Me.Cursor = Cursors.Default
            oParent.DFMex.ShowException(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Unchecking the box only moves the selection back to Automatic. The advanced entries stay in
    ''' the list, and the Count check stops them from being added twice when the box is checked
    ''' again.
    ''' </summary>
    Private Sub chkAdvancedViewAction_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAdvancedViewAction.CheckedChanged
        'If the advanced setting was unchecked reset the combobox 
        If Not chkAdvancedViewAction.Checked Then
            cboViewableAction.SelectedItem = DFM_Settings.ViewActionType.Automatic.ToString
        Else
            If cboViewableAction.Items.Count = 1 Then
                cboViewableAction.Items.Add(DFM_Settings.ViewActionType.Printable_Format.ToString)
                cboViewableAction.Items.Add(DFM_Settings.ViewActionType.Design_Format.ToString)
            End If
        End If
    End Sub

End Class
