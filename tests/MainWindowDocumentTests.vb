Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports Xunit

''' <summary>
''' The program's main window, started as its entry point starts it, connected to the document-server
''' stand-in and run on a thread of its own; the tests of MainWindowDocumentTests share it. Modal
''' dialogs are answered in turn from Answers (a button's text, or an action on the dialog); one with
''' no answer left is cancelled. Each dialog's type and texts, and any exception the window's thread
''' did not handle, are kept in Dialogs.
''' </summary>
Public Class MainWindowDocumentFixture
    Implements IDisposable

    Public ReadOnly Server As New DocumentServerFixture
    Public ReadOnly Dialogs As New List(Of String)
    Public ReadOnly Answers As New Queue(Of Object)
    Public Main As GarraRio.frmMain
    Private ReadOnly oThread As Thread
    Private ReadOnly sOldSettings As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Server.NewFolder())
        ' a folder under Drawings to copy documents into
        Dim oRemote As DFMcore.DFM_Remote = Server.Client().Remote
        oRemote.CreateSubFolder(oRemote.GetProductFolderTree(oRemote.GetProductList("").Row(1)).Row(2), "Sketches")
        Dim oReady As New ManualResetEvent(False)
        oThread = New Thread(Sub()
                                 Dim tmrAnswer As New Windows.Forms.Timer With {.Interval = 100}
                                 AddHandler tmrAnswer.Tick, AddressOf AnswerDialogs
                                 tmrAnswer.Start()
                                 AddHandler Application.ThreadException, Sub(o, e) Dialogs.Add("Unhandled: " & e.Exception.ToString())
                                 Main = NewMainWindow()
                                 UseServer(Main, Server.URL, Path.Combine(Server.NewFolder(), "Design"))
                                 AddHandler Main.Shown, Sub() oReady.Set()
                                 Application.Run(Main)
                             End Sub)
        oThread.SetApartmentState(ApartmentState.STA)
        oThread.IsBackground = True
        oThread.Start()
        oReady.WaitOne()
    End Sub

    Public ReadOnly Property DFM() As GarviTo.DFM_Loose
        Get
            Return CType(Member(Main, "oDFM"), GarviTo.DFM_Loose)
        End Get
    End Property

    Public Shared Function AllControls(ByVal oControl As Control) As IEnumerable(Of Control)
        Return oControl.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            ' the transfer dialogs close themselves
            If oForm.Modal AndAlso oForm.Visible AndAlso Not {"frmRemoteUpload", "frmRemoteDownload"}.Contains(oForm.GetType().Name) Then
                Dialogs.Add(oForm.GetType().Name & ": " & oForm.Text & String.Concat(AllControls(oForm).Select(Function(c) "|" & c.Text)))
                Dim oAnswer As Object = If(Answers.Count > 0, Answers.Dequeue(), Nothing)
                If TypeOf oAnswer Is String Then
                    Dim oButton As Button = AllControls(oForm).OfType(Of Button)().FirstOrDefault(Function(b) b.Visible AndAlso b.Text = CStr(oAnswer))
                    If oButton IsNot Nothing Then oButton.PerformClick() Else oForm.DialogResult = DialogResult.Cancel
                ElseIf TypeOf oAnswer Is Action(Of Form) Then
                    CType(oAnswer, Action(Of Form))(oForm)
                Else
                    oForm.DialogResult = DialogResult.Cancel
                End If
            End If
        Next
    End Sub

    ''' <summary>Runs a job on the main window's thread; what it throws is thrown here.</summary>
    Public Sub Run(ByVal aJob As Action)
        Dim oError As Exception = Nothing
        Main.Invoke(New Action(Sub()
                                   Try
                                       aJob()
                                   Catch ex As Exception
                                       oError = ex
                                   End Try
                               End Sub))
        If oError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(oError).Throw()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Invoke(New Action(AddressOf Main.Dispose))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sOldSettings)
        Server.Dispose()
    End Sub
End Class

