Imports System.IO
Imports DFMcore
Imports Xunit

' Tests of DFMcore: its design-index file and the alert dialog.
Public Class DFMcoreTests

    ' Kept for an error path no main-window test reaches: a design index of another version is refused (DFM_071).
    <Fact>
    Public Sub DesignIndex_OfAnotherVersion_IsRefused()
        Dim oLoose As New GarviTo.DFM_Loose
        ' A new folder under the temp path, named by a fresh GUID, so the index file never clashes
        ' with other runs or tests.
        oLoose.Settings.Core.DesignSpacePath = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "dfmcore-" & Guid.NewGuid().ToString("N"))).FullName
        ' Saving and then loading once shows that the current index is accepted, so the later
        ' failure comes from the version alone.
        oLoose.FileOps.SaveDesignIndexXML()
        oLoose.FileOps.LoadDesignIndexXML()

        Dim sFile As String = Path.Combine(oLoose.Settings.Core.DesignSpacePath, "DesignIndex.XML")
        ' Only the exact XMLVersion element holding the current version is replaced by 0.9; if the
        ' file spelled it any other way, nothing would change and the load would not throw.
        File.WriteAllText(sFile, File.ReadAllText(sFile).Replace("<XMLVersion>" & oLoose.Tables.DesignIndex.XMLVersion & "</XMLVersion>", "<XMLVersion>0.9</XMLVersion>"))
        ' ThrowsAny accepts any exception type, so only the message's DFM_071 prefix is checked.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() oLoose.FileOps.LoadDesignIndexXML())
        Assert.StartsWith("DFM_071", ex.Message)
    End Sub

    <Fact>
    Public Sub ShowAlert_ReturnsTextOfClickedButton()
        ' ShowAlert is modal, so this timer ticks on the UI thread inside the dialog's message
        ' loop. It finds the visible form holding btn2, stops itself, and then clicks it.
        Dim tmrClick As New Timer
        tmrClick.Interval = 200
        AddHandler tmrClick.Tick, Sub()
                                      For Each frmOpen As Form In Application.OpenForms
                                          Dim aFound() As Control = frmOpen.Controls.Find("btn2", True)
                                          If frmOpen.Visible AndAlso aFound.Length = 1 Then
                                              tmrClick.Stop()
                                              CType(aFound(0), Button).PerformClick()
                                              Exit For
                                          End If
                                      Next
                                  End Sub
        tmrClick.Start()

        ' The expected Keep is the second button text, so btn2 must be the button labelled with
        ' it.
        Assert.Equal("Keep", DFM_Core.Functions.ShowAlert("Overwrite the file?", "Test", "Replace", "Keep", "Cancel"))
        tmrClick.Dispose()
    End Sub

End Class
