Imports System.Reflection
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Threading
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
        ' Mono keeps a 100-second timer for each idle connection; with thousands pending, its timer thread is
        ' often sorting them, and when the runner unloads the tests then, the thread's abort ends in a hang
        ServicePointManager.MaxServicePointIdleTime = 1000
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
        ' the idle connections' timers run out before the runner may unload the tests
        Thread.Sleep(2000)
    End Sub
End Class

''' <summary>
''' The program's main window, started as its entry point starts it (My.MyApplication's main form) on a UI thread
''' of its own, against the document-server stand-in, with the portal chosen; each test class that takes it gets
''' one. A timer notes each modal dialog once in Dialogs (its type and texts) and answers it: as Answers holds for
''' its type, else an alert by its first button, else Cancel. The upload and download progress dialogs close
''' themselves.
''' </summary>
Public Class MainWindowFixture
    Implements IDisposable

    Public ReadOnly Server As New DocumentServerFixture
    Public Main As GarraRio.frmMain
    Public ReadOnly Dialogs As New List(Of String)
    Public ReadOnly Answers As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly lstAnswered As New List(Of Form)
    Private oFailure As Exception
    Private ReadOnly sOldSettings As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly oUI As Thread

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Server.NewFolder())
        Dim oStarted As New ManualResetEvent(False)
        oUI = New Thread(Sub()
                             Dim tmrAnswer As New Windows.Forms.Timer With {.Interval = 100}
                             AddHandler tmrAnswer.Tick, AddressOf tmrAnswer_Tick
                             tmrAnswer.Start()
                             AddHandler Application.ThreadException, Sub(o, e) Dialogs.Add("Unhandled: " & e.Exception.ToString())
                             Main = NewMainWindow()
                             ' a folder of its own under the design space's parent, where the RFI drafts go
                             UseServer(Main, Server.URL, Path.Combine(Server.NewFolder(), "Design"))
                             AddHandler Main.Shown, Sub() oStarted.Set()
                             Application.Run(Main)
                         End Sub)
        oUI.SetApartmentState(ApartmentState.STA)
        oUI.IsBackground = True
        oUI.Start()
        If Not oStarted.WaitOne(60000) Then Throw New TimeoutException("The main window did not start.")
        ' the user picks the server's portal
        Run(Sub()
                Dim cboPortals As DevExpress.XtraEditors.ImageComboBoxEdit = CType(Member(Main, "cboPortals"), DevExpress.XtraEditors.ImageComboBoxEdit)
                cboPortals.SelectedItem = cboPortals.Properties.Items.Cast(Of DevExpress.XtraEditors.Controls.ImageComboBoxItem)().First(Function(i) i.Description = "Example Portal")
                WaitIdle()
            End Sub)
    End Sub

    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' Only the newest dialog (one opened from another's Load comes first), answered after this tick: an answer
        ' that opens the next dialog must not hold the timer.
        Dim oForm As Form
        Try
            oForm = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not {"frmRemoteUpload", "frmRemoteDownload"}.Contains(f.GetType().Name))
        Catch ex As InvalidOperationException
            ' a form opened or closed meanwhile on the test's own thread (a check-in's upload dialog): the next tick looks again
            Exit Sub
        End Try
        If oForm Is Nothing OrElse lstAnswered.Contains(oForm) Then Exit Sub
        lstAnswered.Add(oForm)
        Dialogs.Add(oForm.GetType().Name & ": " & AllText(oForm))
        oForm.BeginInvoke(New MethodInvoker(Sub()
                                                Try
                                                    If Answers.ContainsKey(oForm.GetType().Name) Then
                                                        Answers(oForm.GetType().Name)(oForm)
                                                    ElseIf oForm.GetType().Name = "frmShowAlert" Then
                                                        Click(oForm, "btn1")
                                                    Else
                                                        oForm.DialogResult = DialogResult.Cancel
                                                    End If
                                                Catch ex As Exception
                                                    ' kept for Run to throw
                                                    oFailure = ex
                                                    oForm.DialogResult = DialogResult.Cancel
                                                End Try
                                            End Sub))
    End Sub

    Public ReadOnly Property DFM() As GarviTo.DFM_Loose
        Get
            Return CType(Member(Main, "oDFM"), GarviTo.DFM_Loose)
        End Get
    End Property

    ''' <summary>Runs a job on the window's thread and waits until it (and every dialog it opened) is done; what
    ''' failed in it or in an answer to its dialogs is thrown here.</summary>
    Public Sub Run(ByVal oJob As Action)
        oFailure = Nothing
        Main.Invoke(New Action(Sub()
                                   Try
                                       oJob()
                                   Catch ex As Exception
                                       If oFailure Is Nothing Then oFailure = ex
                                   End Try
                               End Sub))
        If oFailure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(oFailure).Throw()
    End Sub

    ''' <summary>Calls the handler that the (hidden) menu item would call, and waits until the window is idle.</summary>
    Public Sub CallHandler(ByVal sName As String, Optional ByVal sSenderMenu As String = Nothing)
        Run(Sub()
                Handler(Main, sName, If(sSenderMenu Is Nothing, Nothing, Member(Main, sSenderMenu)))
                WaitIdle()
            End Sub)
    End Sub

    ''' <summary>On the window's thread: waits until the window takes new work (its timer idle, or only watching for
    ''' pending documents).</summary>
    Public Sub WaitIdle()
        WaitFor(Function() {"Idle", "WaitingPendingToActive"}.Contains(Member(Main, "TimerState").ToString()))
    End Sub

    ''' <summary>Another user checks a new document into the Drawings folder (FLD-0002); the window does not list
    ''' it yet. A ".png" is a blank square page, 110 pixels wide.</summary>
    Public Function AddDocument(ByVal sName As String) As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Dim oLoose As GarviTo.DFM_Loose = Server.Client()
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder = DrawingsFolder(oLoose.Remote)
        Dim oTypes As PelnoRa.DORVODOR_LANLAREL_ItemTypeList = oLoose.Remote.GetItemTypes(oFolder.ParentInfo.Owner_ID, 4, 2, "SYS_ITEMTYPE_DOCUMENT")
        Dim sFile As String = Path.Combine(Server.NewFolder(), sName)
        If sName.EndsWith(".png") Then
            Using oPage As New Bitmap(110, 110)
                oPage.Save(sFile, Imaging.ImageFormat.Png)
            End Using
        Else
            File.WriteAllText(sFile, "content of " & sName)
        End If
        Return oLoose.CheckIn(sFile, "Active", True, oTypes.Row(1), oTypes.LookupLists, GarviTo.DFM_Loose.CheckInAction.OnlineNormal, oFolder)
    End Function

    ''' <summary>Opens the Drawings folder with its items as the server has them now, right-clicks the folder and
    ''' then the item with this ID in the items list.</summary>
    Public Sub RightClick(ByVal sItemID As String)
        Run(Sub()
                Dim tvwFolders As DevExpress.XtraTreeList.TreeList = Tree(Main, "tvwFolders")
                tvwFolders.FocusedNode = tvwFolders.FindNodeByKeyID("FLD-0002")
                Handler(Main, "cmnuRefreshItems_Click")
                WaitIdle()
                MainWindowAccess.RightClick(tvwFolders, tvwFolders.FocusedNode)
                MainWindowAccess.RightClick(Tree(Main, "tvwItems"), Tree(Main, "tvwItems").FindNodeByKeyID(sItemID))
            End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Main.Invoke(New Action(AddressOf Main.Close))
            oUI.Join(20000)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sOldSettings)
            Server.Dispose()
        End Try
    End Sub
