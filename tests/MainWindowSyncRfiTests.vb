Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' One frmMain, started as the program starts it and connected to the document-server stand-in, for
''' all tests of MainWindowSyncRfiTests. Modal dialogs are answered by a timer: an answer set for the
''' dialog's type, otherwise an alert's first button, otherwise Cancel.
''' </summary>
Public Class MainWindowFixture
    Implements IDisposable

    Public ReadOnly Server As New DocumentServerFixture
    Public ReadOnly Main As GarraRio.frmMain
    Public ReadOnly Dialogs As New List(Of String)
    Public ReadOnly Answers As New Dictionary(Of String, Action(Of Form))
    Private WithEvents tmrAnswer As New Timer With {.Interval = 100}
    Private ReadOnly lstAnswered As New List(Of Form)
    Private ReadOnly sOldSettings As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private bSynced As Boolean = False

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Server.NewFolder())
        tmrAnswer.Start()
        Main = NewMainWindow()
        ' a folder of its own under the design space's parent, where the RFI drafts go
        UseServer(Main, Server.URL, Path.Combine(Server.NewFolder(), "Design"))
        Main.Show()
        WaitIdle()
    End Sub

    Public ReadOnly Property DFM() As GarviTo.DFM_Loose
        Get
            Return CType(Member(Main, "oDFM"), GarviTo.DFM_Loose)
        End Get
    End Property

    Public Shared Sub Click(ByVal oForm As Form, ByVal sButton As String)
        CType(Member(oForm, sButton), Button).PerformClick()
    End Sub

    Public Function Tree(ByVal sName As String) As DevExpress.XtraTreeList.TreeList
        Return CType(Member(Main, sName), DevExpress.XtraTreeList.TreeList)
    End Function

    ''' <summary>Calls the handler that the (hidden) menu item would call.</summary>
    Public Sub CallHandler(ByVal sName As String, Optional ByVal sSenderMenu As String = Nothing)
        Dim oSender As Object = Nothing
        If sSenderMenu IsNot Nothing Then oSender = Member(Main, sSenderMenu)
        Main.GetType().GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Main, New Object() {oSender, EventArgs.Empty})
        WaitIdle()
    End Sub

    Public Sub WaitIdle()
        Dim dEnd As Date = Now.AddSeconds(20)
        While Member(Main, "TimerState").ToString() <> "Idle" AndAlso Now < dEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnswer.Tick
        ' Only the newest dialog is answered (one opened from another's Load comes first); progress
        ' windows close by themselves.
        Dim oForm As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not f.GetType().Name.StartsWith("frmRemoteUpload") AndAlso Not f.GetType().Name.StartsWith("frmRemoteDownload"))
        If oForm Is Nothing OrElse lstAnswered.Contains(oForm) Then Exit Sub
        lstAnswered.Add(oForm)
        Dialogs.Add(oForm.GetType().Name & ": " & AllText(oForm))
        ' answered after this tick: an answer that opens the next dialog must not hold the timer
        oForm.BeginInvoke(New MethodInvoker(Sub() Answer(oForm)))
    End Sub

    Private Sub Answer(ByVal oForm As Form)
        If Answers.ContainsKey(oForm.GetType().Name) Then
            Answers(oForm.GetType().Name)(oForm)
        ElseIf oForm.GetType().Name = "frmShowAlert" Then
            Click(oForm, "btn1")
        Else
            oForm.DialogResult = DialogResult.Cancel
        End If
    End Sub


    Public Shared Function AllText(ByVal oControl As Control) As String
        Dim sText As String = oControl.Text
        For Each oChild As Control In oControl.Controls
            sText &= "|" & AllText(oChild)
        Next
        Return sText
    End Function

    ''' <summary>Types a file name into an open-file dialog (Mono's) and clicks Open.</summary>
    Public Shared Sub ChooseFile(ByVal oForm As Form, ByVal sFile As String)
        Dim eFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Dim oDialog As Object = oForm.GetType().GetFields(eFlags).First(Function(f) GetType(CommonDialog).IsAssignableFrom(f.FieldType)).GetValue(oForm)
        CType(GetType(FileDialog).GetField("fileNameComboBox", eFlags).GetValue(oDialog), ComboBox).Text = sFile
        CType(GetType(FileDialog).GetField("openSaveButton", eFlags).GetValue(oDialog), Button).PerformClick()
    End Sub

    ''' <summary>Another user checks a new document into the Drawings folder (FLD-0002); this window's
    ''' local index does not know it.</summary>
    Public Function AddDrawing(ByVal sName As String) As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Dim oLoose As GarviTo.DFM_Loose = Server.Client()
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = oLoose.Remote.GetProductFolderTree(oLoose.Remote.GetProductList("").Row(1)).Item("FLD-0002")
        Dim oTypes As PelnoRa.DORVODOR_LANLAREL_ItemTypeList = oLoose.Remote.GetItemTypes(oFolder.ParentInfo.Owner_ID, 4, 2, "SYS_ITEMTYPE_DOCUMENT")
        Dim sFile As String = Path.Combine(Server.NewFolder(), sName)
        File.WriteAllText(sFile, "drawing " & sName)
        Return oLoose.CheckIn(sFile, "Active", True, oTypes.Row(1), oTypes.LookupLists, GarviTo.DFM_Loose.CheckInAction.OnlineNormal, oFolder)
    End Function

    ''' <summary>Another user's RFI on this drawing, in the Drawings folder, checked in the way Submit RFI
    ''' checks it in (the RFI's attributes and links in the manifest).</summary>
    Public Function AddRFI(ByVal oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3, ByVal bClosed As Boolean) As PelnoRa.DORVODOR_LANLAREL_Item_Base
        Dim oLoose As GarviTo.DFM_Loose = Server.Client()
        Dim oRFI As New GarviTo.RequestForInformation
        oRFI.DFM = oLoose
        oRFI.Number = "042"
        oRFI.Subject = "Beam size"
        oRFI.DateCreated = Date.Today.ToShortDateString
        oRFI.IsClosed = bClosed
        oRFI.ParentInfo = oDrawing.ParentInfo
        Dim oLink As New GarviTo.RequestForInformation.LANLAREL_LinkInfoRFI
        oLink.RelationShip = "Child"
        oLink.ObjectType = "Item"
        oLink.LoadingObjectID = oRFI.ItemGUID
        oLink.LinkType = "RFI"
        oLink.ObjectId = oDrawing.ID
        oLink.ExtendedInformation = oDrawing.DisplayName & "|| ||Active||||||1||"
        oRFI.Links.Add(oLink)
        Dim oManifest As New PelnoRa.DORVODOR_Manifest
        oRFI.RFItoAttributes(oManifest.Attributes)
        oManifest.Design_ID = oRFI.ItemGUID
        oManifest.Links = oRFI.Links
        oManifest.Item_Name = "RFI 042: Beam size"
        Dim sFile As String = Path.Combine(Server.NewFolder(), "RFI 042.png")
        Using oPage As New Bitmap(85, 110)
            oPage.Save(sFile, Imaging.ImageFormat.Png)
        End Using
        Dim oTypes As PelnoRa.DORVODOR_LANLAREL_ItemTypeList = oLoose.Remote.GetItemTypes("SYSTEM", 32, 2, "SYS_ITEMTYPE_RFI")
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = oLoose.Remote.GetProductFolderTree(oLoose.Remote.GetProductList("").Row(1)).Item("FLD-0002")
        Return oLoose.CheckIn(sFile, "Active", True, oTypes.Item("SYS_ITEMTYPE_RFI"), oTypes.LookupLists, GarviTo.DFM_Loose.CheckInAction.OnlineNormal, oFolder, oManifest)
    End Function

    ''' <summary>Shows the Drawings folder's items and right-clicks the node with this key in a tree.</summary>
    Public Sub RightClick(ByVal sTree As String, ByVal sKeyID As String)
        Dim tvwFolders As DevExpress.XtraTreeList.TreeList = Tree("tvwFolders")
        tvwFolders.FocusedNode = tvwFolders.FindNodeByKeyID("FLD-0002")
        CallHandler("cmnuRefreshItems_Click")
        Dim tvwTree As DevExpress.XtraTreeList.TreeList = Tree(sTree)
        Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode = tvwTree.FindNodeByKeyID(sKeyID)
        Application.DoEvents()
        For iY As Integer = 0 To tvwTree.Height - 1 Step 2
            Dim oHit As DevExpress.XtraTreeList.TreeListHitInfo = tvwTree.CalcHitInfo(New Point(tvwTree.Width \ 2, iY))
            If oHit.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell AndAlso oHit.Node Is oNode Then
                GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tvwTree, New Object() {New MouseEventArgs(MouseButtons.Right, 1, tvwTree.Width \ 2, iY, 0)})
                Exit Sub
            End If
        Next
        Throw New InvalidOperationException(sKeyID & " is not shown in " & sTree)
    End Sub

    ''' <summary>A project synchronization, saved, so that the local design index has the project.</summary>
    Public Sub EnsureSynced()
        If bSynced Then Exit Sub
        AddDrawing("Index.txt")
        Answers.Remove("frmShowAlert")
        CallHandler("cmnuSyncOffline_Click", "cmnuSyncProjectOffline")
        bSynced = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrAnswer.Stop()
        Main.Dispose()
        Server.Dispose()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sOldSettings)
    End Sub
End Class

' Issue 12, part B: the main window's RFI, synchronization, local-mode and search jobs, each through
' frmMain's own handler against the stand-in server. The server refuses the top licence tier, so
' these menus are hidden; the tests call the handler the menu item would call.
Public Class MainWindowSyncRfiTests
    Implements IClassFixture(Of MainWindowFixture)

    Private ReadOnly oMain As MainWindowFixture

    Public Sub New(ByVal oFixture As MainWindowFixture)
        oMain = oFixture
        oMain.Answers.Clear()
        oMain.Dialogs.Clear()
    End Sub

    Private Function RFIDrafts() As String()
        Dim sFolder As String = Path.Combine(oMain.DFM.DFMStoragePath, "RFI")
        If Not Directory.Exists(sFolder) Then Return New String() {}
        Return Directory.GetFiles(sFolder)
    End Function

    <Fact>
    Public Sub CreateRFI_SavesADraftLinkedToTheItem()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDrawing("A101.txt")
        oMain.RightClick("tvwItems", oDrawing.ID)
        oMain.Answers("dlgRequestForInformation") = Sub(f)
                                                        CType(Member(f, "txtSubject"), TextBox).Text = "Beam size"
                                                        MainWindowFixture.Click(f, "btnOK")
                                                    End Sub

        oMain.CallHandler("cmnuCreateRFI_Click")

        Assert.Contains(oMain.Dialogs, Function(s) s.Contains("The RFI has been saved locally."))
        Assert.Contains(RFIDrafts().Select(AddressOf File.ReadAllText), Function(s) s.Contains("Beam size") AndAlso s.Contains(oDrawing.ID))
    End Sub

    <Fact>
    Public Sub SubmitRFI_OpensTheDraft_TakesTheNextProjectRFINumber_MakesTheRFIFolder_AndChecksTheRFIIn()
        ' a draft for a drawing of the project, saved by Create RFI
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDrawing("A103.txt")
        oMain.RightClick("tvwItems", oDrawing.ID)
        oMain.Answers("dlgRequestForInformation") = Sub(f) MainWindowFixture.Click(f, "btnOK")
        oMain.CallHandler("cmnuCreateRFI_Click")
        Dim sDraft As String = RFIDrafts().First(Function(s) File.ReadAllText(s).Contains(oDrawing.ID))
        Dim oRemote As DFMcore.DFM_Remote = oMain.DFM.Remote
        Dim fNumber As Func(Of Long) = Function() CLng(oRemote.GetProductDetails("PRJ-0001").Attributes.Cast(Of PelnoRa.DORVODOR_LANLAREL_Attribute_2)().Single(Function(a) a.DisplayName = "Last RFI Number Used").Value)
        Dim lNumber As Long = fNumber()
        ' File > Open offers the drafts; Submit sends the one opened
        oMain.Answers("DialogForm") = Sub(f) MainWindowFixture.ChooseFile(f, sDraft)
        oMain.Answers("dlgRequestForInformationDetails") = Sub(f) MainWindowFixture.Click(f, "btnSubmit")

        oMain.CallHandler("mnuSubmitRFI_Click")

        Assert.Equal(lNumber + 1, fNumber())
        Dim oTree As PelnoRa.DORVODOR_LANLAREL_FolderTree = oRemote.GetProductFolderTree(oRemote.GetProductList("").Row(1))
        Assert.Contains(Enumerable.Range(1, oTree.Count), Function(i) oTree.Row(i).DisplayName = "Request For Information" AndAlso oTree.Row(i).ParentFolderId = "FLD-0001")
        ' the RFI, saved as a TIFF, is checked into it
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = Enumerable.Range(1, oTree.Count).Select(Function(i) oTree.Row(i)).First(Function(f) f.DisplayName = "Request For Information")
        Assert.Contains(oRemote.GetFolderContents3(oFolder).Cast(Of PelnoRa.DORVODOR_LANLAREL_FolderItem3)(), Function(o) o.DisplayName.StartsWith("RFI "))
    End Sub

    <Fact>
    Public Sub CreateRFI_WithoutDate_IsRefused()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDrawing("A102.txt")
        oMain.RightClick("tvwItems", oDrawing.ID)
        oMain.Answers("dlgRequestForInformation") = Sub(f)
                                                        CType(Member(f, "txtDateCreated"), TextBox).Text = ""
                                                        MainWindowFixture.Click(f, "btnOK")
                                                        ' still open after the refusal
                                                        f.DialogResult = DialogResult.Cancel
                                                    End Sub
        Dim iDrafts As Integer = RFIDrafts().Length

        oMain.CallHandler("cmnuCreateRFI_Click")

        Assert.Contains(oMain.Dialogs, Function(s) s.Contains("Required fields must contain values."))
        Assert.DoesNotContain(oMain.Dialogs, Function(s) s.Contains("The RFI has been saved locally."))
        Assert.Equal(iDrafts, RFIDrafts().Length)
    End Sub

    <Fact>
    Public Sub SyncProjectOffline_FetchesNewDocuments_AndAsksOnlyOnceToSaveIt()
        oMain.EnsureSynced()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDrawing("S201.txt")

        oMain.CallHandler("cmnuSyncOffline_Click", "cmnuSyncProjectOffline")

        ' saved by the first project sync, so not offered again
        Assert.DoesNotContain(oMain.Dialogs, Function(s) s.Contains("Would you like to add this to your list of saved synchronizations?"))
        With oMain.DFM.Tables.DesignIndex
            Assert.True(.Documents.Contains(oDrawing.ID))
            Assert.Contains(Enumerable.Range(1, .Synchronizations.Count), Function(i) .Synchronizations.Row(i).SyncType = "Project")
        End With
        Assert.True(File.Exists(Path.Combine(oMain.DFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(oDrawing.ID), "S201.txt")))
    End Sub

    <Fact>
    Public Sub SyncFolderOffline_FetchesTheFoldersDocuments()
        oMain.EnsureSynced()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDrawing("S202.txt")
        oMain.RightClick("tvwFolders", "FLD-0002")

        oMain.CallHandler("cmnuSyncOffline_Click", "cmnuSyncFolderOffline")

        With oMain.DFM.Tables.DesignIndex
            Assert.True(.Documents.Contains(oDrawing.ID))
            Assert.Contains(Enumerable.Range(1, .Synchronizations.Count), Function(i) .Synchronizations.Row(i).ObjectID = "FLD-0002" AndAlso .Synchronizations.Row(i).SyncType = "Recursive Folder")
        End With
    End Sub

    <Fact>
    Public Sub Synchronize_RunsTheSavedSynchronizations()
        oMain.EnsureSynced()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDrawing("S203.txt")

        oMain.CallHandler("mnuSynchronize_Click")

        Assert.True(oMain.DFM.Tables.DesignIndex.Documents.Contains(oDrawing.ID))
        Assert.StartsWith("Completed synchronize of", CType(Member(oMain.Main, "staStatus"), Control).Text)
    End Sub

    <Fact>
    Public Sub ManageSynchronizations_ListsTheSavedSynchronizations()
        oMain.EnsureSynced()
        Dim iShown As Integer = -1
        oMain.Answers("dlgManageSynchronizations") = Sub(f)
                                                         iShown = CType(Member(f, "tvwSynchronizations"), DevExpress.XtraTreeList.TreeList).Nodes.Count
                                                         MainWindowFixture.Click(f, "btnSave")
                                                     End Sub

        oMain.CallHandler("mnuSynchronizations_Click")

        Assert.True(iShown > 0)
        Assert.Equal(oMain.DFM.Tables.DesignIndex.Synchronizations.Count, iShown)
    End Sub

    <Fact>
    Public Sub Local_ShowsTheLocalDesignIndex_ButStaysOnlineWithoutTheLicence()
        oMain.EnsureSynced()
        Try
            oMain.CallHandler("mnuLocal_Click")

            Assert.True(CType(Member(oMain.Main, "mnuLocal"), ToolStripMenuItem).Checked)
            ' the folder tree now comes from the local design index
            Assert.IsType(Of DFMcore.DFM_TablesFolderTreeRow)(oMain.Tree("tvwFolders").Nodes(0).GetValue("Folder_Object"))
            ' going offline needs the top licence tier, which the server refuses
            Assert.True(oMain.DFM.Online)
        Finally
            ' back online, and the project's folders from the server again (Refresh Folders)
            oMain.CallHandler("mnuRemote_Click")
            oMain.CallHandler("cmnuRefreshFolders_Click")
        End Try
    End Sub

    ''' <summary>Searches the Search tab of dlgFindOfflineDocument for this name and clicks OK on the
    ''' first result; returns the document the dialog hands back.</summary>
    Private Function Search(ByVal sName As String) As DFMcore.DFM_TablesDocumentsRow
        Dim oFound As DFMcore.DFM_TablesDocumentsRow = Nothing
        oMain.Answers("dlgFindOfflineDocument") = Sub(f)
                                                      CType(Member(f, "tabFind"), TabControl).SelectedIndex = 1
                                                      CType(Member(f, "txtName"), TextBox).Text = sName
                                                      MainWindowFixture.Click(f, "btnSearch")
                                                      Dim tvwSearch As DevExpress.XtraTreeList.TreeList = CType(Member(f, "tvwSearch"), DevExpress.XtraTreeList.TreeList)
                                                      tvwSearch.FocusedNode = tvwSearch.Nodes(0)
                                                      MainWindowFixture.Click(f, "btnOk")
                                                      oFound = CType(f, GarviTo.dlgFindOfflineDocument).ReturnDocument
                                                  End Sub
        oMain.CallHandler("mnuSearch_Click")
        Return oFound
    End Function

    <Fact>
    Public Sub Search_FindsALocalDocument_AndShowsItInTheMainWindow()
        oMain.EnsureSynced()
        oMain.Tree("tvwFolders").FocusedNode = oMain.Tree("tvwFolders").FindNodeByKeyID("FLD-0001")

        Dim oFound As DFMcore.DFM_TablesDocumentsRow = Search("Index")

        Assert.Equal("Index.txt", oFound.Design_Name)
        Assert.Equal(oFound.Design_ID, CStr(oMain.Tree("tvwItems").FocusedNode.GetValue("Item_KeyID")))
    End Sub

    <Fact>
    Public Sub Search_WithNoMatch_ReturnsNoDocument()
        oMain.EnsureSynced()

        Assert.Null(Search("NoSuchDrawing"))
    End Sub

    <Fact>
    Public Sub ModifyRFI_OpensTheStoredRFIForEditing()
        Dim oRFI As PelnoRa.DORVODOR_LANLAREL_Item_Base = oMain.AddRFI(oMain.AddDrawing("A104.txt"), False)
        oMain.RightClick("tvwItems", oRFI.ID)
        Dim sShown As String = ""
        oMain.Answers("dlgRequestForInformationDetails") = Sub(f)
                                                               ' no window manager under Xvfb activates the dialog: as one would
                                                               GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, New Object() {EventArgs.Empty})
                                                               sShown = MainWindowFixture.AllText(f) & "|" & String.Join("|", CType(Member(f, "lvwDrawingValues"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text)) & "|"
                                                               f.DialogResult = DialogResult.Cancel
                                                           End Sub

        oMain.CallHandler("cmnuModifyRFI_Click")

        Assert.Contains("|Modify|", sShown)
        Assert.Contains("|042|", sShown)
        Assert.Contains("|Beam size|", sShown)
        Assert.Contains("|A104.txt|", sShown)
    End Sub

    <Fact>
    Public Sub CloseRFI_OfAClosedRFI_IsRefused()
        Dim oRFI As PelnoRa.DORVODOR_LANLAREL_Item_Base = oMain.AddRFI(oMain.AddDrawing("A105.txt"), True)
        oMain.RightClick("tvwItems", oRFI.ID)

        oMain.CallHandler("cmnuCloseRFI_Click")

        Assert.Contains(oMain.Dialogs, Function(s) s.Contains("This RFI is already closed."))
        Assert.DoesNotContain(oMain.Dialogs, Function(s) s.StartsWith("dlgRequestForInformationDetails"))
    End Sub

End Class
