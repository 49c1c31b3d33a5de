Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

' The main window's properties, transactions, URLs, logs, about, exit and command-line jobs, each
' through frmMain's own handler against the document-server stand-in. The licence stays refused (Logs is hidden
' without the middle tier): the tests call the handler the hidden menu item would call.
Public Class MainWindowJobsTests
    Implements IClassFixture(Of MainWindowFixture)

    Private ReadOnly oWindow As MainWindowFixture

    Public Sub New(ByVal oFixture As MainWindowFixture)
        oWindow = oFixture
        ' xUnit builds a new instance of this class for each test but passes the same fixture
        ' every time, so the answer callbacks and recorded dialog texts are cleared here. Without
        ' this, each test would start with the handlers and dialogs left over from the previous
        ' one.
        oWindow.Answers.Clear()
        oWindow.Dialogs.Clear()
    End Sub

#Region " Helpers "

    Private Function Dialog(ByVal sStart As String) As String
        ' Returns the first recorded dialog text that begins with the given prefix, or Nothing
        ' when none was shown. Assert.NotNull on its result therefore checks that a dialog with
        ' that caption appeared at all.
        Return oWindow.Dialogs.FirstOrDefault(Function(s) s.StartsWith(sStart))
    End Function

    ''' <summary>A new document checked into the project's Drawings folder; that folder is then opened in the main
    ''' window and the document right-clicked in its items list.</summary>
    Private Function RightClickNewDocument(ByVal sName As String) As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        ' The document is added first and then right-clicked by its ID, so the handlers called
        ' afterwards act on this item as the selected one.
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oWindow.AddDocument(sName)
        oWindow.RightClick(oItem.ID)
        Return oItem
    End Function

    ''' <summary>The dfm:// link the main window copies for the right-clicked document.</summary>
    Private Function CopyDfmLink() As String
        ' The link is captured by the closure and returned only after Run comes back, so it stays
        ' empty if the delegate has not run by then.
        Dim sLink As String = ""
        oWindow.Run(Sub()
                        ' The item-level menu entry is passed as the sender, which makes the
                        ' shared handler copy the link of the right-clicked document rather than
                        ' another level.
                        Handler(oWindow.Main, "cmnuURLDFM_Click", Member(oWindow.Main, "cmnuURLDFMItem"))
                        sLink = Clipboard.GetText()
                    End Sub)
        Return sLink
    End Function

    ''' <summary>Gives the main window a command line, as the program hands its own on at start (Load), and then
    ''' connects as Load does next.</summary>
    Private Sub StartWith(ByVal ParamArray aArguments() As String)
        oWindow.Run(Sub()
                        ' The arguments are prefixed with a program name to form a full argument
                        ' array, so the real arguments start at index 1. For example,
                        ' StartWith("DORVODOR_URL", link) passes {"GarraRio.exe", "DORVODOR_URL",
                        ' link}.
                        oWindow.Main.CommandLineCheck(New String() {"GarraRio.exe"}.Concat(aArguments).ToArray(), False)
                        Handler(oWindow.Main, "mnuRemote_Click")
                    End Sub)
    End Sub

#End Region

    <Fact>
    Public Sub ItemProperties_FillTheTabs_AndTheVersionsMenuWorks()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = RightClickNewDocument("Beam.txt")
        ' the document was downloaded once (logged as an access)
        oWindow.Server.Client().ReferenceOut(oItem, GarviTo.DFM_Loose.GetAction.Design, True)
        ' The dialog is gone once the main window's handler returns, so the node counts of its
        ' trees are copied into this map inside the callback and asserted afterwards.
        Dim dRows As New Dictionary(Of String, Integer)
        Dim bViewed, bOpened As Boolean
        oWindow.Answers("dlgItemProperties") = Sub(oForm)
                                                   ' the first one; the one its Properties menu opens is cancelled
                                                   If Not bOpened Then
                                                       bOpened = True
                                                       Dim tabProperties As TabControl = CType(Member(oForm, "tabProperties"), TabControl)
                                                       ' the Versions menu on the (only) version: View downloads it
                                                       tabProperties.SelectedIndex = 2
                                                       RightClick(Tree(oForm, "tvwVersions"), Tree(oForm, "tvwVersions").Nodes(0))
                                                       Handler(oForm, "cmnuView_Click")
                                                       ' Viewing counts as a download only if the file now
                                                       ' exists under its own name in the design folder.
                                                       bViewed = File.Exists(Path.Combine(oWindow.DFM.Tables.Design.DesignPath, "Beam.txt"))
                                                       ' Each of these three handlers shows a dialog that
                                                       ' the fixture records. The nested Properties dialog
                                                       ' is the second Properties caption counted at the
                                                       ' end.
                                                       Handler(oForm, "cmnuTransactions_Click")
                                                       Handler(oForm, "cmnuWhereUsed_Click")
                                                       Handler(oForm, "cmnuProperties_Click")
                                                       ' the log tabs load when they are first shown
                                                       For iTab As Integer = 4 To 6
                                                           tabProperties.SelectedIndex = iTab
                                                       Next
                                                       ' Counts are read only after all the log tabs have
                                                       ' been shown. A tab never selected would report an
                                                       ' empty tree here.
                                                       For Each sTree As String In New String() {"tvwAttributes", "tvwVersions", "tvwFormats", "tvwTransactions", "tvwAccess", "tvwHistory"}
                                                           dRows(sTree) = Tree(oForm, sTree).Nodes.Count
                                                       Next
                                                   End If
                                                   ' Every instance is cancelled, the nested one
                                                   ' included, so the outer handler can return.
                                                   oForm.DialogResult = DialogResult.Cancel
                                               End Sub

        ' The heavy Properties handler is the one that opens the tabbed dialog answered above.
        oWindow.CallHandler("cmnuPropertiesHeavy_Click")

        Assert.StartsWith("dlgItemProperties: Properties of Beam.txt", oWindow.Dialogs(0))
        Assert.True(dRows("tvwAttributes") > 0)
        Assert.Equal(1, dRows("tvwVersions"))
        Assert.Equal(1, dRows("tvwFormats"))
        Assert.True(dRows("tvwTransactions") > 0)
        Assert.True(dRows("tvwHistory") > 0)
        Assert.True(bViewed)
        Assert.Equal(1, dRows("tvwAccess"))
        Assert.DoesNotContain("(rows=0)", Dialog("dlgTransactions: Beam.txt [Transaction Log]"))
        Assert.Contains("Drawings - (Active)", Dialog("frmShowAlert: Where Used of Beam.txt"))
        ' Exactly two Properties dialogs are expected: the one opened from the main window and the
        ' one opened from inside it.
        Assert.Equal(2, oWindow.Dialogs.Where(Function(s) s.StartsWith("dlgItemProperties: Properties of Beam.txt")).Count)
    End Sub

    ''' <summary>Right-clicks the folder with this ID in the main window's folder tree.</summary>
    Private Sub RightClickFolder(ByVal sFolderID As String)
        ' The node is found by the folder's key ID in the main window's tree before it is
        ' right-clicked, so later folder-menu handlers act on that folder.
        oWindow.Run(Sub() RightClick(Tree(oWindow.Main, "tvwFolders"), Tree(oWindow.Main, "tvwFolders").FindNodeByKeyID(sFolderID)))
    End Sub

    ''' <summary>A subfolder of Drawings made with the folder menu's Add Subfolder; answers its ID.</summary>
    Private Function AddSubFolder(ByVal sName As String) As String
        ' FLD-0002 is the Drawings folder, the same one whose ID appears in the copied links for
        ' new documents.
        RightClickFolder("FLD-0002")
        ' The input box that Add Subfolder opens is answered with the new name.
        oWindow.Answers("frmInputBox") = Sub(oForm) Answer(oForm, sName)
        oWindow.CallHandler("cmnuAddSubFolder_Click")
        ' The new folder is found among the direct children of Drawings by display name. Single
        ' throws when no child or more than one child has that name, and the fixture lives across
        ' all tests, so each test must pick a subfolder name not used before.
        Return CStr(Tree(oWindow.Main, "tvwFolders").FindNodeByKeyID("FLD-0002").Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().Single(Function(n) n.GetValue("Folder_Object").DisplayName = sName).GetValue("Folder_Object").ID)
    End Function

    ''' <summary>The rows of the transaction log that a Transactions menu item shows.</summary>
    Private Function Transactions(ByVal sHandler As String) As String
        ' Every cell of every row is appended with a trailing "|", with no separator between rows.
        ' Two rows of columns A,B and C,D give "A|B|C|D|", so callers test for a message with
        ' Contains.
        Dim sRows As String = ""
        oWindow.Answers("dlgTransactions") = Sub(oForm)
                                                 For Each oNode As DevExpress.XtraTreeList.Nodes.TreeListNode In Tree(oForm, "tvwTransactions").Nodes
                                                     For iColumn As Integer = 0 To Tree(oForm, "tvwTransactions").Columns.Count - 1
                                                         sRows &= oNode.GetValue(iColumn) & "|"
                                                     Next
                                                 Next
                                                 ' Cancelled after reading, so the handler that
                                                 ' opened the log can return.
                                                 oForm.DialogResult = DialogResult.Cancel
                                             End Sub
        oWindow.CallHandler(sHandler)
        Return sRows
    End Function

    <Fact>
    Public Sub FolderAndProjectTransactions_ListTheFolderChangesJustMade_CreateRenameAndDelete()
        Dim sFolderID As String = AddSubFolder("Survey")
        RightClickFolder(sFolderID)
        oWindow.Answers("frmInputBox") = Sub(oForm) Answer(oForm, "Site Survey")
        oWindow.CallHandler("cmnuRenameFolder_Click")
        RightClickFolder(sFolderID)
        ' The folder's own log is read before the delete, while the folder can still be
        ' right-clicked. It should then hold the create and rename entries but not the deletion.
        Dim sFolderRows As String = Transactions("cmnuTransactionsFolder_Click")
        ' Delete, confirmed (the alert's first button)
        RightClickFolder(sFolderID)
        oWindow.CallHandler("cmnuDeleteFolder_Click")
        ' The project log is read after the delete, so it alone is checked for the deletion. Its
        ' entry uses the renamed name.
        Dim sProjectRows As String = Transactions("cmnuTransactionsProject_Click")

        For Each sRows As String In New String() {sFolderRows, sProjectRows}
            Assert.Contains("Folder Survey created in Drawings", sRows)
            Assert.Contains("Folder Survey renamed to Site Survey", sRows)
        Next
        Assert.Contains("Folder Site Survey deleted", sProjectRows)
        ' The deleted folder's node must be gone from the main window's tree.
        Assert.Null(Tree(oWindow.Main, "tvwFolders").FindNodeByKeyID(sFolderID))
    End Sub

    <Fact>
    Public Sub EditFolder_SavesTheNameStatusAndStyle_ShownInTheNextTree()
        Dim sFolderID As String = AddSubFolder("Borings")
        RightClickFolder(sFolderID)
        oWindow.Answers("dlgEditFolder") = Sub(oForm)
                                               ' The dialog's fields are set and then OK is
                                               ' clicked, as a user would do it.
                                               CType(Member(oForm, "txtDisplayName"), TextBox).Text = "Bore Holes"
                                               CType(Member(oForm, "cmbStatus"), ComboBox).SelectedItem = "Draft"
                                               CType(Member(oForm, "cmbChangeStyle"), ComboBox).SelectedItem = "AllVersions"
                                               Click(oForm, "btnOk")
                                           End Sub

        oWindow.CallHandler("cmnuEditFolder_Click")
        ' The tree is reloaded, so the folder object read below comes from the rebuilt tree rather
        ' than the node that was edited.
        oWindow.CallHandler("cmnuRefreshFolders_Click")

        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = CType(Tree(oWindow.Main, "tvwFolders").FindNodeByKeyID(sFolderID).GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)
        Assert.Equal("Bore Holes", oFolder.DisplayName)
        Assert.Equal("Draft", oFolder.Status)
        Assert.Equal("AllVersions", oFolder.ContentChangeStyle)
    End Sub

    <Fact>
    Public Sub UrlCopy_PutsThePortalLinksOnTheClipboard()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = RightClickNewDocument("Deck.txt")
        Dim lstLinks As New List(Of String)

        oWindow.Run(Sub()
                        ' One handler serves all three menu items. The sender chosen decides
                        ' whether the link targets the item, its folder or the project, and the
                        ' clipboard is read after each call.
                        For Each sMenu As String In New String() {"cmnuURLCopyItem", "cmnuURLCopyFolder", "cmnuURLCopyProject"}
                            Handler(oWindow.Main, "cmnuURLGoto_Click", Member(oWindow.Main, sMenu))
                            lstLinks.Add(Clipboard.GetText())
                        Next
                    End Sub)

        ' links into the library's web application, which the server names
        Dim sPortal As String = oWindow.DFM.LibraryWebAppPath & "/Default.aspx?portalid=POR-0001"
        ' The item link carries only the item ID, the folder link adds project and folder IDs, and
        ' the project link carries the project ID alone.
        Assert.Equal(sPortal & "&itemid=" & oItem.ID, lstLinks(0))
        Assert.Equal(sPortal & "&projectid=PRJ-0001&folderid=FLD-0002", lstLinks(1))
        Assert.Equal(sPortal & "&projectid=PRJ-0001", lstLinks(2))
        Assert.Contains(oWindow.Dialogs, Function(s) s.Contains("Hyperlink for 'Deck.txt' was copied to the clipboard."))
    End Sub

    <Fact>
    Public Sub DfmLink_IsCopiedWithGatewayLibraryPortalProjectFolderAndItem()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = RightClickNewDocument("Pier.txt")

        Dim sLink As String = CopyDfmLink()

        Assert.Equal("DFM://" & oWindow.Server.URL.Substring(7) & "/" & DocumentServerFixture.LANLAREL_ID & "?PortalID=POR-0001?ProjectID=PRJ-0001?DORVODOR_Name=Stand-in?FolderID=FLD-0002?ItemID=" & oItem.ID, sLink)
        Assert.Contains(oWindow.Dialogs, Function(s) s.Contains("Shortcut for 'Pier.txt' was copied to the clipboard."))
        ' The HTML copy's offsets count UTF-8 bytes, so its fragment holds the whole link of a name with an accent.
        RightClickNewDocument("Pi" & ChrW(&HE8) & "ce.txt")
        Dim aHtml() As Byte = {}
        oWindow.Run(Sub()
                        Handler(oWindow.Main, "cmnuURLDFM_Click", Member(oWindow.Main, "cmnuURLDFMItem"))
                        ' The HTML clipboard text is turned back into UTF-8 bytes, because the
                        ' StartFragment and EndFragment offsets in its header count bytes. The
                        ' accented letter is one character but two bytes, so slicing by characters
                        ' would miss the end of the fragment.
                        aHtml = Text.Encoding.UTF8.GetBytes(CStr(Clipboard.GetData(DataFormats.Html)))
                    End Sub)
        ' Only the leading bytes of the header are read as ASCII. Both offset labels and their
        ' digits must fall inside them.
        Dim sHeader As String = Text.Encoding.ASCII.GetString(aHtml, 0, 105)
        ' 14 is the length of "StartFragment:", and 12 at the next line is the length of
        ' "EndFragment:". Each value is read as the 10 characters that follow its label.
        Dim iStart As Integer = CInt(sHeader.Substring(sHeader.IndexOf("StartFragment:") + 14, 10))
        Dim iEnd As Integer = CInt(sHeader.Substring(sHeader.IndexOf("EndFragment:") + 12, 10))
        ' The bytes between the two offsets must end with the whole accented name and the closing
        ' anchor tag.
        Assert.EndsWith("Pi" & ChrW(&HE8) & "ce.txt</a>", Text.Encoding.UTF8.GetString(aHtml, iStart, iEnd - iStart))
    End Sub

    <Fact>
    Public Sub CommandLineDfmLink_SwitchesGateway_AndOpensPortalProjectFolderAndItem()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = RightClickNewDocument("Arch.txt")
        Dim sLink As String = CopyDfmLink()
        ' another gateway is the current one, and the project's root folder is open
        Dim oOther As New PelnoRa.DORVODOR_Servers_Row
        oOther.DORVODOR_ID = "GW-2"
        oOther.Display_Name = "Other"
        oOther.DORVODOR_URL = "http://localhost:1"
        oWindow.Run(Sub()
                        oWindow.DFM.Settings.Core.DORVODOR_Servers.Add(oOther)
                        oWindow.DFM.Settings.Core.DORVODOR_URL = oOther.DORVODOR_URL
                        oWindow.DFM.Settings.Core.DORVODOR_Display_Name = oOther.Display_Name
                        ' The project's root folder is focused first, so the assertions on
                        ' FLD-0002 and the item show that the link moved the focus.
                        Tree(oWindow.Main, "tvwFolders").FocusedNode = Tree(oWindow.Main, "tvwFolders").Nodes(0)
                    End Sub)

        ' The link is handed on after the DORVODOR_URL marker, and the window then connects as at
        ' start.
        StartWith("DORVODOR_URL", sLink)

        ' The current gateway URL and name must be those carried by the link, replacing the other
        ' gateway set above.
        Assert.Equal(oWindow.Server.URL, oWindow.DFM.Settings.Core.DORVODOR_URL)
        Assert.Equal("Stand-in", oWindow.DFM.Settings.Core.DORVODOR_Display_Name)
        Assert.Equal("POR-0001", CType(Member(Member(oWindow.Main, "cboPortals"), "EditValue"), PelnoRa.DORVODOR_LANLAREL_PortalInfo).ID)
        Assert.Equal("PRJ-0001", CType(Member(Member(oWindow.Main, "cboProjects"), "EditValue"), PelnoRa.DORVODOR_LANLAREL_ProductInfo).Id)
        Assert.Equal("FLD-0002", CType(Tree(oWindow.Main, "tvwFolders").FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ID)
        Assert.Same(Tree(oWindow.Main, "tvwItems").FindNodeByKeyID(oItem.ID), Tree(oWindow.Main, "tvwItems").FocusedNode)
    End Sub

    <Fact>
    Public Sub CommandLineFile_OpensTheFolderItNames()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = RightClickNewDocument("Cable.txt")
        ' The root folder is focused first, so focusing FLD-0002 afterwards can only come from the
        ' command file.
        oWindow.Run(Sub() Tree(oWindow.Main, "tvwFolders").FocusedNode = Tree(oWindow.Main, "tvwFolders").Nodes(0))
        Dim sFile As String = Path.Combine(oWindow.Server.NewFolder(), "Cable.dfm")
        ' The file is an FSClientCommand XML document with one element per line, carrying library,
        ' folder, item, portal, project, gateway URL and gateway name.
        File.WriteAllLines(sFile, New String() {"<FSClientCommand>", "<LibraryID>" & DocumentServerFixture.LANLAREL_ID & "</LibraryID>", _
            "<FolderID>FLD-0002</FolderID>", "<ItemID>" & oItem.ID & "</ItemID>", "<PortalID>POR-0001</PortalID>", "<ProjectID>PRJ-0001</ProjectID>", _
            "<dorvodor_url>" & oWindow.Server.URL & "</dorvodor_url>", "<dorvodor_name>Stand-in</dorvodor_name>", "</FSClientCommand>"})

        ' The file path is handed on after the DORVODOR_LANLAREL marker, the file counterpart of
        ' the link case.
        StartWith("DORVODOR_LANLAREL", sFile)

        Assert.Equal("FLD-0002", CType(Tree(oWindow.Main, "tvwFolders").FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ID)
        Assert.Same(Tree(oWindow.Main, "tvwItems").FindNodeByKeyID(oItem.ID), Tree(oWindow.Main, "tvwItems").FocusedNode)
    End Sub

    <Fact>
    Public Sub CommandLineDfmLink_ThatDoesNotParse_ShowsTheParseError()
        ' The unclosed bracket makes the link unparseable.
        StartWith("DORVODOR_URL", "dfm://[broken/")

        ' The error dialog must name the parse failure and quote the link it could not read.
        Assert.Contains(oWindow.Dialogs, Function(s) s.Contains("Error Parsing URL") AndAlso s.Contains("dfm://[broken/"))
    End Sub

    <Fact>
    Public Sub Logs_ShowTheGatewayLog_SearchCopySaveAndLoad()
        RightClickNewDocument("Rail.txt")
        Dim sFolder As String = oWindow.Server.NewFolder()
        ' iAll stays 0 until the first dataset dialog has been handled. The callback uses that to
        ' tell the first dialog from the later ones.
        Dim iAll, iFound, iLoaded, iFiltered As Integer
        Dim sCopied As String = "", sSaved As String = ""
        ' a gateway error whose message holds brackets, as stack and message text often does
        oWindow.Server.Client().Remote.CreateExceptionLogEntry("Timeout [30 s] for Rail.txt", "", "", "Tests", "1.0")
        ' The lambda reads sCopied when the search box opens, after the copied cell has been
        ' stored, so the search runs for that value.
        oWindow.Answers("frmInputBox") = Sub(oForm) Answer(oForm, sCopied)
        ' The file dialog gets the folder on the first call (Save). After Save, sSaved holds the
        ' file's full path, so the Load call that follows gets that file.
        oWindow.Answers("DialogForm") = Sub(oForm) Answer(oForm, If(sSaved = "", sFolder, sSaved))
        oWindow.Answers("dlgViewDataset") = Sub(oForm)
                                                ' the first one
                                                If iAll = 0 Then
                                                    Dim tvwDataset As DevExpress.XtraTreeList.TreeList = Tree(oForm, "tvwDataset")
                                                    iAll = tvwDataset.Nodes.Count
                                                    ' copy a cell of the last entry, then search its column for that value
                                                    RightClick(tvwDataset, tvwDataset.Nodes(iAll - 1))
                                                    Handler(oForm, "cmnuCopyCell_Click")
                                                    sCopied = Clipboard.GetText()
                                                    Handler(oForm, "cmnuNewSearch_Click")
                                                    ' The search is expected to narrow the list to the
                                                    ' single entry the value came from.
                                                    iFound = tvwDataset.Nodes.Count
                                                    Handler(oForm, "SaveToolStripMenuItem_Click")
                                                    ' The saved file is named after the dialog's caption
                                                    ' with .xml added, in the folder given to the save
                                                    ' dialog.
                                                    sSaved = Path.Combine(sFolder, oForm.Text & ".xml")
                                                    Handler(oForm, "LoadToolStripMenuItem_Click")
                                                    ' Loading the saved file must bring back as many
                                                    ' rows as were first shown.
                                                    iLoaded = tvwDataset.Nodes.Count
                                                ElseIf oForm.Text.StartsWith("Gateway Error Log") Then
                                                    ' filter by that message as selected
                                                    Dim tvwDataset As DevExpress.XtraTreeList.TreeList = Tree(oForm, "tvwDataset")
                                                    ' The node is chosen by its Message value, and the
                                                    ' right-click is on the Message column, so Filter By
                                                    ' Selection filters on that message, brackets
                                                    ' included.
                                                    RightClick(tvwDataset, tvwDataset.Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().First(Function(n) CStr(n.GetValue("Message")) = "Timeout [30 s] for Rail.txt"), "Message")
                                                    Handler(oForm, "cmnuFilterBySelection_Click")
                                                    iFiltered = tvwDataset.Nodes.Count
                                                End If
                                                oForm.DialogResult = DialogResult.Cancel
                                            End Sub

        ' One handler serves the three Logs entries, told apart by the sender. The first dataset
        ' dialog takes the first branch, the gateway error log the second, and any other is only
        ' cancelled.
        For Each sMenu As String In New String() {"mnuGatewayActivity", "mnuGatewayErrors", "mnuLANLARELErrors"}
            oWindow.CallHandler("mnuLogs_Click", sMenu)
        Next

        Assert.True(iAll > 1)
        Assert.NotEqual("", sCopied)
        Assert.Equal(1, iFound)
        Assert.True(File.Exists(sSaved))
        Assert.Equal(iAll, iLoaded)
        Assert.Equal(1, iFiltered)
        Assert.NotNull(Dialog("dlgViewDataset: Gateway Error Log: Stand-in"))
        Assert.NotNull(Dialog("dlgViewDataset: LANLAREL Error Log"))
    End Sub

    <Fact>
    Public Sub About_ShowsTheProgramGatewayAndDatabaseVersions()
        oWindow.CallHandler("mnuAbout_Click")

        Assert.Contains("Gateway Version 2.6.2400", Dialog("frmShowAbout"))
        Assert.Contains("LANLAREL Database Version 5.2.0", Dialog("frmShowAbout"))
    End Sub

    <Fact>
    Public Sub CommandLineDfmLink_ToAGatewayNotInTheSettings_OffersToAddItUnderItsName()
        RightClickNewDocument("Tie.txt")
        Dim sLink As String = CopyDfmLink()
        ' The settings row for the gateway the window is connected to is kept so it can be put
        ' back.
        Dim oStandIn As PelnoRa.DORVODOR_Servers_Row = oWindow.DFM.Settings.Core.DORVODOR_Servers.Item("GW-1")
        oWindow.Run(Sub()
                        ' With its row removed and the current URL pointing elsewhere, the link's
                        ' gateway is unknown to the settings.
                        oWindow.DFM.Settings.Core.DORVODOR_Servers.Remove(oStandIn)
                        oWindow.DFM.Settings.Core.DORVODOR_URL = "http://localhost:1"
                    End Sub)
        Try
            ' Only the command line is checked here, with no connect step, and the dialog it
            ' raises is recorded by the fixture.
            oWindow.Run(Sub() oWindow.Main.CommandLineCheck(New String() {"GarraRio.exe", "DORVODOR_URL", sLink}, False))
        Finally
            ' The row and URL are restored even if the call throws, since later tests share these
            ' settings.
            oWindow.Run(Sub()
                            oWindow.DFM.Settings.Core.DORVODOR_Servers.Add(oStandIn)
                            oWindow.DFM.Settings.Core.DORVODOR_URL = oStandIn.DORVODOR_URL
                        End Sub)
        End Try

        ' the gateway dialog of the settings comes up filled with the link's gateway name and address
        Assert.Contains(oWindow.Dialogs, Function(s) s.StartsWith("frmManageDesignServer") AndAlso s.Contains("|Stand-in|") AndAlso s.Contains("|" & oWindow.Server.URL.ToLower & "|"))
    End Sub

    <Fact>
    Public Sub Exit_EndsTheProgram()
        ' the program started on its own, with settings for the stand-in saved as the settings dialog saves them
        Dim sSettings As String = oWindow.Server.NewFolder()
        Dim oLoose As GarviTo.DFM_Loose = oWindow.Server.Client()
        oLoose.Settings.Core.DORVODOR_Display_Name = "Stand-in"
        ' XDG_CONFIG_HOME is set only around the save and then put back, so the settings file
        ' lands in the new folder without changing this process's environment for later tests.
        Dim sOldSettings As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sSettings)
        oLoose.FileOps.SaveSettingsXML()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sOldSettings)
        ' Windows that already carry the title are noted first, so the program's own window is the
        ' one that appears afterwards.
        Dim lstOthers As List(Of IntPtr) = MainWindows()
        ' The assembly path is quoted so a path with spaces stays one argument.
        Dim oStart As New ProcessStartInfo("mono", """" & GetType(GarraRio.frmMain).Assembly.Location & """")
        ' UseShellExecute must be False for EnvironmentVariables to reach the child process.
        oStart.UseShellExecute = False
        oStart.EnvironmentVariables("MONO_IOMAP") = "all"
        ' The child reads its settings from the folder they were just saved to.
        oStart.EnvironmentVariables("XDG_CONFIG_HOME") = sSettings
        Dim oProgram As Process = Process.Start(oStart)
        Try
            ' its window (shown once Load has connected), then File > Exit with the mouse
            Dim hWindow As IntPtr = IntPtr.Zero
            ' Polls every half second for up to 60 seconds. If no new window appears, the handle
            ' stays zero.
            Dim dEnd As Date = Now.AddSeconds(60)
            While hWindow = IntPtr.Zero AndAlso Now < dEnd
                Thread.Sleep(500)
                hWindow = MainWindows().Except(lstOthers).FirstOrDefault()
            End While
            ' A further second passes before clicking, so the window can finish drawing its menu.
            Thread.Sleep(1000)
            ' Both points are relative to the window's top-left corner and are converted to screen
            ' coordinates by ClickInWindow.
            ClickInWindow(hWindow, 20, 12)
            ClickInWindow(hWindow, 40, 36)

            ' The program must end by itself within 20 seconds with exit code 0.
            Assert.True(oProgram.WaitForExit(20000))
            Assert.Equal(0, oProgram.ExitCode)
        Finally
            ' A program that is still running after a failure is killed, so it does not outlive
            ' the test.
            If Not oProgram.HasExited Then oProgram.Kill()
        End Try
    End Sub

    ''' <summary>The top windows of the X display with the main window's title when there is no licence.</summary>
    Private Shared Function MainWindows() As List(Of IntPtr)
        Dim lstWindows As New List(Of IntPtr)
        ' XOpenDisplay with a null name opens the display named by the DISPLAY environment
        ' variable.
        Dim hDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim hRoot, hParent, pChildren As IntPtr, iChildren As Integer
        ' XQueryTree lists the root window's direct children, which are the top-level windows, in
        ' an array of iChildren window IDs.
        XQueryTree(hDisplay, XDefaultRootWindow(hDisplay), hRoot, hParent, pChildren, iChildren)
        For i As Integer = 0 To iChildren - 1
            ' Each window ID is pointer-sized and read from the array at offset i times the
            ' pointer size.
            Dim hWindow As IntPtr = Marshal.ReadIntPtr(pChildren, i * IntPtr.Size)
            Dim pName As IntPtr
            ' XFetchName returns nonzero only when the window has a name. Only windows titled
            ' exactly "No License" are kept.
            If XFetchName(hDisplay, hWindow, pName) <> 0 AndAlso Marshal.PtrToStringAnsi(pName) = "No License" Then lstWindows.Add(hWindow)
        Next
        XCloseDisplay(hDisplay)
        Return lstWindows
    End Function

    ''' <summary>A real left click (XTest) at this point of the window.</summary>
    Private Shared Sub ClickInWindow(ByVal hWindow As IntPtr, ByVal iX As Integer, ByVal iY As Integer)
        Dim hDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim iScreenX, iScreenY As Integer, hChild As IntPtr
        ' The window-relative point is translated into root-window (screen) coordinates before the
        ' display is closed.
        XTranslateCoordinates(hDisplay, hWindow, XDefaultRootWindow(hDisplay), iX, iY, iScreenX, iScreenY, hChild)
        XCloseDisplay(hDisplay)
        ' Both calls use the same screen point, so the click lands where it was aimed.
        FakeMouse(New Point(iScreenX, iScreenY), 1)
        FakeMouse(New Point(iScreenX, iScreenY), -1)
        ' Waits a second so the program can react before the next click or check.
        Thread.Sleep(1000)
    End Sub

End Class
