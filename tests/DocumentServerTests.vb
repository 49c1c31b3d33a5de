Imports System.Reflection
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' Starts the document-server stand-in (stubs/DocumentServer, copied next to the tests) once, on a free
''' loopback port with a fresh data folder, and stops it after the tests of this class.
''' </summary>
Public Class DocumentServerFixture
    Implements IDisposable

    Public Const LANLAREL_ID As String = "5B0E6C9A-2F41-4D8E-9A63-0C1D2E3F4A51"
    Public ReadOnly URL As String
    ' the server's data, the clients' design spaces and the test files, all removed at the end
    Private ReadOnly sRoot As String = Path.Combine(Path.GetTempPath(), "dfm-server-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly oServer As Process

    Public Sub New()
        Dim oPort As New TcpListener(IPAddress.Loopback, 0)
        oPort.Start()
        Dim iPort As Integer = CType(oPort.LocalEndpoint, IPEndPoint).Port
        oPort.Stop()
        URL = "http://127.0.0.1:" & iPort

        Dim oStart As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DocumentServer.exe") & """ " & iPort & " """ & Path.Combine(sRoot, "data") & """")
        oStart.UseShellExecute = False
        oStart.RedirectStandardOutput = True
        oStart.EnvironmentVariables("MONO_IOMAP") = "all"
        oServer = Process.Start(oStart)
        ' the server says it listens once the channel is up
        Dim sLine As String = oServer.StandardOutput.ReadLine()
        If sLine Is Nothing OrElse Not sLine.Contains("listening") Then Throw New InvalidOperationException("The document server did not start: " & sLine)
    End Sub

    ''' <summary>The program's client (DFM_Loose with its DFM_Remote) set to this server and user, with its
    ''' design space in the temp folder.</summary>
    Public Function Client(Optional ByVal sUserName As String = "dfmuser", Optional ByVal sPassword As String = "dfmpass") As GarviTo.DFM_Loose
        Dim oLoose As New GarviTo.DFM_Loose
        oLoose.Settings.Core.DORVODOR_URL = URL
        oLoose.Settings.Core.LANLAREL_ID = LANLAREL_ID
        oLoose.Settings.Core.UserName = sUserName
        oLoose.Settings.Core.UserPassword = sPassword
        oLoose.Settings.Core.DesignSpacePath = NewFolder()
        Return oLoose
    End Function

    Public Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(sRoot, Guid.NewGuid.ToString("N"))).FullName
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not oServer.HasExited Then oServer.Kill()
        oServer.WaitForExit()
        If Directory.Exists(sRoot) Then Directory.Delete(sRoot, True)
    End Sub
End Class

