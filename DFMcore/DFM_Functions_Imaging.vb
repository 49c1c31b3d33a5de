Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports BitMiracle.LibTiff.Classic

Public Class DFM_Functions_Imaging

    ''' <summary>
    ''' Writes the 1bpp bitmaps as the pages of one bilevel CCITT Group 4 TIFF at sPath, each page
    ''' with its bitmap's size and resolution. The bits are written as they stand, with the
    ''' photometric interpretation taken from the palette, so black stays black.
    ''' </summary>
    Public Sub SaveG4Tiff(ByVal sPath As String, ByVal oPages As IList(Of Bitmap))
        Dim oData As BitmapData
        Dim baRow() As Byte
        ' the temp folder it is written to may not be there yet
        System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(sPath))
        Using oTiff As Tiff = Tiff.Open(sPath, "w")
            If oTiff Is Nothing Then Throw New System.IO.IOException("Can not create the TIFF file " & sPath)
            For Each oPage As Bitmap In oPages
                oTiff.SetField(TiffTag.IMAGEWIDTH, oPage.Width)
                oTiff.SetField(TiffTag.IMAGELENGTH, oPage.Height)
                oTiff.SetField(TiffTag.BITSPERSAMPLE, 1)
                oTiff.SetField(TiffTag.SAMPLESPERPIXEL, 1)
                oTiff.SetField(TiffTag.COMPRESSION, Compression.CCITTFAX4)
                If oPage.Palette.Entries(0).GetBrightness() < oPage.Palette.Entries(1).GetBrightness() Then
                    oTiff.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISBLACK)
                Else
                    oTiff.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISWHITE)
                End If
                oTiff.SetField(TiffTag.ROWSPERSTRIP, oPage.Height)
                oTiff.SetField(TiffTag.XRESOLUTION, oPage.HorizontalResolution)
                oTiff.SetField(TiffTag.YRESOLUTION, oPage.VerticalResolution)
                oTiff.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH)
                ReDim baRow((oPage.Width + 7) \ 8 - 1)
                oData = oPage.LockBits(New Rectangle(0, 0, oPage.Width, oPage.Height), ImageLockMode.ReadOnly, PixelFormat.Format1bppIndexed)
                Try
                    For iRow As Integer = 0 To oPage.Height - 1
                        Marshal.Copy(New IntPtr(oData.Scan0.ToInt64() + CLng(iRow) * oData.Stride), baRow, 0, baRow.Length)
                        oTiff.WriteScanline(baRow, iRow)
                    Next
                Finally
                    oPage.UnlockBits(oData)
                End Try
                oTiff.WriteDirectory()
            Next
        End Using
    End Sub

End Class
