Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' Tests of 002 GarraRio: the program's start and the frmMain events it joins (Load, Options, the
' items list's right click, the new-items timer).
Public Class GarraRioTests
    Implements IClassFixture(Of DocumentServerFixture), IDisposable

    ' Modal dialogs that open while a test runs are answered (cancelled) by this timer; the type
    ' name and texts of each are kept for the asserts.
    Private ReadOnly lstDialogs As New List(Of String)
    Private WithEvents tmrAnswer As New Timer With {.Interval = 100}
    Private oMain As GarraRio.frmMain
    Private sOldSettings As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly oServer As DocumentServerFixture

    Public Sub New(ByVal oFixture As DocumentServerFixture)
        oServer = oFixture
    End Sub

    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnswer.Tick
        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If oForm.Modal Then
                lstDialogs.Add(oForm.GetType().Name & ": " & AllText(oForm))
                oForm.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Private Function AllText(ByVal oControl As Control) As String
        Dim sText As String = oControl.Text
        For Each oChild As Control In oControl.Controls
            sText &= "|" & AllText(oChild)
        Next
        Return sText
    End Function

    Private Sub WaitFor(ByVal fDone As Func(Of Boolean))
        Dim dEnd As Date = Now.AddSeconds(20)
        While Not fDone() AndAlso Now < dEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Starts the program the way its entry point does (My.MyApplication creates the main form),
    ''' with an empty settings folder or set to the stand-in server, and shows the form so that its
    ''' Load runs.
    ''' </summary>
    Private Function StartMainForm(Optional ByVal bServer As Boolean = False) As GarraRio.frmMain
        Dim sSettings As String = Path.Combine(Path.GetTempPath(), "garrario-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sSettings)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sSettings)
        tmrAnswer.Start()
        oMain = NewMainWindow()
        If bServer Then UseServer(oMain, oServer.URL, oServer.NewFolder())
        oMain.Show()
        Return oMain
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrAnswer.Stop()
        If oMain IsNot Nothing Then oMain.Dispose()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sOldSettings)
    End Sub

    <Fact>
    Public Sub Start_ShowsMainForm_AndLoadConnectsToTheServer()
        Dim oForm As GarraRio.frmMain = StartMainForm(True)

        ' Load ran to its end: start-up is over and the folder tree has its columns.
        Assert.True(CBool(Member(oForm, "bRunOnce")))
        Assert.Equal("Idle", Member(oForm, "TimerState").ToString())
        Assert.NotNull(CType(Member(oForm, "tvwFolders"), DevExpress.XtraTreeList.TreeList).Columns("Folder"))
        ' The connect: the server's portal and, through the portal, its project are listed.
        Dim cboPortals As DevExpress.XtraEditors.ImageComboBoxEdit = CType(Member(oForm, "cboPortals"), DevExpress.XtraEditors.ImageComboBoxEdit)
        Dim cboProjects As DevExpress.XtraEditors.ImageComboBoxEdit = CType(Member(oForm, "cboProjects"), DevExpress.XtraEditors.ImageComboBoxEdit)
        Assert.Contains(cboPortals.Properties.Items.Cast(Of DevExpress.XtraEditors.Controls.ImageComboBoxItem)(), Function(i) i.Description = "Example Portal")
        Assert.Contains(cboProjects.Properties.Items.Cast(Of DevExpress.XtraEditors.Controls.ImageComboBoxItem)(), Function(i) i.Description = "Harbour Bridge")
    End Sub

    <Fact>
    Public Sub Options_OpensTheFileSharingPreferences()
        Dim oForm As GarraRio.frmMain = StartMainForm()
        lstDialogs.Clear()

        CType(Member(oForm, "mnuOptions"), ToolStripMenuItem).PerformClick()

        Assert.Contains(lstDialogs, Function(s) s.StartsWith("dlgManageDefaults: Manage File Sharing Preferences"))
    End Sub

    <Fact>
    Public Sub RightClickOnAnItem_SetsTheHitInfo_AndFitsTheMenu()
        Dim oForm As GarraRio.frmMain = StartMainForm()
        Dim tvwItems As DevExpress.XtraTreeList.TreeList = CType(Member(oForm, "tvwItems"), DevExpress.XtraTreeList.TreeList)
        ' An offline document of the local design index
        Dim oDocument As New DFMcore.DFM_TablesDocumentsRow
        oDocument.Design_Name = "Offline.txt"
        Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode = tvwItems.AppendNode(New Object() {oDocument, "ID-1", "Offline.txt"}, -1)
        Application.DoEvents()
        Dim oPoint As Point = Point.Empty
        For iY As Integer = 0 To tvwItems.Height - 1 Step 2
            Dim oHit As DevExpress.XtraTreeList.TreeListHitInfo = tvwItems.CalcHitInfo(New Point(tvwItems.Width \ 2, iY))
            If oHit.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell AndAlso oHit.Node Is oNode Then
                oPoint = New Point(tvwItems.Width \ 2, iY)
                Exit For
            End If
        Next

        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tvwItems, New Object() {New MouseEventArgs(MouseButtons.Right, 1, oPoint.X, oPoint.Y, 0)})

        Assert.Same(oNode, CType(Member(oForm, "oHitInfoItem"), DevExpress.XtraTreeList.TreeListHitInfo).Node)
        Dim cmnuItems As ContextMenu = CType(Member(oForm, "cmnuItems"), ContextMenu)
        Assert.Same(cmnuItems, tvwItems.ContextMenu)
        ' Offline, the server commands are gone and no two separators stand together.
        Assert.True(CType(Member(oForm, "cmnuOpen"), MenuItem).Visible)
        Assert.False(CType(Member(oForm, "cmnuSubmit"), MenuItem).Visible)
        Assert.False(CType(Member(oForm, "cmnuRemove"), MenuItem).Visible)
        Dim lstShown As List(Of String) = cmnuItems.MenuItems.Cast(Of MenuItem)().Where(Function(m) m.Visible).Select(Function(m) m.Text).ToList()
        Assert.NotEqual("-", lstShown.First())
        Assert.NotEqual("-", lstShown.Last())
        For i As Integer = 1 To lstShown.Count - 1
            Assert.False(lstShown(i) = "-" AndAlso lstShown(i - 1) = "-", String.Join(",", lstShown))
        Next
    End Sub

    <Fact>
    Public Sub FileDrop_ReachesTheUploadThroughTheTimer()
        Dim oForm As GarraRio.frmMain = StartMainForm()
        Dim oDFM As GarviTo.DFM_Loose = CType(Member(oForm, "oDFM"), GarviTo.DFM_Loose)
        oDFM.Online = True
        ' A folder to drop into, focused as the items list's folder
        Dim tvwFolders As DevExpress.XtraTreeList.TreeList = CType(Member(oForm, "tvwFolders"), DevExpress.XtraTreeList.TreeList)
        Dim oFolder As New PelnoRa.DORVODOR_LANLAREL_Folder
        oFolder.ID = "FOLDER-1"
        oFolder.DisplayName = "Drop Here"
        oFolder.Type = 0
        tvwFolders.FocusedNode = tvwFolders.AppendNode(New Object() {oFolder, oFolder.ID, oFolder.DisplayName}, -1)
        WaitFor(Function() Member(oForm, "TimerState").ToString() = "Idle")
        lstDialogs.Clear()
        Dim sFile As String = Path.GetTempFileName()
        Dim oData As New DataObject(DataFormats.FileDrop, New String() {sFile})

        Dim tvwItems As Control = CType(Member(oForm, "tvwItems"), Control)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tvwItems, New Object() {New DragEventArgs(oData, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
        WaitFor(Function() lstDialogs.Count > 0)

        ' The timer handed the file to PasteOrDrop, whose first server call is the folder
        ' permission check (no server here).
        Assert.Contains(lstDialogs, Function(s) s.Contains("Cannot Retrieve the Folder Permissions"))
        File.Delete(sFile)
    End Sub

End Class