End Class

''' <summary>The program's main window and its dialogs as the tests start them, reach into them and answer
''' them; real pointer input on the X display.</summary>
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

    ''' <summary>The project's Drawings folder (FLD-0002) as this client's remote gives it.</summary>
    Public Function DrawingsFolder(ByVal oRemote As DFMcore.DFM_Remote) As PelnoRa.DORVODOR_LANLAREL_Folder
        Return oRemote.GetProductFolderTree(oRemote.GetProductList("").Row(1)).Item("FLD-0002")
    End Function

    ''' <summary>Calls a form's own event handler by name.</summary>
    Public Sub Handler(ByVal oForm As Object, ByVal sName As String, Optional ByVal oSender As Object = Nothing)
        oForm.GetType().GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(oForm, New Object() {oSender, EventArgs.Empty})
    End Sub

    ''' <summary>Clicks a button or menu item of the form.</summary>
    Public Sub Click(ByVal oForm As Object, ByVal sName As String)
        Member(oForm, sName).PerformClick()
    End Sub

    Public Function Tree(ByVal oForm As Object, ByVal sName As String) As DevExpress.XtraTreeList.TreeList
        Return CType(Member(oForm, sName), DevExpress.XtraTreeList.TreeList)
    End Function

    ''' <summary>Answers an input box, or a file or folder dialog (Mono's form of a CommonDialog), with this text.</summary>
    Public Sub Answer(ByVal oForm As Form, ByVal sText As String)
        If TypeOf oForm Is DFMcore.frmInputBox Then
            CType(Member(oForm, "txtResponse"), TextBox).Text = sText
            Handler(oForm, "btnOK_Click")
            Exit Sub
        End If
        Dim oDialog As Object = oForm.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oForm)
        If TypeOf oDialog Is FolderBrowserDialog Then
            CType(oDialog, FolderBrowserDialog).SelectedPath = sText
        Else
            CType(oDialog, FileDialog).FileName = sText
            ' as its Open button does, so that closing the form does not cancel
            GetType(FileDialog).GetField("disable_form_closed_event", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(oDialog, True)
        End If
        oForm.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>The texts of a form and its controls; a tree gives its number of rows.</summary>
    Public Function AllText(ByVal oControl As Control) As String
        Dim sText As String = oControl.Text
        If TypeOf oControl Is DevExpress.XtraTreeList.TreeList Then sText &= "(rows=" & CType(oControl, DevExpress.XtraTreeList.TreeList).Nodes.Count & ")"
        For Each oChild As Control In oControl.Controls
            sText &= "|" & AllText(oChild)
        Next
        Return sText
    End Function

    ''' <summary>Lets the thread's messages run until fDone is true, or 30 seconds have passed.</summary>
    Public Sub WaitFor(ByVal fDone As Func(Of Boolean))
        Dim dEnd As Date = Now.AddSeconds(30)
        While Not fDone() AndAlso Now < dEnd
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>A right click on a cell of the node (in the column with this caption, if given), as the mouse gives it
    ''' (the tree's MouseDown keeps the hit).</summary>
    Public Sub RightClick(ByVal oTree As DevExpress.XtraTreeList.TreeList, ByVal oNode As DevExpress.XtraTreeList.Nodes.TreeListNode, Optional ByVal sColumn As String = Nothing)
        oTree.FocusedNode = oNode
        Application.DoEvents()
        For iY As Integer = 0 To oTree.Height - 1 Step 2
            For iX As Integer = 0 To oTree.Width - 1 Step 8
                Dim oHit As DevExpress.XtraTreeList.TreeListHitInfo = oTree.CalcHitInfo(New Point(iX, iY))
                If oHit.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell AndAlso oHit.Node Is oNode AndAlso (sColumn Is Nothing OrElse oHit.Column.Caption = sColumn) Then
                    GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oTree, New Object() {New MouseEventArgs(MouseButtons.Right, 1, iX, iY, 0)})
                    Exit Sub
                End If
            Next
        Next
        Throw New InvalidOperationException("The node is not on screen.")
    End Sub

    ''' <summary>Real pointer input on the X display (XTest): iButton 1 presses, -1 releases the left button, 0 only
    ''' moves. Waits a little so the events are read.</summary>
    Public Sub FakeMouse(ByVal oAt As Point, ByVal iButton As Integer)
        Dim hDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
        XTestFakeMotionEvent(hDisplay, -1, oAt.X, oAt.Y, 0)
        If iButton <> 0 Then XTestFakeButtonEvent(hDisplay, 1, iButton > 0, 0)
        XFlush(hDisplay)
        XCloseDisplay(hDisplay)
        Thread.Sleep(300)
    End Sub

    <DllImport("libX11.so.6")>
    Public Function XOpenDisplay(ByVal pName As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")>
    Public Function XDefaultRootWindow(ByVal hDisplay As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")>
    Public Function XQueryTree(ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr, ByRef hRoot As IntPtr, ByRef hParent As IntPtr, ByRef pChildren As IntPtr, ByRef iChildren As Integer) As Integer
    End Function
    <DllImport("libX11.so.6")>
    Public Function XFetchName(ByVal hDisplay As IntPtr, ByVal hWindow As IntPtr, ByRef pName As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")>
    Public Function XTranslateCoordinates(ByVal hDisplay As IntPtr, ByVal hFrom As IntPtr, ByVal hTo As IntPtr, ByVal iX As Integer, ByVal iY As Integer, ByRef iToX As Integer, ByRef iToY As Integer, ByRef hChild As IntPtr) As Boolean
    End Function
    <DllImport("libX11.so.6")>
    Public Function XFlush(ByVal hDisplay As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")>
    Public Function XCloseDisplay(ByVal hDisplay As IntPtr) As Integer
    End Function
    <DllImport("libXtst.so.6")>
    Public Function XTestFakeMotionEvent(ByVal hDisplay As IntPtr, ByVal iScreen As Integer, ByVal iX As Integer, ByVal iY As Integer, ByVal iDelay As UInteger) As Integer
    End Function
    <DllImport("libXtst.so.6")>
    Public Function XTestFakeButtonEvent(ByVal hDisplay As IntPtr, ByVal iButton As UInteger, ByVal bPress As Boolean, ByVal iDelay As UInteger) As Integer
    End Function

End Module
