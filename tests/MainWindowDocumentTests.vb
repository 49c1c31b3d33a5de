Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports Xunit

' The program's document jobs, each from its own handler in the main window against the
' document-server stand-in, the dialogs answered as a user would.
Public Class MainWindowDocumentTests
    Implements IClassFixture(Of MainWindowFixture)

    ''' <summary>
    ''' Every test here shares one class fixture, so the window, its server data and its design
    ''' space carry over from test to test; each test pastes or adds documents under names of its
    ''' own.
    ''' </summary>
    Private ReadOnly oWindow As MainWindowFixture
    Private ReadOnly oMain As GarraRio.frmMain

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so clearing the fixture's answers
    ''' and noted dialogs here keeps one test's handlers and dialogs out of the next one's
    ''' assertions.
    ''' </summary>
    Public Sub New(ByVal oFixture As MainWindowFixture)
        oWindow = oFixture
        oMain = oFixture.Main
        oFixture.Answers.Clear()
        oFixture.Dialogs.Clear()
    End Sub

    ''' <summary>
    ''' Each file goes in a fresh folder under the server's temp root, so equal names never clash,
    ''' and the whole tree is removed when the server fixture is disposed.
    ''' </summary>
    Private Function NewFile(ByVal sName As String, ByVal sContent As String) As String
        Dim sFile As String = Path.Combine(oWindow.Server.NewFolder(), sName)
        File.WriteAllText(sFile, sContent)
        Return sFile
    End Function

    ''' <summary>
    ''' Only the top-level rows of the items list are searched, and rows whose Item_Object is not a
    ''' listed document are skipped; the result is Nothing when no row has this display name, which
    ''' Paste's wait relies on.
    ''' </summary>
    Private Function ItemNode(ByVal sName As String) As TreeListNode
        Return Tree(oMain, "tvwItems").Nodes.Cast(Of TreeListNode)().FirstOrDefault(Function(n) TypeOf n.GetValue("Item_Object") Is PelnoRa.DORVODOR_LANLAREL_FolderItem3 AndAlso CType(n.GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3).DisplayName = sName)
    End Function

    ''' <summary>
    ''' Throws when the name is not listed, since ItemNode then gives Nothing.
    ''' </summary>
    Private Function Item(ByVal sName As String) As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Return CType(ItemNode(sName).GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3)
    End Function

    ''' <summary>
    ''' Asks the server for the document's full details by its listed ID, so it sees changes the
    ''' list may not show yet.
    ''' </summary>
    Private Function ServerItem(ByVal sName As String) As PelnoRa.DORVODOR_LANLAREL_Item_Heavy
        Return oWindow.DFM.Remote.GetItemDetails(Item(sName).ID)
    End Function

    ''' <summary>Adds the file to the Drawings folder by a paste from the items list's menu, and waits
    ''' until the list shows it checked in.</summary>
    Private Function Paste(ByVal sFile As String) As TreeListNode
        ' Focusing Drawings makes it the paste target, and waiting for the timer to go idle lets
        ' its list load first.
        Tree(oMain, "tvwFolders").FocusedNode = Tree(oMain, "tvwFolders").FindNodeByKeyID("FLD-0002")
        oWindow.WaitIdle()
        ' The clipboard holds a file-drop list of one path, the form a file manager's copy gives.
        Clipboard.SetDataObject(New DataObject(DataFormats.FileDrop, New String() {sFile}))
        Click(oMain, "cmnuPaste")
        ' listed as pending until the timer finds it in the folder
        Dim sName As String = Path.GetFileName(sFile)
        ' WaitFor gives up after 30 seconds without failing; if the item never shows, the ItemNode
        ' below is Nothing and the test fails at its first use.
        WaitFor(Function() ItemNode(sName) IsNot Nothing AndAlso Item(sName).Status <> "Pending")
        Return ItemNode(sName)
    End Function

    ''' <summary>Fills the check-out dialog (frmCheckOut) and presses Finish.</summary>
    Private Sub FinishCheckOut(ByVal oForm As Form)
        ' The comment and the Unavailable choice are what make the server report
        ' UnderChangeUnavailable in EditAndChange.
        CType(Member(oForm, "txtUnderChangeComment"), TextBox).Text = "new span"
        CType(Member(oForm, "rdoUnderChangeUnavailable"), RadioButton).Checked = True
        Click(oForm, "btnFinish")
    End Sub

    ''' <summary>Pastes a new document, checks it out with Edit (now under change), has the user change the copy
    ''' the edit opened, and right-clicks the document again; answers the changed copy's path.</summary>
    Private Function EditAndChange(ByVal sName As String, ByVal sContent As String, ByVal sChanged As String) As String
        ' The new document must be the right-clicked row so that the Edit menu item acts on it.
        RightClick(Tree(oMain, "tvwItems"), Paste(NewFile(sName, sContent)))
        oWindow.Answers("frmCheckOut") = AddressOf FinishCheckOut
        Click(oMain, "cmnuEdit")
        Assert.Equal("UnderChangeUnavailable", ServerItem(sName).UnderChangeStatus)
        ' The edit leaves a copy named "Edit of " plus the document name somewhere under the
        ' design space; Single fails if there is none or more than one.
        Dim sEdited As String = Directory.GetFiles(oWindow.DFM.Settings.Core.DesignSpacePath, "Edit of " & sName, SearchOption.AllDirectories).Single()
        File.WriteAllText(sEdited, sChanged)
        ' Right-clicking again lets the caller's next menu click act on the document as it now
        ' stands, under change.
        RightClick(Tree(oMain, "tvwItems"), ItemNode(sName))
        Return sEdited
    End Function

    ''' <summary>Answers the file dialog with this file.</summary>
    Private Function DesignFile(ByVal sName As String) As String
        ' Reads the text of the one file with this name anywhere under the window's design space;
        ' Single throws when none or several match.
        Return File.ReadAllText(Directory.GetFiles(oWindow.DFM.Settings.Core.DesignSpacePath, sName, SearchOption.AllDirectories).Single())
    End Function

    <Fact>
    Public Sub Paste_ChecksTheFileIn()
        oWindow.Run(Sub()
                        Dim sFile As String = NewFile("Pasted.txt", "pasted")
                        Paste(sFile)
                        Dim oItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = ServerItem("Pasted.txt")
                        ' The SYS_ATTR202 attribute of the item's default design format must equal
                        ' the local file's hash, so the server holds the pasted bytes.
                        Assert.Equal(DFMcore.DFM_Core.Functions.GetFileHash(sFile), oItem.Formats.Item(oItem.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value)
                    End Sub)
    End Sub

    <Fact>
    Public Sub DropOfThreeFiles_UploadsEach()
        oWindow.Run(Sub()
                        Paste(NewFile("Plan.txt", "plan"))
                        Dim aFiles() As String = {NewFile("North.txt", "n"), NewFile("South.txt", "s"), NewFile("West.txt", "w")}
                        ' Calling the protected OnDragDrop raises the list's DragDrop as a real
                        ' drop would, with all three paths in one file-drop list.
                        GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Tree(oMain, "tvwItems"), New Object() {New DragEventArgs(New DataObject(DataFormats.FileDrop, aFiles), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
                        ' West.txt is the last of the three, so its leaving Pending is taken as
                        ' the batch being done.
                        WaitFor(Function() ItemNode("West.txt") IsNot Nothing AndAlso Item("West.txt").Status <> "Pending")
                        ' A drop of several files brings up a batch upload alert, which the
                        ' fixture's timer notes and answers with its first button.
                        Assert.Contains(oWindow.Dialogs, Function(s) s.StartsWith("frmShowAlert: Batch Upload"))
                        Assert.Equal("s", DesignFile("South.txt"))
                        Assert.Equal("Active", Item("North.txt").Status)
                    End Sub)
    End Sub

    <Fact>
    Public Sub DropOfAFolderOnAFolder_UploadsItAsABatch_ButADriveRootIsRefused()
        oWindow.Run(Sub()
                        Dim sPlans As String = Path.Combine(oWindow.Server.NewFolder(), "Plans")
                        Directory.CreateDirectory(sPlans)
                        File.WriteAllText(Path.Combine(sPlans, "East.txt"), "e")
                        File.WriteAllText(Path.Combine(sPlans, "Roof.txt"), "r")
                        Dim tvwFolders As TreeList = Tree(oMain, "tvwFolders")
                        tvwFolders.FocusedNode = tvwFolders.FindNodeByKeyID("FLD-0002")
                        oWindow.WaitIdle()
                        ' dropped outside any row: the focused folder takes them
                        For Each sDropped As String In New String() {"/", sPlans}
                            ' "/" goes first and must be refused with an alert; the Plans folder,
                            ' dropped second, must become a subfolder of Drawings.
                            GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tvwFolders, New Object() {New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {sDropped}), 0, -1, -1, DragDropEffects.Copy, DragDropEffects.Copy)})
                            oWindow.WaitIdle()
                        Next
                        ' AllText puts "|" before each child control's text, so this matches the
                        ' refusal at the start of a child control's text in the alert.
                        Assert.Contains(oWindow.Dialogs, Function(s) s.Contains("|/ is not a valid selection for batch upload."))
                        ' a subfolder of that name, with the folder's files as its documents
                        Dim oPlans As PelnoRa.DORVODOR_LANLAREL_Folder = CType(tvwFolders.FocusedNode.Nodes.Cast(Of TreeListNode)().Single(Function(n) n.GetValue("Folder_Object").DisplayName = "Plans").GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)
                        ' Sorting the names keeps the check independent of the order in which the
                        ' server lists the folder's contents.
                        Assert.Equal(New String() {"East.txt", "Roof.txt"}, oWindow.DFM.Remote.GetFolderContents3(oPlans).Cast(Of PelnoRa.DORVODOR_LANLAREL_FolderItem3)().Select(Function(o) o.DisplayName).OrderBy(Function(s) s).ToArray())
                    End Sub)
    End Sub

    <Fact>
    Public Sub EditChangeSubmit_GivesVersion2()
        oWindow.Run(Sub()
                        Dim sEdited As String = EditAndChange("Beam.txt", "beam 1", "beam 2")
                        ' the check-out told the user it was done
                        Assert.Contains(oWindow.Dialogs, Function(s) s.StartsWith("frmShowAlert: Document Change") AndAlso s.Contains("The status for Beam.txt has been changed."))
                        Dim sOldID As String = Item("Beam.txt").ID
                        ' Submit acts on the document EditAndChange left right-clicked; after
                        ' Refresh Items, Item and ServerItem read the new version, which must be 2
                        ' and point back to the old ID.
                        Click(oMain, "cmnuSubmit")
                        Click(oMain, "cmnuRefreshItems")
                        Dim oVersion2 As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = ServerItem("Beam.txt")
                        Assert.Equal("2", oVersion2.Version)
                        Assert.Equal(sOldID, oVersion2.PreviousVersionId)
                        ' The hash compared is that of the file named Beam.txt beside the edit
                        ' copy, not of the edit copy itself.
                        Assert.Equal(DFMcore.DFM_Core.Functions.GetFileHash(Path.Combine(Path.GetDirectoryName(sEdited), "Beam.txt")), oVersion2.Formats.Item(oVersion2.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value)
                    End Sub)
    End Sub

    <Fact>
    Public Sub SharedDwgCleanUp_AfterARunThatStoppedPastTheDesignSave_FinishesWithoutStrippingTheNameAgain()
        oWindow.Run(Sub()
                        EditAndChange("Girder.txt", "girder", "girder 2")
                        Dim sID As String = ""
                        ' The edit's design is found in the design index by a name ending with
                        ' Girder.txt; if several match, the last one wins.
                        For Each oRow As DFMcore.DFM_TablesDocumentsRow In oWindow.DFM.Tables.DesignIndex.Documents.GetDocumentList(1024, 0)
                            If oRow.Design_Name.EndsWith("Girder.txt") Then sID = oRow.Design_ID
                        Next
                        ' the edit as a shared DWG whose clean-up saved the design and then stopped
                        Dim oDesign As GarviTo.DFM_FileSharingDesignRow = oWindow.DFM.Tables.Design
                        ' The fields set after loading are what SaveDesignXML writes back, so the
                        ' design reads as a Share DWG run that had already given it its plain name
                        ' and Active status.
                        oWindow.DFM.FileOps.LoadDesignXML(sID)
                        oDesign.Design_Source = "Share DWG"
                        oDesign.Previous_Version_ID = ""
                        oDesign.Design_Name = "Girder.txt"
                        oDesign.Design_Status = "Active"
                        oWindow.DFM.FileOps.SaveDesignXML()
                        ' The marker in the design folder stands for a run that got past the
                        ' submit; reopening the folder must finish the clean-up and delete it.
                        Dim sMarker As String = Path.Combine(oDesign.DesignPath, "dfmFSShare_Submit_Complete.txt")
                        File.WriteAllText(sMarker, "")
                        ' opening the folder again finishes the clean-up
                        Tree(oMain, "tvwFolders").FocusedNode = Tree(oMain, "tvwFolders").Nodes(0)
                        oWindow.WaitIdle()
                        Tree(oMain, "tvwFolders").FocusedNode = Tree(oMain, "tvwFolders").FindNodeByKeyID("FLD-0002")
                        oWindow.WaitIdle()
                        Assert.False(File.Exists(sMarker))
                        oWindow.DFM.FileOps.LoadDesignXML(sID)
                        ' The name was already plain, so the finished clean-up must leave it as
                        ' Girder.txt and not cut it further.
                        Assert.Equal("Girder.txt", oWindow.DFM.Tables.Design.Design_Name)
                    End Sub)
    End Sub

    <Fact>
    Public Sub UndoCheckOut_WithDelete_EndsTheChange_AndRemovesTheEditFolder()
        oWindow.Run(Sub()
                        Dim sEdited As String = EditAndChange("Column.txt", "column", "column 2")
                        ' then undoes the check-out and deletes the changes (the first answer)
                        Click(oMain, "cmnuUndoCheckOut")
                        ' After the undo, the server no longer holds the document under change,
                        ' and the alert had offered to delete or export the changes.
                        Assert.Equal("NotUnderChange", ServerItem("Column.txt").UnderChangeStatus)
                        Assert.Contains(oWindow.Dialogs, Function(s) s.Contains("Would you like to delete these changes or export the file?"))
                        ' The whole folder that held the edit copy is deleted, not just the file.
                        Assert.False(Directory.Exists(Path.GetDirectoryName(sEdited)))
                    End Sub)
    End Sub

    ' Kept as the error path of Edit: a check-out refused while another user has the document under change.
    <Fact>
    Public Sub Edit_WhileAnotherUserHasItUnderChange_IsRefused()
        oWindow.Run(Sub()
                        RightClick(Tree(oMain, "tvwItems"), Paste(NewFile("Shared.txt", "shared")))
                        ' another user checks it out first, as the check-out dialog does
                        oWindow.Server.Client("otheruser", "otherpass").Remote.UpdateItemUnderChange(Item("Shared.txt").ID, True, False, "editing", False, "DFM Document Change " & vbNewLine & "editing")
                        Click(oMain, "cmnuEdit")
                        ' The alert must name the other user who holds the document, and no
                        ' check-out dialog may open at all.
                        Assert.Contains(oWindow.Dialogs, Function(s) s.StartsWith("frmShowAlert") AndAlso s.Contains("by Oliver Thorne"))
                        Assert.DoesNotContain(oWindow.Dialogs, Function(s) s.StartsWith("frmCheckOut"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub Open_DownloadsTheDesignFile()
        oWindow.Run(Sub()
                        RightClick(Tree(oMain, "tvwItems"), Paste(NewFile("Deck.txt", "deck")))
                        Click(oMain, "cmnuOpen")
                        ' no program here opens a text file, and the status says so
                        Assert.StartsWith("Open Failed for: '", CType(Member(oMain, "staStatus"), Control).Text)
                        ' Though no program opened it, the design file was still downloaded with
                        ' the server's content.
                        Assert.Equal("deck", DesignFile("Deck.txt"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub Open_AfterTheLocalCopyWasChanged_KeepsTheChangeInHashBackups()
        oWindow.Run(Sub()
                        RightClick(Tree(oMain, "tvwItems"), Paste(NewFile("Keel.txt", "keel")))
                        Click(oMain, "cmnuOpen")
                        Dim sLocal As String = Directory.GetFiles(oWindow.DFM.Settings.Core.DesignSpacePath, "Keel.txt", SearchOption.AllDirectories).Single()
                        ' Normal attributes let the write go through even if the downloaded copy
                        ' is read-only.
                        File.SetAttributes(sLocal, FileAttributes.Normal)
                        File.WriteAllText(sLocal, "my change")
                        RightClick(Tree(oMain, "tvwItems"), ItemNode("Keel.txt"))
                        ' The second open must replace the changed local copy with the server's
                        ' content.
                        Click(oMain, "cmnuOpen")
                        Assert.Equal("keel", DesignFile("Keel.txt"))
                        ' The changed content is kept as the single file in the HASH Backups
                        ' folder beside the local copy.
                        Assert.Equal("my change", File.ReadAllText(Directory.GetFiles(Path.Combine(Path.GetDirectoryName(sLocal), "HASH Backups")).Single()))
                    End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClick_ViewsTheDesignFormat()
        oWindow.Run(Sub()
                        RightClick(Tree(oMain, "tvwItems"), Paste(NewFile("Pier.txt", "pier")))
                        ' the Options dialog's choice of format to view
                        GarviTo.DFM_Settings.ViewAction = GarviTo.DFM_Settings.ViewActionType.Design_Format
                        ' The whole program shares ViewAction, so it is put back to Automatic even
                        ' when the double-click throws, keeping later tests on the default.
                        Try
                            ' The protected OnDoubleClick raises the list's DoubleClick on the row
                            ' that the right-click focused.
                            GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Tree(oMain, "tvwItems"), New Object() {EventArgs.Empty})
                        Finally
                            GarviTo.DFM_Settings.ViewAction = GarviTo.DFM_Settings.ViewActionType.Automatic
                        End Try
                        Assert.Equal("pier", DesignFile("Pier.txt"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub Get_CopiesTheFileIntoTheChosenFolder()
        oWindow.Run(Sub()
                        RightClick(Tree(oMain, "tvwItems"), Paste(NewFile("Cable.txt", "cable")))
                        Dim sChosen As String = oWindow.Server.NewFolder()
                        ' The folder dialog appears as Mono's DialogForm; Answer sets its selected
                        ' path to the new empty folder and closes it with OK.
                        oWindow.Answers("DialogForm") = Sub(oForm) Answer(oForm, sChosen)
                        Click(oMain, "cmnuExtract")
                        ' Get must copy the document under its own name into the chosen folder.
                        Assert.Equal("cable", File.ReadAllText(Path.Combine(sChosen, "Cable.txt")))
                    End Sub)
    End Sub

    <Fact>
    Public Sub DragOntoAFolder_AddsTheDocumentThere()
        ' a folder under Drawings to drag onto, shown after Refresh Folders
        Dim oRemote As DFMcore.DFM_Remote = oWindow.Server.Client().Remote
        ' A separate client makes the subfolder, so the window shows it only after its folders are
        ' refreshed.
        oRemote.CreateSubFolder(DrawingsFolder(oRemote), "Sketches")
        oWindow.CallHandler("cmnuRefreshFolders_Click")
        oWindow.Run(Sub()
                        Dim tvwFolders As TreeList = Tree(oMain, "tvwFolders")
                        ' Paste also leaves Drawings focused, and its first child folder becomes
                        ' the drop target below.
                        Dim sID As String = Paste(NewFile("Bolt.txt", "bolt")).GetValue("Item_Object").ID
                        Dim oTarget As TreeListNode = tvwFolders.FocusedNode.Nodes(0)
                        ' Expanding Drawings makes the child row visible, so a point on it can be
                        ' found.
                        tvwFolders.FocusedNode.Expanded = True
                        Application.DoEvents()
                        Dim oPoint As Point = Point.Empty
                        ' The scan runs down the middle of the folder tree every 2 pixels, and the
                        ' first point over the target row is turned into screen coordinates, as a
                        ' DragEventArgs carries them; if no row matches, the point stays at 0,0.
                        For iY As Integer = 0 To tvwFolders.Height - 1 Step 2
                            If tvwFolders.CalcHitInfo(New Point(tvwFolders.Width \ 2, iY)).Node Is oTarget Then oPoint = tvwFolders.PointToScreen(New Point(tvwFolders.Width \ 2, iY)) : Exit For
                        Next
                        ' what a drag from the items list carries (tvwItems_MouseMove)
                        Dim oData As New DataObject(New LANLAREL.UITools.Common.DragNDrop.Items(New List(Of String) From {sID}))
                        ' The drop must add the dragged document to the target folder, where the
                        ' server then finds it by its ID.
                        GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tvwFolders, New Object() {New DragEventArgs(oData, 0, oPoint.X, oPoint.Y, DragDropEffects.Copy, DragDropEffects.Copy)})
                        Assert.Equal(sID, oWindow.DFM.Remote.GetFolderContents3(CType(oTarget.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)).Item(sID).ID)
                    End Sub)
    End Sub

    <Fact>
    Public Sub DragOntoTheEmptyAreaOfTheFolders_IsIgnored()
        oWindow.Run(Sub()
                        Dim tvwFolders As TreeList = Tree(oMain, "tvwFolders")
                        Dim sID As String = Paste(NewFile("Nut.txt", "nut")).GetValue("Item_Object").ID
                        ' below the last folder row: no node under the cursor
                        Dim oPoint As Point = tvwFolders.PointToScreen(New Point(tvwFolders.Width \ 2, tvwFolders.Height - 4))
                        Assert.Null(tvwFolders.CalcHitInfo(tvwFolders.PointToClient(oPoint)).Node)
                        Dim oData As New DataObject(New LANLAREL.UITools.Common.DragNDrop.Items(New List(Of String) From {sID}))
                        ' The drop has no assertion of its own: Run rethrows anything that failed
                        ' in it, so the test passes only if the drop throws nothing.
                        GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tvwFolders, New Object() {New DragEventArgs(oData, 0, oPoint.X, oPoint.Y, DragDropEffects.Copy, DragDropEffects.Copy)})
                    End Sub)
    End Sub

    <Fact>
    Public Sub Link_OfTwoImages_ChecksInTheirCombinedTIFF_LinkedToThePickedDocument()
        ' Another client checks both documents in, so the window sees them only when RightClick
        ' refreshes the items.
        Dim oQuestion As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oWindow.AddDocument("Question.png")
        ' The link acts on Answer.png, the right-clicked document, and Question.png is the one
        ' picked in the dialog.
        oWindow.RightClick(oWindow.AddDocument("Answer.png").ID)
        oWindow.Run(Sub()
                        ' the document to link to, picked in the project's tree
                        oWindow.Answers("frmRemoteSelectByType") = Sub(oForm)
                                                                       Dim tvwPickFolders As TreeList = Tree(oForm, "tvwFolders")
                                                                       tvwPickFolders.FocusedNode = tvwPickFolders.Nodes(0).Nodes.Cast(Of TreeListNode)().First(Function(n) n.GetValue("Folder_Object").DisplayName = "Drawings")
                                                                       Dim tvwPickItems As TreeList = Tree(oForm, "tvwItems")
                                                                       tvwPickItems.FocusedNode = tvwPickItems.Nodes.Cast(Of TreeListNode)().First(Function(n) n.GetValue("Item_Object").DisplayName = "Question.png")
                                                                       ' The row is also added to the selection before
                                                                       ' Select is pressed.
                                                                       tvwPickItems.Selection.Add(tvwPickItems.FocusedNode)
                                                                       Click(oForm, "btnSelect")
                                                                   End Sub
                        ' the menu item is hidden without the top licence tier
                        Handler(oMain, "cmnuLink_Click")
                        Assert.Contains(oWindow.Dialogs, Function(s) s.StartsWith("frmRemoteSelectByType: Select LANLAREL Document"))
                    End Sub)
        ' the two printable formats, combined into one TIFF, checked in as the next version of the right-clicked one
        Dim oLoose As GarviTo.DFM_Loose = oWindow.Server.Client()
        ' The combined document is looked for in the Drawings folder's contents through a new
        ' client; Single fails unless exactly one has that name.
        Dim oCombined As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oLoose.Remote.GetFolderContents3(CType(Tree(oMain, "tvwFolders").FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)).Cast(Of PelnoRa.DORVODOR_LANLAREL_FolderItem3)().Single(Function(o) o.DisplayName = "Answer.png (Combined)")
        ' The first of its RFI child links must point to the picked Question.png.
        Assert.Equal(oQuestion.ID, oLoose.Remote.GetAllChildLinks(oCombined.ID, "RFI", True).Row(1).ObjectId)
        oLoose.ReferenceOut(oCombined, GarviTo.DFM_Loose.GetAction.Design, True)
        ' The backslashes in the design path become slashes so the path resolves on Linux; the
        ' downloaded file keeps the name Answer.png.
        Using oTiff As New Bitmap(Path.Combine(oLoose.Tables.Design.DesignPath.Replace("\", "/"), "Answer.png"))
            ' The TIFF must hold two pages, one for each combined image.
            Assert.Equal(2, oTiff.GetFrameCount(Imaging.FrameDimension.Page))
        End Using
    End Sub

    <Fact>
    Public Sub Remove_TakesTheDocumentOutOfTheFolder()
        oWindow.Run(Sub()
                        RightClick(Tree(oMain, "tvwItems"), Paste(NewFile("Old.txt", "old")))
                        Dim sID As String = Item("Old.txt").ID
                        Click(oMain, "cmnuRemove")
                        ' After the removal, looking the old ID up in the folder's contents gives
                        ' an entry with an empty ID instead of the document.
                        Assert.Equal("", oWindow.DFM.Remote.GetFolderContents3(CType(Tree(oMain, "tvwFolders").FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)).Item(sID).ID)
                    End Sub)
    End Sub

    <Fact>
    Public Sub ModifyStatus_SetsTheChosenStatus()
        oWindow.Run(Sub()
                        RightClick(Tree(oMain, "tvwItems"), Paste(NewFile("Rail.txt", "rail")))
                        ' The status list dialog is answered by selecting Draft and closing with
                        ' OK, as a user picking from the list would.
                        oWindow.Answers("dlgListChooser") = Sub(oForm)
                                                                CType(Member(oForm, "lstList"), ListBox).SelectedItem = "Draft"
                                                                oForm.DialogResult = DialogResult.OK
                                                            End Sub
                        Click(oMain, "cmnuModifyStatus")
                        Assert.Equal("Draft", ServerItem("Rail.txt").Status)
                    End Sub)
    End Sub

End Class
