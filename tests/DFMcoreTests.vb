Imports System.IO
Imports DFMcore
Imports Xunit

' Tests of 001 DFMcore: its settings and design-index files, the DataRow readers, the deep copy
' and the alert dialog.
Public Class DFMcoreTests

    ' DFM_FileOps (003) hands the key to the inherited sKey the same way.
    Private Class KeyedFileOps
        Inherits DFM_CoreFileOps
        Public Sub New(ByVal oSettings As DFM_CoreSettings)
            sKey = "TestKey-12345678"
            ParentSettingsCore = oSettings
            ParentTablesDesignIndex = New DFM_TablesDesignIndex
        End Sub
    End Class

    Private Function NewTempDir() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "dfmcore-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    <Fact>
    Public Sub Settings_AreSavedAndLoadedBack()
        Dim sOldConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", NewTempDir())
        Try
            Dim oSaved As New DFM_CoreSettings
            For Each sName As String In New String() {"North", "South"}
                Dim oServer As New PelnoRa.DORVODOR_Servers_Row
                oServer.DORVODOR_ID = sName & "-ID"
                oServer.Display_Name = sName
                oServer.DORVODOR_URL = "http://127.0.0.1/" & sName
                oServer.UserName = "user " & sName
                oServer.UserPassword = "pw " & sName
                oSaved.DORVODOR_Servers.Add(oServer)
            Next
            oSaved.DORVODOR_Display_Name = "South"
            oSaved.DORVODOR_URL = "http://127.0.0.1/South"
            oSaved.UserPassword = "pw South"
            oSaved.DesignSpacePath = "/tmp/designs"
            oSaved.Timeout = 20000
            oSaved.PacketSize = 8000
            oSaved.ProxySettings.URL = "http://127.0.0.1"
            oSaved.ProxySettings.Port = 3128
            Call New KeyedFileOps(oSaved).SaveSettingsXML()

            Dim oLoaded As New DFM_CoreSettings
            Call New KeyedFileOps(oLoaded).LoadSettingsXML()

            Assert.Equal(2, oLoaded.DORVODOR_Servers.Count)
            Assert.Equal("http://127.0.0.1/North", oLoaded.DORVODOR_Servers.Item("North-ID").DORVODOR_URL)
            Assert.Equal("pw North", oLoaded.DORVODOR_Servers.Item("North-ID").UserPassword)
            Assert.Equal("South", oLoaded.DORVODOR_Display_Name)
            Assert.Equal("pw South", oLoaded.UserPassword)
            Assert.Equal("/tmp/designs", oLoaded.DesignSpacePath)
            Assert.Equal(20000, oLoaded.Timeout)
            Assert.Equal(8000, oLoaded.PacketSize)
            Assert.Equal(3128, oLoaded.ProxySettings.Port)
            Assert.False(oLoaded.ProxySettings.IsDirty)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sOldConfig)
        End Try
    End Sub

    <Fact>
    Public Sub DesignIndex_IsSavedAndLoadedBack_AndRefusesAnotherVersion()
        Dim oSettings As New DFM_CoreSettings
        oSettings.DesignSpacePath = NewTempDir()
        Dim oSaver As New KeyedFileOps(oSettings)
        With oSaver.ParentTablesDesignIndex
            Dim oDoc As New DFM_TablesDocumentsRow
            oDoc.Design_ID = "D1"
            oDoc.Design_Name = "Pump"
            .Documents.AddAsDocumentRow(oDoc)
            Dim oContent As New DFM_TablesFolderContentsRow
            oContent.FolderID = "F1"
            oContent.ItemID = "D1"
            .FolderContents.Add(oContent)
            Dim oFolder As New DFM_TablesFolderTreeRow
            oFolder.ChildFolderID = "F1"
            oFolder.DisplayOrder = 2
            .FolderTree.Add(oFolder)
            Dim oLink As New DFM_TablesLinksRow
            oLink.ID = "L1"
            oLink.RelationShip = "Child"
            oLink.LoadingObjectID = "D1"
            .Links.Add(oLink)
            Dim oSync As New DFM_TablesSynchronizationsRow
            oSync.ObjectID = "P1"
            oSync.ProjectID = "P1"
            .Synchronizations.Add(oSync)
        End With
        oSaver.SaveDesignIndexXML()

        Dim oLoader As New KeyedFileOps(oSettings)
        oLoader.LoadDesignIndexXML()
        With oLoader.ParentTablesDesignIndex
            Assert.NotEqual("", .XMLVersion)
            Assert.Equal("Pump", .Documents.Item("D1").Design_Name)
            Assert.True(.FolderContents.Contains("D1", "F1"))
            Assert.Equal(2, .FolderTree.Item("F1").DisplayOrder)
            Assert.True(.Links.Contains("D1"))
            Assert.True(.Synchronizations.Contains("P1"))
        End With

        Dim sFile As String = Path.Combine(oSettings.DesignSpacePath, "DesignIndex.XML")
        File.WriteAllText(sFile, File.ReadAllText(sFile).Replace("<XMLVersion>" & oLoader.ParentTablesDesignIndex.XMLVersion & "</XMLVersion>", "<XMLVersion>0.9</XMLVersion>"))
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() Call New KeyedFileOps(oSettings).LoadDesignIndexXML())
        Assert.StartsWith("DFM_071", ex.Message)
    End Sub

    <Fact>
    Public Sub DatabaseReaders_GiveEmptyValuesForMissingColumnAndDBNull()
        Dim dtTable As New DataTable
        dtTable.Columns.Add("Name", GetType(String))
        dtTable.Columns.Add("Count", GetType(Integer))
        dtTable.Columns.Add("Flag", GetType(Boolean))
        Dim drRow As DataRow = dtTable.Rows.Add(New Object() {"Valve", DBNull.Value, True})

        With DFM_Core.Functions.Database
            Assert.Equal("Valve", .GetStringFieldFromRow(drRow, "Name"))
            Assert.Equal(0, .GetIntegerFieldFromRow(drRow, "Count"))
            Assert.True(.GetBooleanFieldFromRow(drRow, "Flag"))
            Assert.Equal("", .GetStringFieldFromRow(drRow, "Missing"))
            Assert.Equal(0D, .GetDecimalFieldFromRow(drRow, "Missing"))
            Assert.Equal(Date.MinValue, .GetDateFieldFromRow(drRow, "Missing"))
        End With
    End Sub

    <Fact>
    Public Sub CloneObject_GivesEqualSeparateCopy()
        Dim oProduct As New PelnoRa.DORVODOR_LANLAREL_ProductInfo
        oProduct.Id = "P7"
        oProduct.DisplayName = "Bridge"

        Dim oCopy As PelnoRa.DORVODOR_LANLAREL_ProductInfo = CType(DFM_Core.Functions.Serialization.CloneObject(oProduct), PelnoRa.DORVODOR_LANLAREL_ProductInfo)
        Assert.NotSame(oProduct, oCopy)
        Assert.Equal("P7", oCopy.Id)
        oCopy.DisplayName = "Tunnel"
        Assert.Equal("Bridge", oProduct.DisplayName)
    End Sub

    <Fact>
    Public Sub ShowAlert_ReturnsTextOfClickedButton()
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

        Assert.Equal("Keep", DFM_Core.Functions.ShowAlert("Overwrite the file?", "Test", "Replace", "Keep", "Cancel"))
        tmrClick.Dispose()
    End Sub

End Class
