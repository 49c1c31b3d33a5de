''' <summary>
''' Declares the remote download operations: each call names the file by a string and carries a
''' DORVODOR_UserInfo. DownloadChunk takes a Long start offset and an Integer buffer size. Its ByRef
''' iBytesRead lets an implementation return a byte count alongside the array.
''' </summary>
Public Interface IFileDownload
    Function FileExists(ByVal sFileName As String, _
                         ByVal oUser As DORVODOR_UserInfo) As Boolean

    Function GetAuthorizationHash(ByVal oUser As DORVODOR_UserInfo) As String

    Function GetFileSize(ByVal sFileName As String, _
                         ByVal oUser As DORVODOR_UserInfo) As Long

    Function GetFileHash(ByVal sFileName As String, _
                         ByVal oUser As DORVODOR_UserInfo) As String

    Function DownloadChunk(ByVal sFileName As String, _
                           ByVal lStartPosition As Long, _
                           ByVal iBufferSize As Integer, _
                           ByRef iBytesRead As Integer, _
                           ByVal oUser As DORVODOR_UserInfo) As Byte()
End Interface
