Imports System.Linq
Imports System.Windows.Forms
Imports Xunit

' Tests of GarraRio: the program's start and the frmMain events it joins (Load, Options, the
' items list's right click).
Public Class GarraRioTests
    Implements IClassFixture(Of MainWindowFixture)

    ''' <summary>
    ''' xUnit creates one MainWindowFixture for the class, so every test here acts on the same main
    ''' window and sees what earlier tests left on it.
    ''' </summary>
    Private ReadOnly oWindow As MainWindowFixture

    Public Sub New(ByVal oFixture As MainWindowFixture)
        oWindow = oFixture
        ' xUnit builds a new test instance for every test, so clearing here leaves Dialogs with
        ' only what the current test opens.
        oWindow.Dialogs.Clear()
    End Sub

    <Fact>
    Public Sub Start_ShowsMainForm_AndLoadConnectsToTheServer()
        ' The form's private state is read by name through Member, so renaming bRunOnce,
        ' TimerState or these controls breaks the checks.
        Dim oForm As GarraRio.frmMain = oWindow.Main

        ' Load ran to its end: start-up is over and the folder tree has its columns.
        Assert.True(CBool(Member(oForm, "bRunOnce")))
        Assert.Equal("Idle", Member(oForm, "TimerState").ToString())
        Assert.NotNull(CType(Member(oForm, "tvwFolders"), DevExpress.XtraTreeList.TreeList).Columns("Folder"))
        ' The connect: the server's portal and, through the portal, its project are listed.
        Dim cboPortals As DevExpress.XtraEditors.ImageComboBoxEdit = CType(Member(oForm, "cboPortals"), DevExpress.XtraEditors.ImageComboBoxEdit)
        Dim cboProjects As DevExpress.XtraEditors.ImageComboBoxEdit = CType(Member(oForm, "cboProjects"), DevExpress.XtraEditors.ImageComboBoxEdit)
        ' The portal and project descriptions must match exactly what the fixture's server lists.
        Assert.Contains(cboPortals.Properties.Items.Cast(Of DevExpress.XtraEditors.Controls.ImageComboBoxItem)(), Function(i) i.Description = "Example Portal")
        Assert.Contains(cboProjects.Properties.Items.Cast(Of DevExpress.XtraEditors.Controls.ImageComboBoxItem)(), Function(i) i.Description = "Harbour Bridge")
    End Sub

    <Fact>
    Public Sub Options_OpensTheFileSharingPreferences()
        ' The menu click goes through oWindow.Run, like the other actions on the main window in
        ' this class.
        oWindow.Run(Sub() Click(oWindow.Main, "mnuOptions"))

        ' Each opened dialog is noted as its name, a colon and its caption, so the check matches
        ' that prefix.
        Assert.Contains(oWindow.Dialogs, Function(s) s.StartsWith("dlgManageDefaults: Manage File Sharing Preferences"))
    End Sub

    <Fact>
    Public Sub Options_Ok_SavesShowAllDocumentsAndThumbnailSize()
        ' The three shared settings are kept first so that Finally can put them back, since they
        ' outlive this test.
        Dim bOverride As Boolean = GarviTo.DFM_Settings.AllowServerOverride
        Dim bShowAll As Boolean = GarviTo.DFM_Settings.ShowAllDocuments
        Dim sThumbnail As String = GarviTo.DFM_Settings.ThumbnailSize
        ' Answers maps a dialog name to an action run on that dialog when it opens. Here the
        ' action unchecks server override, flips ShowAllDocuments whatever it was, picks the 50%
        ' size and presses OK.
        oWindow.Answers("dlgManageDefaults") = Sub(oForm)
                                                   CType(Member(oForm, "chkAllowServerOverRide"), CheckBox).Checked = False
                                                   CType(Member(oForm, "chkShowAllDocuments"), CheckBox).Checked = Not bShowAll
                                                   ' The text, leading space included, must equal one
                                                   ' of the combo box's items.
                                                   CType(Member(oForm, "cboThumbnailSize"), ComboBox).SelectedItem = " 50%"
                                                   Click(oForm, "btnOk")
                                               End Sub
        Try
            oWindow.Run(Sub() Click(oWindow.Main, "mnuOptions"))

            Assert.Equal(Not bShowAll, GarviTo.DFM_Settings.ShowAllDocuments)
            Assert.Equal(" 50%", GarviTo.DFM_Settings.ThumbnailSize)
        Finally
            ' Removing the answer keeps later tests that open Options from being answered the same
            ' way.
            oWindow.Answers.Remove("dlgManageDefaults")
            ' AllowServerOverride goes False first because, as the registry test in GarviToTests
            ' expects, a change made while override is on stays in memory only. The two values are
            ' then restored for real, and only after that does override get its old value back.
            GarviTo.DFM_Settings.AllowServerOverride = False
            GarviTo.DFM_Settings.ShowAllDocuments = bShowAll
            GarviTo.DFM_Settings.ThumbnailSize = sThumbnail
            GarviTo.DFM_Settings.AllowServerOverride = bOverride
        End Try
    End Sub

    <Fact>
    Public Sub RightClickOnAnItem_SetsTheHitInfo_AndFitsTheMenu()
        Dim oForm As GarraRio.frmMain = oWindow.Main
        Dim tvwItems As DevExpress.XtraTreeList.TreeList = Tree(oForm, "tvwItems")
        ' An offline document of the local design index
        Dim oDocument As New DFMcore.DFM_TablesDocumentsRow
        oDocument.Design_Name = "Offline.txt"
        Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing

        oWindow.Run(Sub()
                        ' AppendNode with parent -1 adds the node at the top level, with the row,
                        ' an ID and the name as its values. The right click runs in the same Run,
                        ' so the node already exists when it is hit.
                        oNode = tvwItems.AppendNode(New Object() {oDocument, "ID-1", "Offline.txt"}, -1)
                        RightClick(tvwItems, oNode)
                    End Sub)

        ' The right click stores its hit test in oHitInfoItem, whose Node must be the node just
        ' added.
        Assert.Same(oNode, CType(Member(oForm, "oHitInfoItem"), DevExpress.XtraTreeList.TreeListHitInfo).Node)
        Dim cmnuItems As ContextMenu = CType(Member(oForm, "cmnuItems"), ContextMenu)
        Assert.Same(cmnuItems, tvwItems.ContextMenu)
        ' For an offline document the server commands are gone, and no two separators stand together.
        Assert.True(CType(Member(oForm, "cmnuOpen"), MenuItem).Visible)
        Assert.False(CType(Member(oForm, "cmnuSubmit"), MenuItem).Visible)
        Assert.False(CType(Member(oForm, "cmnuRemove"), MenuItem).Visible)
        ' These are the texts of the visible items in menu order; a separator's text is -.
        Dim lstShown As List(Of String) = cmnuItems.MenuItems.Cast(Of MenuItem)().Where(Function(m) m.Visible).Select(Function(m) m.Text).ToList()
        Assert.NotEqual("-", lstShown.First())
        Assert.NotEqual("-", lstShown.Last())
        ' For example, Open,-,-,Properties fails at i = 2, and the failure message lists every
        ' shown text.
        For i As Integer = 1 To lstShown.Count - 1
            Assert.False(lstShown(i) = "-" AndAlso lstShown(i - 1) = "-", String.Join(",", lstShown))
        Next
    End Sub

End Class
