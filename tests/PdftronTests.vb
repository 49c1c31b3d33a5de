Imports Xunit

' Test of pdftron: its two classes on the stand-in for the native library (stubs/pdftron).
Public Class PdftronTests

    <Fact>
    Public Sub PDFDoc_ConvertedToDoc_BothCloseAndReleaseOnce()
        Dim oPDFDoc As New pdftron.PDF.PDFDoc()
        Dim oDoc As pdftron.SDF.Doc = CType(oPDFDoc, pdftron.SDF.Doc)
        Assert.NotNull(oDoc)

        ' The Doc does not own the PDFDoc's native document; closing the PDFDoc releases it, once
        ' (releasing that memory twice, or from the Doc, would bring the process down).
        oDoc.Close()
        oPDFDoc.Close()
        oPDFDoc.Close()
        oPDFDoc.Dispose()
    End Sub

End Class
