Imports System.Drawing.Imaging

Public Class DFM_Functions_Imaging

    ''' <summary>
    ''' The installed image encoder for a MIME type such as "image/tiff", or Nothing if there is
    ''' none.
    ''' </summary>
    Public Function GetEncoderInfo(ByVal sMimeType As String) As ImageCodecInfo
        For Each oCodec As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()
            If String.Equals(oCodec.MimeType, sMimeType, StringComparison.OrdinalIgnoreCase) Then
                Return oCodec
            End If
        Next
        Return Nothing
    End Function

End Class
