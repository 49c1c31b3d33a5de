Option Explicit On
Option Strict On

Imports PelnoRa
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns

''' <summary>
''' Upload dialog that does all its work from the Load handler. The caller reads FormCancelled after
''' it closes.
''' </summary>
Friend Class frmRemoteUpload
    Inherits System.Windows.Forms.Form

    Private oCoreSettings As DFM_CoreSettings
    Private sFullPath As String

    ''' <summary>
    ''' Starts True and is cleared only when the file reaches FinalizeUpload successfully, so any
    ''' early exit or error reports as cancelled.
    ''' </summary>
    Private bFormCalcelled As Boolean = True
    Private bUserCancelled As Boolean = False
    Private bDisableResume As Boolean = False
    Private bSilentOperation As Boolean = False

    Private Constants As DFM_Constants = New DFM_Constants
    Private DFMex As DFM_Exception = New DFM_Exception
    ''' <summary>
    ''' Receives ShowAlert results that are only informational and never tested.
    ''' </summary>
    Private sDummy As String  'Used for dummy returns

#Region " Properties "

    Public Property CoreSettings() As DFM_CoreSettings
        Get
            Return oCoreSettings
        End Get
        Set(ByVal Value As DFM_CoreSettings)
            oCoreSettings = Value
        End Set
    End Property

    Public Property DisableResume() As Boolean
        Get
            Return bDisableResume
        End Get
        Set(ByVal Value As Boolean)
            bDisableResume = Value
        End Set
    End Property

    Public ReadOnly Property FormCancelled() As Boolean
        Get
            Return bFormCalcelled
        End Get
    End Property

    Public Property FullPath() As String
        Get
            Return sFullPath
        End Get
        Set(ByVal Value As String)
            sFullPath = Value
        End Set
    End Property

    Public Property SilentOperation() As Boolean
        Get
            Return bSilentOperation
        End Get
        Set(ByVal Value As Boolean)
            bSilentOperation = Value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Uploads FullPath chunk by chunk, resuming, restarting or finalizing as the server state
    ''' requires. Every failure sets sErrorMsg and leaves through Exit Try, so the Finally block
    ''' always closes the stream and disposes the client before the error is shown.
    ''' </summary>
    Private Sub UploadFile()

        Dim oSSAclient As DFM_RemoteDORVODORClient = Nothing
        Dim sErrorMsg As String = ""
        Dim oEx As Exception = Nothing
        Dim oUser As DORVODOR_UserInfo = Nothing
        Dim oFileInfo As New DORVODOR_FileInfo
        Dim fsFileStream As System.IO.FileStream = Nothing
        Dim nPacketSize As Integer = CoreSettings.PacketSize
        ' VB array bounds are inclusive, so this buffer holds PacketSize + 1 bytes, and every read
        ' below fills up to that length (e.g. 4096 gives 4097-byte chunks).
        Dim arrData(nPacketSize) As Byte
        Dim nReadByteCount As Integer = 0
        Dim nAlreadyUploaded As Long = 0
        Dim nInitialCount As Decimal = 0
        Dim nSecondsElapsed As Decimal = 0
        Dim sMessage As String = ""
        Dim bCompleted As Boolean = False
        Dim nTransferred As Long = 0
        Dim bSuccess As Boolean = False
        Dim sResponse As String = ""

        Try

            'Verify that the file exists
            If System.IO.File.Exists(Me.FullPath) = False Then
                ' File.Exists also returns False for an empty or Nothing path, so those end up
                ' here too.
                sErrorMsg = "Invalid filename supplied for upload." & vbCrLf & "(" & Me.FullPath & ")"
            Else
                'Fill the FileInfo object
                oFileInfo.FullPath = Me.FullPath

                'Verify we have a non-zero filesize
                If oFileInfo.FileSize = 0 Then
                    sErrorMsg = "Invalid (zero-size) file supplied for upload." & vbCrLf & "(" & Me.FullPath & ")"
                End If
            End If

            If sErrorMsg <> "" Then Exit Try

            Try
                oSSAclient = New DFM_RemoteDORVODORClient(CoreSettings.DORVODOR_URL, CoreSettings.Timeout, CoreSettings.TransportFormat, CoreSettings.ProxySettings)
            Catch ex As Exception
                sErrorMsg = DFMex.FormatMessage(ex.Message)
                oEx = ex
            End Try

            If sErrorMsg <> "" Then Exit Try

            ' This is the shared user object from CoreSettings, so the hash set below stays on it
            ' after this method clears its local reference.
            oUser = CoreSettings.oUser

            'Get the authorization token using the server.
            Try
                oUser.AuthorizationHash = oSSAclient.FileUpload.GetAuthorizationHash(oUser)
            Catch ex As Exception
                sErrorMsg = DFMex.FormatMessage(ex.Message)
                oEx = ex
            End Try

            If sErrorMsg <> "" Then Exit Try

            'Verify that the file is not currently being processed.
            Try
                If oSSAclient.FileUpload.FileBeingProcessed(oFileInfo, oUser) Then
                    'Warn user that the upload cannot continue.
                    sErrorMsg = "File is already being processed on server." & vbCrLf & "Contact your local administrator for support."
                    Exit Try
                Else
                    'Check to see if the file is already uploaded.
                    If oSSAclient.FileUpload.FileExists(oFileInfo, oUser) Then
                        'If the file exists, but has been fully uploaded before reaching the 
                        'process queue, then just finialize it (move to process queue)
                        If oSSAclient.FileUpload.VerifyFileCompletion(oFileInfo, oUser) Then
                            'And if we are not in silent-mode, notify the user that we are
                            'just nudging the upload along.
                            If Not bSilentOperation Then
                                sDummy = DFM_Core.Functions.ShowAlert("The file has already been uploaded to the server." & vbCrLf & "The file will be moved to the processing queue.", "Upload Complete", "OK", "", "", 1, 0, False)
                            End If

                            'Move the file to the processing queue
                            bSuccess = oSSAclient.FileUpload.FinalizeUpload(oFileInfo, oUser)
                            If Not bSuccess Then
                                sErrorMsg = "Error finializing upload on remote server."
                                Exit Try
                            End If

                            'If we get this far, it's all ok to continue
                            bFormCalcelled = False
                            ' Skips the streaming loop entirely. FormCancelled is already False.
                            bCompleted = True
                        Else
                            'If the record exists, but the file is incomplete, then try to continue the 
                            'upload process.

                            'First, determine if the file is currently on the server fully.
                            'Second, determine if we need to continue the transfer,
                            If oSSAclient.FileUpload.GetFileSize(oFileInfo, oUser) < oFileInfo.FileSize Then
                                'This indicates we had a previous attempt at uploading the file,
                                'and it was cancelled prematurely.

                                'We can continue where we left off (upload just remaining portions),
                                'or start from scratch.
                                'We will default to continuing, but will allow the user
                                'to restart the entire upload if desired.
                                If bDisableResume = True Then
                                    'Allow the default selection to be Start Over.
                                    sResponse = "Start Over"
                                ElseIf bSilentOperation Then
                                    'To avoid the display of the dialog box, and to ensure that we execute the upload,
                                    'silently, assign the response as 'Resume'
                                    sResponse = "Resume"
                                Else
                                    sMessage = "A previous upload of this file has been cancelled." & vbCrLf & vbCrLf
                                    sMessage += "Click 'Resume' to finish the previous upload." & vbCrLf
                                    sMessage += "Click 'Start Over' to discard the previous upload." & vbCrLf
                                    sResponse = DFM_Core.Functions.ShowAlert(sMessage, "Previous Upload Detected", "Resume", "Start Over", "", 1, 0, False)
                                End If

                                ' DisableResume wins over SilentOperation, so a silent run with
                                ' resume disabled always starts over.
                                If sResponse = "Start Over" Then
                                    'Remove old instance of file
                                    bSuccess = oSSAclient.FileUpload.CancelUpload(oFileInfo, oUser)

                                    'If we get this far, it's all ok to continue
                                    nAlreadyUploaded = 0
                                Else
                                    ' Baseline for the speed and time-left figures, which count
                                    ' only bytes sent in this session.
                                    nAlreadyUploaded = oSSAclient.FileUpload.GetFileSize(oFileInfo, oUser)
                                End If
                            Else
                                'It means we have a corrupt file on the server.  In this
                                'case we wipe it and start over,
                                If Not bSilentOperation Then
                                    sDummy = DFM_Core.Functions.ShowAlert("A corrupt version of the file has been found on the server, which will now be replaced.." & vbCrLf & "If this conditions persists contact your local administrator for support.", "Error Being Repaired", "OK", "", "", 1, 0, False)
                                End If

                                ' nAlreadyUploaded stays 0, so the whole file is sent again.
                                bSuccess = oSSAclient.FileUpload.CancelUpload(oFileInfo, oUser)
                            End If
                        End If
                    End If
                End If  'End of FileBeingProcessed result test
            Catch ex As Exception
                sErrorMsg = DFMex.FormatMessage(ex.Message)
                oEx = ex
            End Try

            If bCompleted Or sErrorMsg <> "" Then Exit Try

            ' FileShare.Read lets other processes read the file while it is being uploaded.
            fsFileStream = New IO.FileStream(oFileInfo.FullPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, IO.FileShare.Read)

            'Grab the starting count
            nInitialCount = Environment.TickCount

            'Seek to end of existing file if necessary
            Try
                If oSSAclient.FileUpload.FileExists(oFileInfo, oUser) Then
                    ' The read position follows what the server already holds, so the first chunk
                    ' sent is the first byte the server lacks.
                    fsFileStream.Position = oSSAclient.FileUpload.GetFileSize(oFileInfo, oUser)
                End If
            Catch ex As Exception
                sErrorMsg = DFMex.FormatMessage(ex.Message)
                oEx = ex
            End Try

            'Go foward only if we haven't already encountered an error.
            If sErrorMsg <> "" Then Exit Try

            'Initial read of file stream
            nReadByteCount = fsFileStream.Read(arrData, 0, arrData.GetLength(0))

            Do While nReadByteCount > 0
                Try
                    ' The return value is used as the running total on the server, not as this
                    ' chunk's size.
                    nTransferred = oSSAclient.FileUpload.UploadChunk(oFileInfo, arrData, nReadByteCount, oUser)
                Catch ex As Exception
                    sErrorMsg = DFMex.FormatMessage(ex.Message)
                    oEx = ex
                End Try

                If sErrorMsg <> "" Then Exit Try

                'Update the View
                Application.DoEvents()

                'Calculate the amount of seconds elapsed
                nSecondsElapsed = (Environment.TickCount - nInitialCount) / 1000

                'Update the Progress bar's value
                pbUpload.Value = CInt((nTransferred / oFileInfo.FileSize) * 100)

                'Update the transfered value.
                If nSecondsElapsed > 0 Then
                    ' Session speed, e.g. resumed at 4 MB, now at 10 MB after 3 s gives 2 MB/Sec.
                    lblTransfered.Text = _
                        DFM_Core.Functions.FormatFileLen(nTransferred) & _
                        " / " & _
                        DFM_Core.Functions.FormatFileLen(oFileInfo.FileSize) & _
                        " @ " & _
                        DFM_Core.Functions.FormatFileLen(CLng((nTransferred - nAlreadyUploaded) / nSecondsElapsed)) & _
                        "/Sec"
                End If

                If nSecondsElapsed > 0 Then
                    ' Seconds per byte this session times bytes left, e.g. 6 MB in 3 s with 2 MB
                    ' left gives 1 second.
                    lblTimeRemaining.Text = DFM_Core.Functions.FormatSeconds(CLng((nSecondsElapsed / (nTransferred - nAlreadyUploaded)) * (oFileInfo.FileSize - nTransferred)), 3)
                End If

                ' Checked only between chunks, so the chunk just sent is already on the server.
                If bUserCancelled Then
                    'Ask the user whether to continue now, resume the upload later
                    '(unless resuming is disabled) or discard the upload.
                    If bDisableResume = True Then
                        sMessage = "You have chosen to cancel the file upload." & vbCrLf & vbCrLf
                        sMessage += "Click 'Continue' to finish this file upload now." & vbCrLf
                        sMessage += "Click 'Cancel Upload' to discard all progress." & vbCrLf
                        sResponse = DFM_Core.Functions.ShowAlert(sMessage, "Upload Cancelled", "Continue", "Cancel Upload", "", 1, 0, False)
                    ElseIf bSilentOperation Then
                        'To avoid the display of the dialog box, assign the response as 'Resume Later'
                        sResponse = "Resume Later"
                    Else
                        sMessage = "You have chosen to cancel the file upload." & vbCrLf & vbCrLf
                        sMessage += "Click 'Continue' to finish this file upload now." & vbCrLf
                        sMessage += "Click 'Resume Later' to finish this upload later." & vbCrLf
                        sMessage += "Click 'Cancel Upload' to discard all progress." & vbCrLf
                        sResponse = DFM_Core.Functions.ShowAlert(sMessage, "Upload Cancelled", "Continue", "Resume Later", "Cancel Upload", 1, 0, False)
                    End If

                    ' Any other response leaves bUserCancelled set, so the prompt appears again
                    ' after the next chunk.
                    Select Case sResponse
                        Case "Continue"
                            bUserCancelled = False
                        Case "Resume Later"
                            ' The partial server copy is kept. A later run finds it smaller than
                            ' the local file and offers to resume.
                            bFormCalcelled = True
                            Exit Try
                        Case "Cancel Upload"
                            ' Its result is not checked. The upload is treated as discarded either
                            ' way.
                            oSSAclient.FileUpload.CancelUpload(oFileInfo, oUser)
                            bFormCalcelled = True
                            Exit Try
                    End Select
                End If

                'Read again
                nReadByteCount = fsFileStream.Read(arrData, 0, arrData.GetLength(0))
            Loop

            'Attempt to finalize the upload.
            Try
                bSuccess = oSSAclient.FileUpload.FinalizeUpload(oFileInfo, oUser)
                ' A False result raises no exception, so oEx stays Nothing and the message is
                ' shown without details.
                If Not bSuccess Then sErrorMsg = "Error finializing upload on remote server."
            Catch ex As Exception
                sErrorMsg = DFMex.FormatMessage(ex.Message)
                oEx = ex
            End Try

            If sErrorMsg <> "" Then Exit Try

            bFormCalcelled = False

        Catch ex As Exception
            sErrorMsg = "An unexpected error occurred while uploading file." & vbCrLf
            sErrorMsg = sErrorMsg & DFMex.FormatMessage(ex.Message)
            oEx = ex
            Exit Try
        Finally
            'Close the file stream if still open
            If Not IsNothing(fsFileStream) Then
                fsFileStream.Flush()
                fsFileStream.Close()
                fsFileStream = Nothing
            End If

            'Release the User object
            oUser = Nothing

            'Release the SSAclient
            If Not IsNothing(oSSAclient) Then oSSAclient.Dispose()
        End Try

        If sErrorMsg <> "" Then
            If Not bSilentOperation Then
                If IsNothing(oEx) Then
                    DFM_Core.Functions.ShowMessage("Upload Error", "Could not Upload File", sErrorMsg, "", True, 0, False)
                Else
                    DFM_Core.Functions.ShowMessage("Upload Error", "Could not Upload File", sErrorMsg, oEx.ToString, True, 0, False)
                End If
            End If
            ' Overrides any earlier success flag, since an error after that point still means the
            ' file is not finalized.
            bFormCalcelled = True
        End If

        ' Setting the result from inside Load ends ShowDialog, which returns control to the caller.
        ' (Mono ignores Close while another modal form, such as the RFI dialog, is still the active one.)
        Me.DialogResult = DialogResult.Cancel

    End Sub

#End Region

#Region " Form Events "

    Private Sub frmRemoteUpload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Load the form background image
        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
        ' Showing and painting first makes the dialog visible before UploadFile blocks the Load
        ' handler.
        Me.Show()
        Me.Refresh()
        DFM_Core.Functions.UI.ValidateFormPosition(Me)
        UploadFile()
    End Sub

    ''' <summary>
    ''' Only raises the flag. The upload loop polls it after each chunk.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        bUserCancelled = True
    End Sub

#End Region

End Class
