' Stands in for Microsoft.VisualBasic.Compatibility (the VB6 compatibility library), which the
' project's rules keep out of the build. Only the member DFMcore names is here.

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ''' <summary>
        ''' The real member turns an image into a COM IPicture. There is no COM here, so it refuses.
        ''' </summary>
        Public Function ImageToIPicture(ByVal oImage As System.Drawing.Image) As Object
            Throw New PlatformNotSupportedException("ImageToIPicture needs COM, which this build does not use.")
        End Function

    End Module

End Namespace
