' Stands in for the document server (the DORVODOR/LANLAREL server that the client reaches over .NET Remoting).
' FileTransfer serves PelnoRa.IFileDownload and PelnoRa.IFileUpload at DORVODOR/DORVODORRemoteFileTransfer.rem:
' chunked, resumable transfers keyed by the client's file name and hash (SHA1 bytes in decimal).

Friend Class FileTransfer
	Inherits MarshalByRefObject
	Implements IFileDownload, IFileUpload

	' Authorization hashes are made with a secret that lives as long as the server process.
	Private Shared ReadOnly sSecret As String = Guid.NewGuid.ToString
	Private Shared ReadOnly oProcessing As New HashSet(Of String)

	Public Overrides Function InitializeLifetimeService() As Object
		Return Nothing
	End Function

	Private Shared Function AuthorizationFor(ByVal oUserRow As DataRow) As String
		Dim sSeed As String = CStr(oUserRow("UserName")) & "|" & CStr(oUserRow("Password")) & "|" & sSecret
		Using oSha As New System.Security.Cryptography.SHA1Managed
			Return Convert.ToBase64String(oSha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sSeed)))
		End Using
	End Function

	Private Function GetAuthorizationHash(ByVal oUser As DORVODOR_UserInfo) As String Implements IFileDownload.GetAuthorizationHash, IFileUpload.GetAuthorizationHash
		SyncLock Lock
			Return AuthorizationFor(CheckUser(oUser))
		End SyncLock
	End Function

	''' <summary>The user, who must carry the hash GetAuthorizationHash gave.</summary>
	Private Shared Function CheckAuthorized(ByVal oUser As DORVODOR_UserInfo) As DataRow
		Dim oUserRow As DataRow = CheckUser(oUser)
		If oUser.AuthorizationHash <> AuthorizationFor(oUserRow) Then Throw New ApplicationException("DORVODOR_103, The transfer is not authorized.")
		Return oUserRow
	End Function

#Region "Download"

	Private Function Download_FileExists(ByVal sFileName As String, ByVal oUser As DORVODOR_UserInfo) As Boolean Implements IFileDownload.FileExists
		SyncLock Lock
			CheckAuthorized(oUser)
			Return File.Exists(Path.Combine(QueuePath, sFileName))
		End SyncLock
	End Function

	Private Function Download_GetFileSize(ByVal sFileName As String, ByVal oUser As DORVODOR_UserInfo) As Long Implements IFileDownload.GetFileSize
		SyncLock Lock
			CheckAuthorized(oUser)
			Return New FileInfo(Path.Combine(QueuePath, sFileName)).Length
		End SyncLock
	End Function

	Private Function GetFileHash(ByVal sFileName As String, ByVal oUser As DORVODOR_UserInfo) As String Implements IFileDownload.GetFileHash
		SyncLock Lock
			CheckAuthorized(oUser)
			Return FileHash(Path.Combine(QueuePath, sFileName))
		End SyncLock
	End Function

	Private Function DownloadChunk(ByVal sFileName As String, ByVal lStartPosition As Long, ByVal iBufferSize As Integer, ByRef iBytesRead As Integer, ByVal oUser As DORVODOR_UserInfo) As Byte() Implements IFileDownload.DownloadChunk
		SyncLock Lock
			CheckAuthorized(oUser)
			Using oStream As New FileStream(Path.Combine(QueuePath, sFileName), FileMode.Open, FileAccess.Read, FileShare.Read)
				Dim aBuffer(Math.Max(iBufferSize, 1) - 1) As Byte
				oStream.Position = Math.Min(lStartPosition, oStream.Length)
				iBytesRead = oStream.Read(aBuffer, 0, aBuffer.Length)
				If iBytesRead < aBuffer.Length Then ReDim Preserve aBuffer(iBytesRead - 1)
				Return aBuffer
			End Using
		End SyncLock
	End Function

#End Region

#Region "Upload"

	''' <summary>Where the upload of this file (by name and hash) collects.</summary>
	Private Shared Function PartFile(ByVal oFile As DORVODOR_FileInfo) As String
		Dim sHash As String = String.Join("", oFile.FileHash.Split(" "c).Select(Function(s) CInt(s).ToString("x2")).ToArray)
		Return Path.Combine(UploadPath, Path.GetFileName(oFile.FileName) & "." & sHash & ".part")
	End Function

	Private Function FileBeingProcessed(ByVal oFile As DORVODOR_FileInfo, ByVal oUser As DORVODOR_UserInfo) As Boolean Implements IFileUpload.FileBeingProcessed
		SyncLock Lock
			CheckAuthorized(oUser)
			Return oProcessing.Contains(PartFile(oFile))
		End SyncLock
	End Function

	Private Function Upload_FileExists(ByVal oFile As DORVODOR_FileInfo, ByVal oUser As DORVODOR_UserInfo) As Boolean Implements IFileUpload.FileExists
		SyncLock Lock
			CheckAuthorized(oUser)
			Return File.Exists(PartFile(oFile))
		End SyncLock
	End Function

	Private Function Upload_GetFileSize(ByVal oFile As DORVODOR_FileInfo, ByVal oUser As DORVODOR_UserInfo) As Long Implements IFileUpload.GetFileSize
		SyncLock Lock
			CheckAuthorized(oUser)
			If Not File.Exists(PartFile(oFile)) Then Return 0
			Return New FileInfo(PartFile(oFile)).Length
		End SyncLock
	End Function

	Private Function NotCalled_GetFileHash(ByVal oFile As DORVODOR_FileInfo, ByVal oUser As DORVODOR_UserInfo) As String Implements IFileUpload.GetFileHash
		Throw New NotSupportedException("IFileUpload.GetFileHash")
	End Function

	Private Function UploadChunk(ByVal oFile As DORVODOR_FileInfo, ByVal aBuffer() As Byte, ByVal iCount As Integer, ByVal oUser As DORVODOR_UserInfo) As Long Implements IFileUpload.UploadChunk
		SyncLock Lock
			CheckAuthorized(oUser)
			Using oStream As New FileStream(PartFile(oFile), FileMode.Append, FileAccess.Write)
				oStream.Write(aBuffer, 0, iCount)
				Return oStream.Length
			End Using
		End SyncLock
	End Function

	Private Function CancelUpload(ByVal oFile As DORVODOR_FileInfo, ByVal oUser As DORVODOR_UserInfo) As Boolean Implements IFileUpload.CancelUpload
		SyncLock Lock
			CheckAuthorized(oUser)
			If File.Exists(PartFile(oFile)) Then File.Delete(PartFile(oFile))
			Return True
		End SyncLock
	End Function

	Private Shared Function Complete(ByVal oFile As DORVODOR_FileInfo) As Boolean
		Dim sPart As String = PartFile(oFile)
		Return File.Exists(sPart) AndAlso New FileInfo(sPart).Length = oFile.FileSize AndAlso FileHash(sPart) = oFile.FileHash
	End Function

	Private Function VerifyFileCompletion(ByVal oFile As DORVODOR_FileInfo, ByVal oUser As DORVODOR_UserInfo) As Boolean Implements IFileUpload.VerifyFileCompletion
		SyncLock Lock
			CheckAuthorized(oUser)
			Return Complete(oFile)
		End SyncLock
	End Function

	''' <summary>Processes the uploaded bundle (check-in or added format); the upload is gone afterwards.</summary>
	Private Function FinalizeUpload(ByVal oFile As DORVODOR_FileInfo, ByVal oUser As DORVODOR_UserInfo) As Boolean Implements IFileUpload.FinalizeUpload
		SyncLock Lock
			Dim oUserRow As DataRow = CheckAuthorized(oUser)
			If Not Complete(oFile) Then Return False
			Dim sPart As String = PartFile(oFile)
			oProcessing.Add(sPart)
			Try
				ProcessBundle(sPart, oUserRow)
			Finally
				oProcessing.Remove(sPart)
				File.Delete(sPart)
			End Try
			Return True
		End SyncLock
	End Function

#End Region

End Class
