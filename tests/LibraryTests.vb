Imports System.IO
Imports Xunit

' Tests of what the program does not call: LANLARELUIToolsCommon's settings, links and work folders, and MELLETIASecurityCryptography.
Public Class LibraryTests

    <Fact>
    Public Sub Obfuscator_EncryptsAndDecryptsWithVectorAndKey()
        Dim oCrypt As New MELLETIA.Security.Cryptography.Obfuscator("Vect", "KeyString")
        Dim sHidden As String = oCrypt.Encrypt("secret value")
        Assert.NotEqual("secret value", sHidden)
        Assert.Equal("secret value", New MELLETIA.Security.Cryptography.Obfuscator("Vect", "KeyString").Decrypt(sHidden))
        Assert.Equal("", oCrypt.Encrypt(""))
        Assert.Equal("", oCrypt.Decrypt(""))
    End Sub

    <Fact>
    Public Sub Settings_SaveSettingIsReadBack()
        ' Settings are stored per user, application, form and name; GetSetting fills a ByRef
        ' variable of the caller's type, so 640 comes back as an Integer and "Hello" as a String,
        ' and a name never saved takes the default passed last.
        LANLAREL.UITools.Common.Settings.SaveSetting("tester", "App", "frmTest", "Width", 640)
        LANLAREL.UITools.Common.Settings.SaveSetting("tester", "App", "frmTest", "Caption", "Hello")
        Dim iWidth As Integer
        Dim sCaption As String = ""
        Dim sMissing As String = ""
        LANLAREL.UITools.Common.Settings.GetSetting("tester", "App", "frmTest", "Width", iWidth)
        LANLAREL.UITools.Common.Settings.GetSetting("tester", "App", "frmTest", "Caption", sCaption)
        LANLAREL.UITools.Common.Settings.GetSetting("tester", "App", "frmTest", "Missing", sMissing, "fallback")
        Assert.Equal(640, iWidth)
        Assert.Equal("Hello", sCaption)
        Assert.Equal("fallback", sMissing)
    End Sub

    <Fact>
    Public Sub Settings_NameWithApostropheIsReadBack()
        ' Apostrophes and double quotes in the user and setting names must not break either the
        ' save or the lookup of the same key.
        LANLAREL.UITools.Common.Settings.SaveSetting("O'Brien", "App", "frmTest", "Last ""Job's"" Name", "Beam")
        Dim sValue As String = ""
        LANLAREL.UITools.Common.Settings.GetSetting("O'Brien", "App", "frmTest", "Last ""Job's"" Name", sValue)
        Assert.Equal("Beam", sValue)
    End Sub

    <Fact>
    Public Sub Settings_UnreadableFileIsKept()
        LANLAREL.UITools.Common.Settings.SaveSetting("tester", "App", "frmTest", "Height", 480)
        ' This is the shared settings file under the common application data folder; cutting its
        ' text to half its length leaves XML that cannot be parsed.
        Dim sFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Garvador Systems", "LANLAREL", "Settings.xml")
        Dim sSaved As String = File.ReadAllText(sFile)
        ' A file caught half written.
        File.WriteAllText(sFile, sSaved.Substring(0, sSaved.Length \ 2))
        Dim iHeight As Integer
        Try
            ' Reading the broken file must throw and leave the file as it was, not rewrite it;
            ' once the file is restored, the value saved before (480) reads back.
            Assert.ThrowsAny(Of Exception)(Sub() LANLAREL.UITools.Common.Settings.GetSetting("tester", "App", "frmTest", "Height", iHeight))
            Assert.Equal(sSaved.Substring(0, sSaved.Length \ 2), File.ReadAllText(sFile))
        Finally
            File.WriteAllText(sFile, sSaved)
        End Try
        LANLAREL.UITools.Common.Settings.GetSetting("tester", "App", "frmTest", "Height", iHeight)
        Assert.Equal(480, iHeight)
    End Sub

    <Fact>
    Public Sub URL_PDM_BuildsLinkFromIds()
        Dim oURL As New LANLAREL.UITools.Common.URL_PDM
        oURL.PortalID = "P1"
        oURL.ProjectID = "J2"
        oURL.ItemID = "I4"
        ' ItemID is already set, yet with no FolderID the link holds only portal and project; once
        ' FolderID and ViewItem are set, all five parts follow, joined by "?", with True written
        ' as 1.
        Assert.Equal("PDM://?portalid=P1?projectid=J2", oURL.GetPDM_URL())
        oURL.FolderID = "F3"
        oURL.ViewItem = True
        Assert.Equal("PDM://?portalid=P1?projectid=J2?folderid=F3?itemid=I4?viewitem=1", oURL.GetPDM_URL())
    End Sub

    <Fact>
    Public Sub WorkSpace_ClientGivesItsFolders()
        Dim sRoot As String = LANLAREL.UITools.Common.WorkSpace.GetRootMyDirectory()
        Assert.Equal(Path.Combine(sRoot, "Settings.xml"), LANLAREL.UITools.Common.WorkSpace.Client.GetSettingsFile())
        Assert.True(Directory.Exists(LANLAREL.UITools.Common.WorkSpace.Client.GetUploadDirectory()))
        Assert.Equal(Path.Combine(sRoot, "Temp"), LANLAREL.UITools.Common.WorkSpace.Client.GetTempDirectory())
    End Sub

End Class
