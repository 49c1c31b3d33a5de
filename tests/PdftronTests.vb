Imports Xunit

' Test of 007: its two classes on the stand-in for the native library (stubs/pdftron).
Public Class PdftronTests

    <Fact>
    Public Sub PDFDoc_ConvertedToDoc_BothCloseAndReleaseOnce()
        Dim iOpen As Integer = PDFCPP.PDF.PDFDoc.OpenCount
        Dim oPDFDoc As New pdftron.PDF.PDFDoc()
        Dim oDoc As pdftron.SDF.Doc = CType(oPDFDoc, pdftron.SDF.Doc)
        Assert.NotNull(oDoc)
        Assert.Equal(iOpen + 1, PDFCPP.PDF.PDFDoc.OpenCount)

        ' The Doc does not own the PDFDoc's native document; closing the PDFDoc releases it, once.
        oDoc.Close()
        Assert.Equal(iOpen + 1, PDFCPP.PDF.PDFDoc.OpenCount)
        oPDFDoc.Close()
        oPDFDoc.Close()
        Assert.Equal(iOpen, PDFCPP.PDF.PDFDoc.OpenCount)
    End Sub

End Class