' Issue 9: the program's document jobs, each from its own handler in the main window against the
' document-server stand-in, the dialogs answered as a user would.
Public Class MainWindowDocumentTests
    Implements IClassFixture(Of MainWindowDocumentFixture)

    Private ReadOnly oWindow As MainWindowDocumentFixture
    Private ReadOnly oMain As GarraRio.frmMain

    Public Sub New(ByVal oFixture As MainWindowDocumentFixture)
        oWindow = oFixture
        oMain = oFixture.Main
        oFixture.Answers.Clear()
        oFixture.Dialogs.Clear()
    End Sub

    Private Function Member(ByVal sName As String) As Object
        Return MainWindowAccess.Member(oMain, sName)
    End Function

    Private ReadOnly Property tvwItems() As TreeList
        Get
            Return CType(Member("tvwItems"), TreeList)
        End Get
    End Property

    Private ReadOnly Property tvwFolders() As TreeList
        Get
            Return CType(Member("tvwFolders"), TreeList)
        End Get
    End Property

    Private Sub WaitFor(ByVal fDone As Func(Of Boolean))
        Dim dEnd As Date = Now.AddSeconds(30)
        While Not fDone() AndAlso Now < dEnd
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    Private Function NewFile(ByVal sName As String, ByVal sContent As String) As String
        Dim sFile As String = Path.Combine(oWindow.Server.NewFolder(), sName)
        File.WriteAllText(sFile, sContent)
        Return sFile
    End Function

    Private Function ItemNode(ByVal sName As String) As TreeListNode
        Return tvwItems.Nodes.Cast(Of TreeListNode)().FirstOrDefault(Function(n) TypeOf n.GetValue("Item_Object") Is PelnoRa.DORVODOR_LANLAREL_FolderItem3 AndAlso CType(n.GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3).DisplayName = sName)
    End Function

    Private Function Item(ByVal sName As String) As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Return CType(ItemNode(sName).GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3)
    End Function

    Private Function ServerItem(ByVal sName As String) As PelnoRa.DORVODOR_LANLAREL_Item_Heavy
        Return oWindow.DFM.Remote.GetItemDetails(Item(sName).ID)
    End Function

    ''' <summary>Adds the file to the Drawings folder by a paste from the items list's menu, and waits
    ''' until the list shows it checked in.</summary>
    Private Function Paste(ByVal sFile As String) As TreeListNode
        tvwFolders.FocusedNode = tvwFolders.Nodes(0).Nodes.Cast(Of TreeListNode)().First(Function(n) n.GetValue("Folder_Object").DisplayName = "Drawings")
        WaitFor(Function() Member("TimerState").ToString() = "Idle")
        Clipboard.SetDataObject(New DataObject(DataFormats.FileDrop, New String() {sFile}))
        CType(Member("cmnuPaste"), MenuItem).PerformClick()
        ' listed as pending until the timer finds it in the folder
        Dim sName As String = Path.GetFileName(sFile)
        WaitFor(Function() ItemNode(sName) IsNot Nothing AndAlso Item(sName).Status <> "Pending")
        Return ItemNode(sName)
    End Function

    ''' <summary>A right click on the document's row, as the item menu's handlers expect.</summary>
    Private Sub RightClick(ByVal oNode As TreeListNode)
        tvwItems.FocusedNode = oNode
        For iY As Integer = 0 To tvwItems.Height - 1 Step 2
            Dim oHit As TreeListHitInfo = tvwItems.CalcHitInfo(New Point(tvwItems.Width \ 2, iY))
            If oHit.HitInfoType = HitInfoType.Cell AndAlso oHit.Node Is oNode Then
                GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tvwItems, New Object() {New MouseEventArgs(MouseButtons.Right, 1, tvwItems.Width \ 2, iY, 0)})
                Exit Sub
            End If
        Next
        Throw New InvalidOperationException("The row is not shown")
    End Sub

    Private Sub Click(ByVal sMenu As String)
        CType(Member(sMenu), MenuItem).PerformClick()
    End Sub

    ''' <summary>For a menu item the licence hides: the handler it would call.</summary>
    Private Sub CallHandler(ByVal sHandler As String)
        oMain.GetType().GetMethod(sHandler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oMain, New Object() {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>Fills the check-out dialog (frmCheckOut) and presses Finish.</summary>
    Private Sub FinishCheckOut(ByVal oForm As Form)
        MainWindowDocumentFixture.AllControls(oForm).First(Function(c) c.Name = "txtUnderChangeComment").Text = "new span"
        CType(MainWindowDocumentFixture.AllControls(oForm).First(Function(c) c.Name = "rdoUnderChangeUnavailable"), RadioButton).Checked = True
        CType(MainWindowDocumentFixture.AllControls(oForm).First(Function(c) c.Name = "btnFinish"), Button).PerformClick()
    End Sub

    ''' <summary>Answers the file dialog with this file.</summary>
    Private Function DesignFile(ByVal sName As String) As String
        Return File.ReadAllText(Directory.GetFiles(oWindow.DFM.Settings.Core.DesignSpacePath, sName, SearchOption.AllDirectories).Single())
    End Function

    <Fact>
    Public Sub Paste_ChecksTheFileIn()
        oWindow.Run(Sub()
                        Dim sFile As String = NewFile("Pasted.txt", "pasted")
                        Paste(sFile)
                        Dim oItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = ServerItem("Pasted.txt")
                        Assert.Equal(DFMcore.DFM_Core.Functions.GetFileHash(sFile), oItem.Formats.Item(oItem.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value)
                    End Sub)
    End Sub

    <Fact>
    Public Sub DropOfThreeFiles_UploadsEach()
        oWindow.Run(Sub()
                        Paste(NewFile("Plan.txt", "plan"))
                        Dim aFiles() As String = {NewFile("North.txt", "n"), NewFile("South.txt", "s"), NewFile("West.txt", "w")}
                        oWindow.Answers.Enqueue("Continue")
                        GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tvwItems, New Object() {New DragEventArgs(New DataObject(DataFormats.FileDrop, aFiles), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
                        WaitFor(Function() ItemNode("West.txt") IsNot Nothing AndAlso Item("West.txt").Status <> "Pending")
                        Assert.Contains(oWindow.Dialogs, Function(s) s.StartsWith("frmShowAlert: Batch Upload"))
                        Assert.Equal("s", DesignFile("South.txt"))
                        Assert.Equal("Active", Item("North.txt").Status)
                    End Sub)
    End Sub

    <Fact>
    Public Sub EditChangeSubmit_GivesVersion2()
        oWindow.Run(Sub()
                        RightClick(Paste(NewFile("Beam.txt", "beam 1")))
                        oWindow.Answers.Enqueue(New Action(Of Form)(AddressOf FinishCheckOut))
                        Click("cmnuEdit")
                        Dim sOldID As String = Item("Beam.txt").ID
                        Assert.Equal("UnderChangeUnavailable", oWindow.DFM.Remote.GetItemDetails(sOldID).UnderChangeStatus)
                        ' the user changes the copy the edit opened
                        Dim sEdited As String = Directory.GetFiles(oWindow.DFM.Settings.Core.DesignSpacePath, "Edit of Beam.txt", SearchOption.AllDirectories).Single()
                        File.WriteAllText(sEdited, "beam 2")
                        RightClick(ItemNode("Beam.txt"))
                        Click("cmnuSubmit")
                        Click("cmnuRefreshItems")
                        Dim oVersion2 As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = ServerItem("Beam.txt")
                        Assert.Equal("2", oVersion2.Version)
                        Assert.Equal(sOldID, oVersion2.PreviousVersionId)
                        Assert.Equal(DFMcore.DFM_Core.Functions.GetFileHash(Path.Combine(Path.GetDirectoryName(sEdited), "Beam.txt")), oVersion2.Formats.Item(oVersion2.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value)
                    End Sub)
    End Sub

    <Fact>
    Public Sub UndoCheckOut_EndsTheChange()
        oWindow.Run(Sub()
                        RightClick(Paste(NewFile("Column.txt", "column")))
                        oWindow.Answers.Enqueue(New Action(Of Form)(AddressOf FinishCheckOut))
                        Click("cmnuEdit")
                        Assert.Equal("UnderChangeUnavailable", ServerItem("Column.txt").UnderChangeStatus)
                        RightClick(ItemNode("Column.txt"))
                        Click("cmnuUndoCheckOut")
                        Assert.Equal("NotUnderChange", ServerItem("Column.txt").UnderChangeStatus)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Open_DownloadsTheDesignFile()
        oWindow.Run(Sub()
                        RightClick(Paste(NewFile("Deck.txt", "deck")))
                        Click("cmnuOpen")
                        Assert.Equal("Open Complete", CType(Member("staStatus"), Control).Text)
                        Assert.Equal("deck", DesignFile("Deck.txt"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClick_ViewsTheDesignFormat()
        oWindow.Run(Sub()
                        RightClick(Paste(NewFile("Pier.txt", "pier")))
                        ' the Options dialog's choice of format to view
                        GarviTo.DFM_Settings.ViewAction = GarviTo.DFM_Settings.ViewActionType.Design_Format
                        Try
                            GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tvwItems, New Object() {EventArgs.Empty})
                        Finally
                            GarviTo.DFM_Settings.ViewAction = GarviTo.DFM_Settings.ViewActionType.Automatic
                        End Try
                        Assert.Equal("pier", DesignFile("Pier.txt"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub Get_CopiesTheFileIntoTheChosenFolder()
        oWindow.Run(Sub()
                        RightClick(Paste(NewFile("Cable.txt", "cable")))
                        Dim sChosen As String = oWindow.Server.NewFolder()
                        ' the folder dialog opens at the folder chosen the time before
                        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient").SetValue("LastDirBrowse", sChosen)
                        oWindow.Answers.Enqueue("OK")
                        oWindow.Answers.Enqueue("No")
                        Click("cmnuExtract")
                        Assert.Equal("cable", File.ReadAllText(Path.Combine(sChosen, "Cable.txt")))
                    End Sub)
    End Sub

    <Fact>
    Public Sub DragOntoAFolder_AddsTheDocumentThere()
        oWindow.Run(Sub()
                        Dim sID As String = Paste(NewFile("Bolt.txt", "bolt")).GetValue("Item_Object").ID
                        Dim oTarget As TreeListNode = tvwFolders.FocusedNode.Nodes(0)
                        tvwFolders.FocusedNode.Expanded = True
                        Application.DoEvents()
                        Dim oPoint As Point = Point.Empty
                        For iY As Integer = 0 To tvwFolders.Height - 1 Step 2
                            If tvwFolders.CalcHitInfo(New Point(tvwFolders.Width \ 2, iY)).Node Is oTarget Then oPoint = tvwFolders.PointToScreen(New Point(tvwFolders.Width \ 2, iY)) : Exit For
                        Next
                        ' what a drag from the items list carries (tvwItems_MouseMove)
                        Dim oData As New DataObject(New LANLAREL.UITools.Common.DragNDrop.Items(New List(Of String) From {sID}))
                        GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tvwFolders, New Object() {New DragEventArgs(oData, 0, oPoint.X, oPoint.Y, DragDropEffects.Copy, DragDropEffects.Copy)})
                        Assert.Equal(sID, oWindow.DFM.Remote.GetFolderContents3(CType(oTarget.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)).Item(sID).ID)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Link_PicksTheDocument_AndNeedsPrintableFormats()
        oWindow.Run(Sub()
                        Paste(NewFile("Question.txt", "q"))
                        RightClick(Paste(NewFile("Answer.txt", "a")))
                        ' the document to link to, picked in the project's tree
                        oWindow.Answers.Enqueue(New Action(Of Form)(Sub(oForm)
                                                                        Dim tvwPickFolders As TreeList = MainWindowDocumentFixture.AllControls(oForm).OfType(Of TreeList)().First(Function(c) c.Name = "tvwFolders")
                                                                        tvwPickFolders.FocusedNode = tvwPickFolders.Nodes(0).Nodes.Cast(Of TreeListNode)().First(Function(n) n.GetValue("Folder_Object").DisplayName = "Drawings")
                                                                        Dim tvwPickItems As TreeList = MainWindowDocumentFixture.AllControls(oForm).OfType(Of TreeList)().First(Function(c) c.Name = "tvwItems")
                                                                        tvwPickItems.FocusedNode = tvwPickItems.Nodes.Cast(Of TreeListNode)().First(Function(n) n.GetValue("Item_Object").DisplayName = "Question.txt")
                                                                        tvwPickItems.Selection.Add(tvwPickItems.FocusedNode)
                                                                        MainWindowDocumentFixture.AllControls(oForm).OfType(Of Button)().First(Function(b) b.Name = "btnSelect").PerformClick()
                                                                    End Sub))
                        ' the menu item is hidden without the top licence tier
                        CallHandler("cmnuLink_Click")
                        ' LinkDocument combines the two printable formats; a shared file has none
                        Assert.Contains(oWindow.Dialogs, Function(s) s.StartsWith("frmRemoteSelectByType: Select LANLAREL Document"))
                        Assert.Contains(oWindow.Dialogs, Function(s) s.EndsWith("|Answer.txt does not have a printable format"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub Remove_TakesTheDocumentOutOfTheFolder()
        oWindow.Run(Sub()
                        RightClick(Paste(NewFile("Old.txt", "old")))
                        Dim sID As String = Item("Old.txt").ID
                        oWindow.Answers.Enqueue("Remove")
                        Click("cmnuRemove")
                        Assert.Equal("", oWindow.DFM.Remote.GetFolderContents3(CType(tvwFolders.FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)).Item(sID).ID)
                    End Sub)
    End Sub

    <Fact>
    Public Sub ModifyStatus_SetsTheChosenStatus()
        oWindow.Run(Sub()
                        RightClick(Paste(NewFile("Rail.txt", "rail")))
                        oWindow.Answers.Enqueue(New Action(Of Form)(Sub(oForm)
                                                                        CType(MainWindowDocumentFixture.AllControls(oForm).First(Function(c) c.Name = "lstList"), ListBox).SelectedItem = "Draft"
                                                                        oForm.DialogResult = DialogResult.OK
                                                                    End Sub))
                        Click("cmnuModifyStatus")
                        Assert.Equal("Draft", ServerItem("Rail.txt").Status)
                    End Sub)
    End Sub

End Class
