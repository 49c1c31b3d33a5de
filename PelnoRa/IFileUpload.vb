''' <summary>
''' Declares the remote upload operations, identifying the file by a DORVODOR_FileInfo object rather
''' than by name and passing a DORVODOR_UserInfo on every call. Besides queries for existence, size,
''' hash and processing state, it covers sending data with UploadChunk and ending an upload by
''' cancelling, verifying or finalizing it, each of those reported as a Boolean.
''' </summary>
Public Interface IFileUpload

    Function FileBeingProcessed(ByVal oFile As DORVODOR_FileInfo, _
                         ByVal oUser As DORVODOR_UserInfo) As Boolean

    Function FileExists(ByVal oFile As DORVODOR_FileInfo, _
                         ByVal oUser As DORVODOR_UserInfo) As Boolean

    Function GetAuthorizationHash(ByVal oUser As DORVODOR_UserInfo) As String

    Function GetFileSize(ByVal oFile As DORVODOR_FileInfo, _
                         ByVal oUser As DORVODOR_UserInfo) As Long

    Function GetFileHash(ByVal oFile As DORVODOR_FileInfo, _
                         ByVal oUser As DORVODOR_UserInfo) As String

    ''' <summary>
    ''' iCount is passed apart from aBuffer, so the number of bytes meant to be sent need not equal
    ''' the array length; the result is a Long.
    ''' </summary>
    Function UploadChunk(ByVal oFile As DORVODOR_FileInfo, _
                           ByVal aBuffer() As Byte, _
                           ByVal iCount As Integer, _
                           ByVal oUser As DORVODOR_UserInfo) As Long

    Function CancelUpload(ByVal oFile As DORVODOR_FileInfo, _
                          ByVal oUser As DORVODOR_UserInfo) As Boolean

    Function VerifyFileCompletion(ByVal oFile As DORVODOR_FileInfo, _
                          ByVal oUser As DORVODOR_UserInfo) As Boolean

    Function FinalizeUpload(ByVal oFile As DORVODOR_FileInfo, _
                          ByVal oUser As DORVODOR_UserInfo) As Boolean

End Interface
