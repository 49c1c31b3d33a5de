Imports System.IO
Imports System.IO.Compression
Imports Xunit

' Tests of DFMcore's zip methods (DFM_Functions.ZipDirectory, ZipFiles, UnZip) on the Xceed stand-in (stubs/Xceed).
Public Class ZipTests
    Implements IDisposable

    ''' <summary>
    ''' A new GUID-named root is made for each test instance, so tests never share files, and
    ''' Dispose deletes the whole tree afterwards.
    ''' </summary>
    Private ReadOnly sRoot As String = Path.Combine(Path.GetTempPath(), "ZipTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly sSource As String = Path.Combine(sRoot, "source")

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(sSource, "sub"))
        ' 4000 repeated characters compress to far fewer bytes, which lets the tests tell
        ' compressed storage (under 4000) from stored storage (exactly 4000).
        File.WriteAllText(Path.Combine(sSource, "root.txt"), New String("r"c, 4000))
        File.WriteAllText(Path.Combine(sSource, "sub", "inner.txt"), "inner text")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(sRoot, True)
    End Sub

    Private Function CompressedSizeOf(ByVal sZip As String, ByVal sEntry As String) As Long
        ' The archive is read with System.IO.Compression, apart from the code under test, to get
        ' an entry's stored size.
        Using oZip As New ZipArchive(File.OpenRead(sZip), ZipArchiveMode.Read)
            Return oZip.GetEntry(sEntry).CompressedLength
        End Using
    End Function

    <Fact>
    Public Sub ZipDirectory_ThenUnZip_RestoresTreeAndContents()
        Dim sZip As String = Path.Combine(sRoot, "tree.zip")
        Dim sTarget As String = Path.Combine(sRoot, "target")

        DFMcore.DFM_Core.Functions.ZipDirectory(sZip, sSource, True, "")
        DFMcore.DFM_Core.Functions.UnZip(sZip, sTarget, "")

        Assert.Equal(New String("r"c, 4000), File.ReadAllText(Path.Combine(sTarget, "root.txt")))
        Assert.Equal("inner text", File.ReadAllText(Path.Combine(sTarget, "sub", "inner.txt")))
        ' Exactly two files must come back, so extra files from the unzip would fail the test.
        Assert.Equal(2, Directory.GetFiles(sTarget, "*", SearchOption.AllDirectories).Length)
        Assert.True(CompressedSizeOf(sZip, "root.txt") < 4000)
    End Sub

    <Fact>
    Public Sub ZipDirectory_StoreCompression_StoresFilesUncompressed()
        Dim sZip As String = Path.Combine(sRoot, "store.zip")

        ' The trailing True selects store compression, so root.txt must keep all 4000 bytes.
        DFMcore.DFM_Core.Functions.ZipDirectory(sZip, sSource, True, "", True)

        Assert.Equal(4000L, CompressedSizeOf(sZip, "root.txt"))
    End Sub

    <Fact>
    Public Sub ZipFiles_ReplacesAnExistingZip()
        Dim sZip As String = Path.Combine(sRoot, "replace.zip")
        Dim aFiles As New ArrayList

        DFMcore.DFM_Core.Functions.ZipDirectory(sZip, sSource, True, "")
        aFiles.Add(Path.Combine(sSource, "sub", "inner.txt"))
        ' Zipping to the same path must leave only the one listed file, named relative to sSource
        ' and with a forward slash: sub/inner.txt.
        DFMcore.DFM_Core.Functions.ZipFiles(aFiles, sSource, sZip, "")

        Using oZip As New ZipArchive(File.OpenRead(sZip), ZipArchiveMode.Read)
            Assert.Equal(1, oZip.Entries.Count)
            Assert.Equal("sub/inner.txt", oZip.Entries(0).FullName)
        End Using
    End Sub

End Class
