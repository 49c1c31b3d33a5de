Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' One main window for the tests of MainWindowJobsTests, started the way the program starts it (My.MyApplication's
''' main form, on a UI thread of its own) against the document-server stand-in, with the portal chosen. While a
''' test runs a job (Run), each modal dialog that opens is noted with its texts and answered: by the test's
''' OnDialog if that takes it, else cancelled. The upload and download progress dialogs close themselves.
''' </summary>
Public Class MainWindowJobsFixture
    Implements IDisposable

    Public ReadOnly Server As New DocumentServerFixture
    Public Main As GarraRio.frmMain
    Public ReadOnly Dialogs As New List(Of String)
    ''' <summary>Called once for each dialog; True when the test answers the dialog itself.</summary>
    Public OnDialog As Func(Of Form, Boolean)
    Private ReadOnly lstSeen As New List(Of Form)
    Private bAnswer As Boolean = True
    Private ReadOnly sOldSettings As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly oUI As Thread
    Private ReadOnly oStarted As New ManualResetEvent(False)

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Server.NewFolder())
        oUI = New Thread(AddressOf RunMainWindow)
        oUI.SetApartmentState(ApartmentState.STA)
        oUI.Start()
        If Not oStarted.WaitOne(60000) Then Throw New TimeoutException("The main window did not start.")
        ' the user picks the server's portal
        Run(Sub()
                Dim cboPortals As DevExpress.XtraEditors.ImageComboBoxEdit = Control(Of DevExpress.XtraEditors.ImageComboBoxEdit)("cboPortals")
                cboPortals.SelectedItem = cboPortals.Properties.Items.Cast(Of DevExpress.XtraEditors.Controls.ImageComboBoxItem)().First(Function(i) i.Description = "Example Portal")
            End Sub)
    End Sub

    Private Sub RunMainWindow()
        Dim tmrAnswer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler tmrAnswer.Tick, AddressOf tmrAnswer_Tick
        tmrAnswer.Start()
        Main = NewMainWindow()
        UseServer(Main, Server.URL, Server.NewFolder())
        AddHandler Main.Shown, Sub()
                                   bAnswer = False
                                   oStarted.Set()
                               End Sub
        Application.Run(Main)
    End Sub

    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        If Not bAnswer Then Return
        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If oForm.Modal AndAlso Not lstSeen.Contains(oForm) AndAlso Not oForm.GetType().Name.StartsWith("frmRemote") Then
                lstSeen.Add(oForm)
                Dialogs.Add(oForm.GetType().Name & ": " & AllText(oForm))
                If OnDialog Is Nothing OrElse Not OnDialog(oForm) Then oForm.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Public ReadOnly Property DFM() As GarviTo.DFM_Loose
        Get
            Return CType(Member(Main, "oDFM"), GarviTo.DFM_Loose)
        End Get
    End Property

    ''' <summary>Runs a job on the window's thread and waits until it (and every dialog it opened) is done.</summary>
    Public Sub Run(ByVal oJob As Action)
        bAnswer = True
        Try
            Main.Invoke(oJob)
        Finally
            bAnswer = False
        End Try
    End Sub

    Public Function Control(Of T)(ByVal sName As String) As T
        Return CType(Member(Main, sName), T)
    End Function

    ''' <summary>The texts of a form and its controls; a tree gives its number of rows.</summary>
    Public Shared Function AllText(ByVal oControl As Windows.Forms.Control) As String
        Dim sText As String = oControl.Text
        If TypeOf oControl Is DevExpress.XtraTreeList.TreeList Then sText &= "(rows=" & CType(oControl, DevExpress.XtraTreeList.TreeList).Nodes.Count & ")"
        For Each oChild As Windows.Forms.Control In oControl.Controls
            sText &= "|" & AllText(oChild)
        Next
        Return sText
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Main.Invoke(New Action(Sub() Main.Close()))
            oUI.Join(20000)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sOldSettings)
            Server.Dispose()
        End Try
    End Sub
End Class

' Issue 12, part A: the main window's properties, transactions, URLs, logs, about, exit and command-line jobs, each
' through frmMain's own handler against the document-server stand-in. The licence stays refused (Logs is hidden
' without the middle tier): the tests call the handler the hidden menu item would call.
Public Class MainWindowJobsTests
    Implements IClassFixture(Of MainWindowJobsFixture)

    Private ReadOnly W As MainWindowJobsFixture
    Private oFailure As Exception

    Public Sub New(ByVal oFixture As MainWindowJobsFixture)
        W = oFixture
        W.OnDialog = Nothing
        W.Dialogs.Clear()
    End Sub

#Region " Helpers "

    Private ReadOnly Property Tree(ByVal sName As String) As DevExpress.XtraTreeList.TreeList
        Get
            Return W.Control(Of DevExpress.XtraTreeList.TreeList)(sName)
        End Get
    End Property

    Private Shared Function TreeOf(ByVal oForm As Form, ByVal sName As String) As DevExpress.XtraTreeList.TreeList
        Return CType(Member(oForm, sName), DevExpress.XtraTreeList.TreeList)
    End Function

    ''' <summary>Calls a form's own event handler by name.</summary>
    Private Shared Sub Handler(ByVal oForm As Object, ByVal sName As String, Optional ByVal oSender As Object = Nothing)
        oForm.GetType().GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(oForm, New Object() {oSender, EventArgs.Empty})
    End Sub

    ''' <summary>A right click on a cell of the node, as the mouse gives it (the tree's MouseDown keeps the hit).</summary>
    Private Shared Sub RightClick(ByVal oTree As DevExpress.XtraTreeList.TreeList, ByVal oNode As DevExpress.XtraTreeList.Nodes.TreeListNode)
        oTree.FocusedNode = oNode
        Application.DoEvents()
        For iY As Integer = 0 To oTree.Height - 1 Step 2
            For iX As Integer = 0 To oTree.Width - 1 Step 8
                Dim oHit As DevExpress.XtraTreeList.TreeListHitInfo = oTree.CalcHitInfo(New Point(iX, iY))
                If oHit.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell AndAlso oHit.Node Is oNode Then
                    GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oTree, New Object() {New MouseEventArgs(MouseButtons.Right, 1, iX, iY, 0)})
                    Return
                End If
            Next
        Next
        Throw New InvalidOperationException("The node is not on screen.")
    End Sub

    ''' <summary>Does the work in the open dialog, from its own message loop (so what it opens is answered too),
    ''' then closes it. A failure is kept for the test thread.</summary>
    Private Function Inside(ByVal oForm As Form, ByVal oWork As Action) As Boolean
        oForm.BeginInvoke(New Action(Sub()
                                         Try
                                             oWork()
                                         Catch ex As Exception
                                             oFailure = ex
                                         End Try
                                         oForm.DialogResult = DialogResult.Cancel
                                     End Sub))
        Return True
    End Function

    ''' <summary>Answers an input box, or a file or folder dialog (Mono's form of a CommonDialog), with this text.</summary>
    Private Shared Function Answer(ByVal oForm As Form, ByVal sText As String) As Boolean
        If TypeOf oForm Is DFMcore.frmInputBox Then
            CType(Member(oForm, "txtResponse"), TextBox).Text = sText
            Handler(oForm, "btnOK_Click")
            Return True
        End If
        Dim oOwner As FieldInfo = oForm.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic)
        If oOwner Is Nothing Then Return False
        Dim oDialog As Object = oOwner.GetValue(oForm)
        If TypeOf oDialog Is FolderBrowserDialog Then
            CType(oDialog, FolderBrowserDialog).SelectedPath = sText
        Else
            CType(oDialog, FileDialog).FileName = sText
            ' as its Open button does, so that closing the form does not cancel
            GetType(FileDialog).GetField("disable_form_closed_event", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(oDialog, True)
        End If
        oForm.DialogResult = DialogResult.OK
        Return True
    End Function

    ''' <summary>Runs the job and then throws what failed inside its dialogs.</summary>
    Private Sub Run(ByVal oJob As Action)
        oFailure = Nothing
        W.Run(oJob)
        If oFailure IsNot Nothing Then Throw New Exception("Failed inside a dialog", oFailure)
    End Sub

    Private Function Dialog(ByVal sStart As String) As String
        Return W.Dialogs.FirstOrDefault(Function(s) s.StartsWith(sStart))
    End Function

    ''' <summary>A new document checked into the project's Drawings folder; that folder is then opened in the main
    ''' window and the document right-clicked in its items list.</summary>
    Private Function RightClickNewDocument(ByVal sName As String) As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Dim oLoose As GarviTo.DFM_Loose = W.Server.Client()
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = oLoose.Remote.GetProductFolderTree(oLoose.Remote.GetProductList("").Row(1)).Row(2)
        Dim oTypes As PelnoRa.DORVODOR_LANLAREL_ItemTypeList = oLoose.Remote.GetItemTypes(oFolder.ParentInfo.Owner_ID, 4, 2, "SYS_ITEMTYPE_DOCUMENT")
        Dim sFile As String = Path.Combine(W.Server.NewFolder(), sName)
        File.WriteAllText(sFile, "content of " & sName)
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oLoose.CheckIn(sFile, "Active", True, oTypes.Row(1), oTypes.LookupLists, GarviTo.DFM_Loose.CheckInAction.OnlineNormal, oFolder)
        W.Run(Sub()
                  Dim oFolderNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Tree("tvwFolders").FindNodeByKeyID(oFolder.ID)
                  If Tree("tvwFolders").FocusedNode Is oFolderNode Then
                      Handler(W.Main, "cmnuRefreshItems_Click")
                  Else
                      Tree("tvwFolders").FocusedNode = oFolderNode
                  End If
                  RightClick(Tree("tvwFolders"), oFolderNode)
                  RightClick(Tree("tvwItems"), Tree("tvwItems").FindNodeByKeyID(oItem.ID))
              End Sub)
        Return oItem
    End Function

    ''' <summary>The dfm:// link the main window copies for the right-clicked document.</summary>
    Private Function CopyDfmLink() As String
        Dim sLink As String = ""
        W.Run(Sub()
                  Handler(W.Main, "cmnuURLDFM_Click", W.Control(Of MenuItem)("cmnuURLDFMItem"))
                  sLink = Clipboard.GetText()
              End Sub)
        Return sLink
    End Function

    ''' <summary>Gives the main window a command line, as the program hands its own on at start (Load), and then
    ''' connects as Load does next.</summary>
    Private Sub StartWith(ByVal ParamArray aArguments() As String)
        Run(Sub()
                W.Main.CommandLineCheck(New String() {"GarraRio.exe"}.Concat(aArguments).ToArray(), False)
                Handler(W.Main, "mnuRemote_Click")
            End Sub)
    End Sub

#End Region

    <Fact>
    Public Sub ItemProperties_FillTheTabs_AndTheVersionsMenuWorks()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = RightClickNewDocument("Beam.txt")
        ' the document was downloaded once (logged as an access)
        W.Server.Client().ReferenceOut(oItem, GarviTo.DFM_Loose.GetAction.Design, True)
        Dim dRows As New Dictionary(Of String, Integer)
        Dim bViewed, bOpened As Boolean
        W.OnDialog = Function(oForm As Form)
                         If Not TypeOf oForm Is GarviTo.dlgItemProperties OrElse bOpened Then Return False
                         bOpened = True
                         Return Inside(oForm, Sub()
                                                  Dim tabProperties As TabControl = CType(Member(oForm, "tabProperties"), TabControl)
                                                  ' the Versions menu on the (only) version: View downloads it
                                                  tabProperties.SelectedIndex = 2
                                                  RightClick(TreeOf(oForm, "tvwVersions"), TreeOf(oForm, "tvwVersions").Nodes(0))
                                                  Handler(oForm, "cmnuView_Click")
                                                  bViewed = File.Exists(Path.Combine(W.DFM.Tables.Design.DesignPath, "Beam.txt"))
                                                  Handler(oForm, "cmnuTransactions_Click")
                                                  Handler(oForm, "cmnuWhereUsed_Click")
                                                  Handler(oForm, "cmnuProperties_Click")
                                                  ' the log tabs load when they are first shown
                                                  For iTab As Integer = 4 To 6
                                                      tabProperties.SelectedIndex = iTab
                                                  Next
                                                  For Each sTree As String In New String() {"tvwAttributes", "tvwVersions", "tvwFormats", "tvwTransactions", "tvwAccess", "tvwHistory"}
                                                      dRows(sTree) = TreeOf(oForm, sTree).Nodes.Count
                                                  Next
                                              End Sub)
                     End Function

        Run(Sub() Handler(W.Main, "cmnuPropertiesHeavy_Click"))

        Assert.StartsWith("dlgItemProperties: Properties of Beam.txt", W.Dialogs(0))
        Assert.True(dRows("tvwAttributes") > 0)
        Assert.Equal(1, dRows("tvwVersions"))
        Assert.Equal(1, dRows("tvwFormats"))
        Assert.True(dRows("tvwTransactions") > 0)
        Assert.True(dRows("tvwHistory") > 0)
        Assert.True(bViewed)
        Assert.Equal(1, dRows("tvwAccess"))
        Assert.DoesNotContain("(rows=0)", Dialog("dlgTransactions: Beam.txt [Transaction Log]"))
        Assert.Contains("Drawings - (Active)", Dialog("frmShowAlert: Where Used of Beam.txt"))
        Assert.Equal(2, W.Dialogs.Where(Function(s) s.StartsWith("dlgItemProperties: Properties of Beam.txt")).Count)
    End Sub

    <Fact>
    Public Sub FolderTransactions_ShowTheFolderLog()
        RightClickNewDocument("Column.txt")
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = CType(Tree("tvwFolders").FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)
        W.Server.Client().Remote.CreateAuditLogEntryExtended2("Drawings reviewed", "Drawings", "Review", "GarraRio", oFolder.ID, "Folder", "", "", "", "GarraRio", "1.0")

        Run(Sub() Handler(W.Main, "cmnuTransactionsFolder_Click"))

        Assert.DoesNotContain("(rows=0)", Dialog("dlgTransactions: Drawings [Transaction Log]"))
    End Sub

    <Fact>
    Public Sub ProjectTransactions_ShowTheProjectLog()
        W.Server.Client().Remote.CreateAuditLogEntryExtended2("Harbour Bridge opened", "Harbour Bridge", "Review", "GarraRio", "PRJ-0001", "Project", "", "", "", "GarraRio", "1.0")

        Run(Sub() Handler(W.Main, "cmnuTransactionsProject_Click"))

        Assert.DoesNotContain("(rows=0)", Dialog("dlgTransactions: Harbour Bridge [Transaction Log]"))
    End Sub

    <Fact>
    Public Sub UrlCopy_PutsThePortalLinksOnTheClipboard()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = RightClickNewDocument("Deck.txt")
        Dim lstLinks As New List(Of String)

        Run(Sub()
                For Each sMenu As String In New String() {"cmnuURLCopyItem", "cmnuURLCopyFolder", "cmnuURLCopyProject"}
                    Handler(W.Main, "cmnuURLGoto_Click", W.Control(Of MenuItem)(sMenu))
                    lstLinks.Add(Clipboard.GetText())
                Next
            End Sub)

        ' links into the library's web application, which the server names
        Dim sPortal As String = W.DFM.LibraryWebAppPath & "/Default.aspx?portalid=POR-0001"
        Assert.Equal(sPortal & "&itemid=" & oItem.ID, lstLinks(0))
        Assert.Equal(sPortal & "&projectid=PRJ-0001&folderid=FLD-0002", lstLinks(1))
        Assert.Equal(sPortal & "&projectid=PRJ-0001", lstLinks(2))
        Assert.Contains(W.Dialogs, Function(s) s.Contains("Hyperlink for 'Deck.txt' was copied to the clipboard."))
    End Sub

    <Fact>
    Public Sub DfmLink_IsCopiedWithGatewayLibraryPortalProjectFolderAndItem()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = RightClickNewDocument("Pier.txt")

        Dim sLink As String = CopyDfmLink()

        Assert.Equal("DFM://" & W.Server.URL.Substring(7) & "/" & DocumentServerFixture.LANLAREL_ID & "?PortalID=POR-0001?ProjectID=PRJ-0001?DORVODOR_Name=Stand-in?FolderID=FLD-0002?ItemID=" & oItem.ID, sLink)
        Assert.Contains(W.Dialogs, Function(s) s.Contains("Shortcut for 'Pier.txt' was copied to the clipboard."))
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
        W.Run(Sub()
                  W.DFM.Settings.Core.DORVODOR_Servers.Add(oOther)
                  W.DFM.Settings.Core.DORVODOR_URL = oOther.DORVODOR_URL
                  W.DFM.Settings.Core.DORVODOR_Display_Name = oOther.Display_Name
                  Tree("tvwFolders").FocusedNode = Tree("tvwFolders").Nodes(0)
              End Sub)

        StartWith("DORVODOR_URL", sLink)

        Assert.Equal(W.Server.URL, W.DFM.Settings.Core.DORVODOR_URL)
        Assert.Equal("Stand-in", W.DFM.Settings.Core.DORVODOR_Display_Name)
        Assert.Equal("POR-0001", CType(W.Control(Of DevExpress.XtraEditors.ImageComboBoxEdit)("cboPortals").EditValue, PelnoRa.DORVODOR_LANLAREL_PortalInfo).ID)
        Assert.Equal("PRJ-0001", CType(W.Control(Of DevExpress.XtraEditors.ImageComboBoxEdit)("cboProjects").EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).Id)
        Assert.Equal("FLD-0002", CType(Tree("tvwFolders").FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ID)
        Assert.Same(Tree("tvwItems").FindNodeByKeyID(oItem.ID), Tree("tvwItems").FocusedNode)
    End Sub

    <Fact>
    Public Sub CommandLineFile_OpensTheFolderItNames()
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = RightClickNewDocument("Cable.txt")
        W.Run(Sub() Tree("tvwFolders").FocusedNode = Tree("tvwFolders").Nodes(0))
        Dim sFile As String = Path.Combine(W.Server.NewFolder(), "Cable.dfm")
        File.WriteAllLines(sFile, New String() {"<FSClientCommand>", "<LibraryID>" & DocumentServerFixture.LANLAREL_ID & "</LibraryID>", _
            "<FolderID>FLD-0002</FolderID>", "<ItemID>" & oItem.ID & "</ItemID>", "<PortalID>POR-0001</PortalID>", "<ProjectID>PRJ-0001</ProjectID>", _
            "<dorvodor_url>" & W.Server.URL & "</dorvodor_url>", "<dorvodor_name>Stand-in</dorvodor_name>", "</FSClientCommand>"})

        StartWith("DORVODOR_LANLAREL", sFile)

        Assert.Equal("FLD-0002", CType(Tree("tvwFolders").FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ID)
        Assert.Same(Tree("tvwItems").FindNodeByKeyID(oItem.ID), Tree("tvwItems").FocusedNode)
    End Sub

    <Fact>
    Public Sub CommandLineDfmLink_ThatDoesNotParse_ShowsTheParseError()
        StartWith("DORVODOR_URL", "dfm://[broken/")

        Assert.Contains(W.Dialogs, Function(s) s.Contains("Error Parsing URL") AndAlso s.Contains("dfm://[broken/"))
    End Sub

    <Fact>
    Public Sub Logs_ShowTheGatewayLog_SearchCopySaveAndLoad()
        RightClickNewDocument("Rail.txt")
        Dim sFolder As String = W.Server.NewFolder()
        Dim iAll, iFound, iLoaded As Integer
        Dim sCopied As String = "", sSaved As String = ""
        W.OnDialog = Function(oForm As Form)
                         If TypeOf oForm Is DFMcore.frmInputBox Then Return Answer(oForm, sCopied)
                         If oForm.GetType().Name = "DialogForm" Then Return Answer(oForm, If(sSaved = "", sFolder, sSaved))
                         If Not TypeOf oForm Is DFMcore.dlgViewDataset OrElse iAll > 0 Then Return False
                         Return Inside(oForm, Sub()
                                                  Dim tvwDataset As DevExpress.XtraTreeList.TreeList = TreeOf(oForm, "tvwDataset")
                                                  iAll = tvwDataset.Nodes.Count
                                                  ' copy a cell of the last entry, then search its column for that value
                                                  RightClick(tvwDataset, tvwDataset.Nodes(iAll - 1))
                                                  Handler(oForm, "cmnuCopyCell_Click")
                                                  sCopied = Clipboard.GetText()
                                                  Handler(oForm, "cmnuNewSearch_Click")
                                                  iFound = tvwDataset.Nodes.Count
                                                  Handler(oForm, "SaveToolStripMenuItem_Click")
                                                  sSaved = Path.Combine(sFolder, oForm.Text & ".xml")
                                                  Handler(oForm, "LoadToolStripMenuItem_Click")
                                                  iLoaded = tvwDataset.Nodes.Count
                                              End Sub)
                     End Function

        Run(Sub()
                For Each sMenu As String In New String() {"mnuGatewayActivity", "mnuGatewayErrors", "mnuLANLARELErrors"}
                    Handler(W.Main, "mnuLogs_Click", W.Control(Of ToolStripMenuItem)(sMenu))
                Next
            End Sub)

        Assert.True(iAll > 1)
        Assert.NotEqual("", sCopied)
        Assert.Equal(1, iFound)
        Assert.True(File.Exists(sSaved))
        Assert.Equal(iAll, iLoaded)
        Assert.NotNull(Dialog("dlgViewDataset: Gateway Error Log: Stand-in"))
        Assert.NotNull(Dialog("dlgViewDataset: LANLAREL Error Log"))
    End Sub

    <Fact>
    Public Sub About_ShowsTheProgramGatewayAndDatabaseVersions()
        Run(Sub() Handler(W.Main, "mnuAbout_Click"))

        Assert.Contains("Gateway Version 2.6.2400", Dialog("frmShowAbout"))
        Assert.Contains("LANLAREL Database Version 5.2.0", Dialog("frmShowAbout"))
    End Sub

    <Fact>
    Public Sub CommandLineDfmLink_ToAGatewayNotInTheSettings_OffersToAddItUnderItsName()
        RightClickNewDocument("Tie.txt")
        Dim sLink As String = CopyDfmLink()
        Dim oStandIn As PelnoRa.DORVODOR_Servers_Row = W.DFM.Settings.Core.DORVODOR_Servers.Item("GW-1")
        W.Run(Sub()
                  W.DFM.Settings.Core.DORVODOR_Servers.Remove(oStandIn)
                  W.DFM.Settings.Core.DORVODOR_URL = "http://localhost:1"
              End Sub)
        Try
            Run(Sub() W.Main.CommandLineCheck(New String() {"GarraRio.exe", "DORVODOR_URL", sLink}, False))
        Finally
            W.Run(Sub()
                      W.DFM.Settings.Core.DORVODOR_Servers.Add(oStandIn)
                      W.DFM.Settings.Core.DORVODOR_URL = oStandIn.DORVODOR_URL
                  End Sub)
        End Try

        ' the gateway dialog of the settings comes up filled with the link's gateway name and address
        Assert.Contains(W.Dialogs, Function(s) s.StartsWith("frmManageDesignServer") AndAlso s.Contains("|Stand-in|") AndAlso s.Contains("|" & W.Server.URL.ToLower & "|"))
    End Sub

    <Fact>
    Public Sub Exit_EndsTheProgram()
        ' the program started on its own, with settings for the stand-in saved as the settings dialog saves them
        Dim sSettings As String = W.Server.NewFolder()
        Dim oLoose As GarviTo.DFM_Loose = W.Server.Client()
        oLoose.Settings.Core.DORVODOR_Display_Name = "Stand-in"
        Dim sOldSettings As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sSettings)
        oLoose.FileOps.SaveSettingsXML()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sOldSettings)
        Dim lstOthers As List(Of IntPtr) = MainWindows()
        Dim oStart As New ProcessStartInfo("mono", """" & GetType(GarraRio.frmMain).Assembly.Location & """")
        oStart.UseShellExecute = False
        oStart.EnvironmentVariables("MONO_IOMAP") = "all"
        oStart.EnvironmentVariables("XDG_CONFIG_HOME") = sSettings
        Dim oProgram As Process = Process.Start(oStart)
        Try
            ' its window (shown once Load has connected), then File > Exit with the mouse
            Dim hWindow As IntPtr = IntPtr.Zero
            Dim dEnd As Date = Now.AddSeconds(60)
            While hWindow = IntPtr.Zero AndAlso Now < dEnd
                Thread.Sleep(500)
                hWindow = MainWindows().Except(lstOthers).FirstOrDefault()
            End While
            Thread.Sleep(1000)
            ClickInWindow(hWindow, 20, 12)
            ClickInWindow(hWindow, 40, 36)

            Assert.True(oProgram.WaitForExit(20000))
            Assert.Equal(0, oProgram.ExitCode)
        Finally
            If Not oProgram.HasExited Then oProgram.Kill()
        End Try
    End Sub

    <DllImport("libX11.so.6")>
    Private Shared Function XOpenDisplay(ByVal pName As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")>
    Private Shared Function XDefaultRootWindow(ByVal hDisplay As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")>
    Private Shared Function XQueryTree(ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr, ByRef hRoot As IntPtr, ByRef hParent As IntPtr, ByRef pChildren As IntPtr, ByRef iChildren As Integer) As Integer
    End Function
    <DllImport("libX11.so.6")>
    Private Shared Function XFetchName(ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr, ByRef pName As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")>
    Private Shared Function XTranslateCoordinates(ByVal hDisplay As IntPtr, ByVal hFrom As IntPtr, ByVal hTo As IntPtr, ByVal iX As Integer, ByVal iY As Integer, ByRef iToX As Integer, ByRef iToY As Integer, ByRef hChild As IntPtr) As Boolean
    End Function
    <DllImport("libX11.so.6")>
    Private Shared Function XFlush(ByVal hDisplay As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")>
    Private Shared Function XCloseDisplay(ByVal hDisplay As IntPtr) As Integer
    End Function
    <DllImport("libXtst.so.6")>
    Private Shared Function XTestFakeMotionEvent(ByVal hDisplay As IntPtr, ByVal iScreen As Integer, ByVal iX As Integer, ByVal iY As Integer, ByVal iDelay As UInteger) As Integer
    End Function
    <DllImport("libXtst.so.6")>
    Private Shared Function XTestFakeButtonEvent(ByVal hDisplay As IntPtr, ByVal iButton As UInteger, ByVal bPress As Boolean, ByVal iDelay As UInteger) As Integer
    End Function

    ''' <summary>The top windows of the X display with the main window's title when there is no licence.</summary>
    Private Shared Function MainWindows() As List(Of IntPtr)
        Dim lstWindows As New List(Of IntPtr)
        Dim hDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim hRoot, hParent, pChildren As IntPtr, iChildren As Integer
        XQueryTree(hDisplay, XDefaultRootWindow(hDisplay), hRoot, hParent, pChildren, iChildren)
        For i As Integer = 0 To iChildren - 1
            Dim hWindow As IntPtr = Marshal.ReadIntPtr(pChildren, i * IntPtr.Size)
            Dim pName As IntPtr
            If XFetchName(hDisplay, hWindow, pName) <> 0 AndAlso Marshal.PtrToStringAnsi(pName) = "No License" Then lstWindows.Add(hWindow)
        Next
        XCloseDisplay(hDisplay)
        Return lstWindows
    End Function

    ''' <summary>A real left click (XTest) at this point of the window.</summary>
    Private Shared Sub ClickInWindow(ByVal hWindow As IntPtr, ByVal iX As Integer, ByVal iY As Integer)
        Dim hDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim iScreenX, iScreenY As Integer, hChild As IntPtr
        XTranslateCoordinates(hDisplay, hWindow, XDefaultRootWindow(hDisplay), iX, iY, iScreenX, iScreenY, hChild)
        XTestFakeMotionEvent(hDisplay, -1, iScreenX, iScreenY, 0)
        XTestFakeButtonEvent(hDisplay, 1, True, 0)
        XTestFakeButtonEvent(hDisplay, 1, False, 100)
        XFlush(hDisplay)
        XCloseDisplay(hDisplay)
        Thread.Sleep(1000)
    End Sub

End Class
