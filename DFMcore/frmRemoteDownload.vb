' Downloads one file from a remote web service into a local path, in chunks of
' CoreSettings.PacketSize bytes, and can resume a partial file left by an earlier run. The caller
' sets CoreSettings, FullPath and optionally VaultFileName, DisableResume and SilentOperation
' before showing the form; the Load handler then runs DownloadFile to completion. The Cancel
' button only raises a flag, which the chunk loop checks after each write, since
' Application.DoEvents lets clicks through. DialogResult is always Cancel when DownloadFile
' returns, so callers must read FormCancelled to learn whether the file is in place.
Imports System.IO

Friend Class frmRemoteDownload
    ' Screen object to control the downloading of files

    ' Data Members
    Private oCoreSettings As DFM_CoreSettings
    ''' <summary>
    ''' Local destination; when VaultFileName is empty its file name is also the name requested from
    ''' the server.
    ''' </summary>
    Private sFullPath As String = ""
    Private sVaultFileName As String = ""
    ''' <summary>
    ''' Starts True so that every exit path that does not reach a verified or already-present file
    ''' reports cancellation.
    ''' </summary>
    Private bFormCalcelled As Boolean = True
    ''' <summary>
    ''' Set by btnCancel_Click and polled only between chunks, so a click takes effect after the
    ''' current request finishes.
    ''' </summary>
    Private bUserCancelled As Boolean = False
    Private bDisableResume As Boolean = False
    Private bSilentOperation As Boolean = False
    ''' <summary>
    ''' Receives the result of single-button alerts, where the answer does not matter.
    ''' </summary>
    Private sDummy As String

    Public Property CoreSettings() As DFM_CoreSettings
        Get
            Return oCoreSettings
        End Get
        Set(ByVal Value As DFM_CoreSettings)
            oCoreSettings = Value
        End Set
    End Property
    ''' <summary>
    ''' When True, a shorter local file is always restarted rather than resumed, and the cancel
    ''' prompt drops the 'Resume Later' choice.
    ''' </summary>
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
    Public Property VaultFileName() As String
        Get
            Return sVaultFileName
        End Get
        Set(ByVal Value As String)
            sVaultFileName = Value
        End Set
    End Property
    ''' <summary>
    ''' Suppresses every alert and substitutes fixed answers: 'Continue' on a name clash, 'Resume'
    ''' on a partial file, and 'Resume Later' or 'Cancel Download' (with DisableResume) on a user
    ''' cancel.
    ''' </summary>
    Public Property SilentOperation() As Boolean
        Get
            Return bSilentOperation
        End Get
        Set(ByVal Value As Boolean)
            bSilentOperation = Value
        End Set
    End Property
    ''' <summary>
    ''' Each step records a message in sError, and for exceptions also oException, then jumps to
    ''' CleanUp. The Finally block closes the stream and disposes the client on every path, and the
    ''' error is reported once at the end.
    ''' </summary>
    Private Sub DownloadFile()
        Dim oClient As DFM_RemoteDORVODORClient = Nothing
        Dim oDFMerror As New DFM_Exception
        Dim oSSAuser As PelnoRa.DORVODOR_UserInfo
        Dim sError As String = ""
        Dim oException As Exception = Nothing

        ' Local Settings
        Dim iByteCount As Integer
        Dim iPacketSize As Integer = CoreSettings.PacketSize
        ' The array bound is an upper index, so this holds iPacketSize + 1 bytes; the array is
        ' replaced by each DownloadChunk result anyway.
        Dim iChunk(iPacketSize) As Byte
        Dim oStream As FileStream = Nothing
        ' Bytes already on disk when this session starts, so speed and time estimates count only
        ' bytes fetched now.
        Dim lFinalLen As Long = 0&
        Dim dStartTime As Decimal = 0
        Dim dElapsedTime As Decimal = 0
        Dim oFileInfo As FileInfo = Nothing
        Dim sLocalHash As String = ""

        Dim sDisplayFileName As String = ""
        Dim sFileHash As String = ""
        Dim lFileSize As Long = 0&
        Dim sPromptMessage As String = ""
        Dim bFileExists As Boolean = False
        Dim sResponse As String = ""

        Try
            ' Validate the local file name
            oFileInfo = New FileInfo(FullPath)
            ' Only the Exists read is guarded here; an exception from the FileInfo constructor
            ' above reaches the outer Catch with the generic message.
            Try
                bFileExists = oFileInfo.Exists
            Catch ex As Exception
                sError = "Invalid filename supplied for download." & vbCrLf & "(" & FullPath & ")"
            End Try
            If sError <> "" Then GoTo CleanUp


            ' Get the Web Service Proxy
            Try
                oClient = New DFM_RemoteDORVODORClient(CoreSettings.DORVODOR_URL, CoreSettings.Timeout, CoreSettings.TransportFormat, CoreSettings.ProxySettings)
            Catch ex As Exception
                sError = oDFMerror.FormatMessage(ex.Message)
                oException = ex
            End Try
            ' GoTo CleanUp lands at the end of the Try body, so the Finally block still runs.
            If sError <> "" Then GoTo CleanUp

            ' Get the authorization hash for this user
            oSSAuser = CoreSettings.oUser
            Try
                ' The hash is stored on oSSAuser, which is passed with every later server call.
                oSSAuser.AuthorizationHash = oClient.FileDownload.GetAuthorizationHash(oSSAuser)
            Catch ex As Exception
                sError = oDFMerror.FormatMessage(ex.Message)
                oException = ex
            End Try
            If sError <> "" Then GoTo CleanUp

            ' Select a file name
            If VaultFileName = "" Then
                ' Lookup the cabinet file based on the file name (server allocated cab)
                sDisplayFileName = Path.GetFileName(FullPath)
            Else
                ' Use an unwrapped file ( Not existing in the vault )
                sDisplayFileName = VaultFileName
                oFileInfo = Nothing
                ' The download goes to a sibling file and is renamed later; e.g. FullPath
                ' C:\Docs\report.pdf with VaultFileName abc.dat writes C:\Docs\abc.dat and
                ' requests abc.dat from the server.
                oFileInfo = New FileInfo(Path.Combine(Path.GetDirectoryName(FullPath), VaultFileName))
            End If

            ' Get information about file on server
            Try
                If Not oClient.FileDownload.FileExists(sDisplayFileName, oSSAuser) Then
                    sError = "Source file not found on remote server."
                    ' Leaves sError set so the check below skips the hash and size calls.
                    Exit Try
                End If
                sFileHash = oClient.FileDownload.GetFileHash(sDisplayFileName, oSSAuser)
                lFileSize = oClient.FileDownload.GetFileSize(sDisplayFileName, oSSAuser)
            Catch ex As Exception
                sError = oDFMerror.FormatMessage(ex.Message)
                oException = ex
            End Try
            If sError <> "" Then GoTo CleanUp

            ' Check local status of file if not existing in the vault
            If VaultFileName <> "" Then
                ' Check the same file name for a different file
                If File.Exists(FullPath) Then
                    ' Check the hash value of the existing file
                    sLocalHash = DFM_Core.Functions.GetFileHash(FullPath)
                    ' FullPath already holds the server's content, so this counts as success
                    ' without any transfer.
                    If sLocalHash = sFileHash Then
                        If Not bSilentOperation Then
                            sDummy = DFM_Core.Functions.ShowAlert("The file has already been downloaded from the server.", "Download Complete", "OK", "", "", 1, 0, False)
                        End If
                        bFormCalcelled = False
                        GoTo CleanUp
                    Else
                        ' Same file name, different hash, therefore different file
                        If bSilentOperation Then
                            sResponse = "Continue"
                        Else
                            sPromptMessage = "A different file with the same name already exists on your computer." & vbCrLf & vbCrLf
                            sPromptMessage = sPromptMessage & "Click 'Continue' to discard the existing file." & vbCrLf
                            sPromptMessage = sPromptMessage & "Click 'Cancel' to cancel the download." & vbCrLf
                            sResponse = DFM_Core.Functions.ShowAlert(sPromptMessage, "Previous Download Detected", "Continue", "Cancel", "", 1, 0, False)
                        End If
                        If sResponse = "Continue" Then
                            ' Removes the differing file so that the final MoveTo onto FullPath
                            ' does not meet an existing file.
                            File.Delete(FullPath)
                        Else
                            bFormCalcelled = True
                            GoTo CleanUp
                        End If
                    End If
                End If
            End If

            ' Check local status of file (finished, incomplete, bad)
            If oFileInfo.Exists Then
                ' Verify hashes
                sLocalHash = DFM_Core.Functions.GetFileHash(oFileInfo.FullName)
                ' A match on both hash and size means done. A shorter file is resumed or
                ' restarted. Anything else, an equal length with a different hash or a longer
                ' file, is treated as corrupt and deleted.
                If sLocalHash = sFileHash And oFileInfo.Length = lFileSize Then
                    If Not bSilentOperation Then
                        sDummy = DFM_Core.Functions.ShowAlert("The file has already been downloaded from the server.", "Download Complete", "OK", "", "", 1, 0, False)
                    End If
                    bFormCalcelled = False
                    GoTo CleanUp
                ElseIf oFileInfo.Length < lFileSize Then
                    ' Local file is smaller than server file, look for partial download
                    If bDisableResume Then
                        sResponse = "Start Over"
                    ElseIf bSilentOperation Then
                        sResponse = "Resume"
                    Else
                        ' Incomplete file, prompt to complete
                        sPromptMessage = "A previous download of this file has been cancelled." & vbCrLf & vbCrLf
                        sPromptMessage = sPromptMessage & "Click 'Resume' to finish the previous download." & vbCrLf
                        sPromptMessage = sPromptMessage & "Click 'Start Over' to discard the previous download." & vbCrLf
                        sResponse = DFM_Core.Functions.ShowAlert(sPromptMessage, "Previous Download Detected", "Resume", "Start Over", "", 1, 0, False)
                    End If
                    If sResponse = "Start Over" Then
                        oFileInfo.Delete()
                        lFinalLen = 0&
                    Else
                        ' Resume offset; e.g. a server file of 1000 bytes with 400 on disk
                        ' continues from byte 400.
                        lFinalLen = oFileInfo.Length
                    End If
                Else
                    ' Local File is larger than Server file, its bad
                    If Not bSilentOperation Then
                        sDummy = DFM_Core.Functions.ShowAlert("A corrupt version of the file has been found on your computer, which will now be replaced." & _
                            vbCrLf & "If this conditions persists contact your local administrator for support.", "Error Being Repaired", "OK", "", "", 1, 0, False)
                    End If
                    ' File is corrupt, delete
                    oFileInfo.Delete()
                End If
            End If

            ' Get the file stream
            oStream = oFileInfo.Open(FileMode.Append, FileAccess.Write)

            ' Record the start of transfer time
            dStartTime = Environment.TickCount()

            ' Get the first chunk
            Try
                ' The offset is the stream length, so Append mode and resume agree: after a
                ' restart or delete it is 0, otherwise it is the bytes already written. The loop
                ' relies on this call setting iByteCount to the number of valid bytes returned.
                iChunk = oClient.FileDownload.DownloadChunk(sDisplayFileName, oStream.Length, iPacketSize, iByteCount, oSSAuser)
            Catch ex As Exception
                sError = oDFMerror.FormatMessage(ex.Message)
                oException = ex
            End Try
            If sError <> "" Then GoTo CleanUp
            ' The transfer ends when the server returns zero bytes, not when the local length
            ' reaches lFileSize. After each write, DoEvents lets the Cancel click run, and the
            ' progress bar is set to the percentage of lFileSize on disk.
            Do While iByteCount > 0
                ' Write it to the output stream
                oStream.Write(iChunk, 0, iByteCount)

                ' Let the UI refresh
                Application.DoEvents()

                'Calculate total time and elapsed times
                dElapsedTime = (Environment.TickCount() - dStartTime) / 1000

                'Update progress bar
                pbDownload.Value = CInt((oStream.Length / lFileSize) * 100)

                'Update bytes and speed read out
                If dElapsedTime > 0 Then
                    ' Speed counts only this session's bytes; e.g. resumed at 400 KB and now at
                    ' 600 KB after 2 s, it shows 100 KB/Sec.
                    lblTransfered.Text = DFM_Core.Functions.FormatFileLen(oStream.Length) & " / " & DFM_Core.Functions.FormatFileLen(lFileSize) & " @ " & _
                        DFM_Core.Functions.FormatFileLen(CLng((oStream.Length - lFinalLen) / dElapsedTime)) & "/Sec"
                End If

                'Update estimated time read out
                If dElapsedTime > 0 Then
                    ' Remaining time is seconds per session byte times bytes left; e.g. 2 s for
                    ' 200 KB with 400 KB still to fetch gives 4 s.
                    lblTimeRemaining.Text = DFM_Core.Functions.FormatSeconds(CLng(((dElapsedTime / (oStream.Length - lFinalLen)) * (lFileSize - oStream.Length))), 3)
                End If

                'should the user decide to cancel the download
                If bUserCancelled = True Then
                    ' Give the user an option to finish the download now
                    If bDisableResume Then
                        ' With resume disabled a partial file would be restarted on the next run,
                        ' so only finishing now or discarding is offered.
                        If bSilentOperation Then
                            sResponse = "Cancel Download"
                        Else
                            sPromptMessage = "You have chosen to cancel the file download." & vbCrLf & vbCrLf
                            sPromptMessage = sPromptMessage & "Click 'Continue' to finish this file download now." & vbCrLf
                            sPromptMessage = sPromptMessage & "Click 'Cancel Download' to discard all progress." & vbCrLf
                            sResponse = DFM_Core.Functions.ShowAlert(sPromptMessage, "Download Cancelled", "Continue", "Cancel Download", "", 1, 0, False)
                        End If
                    Else
                        If bSilentOperation Then
                            sResponse = "Resume Later"
                        Else
                            sPromptMessage = "You have chosen to cancel the file download." & vbCrLf & vbCrLf
                            sPromptMessage = sPromptMessage & "Click 'Continue' to finish this file download now." & vbCrLf
                            sPromptMessage = sPromptMessage & "Click 'Resume Later' to finish this download later." & vbCrLf
                            sPromptMessage = sPromptMessage & "Click 'Cancel Download' to discard all progress." & vbCrLf
                            sResponse = DFM_Core.Functions.ShowAlert(sPromptMessage, "Download Cancelled", "Continue", "Resume Later", "Cancel Download", 1, 0, False)
                        End If
                    End If
                    ' 'Continue' clears the flag, and 'Resume Later' keeps the partial file for a
                    ' later run to resume. Any other answer leaves the flag set, so the prompt
                    ' comes back after the next chunk.
                    Select Case sResponse
                        Case "Continue"
                            bUserCancelled = False
                        Case "Resume Later"
                            bFormCalcelled = True
                            GoTo CleanUp
                        Case "Cancel Download"
                            bFormCalcelled = True
                            oStream.Flush()
                            ' The stream must be closed before the file can be deleted, since it
                            ' is still open for writing.
                            oStream.Close()
                            oStream = Nothing
                            oFileInfo.Delete()
                            GoTo CleanUp
                    End Select
                End If

                ' Get the next chunk
                Try
                    iChunk = oClient.FileDownload.DownloadChunk(sDisplayFileName, oStream.Length, iPacketSize, iByteCount, oSSAuser)
                Catch ex As Exception
                    sError = oDFMerror.FormatMessage(ex.Message)
                    oException = ex
                End Try
                If sError <> "" Then GoTo CleanUp

            Loop

            'Close stream
            oStream.Flush()
            oStream.Close()
            oStream = Nothing

            'Retrieve info for the completed file
            sResponse = oFileInfo.FullName
            oFileInfo = Nothing
            ' A fresh FileInfo is needed because the earlier object's Length reflects the file
            ' before the transfer.
            oFileInfo = New FileInfo(sResponse)

            sLocalHash = DFM_Core.Functions.GetFileHash(oFileInfo.FullName)
            ' Both hash and size must match the values fetched before the transfer started.
            If sLocalHash = sFileHash And oFileInfo.Length = lFileSize Then
                'File Was Transfered Successfully
            Else
                sError = "File transfer failed.  Local file does not match server file."
                GoTo CleanUp
            End If

            ' If file is an isolated file, move it to the correct name
            If VaultFileName <> "" Then
                ' Renames the sibling onto FullPath only after verification; FullPath was either
                ' absent or deleted by the name-clash check above.
                oFileInfo.MoveTo(FullPath)
            End If

            ' Reached only after a verified transfer.
            bFormCalcelled = False

' Jumps here end the Try block normally; exceptions from the file operations above, such as
' opening, deleting or MoveTo, go to the Catch instead.
CleanUp:
        Catch ex As Exception
            sError = "An unexpected error occurred while downloading file." & vbCrLf
            sError = sError & oDFMerror.FormatMessage(ex.Message)
            oException = ex
        Finally
            ' Cleanup objects used
            If Not IsNothing(oStream) Then
                ' Reached when an error or 'Resume Later' leaves the stream open; flushing keeps
                ' the bytes already received on disk so a later run can resume from them.
                oStream.Flush()
                oStream.Close()
                oStream = Nothing
            End If
            oFileInfo = Nothing
            oSSAuser = Nothing

            ' Dispose of proxy client
            If Not IsNothing(oClient) Then oClient.Dispose()
        End Try

        ' Handle errors
        If sError <> "" Then
            ' In silent mode the error is not shown, but FormCancelled still reports failure.
            If Not bSilentOperation Then
                If IsNothing(oException) Then
                    DFM_Core.Functions.ShowMessage("Download Error", "Could not Download File", sError, "", True, 0, False)
                Else
                    DFM_Core.Functions.ShowMessage("Download Error", "Could not Download File", sError, oException.ToString, True, 0, False)
                End If
            End If
            bFormCalcelled = True
        End If

        ' As in frmRemoteUpload: Mono ignores Close while another modal form is still the active one.
        Me.DialogResult = DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' The download runs synchronously inside Load, so the Load handler does not return until the
    ''' transfer ends.
    ''' </summary>
    Private Sub frmRemoteDownload_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set Display Image
        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        ' Display form (modeless)
        Me.Show()
        ' Shows and paints the form before the blocking download starts, so it is visible during
        ' the transfer.
        Me.Refresh()

        ' Validate form position
        DFM_Core.Functions.UI.ValidateFormPosition(Me)

        ' Start Download
        DownloadFile()
    End Sub
    ''' <summary>
    ''' Only raises the flag; the download loop decides what to do with it.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        bUserCancelled = True
    End Sub
End Class