' Issues 8 and 9: the program's remote jobs against the document-server stand-in.
Public Class DocumentServerTests
    Implements IClassFixture(Of DocumentServerFixture)

    Private ReadOnly oServer As DocumentServerFixture

    Public Sub New(ByVal oFixture As DocumentServerFixture)
        oServer = oFixture
    End Sub

    Private Function ProjectTree(ByVal oRemote As DFMcore.DFM_Remote) As PelnoRa.DORVODOR_LANLAREL_FolderTree
        Return oRemote.GetProductFolderTree(oRemote.GetProductList("").Row(1))
    End Function

    <Fact>
    Public Sub Login_RightPasswordAcceptedWrongRefused()
        Assert.False(oServer.Client().Remote.UserIsAdmin())
        ' the login dialog's form: what was typed follows "[Prompt]"
        Assert.False(oServer.Client("[Prompt]dfmuser", "[Prompt]dfmpass").Remote.UserIsAdmin())
        Assert.ThrowsAny(Of Exception)(Function() oServer.Client("dfmuser", "wrong").Remote.UserIsAdmin())
    End Sub

    <Fact>
    Public Sub ProjectFolderTree_ListsParentsBeforeChildren()
        Dim oTree As PelnoRa.DORVODOR_LANLAREL_FolderTree = ProjectTree(oServer.Client().Remote)
        Assert.True(oTree.Count >= 2)
        Assert.Equal("", oTree.Row(1).ParentFolderId)
        Dim oDrawings As PelnoRa.DORVODOR_LANLAREL_Folder = oTree.Row(2)
        Assert.Equal("Drawings", oDrawings.DisplayName)
        Assert.Equal(oTree.Row(1).ID, oDrawings.ParentFolderId)
    End Sub

    <Fact>
    Public Sub SubFolder_CreatedRenamedDeletedShowsInNextTree()
        Dim oRemote As DFMcore.DFM_Remote = oServer.Client().Remote
        Dim oDrawings As PelnoRa.DORVODOR_LANLAREL_Folder = ProjectTree(oRemote).Row(2)

        Dim oNew As PelnoRa.DORVODOR_LANLAREL_Folder = oRemote.CreateSubFolder(oDrawings, "Sketches")
        Assert.Equal("Sketches", ProjectTree(oRemote).Item(oNew.ID).DisplayName)
        Assert.True(oRemote.SubFolderExists(oDrawings, "Sketches"))

        oRemote.RenameFolder(oNew, "Concepts")
        Assert.Equal("Concepts", ProjectTree(oRemote).Item(oNew.ID).DisplayName)

        oRemote.DeleteFolder(oNew)
        Assert.Equal("", ProjectTree(oRemote).Item(oNew.ID).ID)
    End Sub

    <Fact>
    Public Sub AuditLogEntry_IsReadBack()
        Dim oRemote As DFMcore.DFM_Remote = oServer.Client().Remote
        Dim sObjectID As String = Guid.NewGuid.ToString
        oRemote.CreateAuditLogEntryExtended2("Plan.dwg Checked In", "Plan.dwg", "DFM Check Out", "GarraRio", sObjectID, "Item", "", "", "", "GarraRio", "1.0")
        Dim oLog As PelnoRa.DORVODOR_LANLAREL_AuditLogCollection = oRemote.SearchAuditLog(sObjectID)
        Assert.Equal(1, oLog.Count)
        Assert.StartsWith("Plan.dwg Checked In", oLog.Row(1).Message)
        Assert.Equal("Dana Field", oLog.Row(1).EntityDisplayName)
    End Sub

    ''' <summary>Checks a new file with this content into the Drawings folder through DFM_Loose.CheckIn.</summary>
    Private Function AddDocument(ByVal oLoose As GarviTo.DFM_Loose, ByVal sName As String, ByVal sContent As String) As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = ProjectTree(oLoose.Remote).Row(2)
        Dim oTypes As PelnoRa.DORVODOR_LANLAREL_ItemTypeList = oLoose.Remote.GetItemTypes(oFolder.ParentInfo.Owner_ID, 4, 2, "SYS_ITEMTYPE_DOCUMENT")
        Dim sFile As String = Path.Combine(oServer.NewFolder(), sName)
        File.WriteAllText(sFile, sContent)
        Dim oAdded As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oLoose.CheckIn(sFile, "Active", True, oTypes.Row(1), oTypes.LookupLists, GarviTo.DFM_Loose.CheckInAction.OnlineNormal, oFolder)
        Assert.NotEqual("", oAdded.ID)
        ' as the main window lists it
        Return oLoose.Remote.GetFolderContents3(oFolder).Item(oAdded.ID)
    End Function

    <Fact>
    Public Sub NewDocument_IsInFolderContents()
        Dim oLoose As GarviTo.DFM_Loose = oServer.Client()
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = ProjectTree(oLoose.Remote).Row(2)
        Dim oTypes As PelnoRa.DORVODOR_LANLAREL_ItemTypeList = oLoose.Remote.GetItemTypes(oFolder.ParentInfo.Owner_ID, 4, 2, "SYS_ITEMTYPE_DOCUMENT")
        Dim sFile As String = Path.Combine(oServer.NewFolder(), "Plan.txt")
        File.WriteAllText(sFile, "first plan")
        Dim oAdded As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oLoose.CheckIn(sFile, "Active", True, oTypes.Row(1), oTypes.LookupLists, GarviTo.DFM_Loose.CheckInAction.OnlineNormal, oFolder)
        Assert.Equal("Plan.txt", oLoose.Remote.GetFolderContents3(oFolder).Item(oAdded.ID).DisplayName)
    End Sub

    ''' <summary>Marks a document under change the way the check-out dialog (frmCheckOut) does.</summary>
    Private Function StartChange(ByVal oRemote As DFMcore.DFM_Remote, ByVal oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3) As String
        Return oRemote.UpdateItemUnderChange(oItem.ID, True, False, "editing", False, "DFM Document Change " & vbNewLine & "editing")
    End Function

    <Fact>
    Public Sub CheckOutChangeSubmit_GivesVersion2WithNewFileHash()
        Dim oLoose As GarviTo.DFM_Loose = oServer.Client()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = AddDocument(oLoose, "Beam.txt", "beam 1")
        Assert.NotEqual("", StartChange(oLoose.Remote, oItem))
        Dim sDesignFile As String = oLoose.ReferenceOut(oItem, GarviTo.DFM_Loose.GetAction.Design, True).CachedPath
        Assert.Equal("beam 1", File.ReadAllText(sDesignFile))

        Dim sChanged As String = Path.Combine(oServer.NewFolder(), "Beam.txt")
        File.WriteAllText(sChanged, "beam 2")
        Dim oSubmit As New PelnoRa.DORVODOR_Manifest
        oSubmit.Design_ID = DFMcore.DFM_Core.Functions.GetGUID
        oSubmit.Previous_Version_ID = oItem.ID
        oSubmit.Source_Item_ID = oItem.SourceItemId
        oSubmit.LogComment = "Submit Edit"
        Dim oTypes As PelnoRa.DORVODOR_LANLAREL_ItemTypeList = oLoose.Remote.GetItemTypes(oItem.ParentInfo.Owner_ID, 4, 2, "SYS_ITEMTYPE_DOCUMENT")
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = ProjectTree(oLoose.Remote).Row(2)
        Dim oNew As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oLoose.CheckIn(sChanged, oItem.Status, False, oTypes.Row(1), oTypes.LookupLists, GarviTo.DFM_Loose.CheckInAction.NewVersion, oFolder, oSubmit)

        Dim oVersion2 As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = oLoose.Remote.GetItemDetails(oNew.ID)
        Assert.Equal("2", oVersion2.Version)
        Assert.Equal(oItem.ID, oVersion2.PreviousVersionId)
        Assert.Equal(DFMcore.DFM_Core.Functions.GetFileHash(sChanged), oVersion2.Formats.Item(oVersion2.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value)
        Assert.Equal(2, oLoose.Remote.GetAllItemVersions(oNew.ID).Count)
        Assert.Equal("NotUnderChange", oLoose.Remote.GetItemDetails(oItem.ID).UnderChangeStatus)
    End Sub

    <Fact>
    Public Sub UndoCheckOut_ClearsUnderChange()
        Dim oLoose As GarviTo.DFM_Loose = oServer.Client()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = AddDocument(oLoose, "Column.txt", "column")
        StartChange(oLoose.Remote, oItem)
        Assert.Equal("UnderChangeUnavailable", oLoose.Remote.GetItemDetails(oItem.ID).UnderChangeStatus)
        oLoose.Remote.UpdateItemUnderChange(oItem.ID, False, True, "", True, "DFM Undo Check Out")
        Assert.Equal("NotUnderChange", oLoose.Remote.GetItemDetails(oItem.ID).UnderChangeStatus)
    End Sub

    <Fact>
    Public Sub GetDocument_CopiesTheStoredBytes()
        Dim oLoose As GarviTo.DFM_Loose = oServer.Client()
        Dim sContent As String = "deck plan " & Guid.NewGuid.ToString
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = AddDocument(oLoose, "Deck.txt", sContent)
        ' the Get job: the design file, copied to the folder the user chose
        Dim sChosen As String = oServer.NewFolder()
        Dim oFile As New FileInfo(oLoose.ReferenceOut(oItem, GarviTo.DFM_Loose.GetAction.Design, True).CachedPath)
        oFile.CopyTo(Path.Combine(sChosen, oFile.Name))
        Assert.Equal(System.Text.Encoding.UTF8.GetBytes(sContent), File.ReadAllBytes(Path.Combine(sChosen, "Deck.txt")))
    End Sub

    <Fact>
    Public Sub LinkedDocuments_LinkIsReadBack()
        Dim oLoose As GarviTo.DFM_Loose = oServer.Client()
        Dim oParent As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = AddDocument(oLoose, "Question.txt", "question")
        Dim oChild As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = AddDocument(oLoose, "Answer.txt", "answer")
        Assert.True(oLoose.Remote.CreateLink(oChild.ID, "Item", "RFI", oParent.ID, "Item"))
        Dim oLinks As PelnoRa.DORVODOR_LANLAREL_LinkList = oLoose.Remote.GetAllChildLinks(oParent.ID, "RFI", True)
        Assert.Equal(1, oLinks.Count)
        Assert.Equal(oChild.ID, oLinks.Row(1).ObjectId)
        ' the item properties dialog reads the linked item from seven "||"-separated fields
        Dim aLinked() As String = Split(oLinks.Row(1).ExtendedInformation, "||")
        Assert.Equal(7, aLinked.Length)
        Assert.Equal("Answer.txt", aLinked(0))
        Assert.Equal(oParent.ID, oLoose.Remote.GetAllParentLinks(oChild.ID, "RFI", False).Row(1).ObjectId)
    End Sub

    <Fact>
    Public Sub RemovedDocument_LeavesTheFolder()
        Dim oLoose As GarviTo.DFM_Loose = oServer.Client()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = AddDocument(oLoose, "Old.txt", "old")
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = ProjectTree(oLoose.Remote).Row(2)
        oLoose.Remote.RemoveItemFromFolder(oLoose.Remote.GetFolderContents3(oFolder).Item(oItem.ID))
        Assert.Equal("", oLoose.Remote.GetFolderContents3(oFolder).Item(oItem.ID).ID)
    End Sub

    <Fact>
    Public Sub CheckOut_RefusedWhileAnotherUserHasItUnderChange()
        Dim oLoose As GarviTo.DFM_Loose = oServer.Client()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = AddDocument(oLoose, "Shared.txt", "shared")
        StartChange(oServer.Client("otheruser", "otherpass").Remote, oItem)
        Assert.Equal("Oliver Thorne", oLoose.Remote.GetItemDetails(oItem.ID).UnderChangeEntityName)
        Assert.ThrowsAny(Of Exception)(Function() StartChange(oLoose.Remote, oItem))
    End Sub

End Class

''' <summary>The program's main window as the tests start it and reach into it.</summary>
Public Module MainWindowAccess

    ''' <summary>A member of the program's own objects, public or not.</summary>
    Public Function Member(ByVal oObject As Object, ByVal sName As String) As Object
        Dim eFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim oProperty As PropertyInfo = oObject.GetType().GetProperty(sName, eFlags)
        If oProperty IsNot Nothing Then Return oProperty.GetValue(oObject, Nothing)
        Return oObject.GetType().GetField(sName, eFlags).GetValue(oObject)
    End Function

    ''' <summary>Creates the main window the way the program's entry point does (My.MyApplication).</summary>
    Public Function NewMainWindow() As GarraRio.frmMain
        Dim oApplication As Object = Activator.CreateInstance(GetType(GarraRio.frmMain).Assembly.GetType("GarraRio.My.MyApplication"), True)
        oApplication.GetType().GetMethod("OnCreateMainForm", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oApplication, Nothing)
        Return CType(Member(oApplication, "MainForm"), GarraRio.frmMain)
    End Function

    ''' <summary>Makes the stand-in server at sURL the main window's one gateway, logged in as dfmuser,
    ''' with its design space in sDesignSpacePath.</summary>
    Public Sub UseServer(ByVal oMain As GarraRio.frmMain, ByVal sURL As String, ByVal sDesignSpacePath As String)
        Dim oGateway As New PelnoRa.DORVODOR_Servers_Row
        oGateway.DORVODOR_ID = "GW-1"
        oGateway.Display_Name = "Stand-in"
        oGateway.DORVODOR_URL = sURL
        oGateway.UserName = "dfmuser"
        oGateway.UserPassword = "dfmpass"
        With CType(Member(oMain, "oDFM"), GarviTo.DFM_Loose).Settings.Core
            .DORVODOR_Servers.Add(oGateway)
            .DORVODOR_Display_Name = oGateway.Display_Name
            .DORVODOR_URL = oGateway.DORVODOR_URL
            .LANLAREL_ID = DocumentServerFixture.LANLAREL_ID
            .UserName = oGateway.UserName
            .UserPassword = oGateway.UserPassword
            .DesignSpacePath = sDesignSpacePath
        End With
    End Sub

End Module
