Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The main window's RFI, synchronization, local-mode and search jobs, each through
' frmMain's own handler against the stand-in server. The server refuses the top licence tier, so
' these menus are hidden; the tests call the handler the menu item would call.
Public Class MainWindowSyncRfiTests
    Implements IClassFixture(Of MainWindowFixture)

    ''' <summary>
    ''' One fixture instance is shared by every test in this class, so the main window, the server
    ''' and the documents and drafts added by earlier tests are still there when a later test runs.
    ''' </summary>
    Private ReadOnly oMain As MainWindowFixture

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test but passes the same fixture, so
    ''' clearing the scripted dialog answers and the recorded messages here stops one test's answers
    ''' or messages from reaching the next test.
    ''' </summary>
    Public Sub New(ByVal oFixture As MainWindowFixture)
        oMain = oFixture
        oMain.Answers.Clear()
        oMain.Dialogs.Clear()
    End Sub

    ''' <summary>
    ''' Drafts saved by earlier tests stay in this folder, so callers either pick a draft by the
    ''' drawing ID or subject it contains, or compare counts taken before and after; when no draft
    ''' has been saved yet, the result is an empty array and not an error.
    ''' </summary>
    Private Function RFIDrafts() As String()
        Dim sFolder As String = Path.Combine(oMain.DFM.DFMStoragePath, "RFI")
        If Not Directory.Exists(sFolder) Then Return New String() {}
        Return Directory.GetFiles(sFolder)
    End Function

    ''' <summary>Another user's RFI on this drawing, in the Drawings folder, checked in the way Submit RFI
    ''' checks it in (the RFI's attributes and links in the manifest).</summary>
    Private Function AddRFI(ByVal oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3, ByVal bClosed As Boolean) As PelnoRa.DORVODOR_LANLAREL_Item_Base
        ' The RFI is checked in through its own client from the server, not through the main
        ' window's DFM.
        Dim oLoose As GarviTo.DFM_Loose = oMain.Server.Client()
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
        ' The link runs from the RFI (its own GUID) to the drawing (ObjectId), so Modify RFI can
        ' later list the drawing's name, such as A104.txt in sShown.
        oLink.LoadingObjectID = oRFI.ItemGUID
        oLink.LinkType = "RFI"
        oLink.ObjectId = oDrawing.ID
        oLink.ExtendedInformation = oDrawing.DisplayName & "|| ||Active||||||1||"
        oRFI.Links.Add(oLink)
        Dim oManifest As New PelnoRa.DORVODOR_Manifest
        ' RFItoAttributes writes the RFI's fields into the manifest attributes, and ModifyRFI's
        ' test reads them back with AttributesToRFI, so the two must keep matching attribute
        ' names.
        oRFI.RFItoAttributes(oManifest.Attributes)
        ' The manifest carries the RFI's GUID and the same link list, so the item that is checked
        ' in keeps the link to the drawing.
        oManifest.Design_ID = oRFI.ItemGUID
        oManifest.Links = oRFI.Links
        oManifest.Item_Name = "RFI 042: Beam size"
        ' Each call writes its page into the folder that NewFolder returns, so two RFIs added in
        ' one run do not write to the same file path.
        Dim sFile As String = Path.Combine(oMain.Server.NewFolder(), "RFI 042.png")
        ' A blank 85 by 110 PNG is the file checked in as the RFI's page.
        Using oPage As New Bitmap(85, 110)
            oPage.Save(sFile, Imaging.ImageFormat.Png)
        End Using
        ' The RFI item type and its lookup lists are passed to CheckIn so the stored item has the
        ' RFI type and not a drawing's type.
        Dim oTypes As PelnoRa.DORVODOR_LANLAREL_ItemTypeList = oLoose.Remote.GetItemTypes("SYSTEM", 32, 2, "SYS_ITEMTYPE_RFI")
        ' The RFI is placed in the same Drawings folder that DrawingsDocuments later lists.
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = DrawingsFolder(oLoose.Remote)
        ' The returned item is what callers right-click (through its ID) before calling the Modify
        ' RFI or Close RFI handler.
        Return oLoose.CheckIn(sFile, "Active", True, oTypes.Item("SYS_ITEMTYPE_RFI"), oTypes.LookupLists, GarviTo.DFM_Loose.CheckInAction.OnlineNormal, oFolder, oManifest)
    End Function

    ''' <summary>A project synchronization, saved, so that the local design index has the project.</summary>
    Private Sub EnsureSynced()
        ' Because the fixture is shared and tests may run in any order, every test that needs the
        ' project synchronized calls this method; only the first call runs a sync, and later calls
        ' return here.
        If oMain.DFM.Tables.DesignIndex.Synchronizations.Count > 0 Then Exit Sub
        ' Index.txt is in the project before the first sync, so the local design index holds at
        ' least one document, and the Search tests find it by the name "Index".
        oMain.AddDocument("Index.txt")
        ' The same handler serves both sync menu items; the item name passed with it chooses a
        ' project sync here and a folder sync in SyncFolderOffline's test.
        oMain.CallHandler("cmnuSyncOffline_Click", "cmnuSyncProjectOffline")
    End Sub

    <Fact>
    Public Sub CreateRFI_SavesADraftLinkedToTheItem()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDocument("A101.txt")
        ' Right-clicking selects the drawing, which is the item the context-menu handler then acts
        ' on.
        oMain.RightClick(oDrawing.ID)
        ' The answer is keyed by the dialog's name; when the handler shows that dialog, the
        ' fixture runs this action on it in place of a user.
        oMain.Answers("dlgRequestForInformation") = Sub(f)
                                                        CType(Member(f, "txtSubject"), TextBox).Text = "Beam size"
                                                        Click(f, "btnOK")
                                                    End Sub

        oMain.CallHandler("cmnuCreateRFI_Click")

        Assert.Contains(oMain.Dialogs, Function(s) s.Contains("The RFI has been saved locally."))
        ' Drafts from earlier tests are also in the folder, so the test looks for any one draft
        ' that holds both the subject and this drawing's ID.
        Assert.Contains(RFIDrafts().Select(AddressOf File.ReadAllText), Function(s) s.Contains("Beam size") AndAlso s.Contains(oDrawing.ID))
        ' the draft's link rows point at the draft's own request row
        Dim oDraft As New System.Data.DataSet
        ' The draft file is XML that a DataSet reads back. Single fails if two drafts mention this
        ' drawing's ID, so a second draft written for one Create RFI would be caught.
        oDraft.ReadXml(RFIDrafts().Single(Function(f) File.ReadAllText(f).Contains(oDrawing.ID)))
        ' Example: if the request row's ItemGUID is G, the first Links row must have Design_ID G,
        ' which means the link points at this draft's own request.
        Assert.Equal(oDraft.Tables("RequestForInformation").Rows(0)("ItemGUID"), oDraft.Tables("Links").Rows(0)("Design_ID"))
    End Sub

    <Fact>
    Public Sub CreateRFI_TwiceInAMinute_KeepsBothDrafts()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDocument("A104.txt")
        ' Both drafts are made back to back, within the same minute, and both subjects must still
        ' be found afterwards, so the second save must not replace the first.
        For Each sSubject As String In New String() {"Door width", "Door height"}
            oMain.RightClick(oDrawing.ID)
            ' The answer is set again on each pass so that the lambda uses that pass's subject.
            oMain.Answers("dlgRequestForInformation") = Sub(f)
                                                            CType(Member(f, "txtSubject"), TextBox).Text = sSubject
                                                            Click(f, "btnOK")
                                                        End Sub
            oMain.CallHandler("cmnuCreateRFI_Click")
        Next

        Dim lstDrafts As List(Of String) = RFIDrafts().Select(AddressOf File.ReadAllText).ToList()
        Assert.Contains(lstDrafts, Function(s) s.Contains("Door width"))
        Assert.Contains(lstDrafts, Function(s) s.Contains("Door height"))
    End Sub

    <Fact>
    Public Sub SubmitRFI_OpensTheDraft_TakesTheNextProjectRFINumber_MakesTheRFIFolder_AndChecksTheRFIIn()
        ' a draft for a drawing of the project, saved by Create RFI
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDocument("A103.txt")
        oMain.RightClick(oDrawing.ID)
        ' OK is pressed with the dialog's own defaults; CreateRFI_WithoutDate shows that a blank
        ' date is refused, so the default date must be filled in for this draft to be saved.
        oMain.Answers("dlgRequestForInformation") = Sub(f) Click(f, "btnOK")
        oMain.CallHandler("cmnuCreateRFI_Click")
        ' First, not Single, is used here because only one draft for A103.txt is needed to
        ' continue.
        Dim sDraft As String = RFIDrafts().First(Function(s) File.ReadAllText(s).Contains(oDrawing.ID))
        Dim oRemote As DFMcore.DFM_Remote = oMain.DFM.Remote
        ' The project's "Last RFI Number Used" is read fresh from the server each time fNumber is
        ' called, so calls before and after Submit show the step; for example, 41 before must
        ' become 42 after.
        Dim fNumber As Func(Of Long) = Function() CLng(oRemote.GetProductDetails("PRJ-0001").Attributes.Cast(Of PelnoRa.DORVODOR_LANLAREL_Attribute_2)().Single(Function(a) a.DisplayName = "Last RFI Number Used").Value)
        Dim lNumber As Long = fNumber()
        ' File > Open offers the drafts; Submit sends the one opened
        oMain.Answers("DialogForm") = Sub(f) Answer(f, sDraft)
        oMain.Answers("dlgRequestForInformationDetails") = Sub(f) Click(f, "btnSubmit")

        oMain.CallHandler("mnuSubmitRFI_Click")

        Assert.Equal(lNumber + 1, fNumber())
        ' Folder tree rows are indexed from 1, hence Range(1, Count); row 1 of the product list is
        ' the project checked here.
        Dim oTree As PelnoRa.DORVODOR_LANLAREL_FolderTree = oRemote.GetProductFolderTree(oRemote.GetProductList("").Row(1))
        ' The RFI folder must be a direct child of FLD-0001, not placed anywhere else in the tree.
        Assert.Contains(Enumerable.Range(1, oTree.Count), Function(i) oTree.Row(i).DisplayName = "Request For Information" AndAlso oTree.Row(i).ParentFolderId = "FLD-0001")
        ' the RFI, saved as a TIFF, is checked into it
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = Enumerable.Range(1, oTree.Count).Select(Function(i) oTree.Row(i)).First(Function(f) f.DisplayName = "Request For Information")
        Assert.Contains(oRemote.GetFolderContents3(oFolder).Cast(Of PelnoRa.DORVODOR_LANLAREL_FolderItem3)(), Function(o) o.DisplayName.StartsWith("RFI "))
    End Sub

    <Fact>
    Public Sub CreateRFI_WithoutDate_IsRefused()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDocument("A102.txt")
        oMain.RightClick(oDrawing.ID)
        oMain.Answers("dlgRequestForInformation") = Sub(f)
                                                        ' Clearing the date makes the required-field check
                                                        ' fail on OK.
                                                        CType(Member(f, "txtDateCreated"), TextBox).Text = ""
                                                        Click(f, "btnOK")
                                                        ' still open after the refusal
                                                        f.DialogResult = DialogResult.Cancel
                                                    End Sub
        ' The count is taken before the call because earlier tests' drafts remain; an equal count
        ' afterwards shows that no draft was written.
        Dim iDrafts As Integer = RFIDrafts().Length

        oMain.CallHandler("cmnuCreateRFI_Click")

        Assert.Contains(oMain.Dialogs, Function(s) s.Contains("Required fields must contain values."))
        Assert.DoesNotContain(oMain.Dialogs, Function(s) s.Contains("The RFI has been saved locally."))
        Assert.Equal(iDrafts, RFIDrafts().Length)
    End Sub

    <Fact>
    Public Sub SyncProjectOffline_FetchesNewDocuments_AndAsksOnlyOnceToSaveIt()
        ' Running the project sync first means this call is a repeat of a sync that is already
        ' saved.
        EnsureSynced()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDocument("S201.txt")

        oMain.CallHandler("cmnuSyncOffline_Click", "cmnuSyncProjectOffline")

        ' saved by the first project sync, so not offered again
        Assert.DoesNotContain(oMain.Dialogs, Function(s) s.Contains("Would you like to add this to your list of saved synchronizations?"))
        With oMain.DFM.Tables.DesignIndex
            ' S201.txt was added after the saved sync, so finding it in the index shows that the
            ' repeat sync fetched new documents.
            Assert.True(.Documents.Contains(oDrawing.ID))
            Assert.Contains(Enumerable.Range(1, .Synchronizations.Count), Function(i) .Synchronizations.Row(i).SyncType = "Project")
        End With
        ' The file is expected on disk under the design space path joined with the relative path
        ' derived from the drawing's ID.
        Assert.True(File.Exists(Path.Combine(oMain.DFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(oDrawing.ID), "S201.txt")))
    End Sub

    <Fact>
    Public Sub SyncFolderOffline_FetchesTheFoldersDocuments()
        EnsureSynced()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDocument("S202.txt")
        ' The right-click sets the selection that the folder sync reads; the saved sync must then
        ' be a "Recursive Folder" sync for FLD-0002.
        oMain.RightClick(oDrawing.ID)

        oMain.CallHandler("cmnuSyncOffline_Click", "cmnuSyncFolderOffline")

        With oMain.DFM.Tables.DesignIndex
            Assert.True(.Documents.Contains(oDrawing.ID))
            Assert.Contains(Enumerable.Range(1, .Synchronizations.Count), Function(i) .Synchronizations.Row(i).ObjectID = "FLD-0002" AndAlso .Synchronizations.Row(i).SyncType = "Recursive Folder")
        End With
    End Sub

    <Fact>
    Public Sub Synchronize_RunsTheSavedSynchronizations()
        EnsureSynced()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDocument("S203.txt")

        ' Only the saved synchronizations run here, and S203.txt must come down with them.
        oMain.CallHandler("mnuSynchronize_Click")

        Assert.True(oMain.DFM.Tables.DesignIndex.Documents.Contains(oDrawing.ID))
        Assert.StartsWith("Completed synchronize of", CType(Member(oMain.Main, "staStatus"), Control).Text)
    End Sub

    <Fact>
    Public Sub ManageSynchronizations_ListsTheSavedSynchronizations()
        EnsureSynced()
        ' Starting at -1 makes the check of iShown being greater than zero fail if the dialog is
        ' never shown.
        Dim iShown As Integer = -1
        oMain.Answers("dlgManageSynchronizations") = Sub(f)
                                                         ' The node count is read inside the answer while the
                                                         ' dialog is still open, before btnSave closes it.
                                                         iShown = CType(Member(f, "tvwSynchronizations"), DevExpress.XtraTreeList.TreeList).Nodes.Count
                                                         Click(f, "btnSave")
                                                     End Sub

        oMain.CallHandler("mnuSynchronizations_Click")

        Assert.True(iShown > 0)
        ' Each saved synchronization appears as exactly one top-level node.
        Assert.Equal(oMain.DFM.Tables.DesignIndex.Synchronizations.Count, iShown)
    End Sub

    <Fact>
    Public Sub Local_ShowsTheLocalDesignIndex_ButStaysOnlineWithoutTheLicence()
        EnsureSynced()
        ' Local mode changes the shared main window, so Finally switches back to remote mode and
        ' reloads the server's folders even when an assert fails; otherwise later tests would see
        ' the local tree.
        Try
            oMain.CallHandler("mnuLocal_Click")

            Assert.True(CType(Member(oMain.Main, "mnuLocal"), ToolStripMenuItem).Checked)
            ' the folder tree now comes from the local design index
            Assert.IsType(Of DFMcore.DFM_TablesFolderTreeRow)(Tree(oMain.Main, "tvwFolders").Nodes(0).GetValue("Folder_Object"))
            ' going offline needs the top licence tier, which the server refuses
            Assert.True(oMain.DFM.Online)
        Finally
            ' back online, and the project's folders from the server again (Refresh Folders)
            oMain.CallHandler("mnuRemote_Click")
            oMain.CallHandler("cmnuRefreshFolders_Click")
        End Try
    End Sub

    ''' <summary>
    ''' This is a field and not a local because the answer lambda sets it while CallHandler runs,
    ''' and the tests read it after Search returns.
    ''' </summary>
    Private sFirstRow As String = ""

    ''' <summary>Searches the Search tab of dlgFindOfflineDocument for this name and clicks OK on the
    ''' first result (sFirstRow gets the text it shows); returns the document the dialog hands back.</summary>
    Private Function Search(ByVal sName As String) As DFMcore.DFM_TablesDocumentsRow
        ' oFound stays Nothing if the dialog is never shown.
        Dim oFound As DFMcore.DFM_TablesDocumentsRow = Nothing
        oMain.Answers("dlgFindOfflineDocument") = Sub(f)
                                                      ' Index 1 is the Search tab.
                                                      CType(Member(f, "tabFind"), TabControl).SelectedIndex = 1
                                                      CType(Member(f, "txtName"), TextBox).Text = sName
                                                      Click(f, "btnSearch")
                                                      Dim tvwSearch As DevExpress.XtraTreeList.TreeList = Tree(f, "tvwSearch")
                                                      ' Column 1 of the first row holds either the first
                                                      ' match or the text "No matches found.", which the
                                                      ' no-match test checks.
                                                      sFirstRow = CStr(tvwSearch.Nodes(0).GetValue(1))
                                                      ' Focusing the first row picks the result that btnOk
                                                      ' hands back; for the no-match row, ReturnDocument
                                                      ' is Nothing.
                                                      tvwSearch.FocusedNode = tvwSearch.Nodes(0)
                                                      Click(f, "btnOk")
                                                      oFound = CType(f, GarviTo.dlgFindOfflineDocument).ReturnDocument
                                                  End Sub
        oMain.CallHandler("mnuSearch_Click")
        Return oFound
    End Function

    <Fact>
    Public Sub Search_FindsALocalDocument_AndShowsItInTheMainWindow()
        EnsureSynced()
        ' FLD-0001 is focused in the main folder tree before the search; afterwards, the found
        ' document must be the focused row in tvwItems.
        oMain.Run(Sub() Tree(oMain.Main, "tvwFolders").FocusedNode = Tree(oMain.Main, "tvwFolders").FindNodeByKeyID("FLD-0001"))

        Dim oFound As DFMcore.DFM_TablesDocumentsRow = Search("Index")

        Assert.Equal("Index.txt", oFound.Design_Name)
        Assert.Equal(oFound.Design_ID, CStr(Tree(oMain.Main, "tvwItems").FocusedNode.GetValue("Item_KeyID")))
    End Sub

    <Fact>
    Public Sub Search_WithNoMatch_ReturnsNoDocument()
        EnsureSynced()

        Assert.Null(Search("NoSuchDrawing"))
        ' the search ran, and found nothing
        Assert.Equal("No matches found.", sFirstRow)
        ' brackets and an asterisk in the name are searched for as they are
        Assert.Null(Search("Index [A*]"))
        ' "Index [A*]" would match Index.txt if the brackets or the asterisk were read as
        ' wildcards, so no match here shows that they are searched for literally.
        Assert.Equal("No matches found.", sFirstRow)
    End Sub

    Private sShown As String = ""

    ''' <summary>Answers the RFI dialog: shown (no window manager under Xvfb activates it: as one would), its texts
    ''' and drawings noted in sShown, then the change fEdit makes, if any, and its Modify / Close RFI button.</summary>
    Private Sub SubmitRFIDialog(Optional ByVal fEdit As Action(Of Form) = Nothing)
        oMain.Answers("dlgRequestForInformationDetails") = Sub(f)
                                                               ' OnActivated is protected on Form, so it is called
                                                               ' through reflection with NonPublic binding;
                                                               ' whatever the dialog does on activation runs before
                                                               ' its texts are read.
                                                               GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, New Object() {EventArgs.Empty})
                                                               ' The texts are joined between "|" marks, so a check
                                                               ' such as "|042|" matches a whole text and not part
                                                               ' of a longer one such as "0421".
                                                               sShown = AllText(f) & "|" & String.Join("|", CType(Member(f, "lvwDrawingValues"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text)) & "|"
                                                               ' The edit is made after the texts are noted, so
                                                               ' sShown holds what the dialog showed before the
                                                               ' change.
                                                               If fEdit IsNot Nothing Then fEdit(f)
                                                               Click(f, "btnSubmit")
                                                           End Sub
    End Sub

    Private Function DrawingsDocuments() As IEnumerable(Of PelnoRa.DORVODOR_LANLAREL_FolderItem3)
        ' The server's listing of the Drawings folder is fetched through the main window's DFM.
        Return oMain.DFM.Remote.GetFolderContents3(DrawingsFolder(oMain.DFM.Remote)).Cast(Of PelnoRa.DORVODOR_LANLAREL_FolderItem3)()
    End Function

    <Fact>
    Public Sub ModifyRFI_ShowsTheStoredRFI_AndSavesTheAnswer()
        Dim oRFI As PelnoRa.DORVODOR_LANLAREL_Item_Base = AddRFI(oMain.AddDocument("A104.txt"), False)
        oMain.RightClick(oRFI.ID)
        ' The answer is typed into the dialog and then submitted by btnSubmit.
        SubmitRFIDialog(Sub(f) CType(Member(f, "txtAnswer"), TextBox).Text = "Use a W12 beam")

        oMain.CallHandler("cmnuModifyRFI_Click")

        ' A text reading "Modify" must appear among the dialog's controls.
        Assert.Contains("|Modify|", sShown)
        Assert.Contains("|042|", sShown)
        Assert.Contains("|Beam size|", sShown)
        Assert.Contains("|A104.txt|", sShown)
        ' read back as the RFI dialog reads it
        Dim oBack As New GarviTo.RequestForInformation
        ' The stored attributes are read back with AttributesToRFI, the reader that matches
        ' RFItoAttributes.
        oBack.AttributesToRFI(oMain.DFM.Remote.GetItemDetails(oRFI.ID).Attributes)
        Assert.Equal("Use a W12 beam", oBack.Answer)
    End Sub

    <Fact>
    Public Sub CloseRFI_OverAnImage_ClosesTheRFI_AndChecksInTheDrawingWithTheRFI()
        ' The drawing is a PNG, an image, unlike the .txt drawing used in the next test.
        Dim oRFI As PelnoRa.DORVODOR_LANLAREL_Item_Base = AddRFI(oMain.AddDocument("A106.png"), False)
        oMain.RightClick(oRFI.ID)
        SubmitRFIDialog()
        ' the folder for the new revision
        oMain.Answers("frmRemoteSelectByType") = Sub(f)
                                                     Dim tvwFolders As DevExpress.XtraTreeList.TreeList = Tree(f, "tvwFolders")
                                                     tvwFolders.FocusedNode = tvwFolders.FindNodeByKeyID("FLD-0002")
                                                     Click(f, "btnSelect")
                                                 End Sub

        oMain.CallHandler("cmnuCloseRFI_Click")

        Assert.Contains(oMain.Dialogs, Function(s) s.Contains("The RFI has been submitted to be closed"))
        Assert.Equal("-1", oMain.DFM.Remote.GetItemDetails(oRFI.ID).Attributes.Item("SYS_ATTR182").Value)
        ' The drawing carrying the RFI is checked in under the name "A106.png (RFI)".
        Assert.Contains(DrawingsDocuments(), Function(o) o.DisplayName = "A106.png (RFI)")
    End Sub

    <Fact>
    Public Sub CloseRFI_OverADocumentWithoutAPrintableFormat_StopsThere()
        Dim oDrawing As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oMain.AddDocument("A107.txt")
        oMain.RightClick(AddRFI(oDrawing, False).ID)
        SubmitRFIDialog()

        oMain.CallHandler("cmnuCloseRFI_Click")

        ' Close RFI stops at this message for a .txt drawing.
        Assert.Contains(oMain.Dialogs, Function(s) s.Contains("A107.txt Does not have a printable format"))
        Assert.DoesNotContain(oMain.Dialogs, Function(s) s.Contains("The RFI has been submitted to be closed"))
        ' The drawing is still at version "1", which shows that no new revision was checked in.
        Assert.Equal("1", oMain.DFM.Remote.GetItemDetails(oDrawing.ID).Version)
        Assert.DoesNotContain(DrawingsDocuments(), Function(o) o.DisplayName = "A107.txt (RFI)")
    End Sub

    <Fact>
    Public Sub CloseRFI_OfAClosedRFI_IsRefused()
        ' bClosed is True, so the RFI is stored already closed.
        Dim oRFI As PelnoRa.DORVODOR_LANLAREL_Item_Base = AddRFI(oMain.AddDocument("A105.txt"), True)
        oMain.RightClick(oRFI.ID)

        oMain.CallHandler("cmnuCloseRFI_Click")

        Assert.Contains(oMain.Dialogs, Function(s) s.Contains("This RFI is already closed."))
        ' The refusal comes before the details dialog would open, so no recorded entry starts with
        ' that dialog's name.
        Assert.DoesNotContain(oMain.Dialogs, Function(s) s.StartsWith("dlgRequestForInformationDetails"))
    End Sub

End Class
