Imports System.IO
Imports System.Threading
Imports DevExpress.XtraTreeList
Imports Xunit

' Tests of GarviTo: the local design files, the registry preferences, the licence tier and the
' local dialogs.
Public Class GarviToTests
    Implements IClassFixture(Of DocumentServerFixture)

    ''' <summary>
    ''' xUnit builds one DocumentServerFixture for the whole class and hands it to each test
    ''' instance, so all tests here share its folders and server.
    ''' </summary>
    Private ReadOnly oServer As DocumentServerFixture

    Public Sub New(ByVal oFixture As DocumentServerFixture)
        oServer = oFixture
    End Sub

    ''' <summary>
    ''' Each client from NewLoose works in a fresh folder from the fixture, so designs and lists
    ''' saved by one test do not show up in another.
    ''' </summary>
    Private Function NewLoose() As GarviTo.DFM_Loose
        Dim oDFM As New GarviTo.DFM_Loose
        oDFM.Settings.Core.DesignSpacePath = oServer.NewFolder()
        Return oDFM
    End Function

    <Fact>
    Public Sub FileOps_SavesAndLoadsDesignXml()
        Dim oDFM As GarviTo.DFM_Loose = NewLoose()
        With oDFM.Tables.Design
            .Design_ID = "DESIGN-1"
            .Design_Name = "Plan A"
            .Revised_Date = New Date(2024, 3, 5)
            .PrintableFormat = "PlanA.tif"
            .ParentInfo.Product_ID = "PROJ-1"
        End With
        ' ClearAll after the save empties the in-memory design, so the values asserted below can
        ' only have come from LoadDesignXML reading the file back.
        oDFM.FileOps.SaveDesignXML()
        oDFM.Tables.Design.ClearAll()

        oDFM.FileOps.LoadDesignXML("DESIGN-1")
        Assert.Equal("DESIGN-1", oDFM.Tables.Design.Design_ID)
        Assert.Equal("Plan A", oDFM.Tables.Design.Design_Name)
        Assert.Equal(New Date(2024, 3, 5), oDFM.Tables.Design.Revised_Date)
        Assert.Equal("PlanA.tif", oDFM.Tables.Design.PrintableFormat)
        Assert.Equal("PROJ-1", oDFM.Tables.Design.ParentInfo.Product_ID)
        ' DesignPath is read after the load, so this also checks that Design.xml lies directly in
        ' the folder the loaded design points to.
        Assert.True(File.Exists(Path.Combine(oDFM.Tables.Design.DesignPath, "Design.xml")))

        ' With Design_Type set to AutoCAD the save must throw. ThrowsAny passes for any exception
        ' type, so the test does not fix which one.
        oDFM.Tables.Design.Design_Type = "AutoCAD"
        Assert.ThrowsAny(Of Exception)(Sub() oDFM.FileOps.SaveDesignXML())
    End Sub

    <Fact>
    Public Sub FileOps_SavesAndLoadsLibraryLists()
        Dim oDFM As GarviTo.DFM_Loose = NewLoose()

        ' The item type list carries one type with one required attribute bound to lookup list
        ' LIST-1. That list is stored with the types, so one save covers types, attributes and
        ' lookups.
        Dim oTypes As New PelnoRa.DORVODOR_LANLAREL_ItemTypeList
        Dim oType As New PelnoRa.DORVODOR_LANLAREL_ItemType
        oType.ID = "TYPE-1"
        oType.DisplayName = "Drawing"
        Dim oAttr As New PelnoRa.DORVODOR_LANLAREL_AttributeDef
        oAttr.ID = "SYS_ATTR187"
        oAttr.ListID = "LIST-1"
        oAttr.Required = True
        oType.Attributes.Add(oAttr)
        oTypes.Add(oType)
        Dim oList As New PelnoRa.DORVODOR_LANLAREL_List
        oList.ID = "LIST-1"
        Dim oListItem As New PelnoRa.DORVODOR_LANLAREL_ListItem
        oListItem.DisplayValue = "High"
        oListItem.DefaultItem = True
        oList.Add(oListItem)
        oTypes.LookupLists.Add(oList)
        ' All four lists here are saved under the same library ID, LIB-1, which is also the key
        ' they are read back with.
        oDFM.FileOps.SaveItemTypeList("LIB-1", oTypes)

        Dim oCompanies As New PelnoRa.DORVODOR_LANLAREL_CompanyList
        Dim oCompany As New PelnoRa.DORVODOR_LANLAREL_CompanyInfo
        oCompany.ID = "COMP-1"
        oCompany.DisplayName = "Acme"
        oCompanies.Add(oCompany)
        oDFM.FileOps.SaveCompanyList("LIB-1", oCompanies)

        Dim oOwners As New PelnoRa.DORVODOR_LANLAREL_OwnerList
        Dim oOwner As New PelnoRa.DORVODOR_LANLAREL_OwnerInfo
        oOwner.ID = "OWN-1"
        oOwner.LastName = "Smith"
        oOwners.Add(oOwner)
        oDFM.FileOps.SaveOwnerList("LIB-1", oOwners)

        Dim oProducts As New PelnoRa.DORVODOR_LANLAREL_ProductList
        Dim oProduct As New PelnoRa.DORVODOR_LANLAREL_ProductInfo
        oProduct.Id = "PROJ-1"
        oProduct.DisplayName = "Tower"
        oProduct.ParentInfo.Owner_ID = "OWN-1"
        oProducts.Add(oProduct)
        oDFM.FileOps.SaveProductList("LIB-1", oProducts)

        Dim oLibrary As New GarviTo.LANLAREL_LibraryRow
        oLibrary.LibraryID = "LIB-1"
        oLibrary.WebAppPath = "http://127.0.0.1/lib"
        ' Nothing saves the cache explicitly, so oOther finding WebAppPath later shows that Add
        ' itself writes the library to the design space.
        oDFM.LibraryCache.Add(oLibrary)

        ' A second client on the same design space reads everything back from the files.
        Dim oOther As New GarviTo.DFM_Loose
        ' oOther shares only the design space path with oDFM, so every value it returns must come
        ' from the saved files rather than from oDFM's memory.
        oOther.Settings.Core.DesignSpacePath = oDFM.Settings.Core.DesignSpacePath
        Dim oTypesBack As PelnoRa.DORVODOR_LANLAREL_ItemTypeList = oOther.FileOps.LoadItemTypeList("LIB-1")
        ' Types and attributes are found by ID, but a lookup list item is found by its display
        ' value, High.
        Assert.Equal("Drawing", oTypesBack.Item("TYPE-1").DisplayName)
        Assert.True(oTypesBack.Item("TYPE-1").Attributes.Item("SYS_ATTR187").Required)
        Assert.True(oTypesBack.LookupLists.Item("LIST-1").Item("High").DefaultItem)
        ' Assert.Single fails unless exactly one company came back, and it returns that one for
        ' the name check.
        Assert.Equal("Acme", CType(Assert.Single(oOther.FileOps.LoadCompanyList("LIB-1")), PelnoRa.DORVODOR_LANLAREL_CompanyInfo).DisplayName)
        Dim oCompaniesBack As PelnoRa.DORVODOR_LANLAREL_CompanyList = oOther.FileOps.LoadCompanyList("LIB-1")
        ' Row(1) is the first company, and Item with comp-1 in lower case returns that same
        ' object. So Row counts from 1, and Item matches IDs regardless of case.
        Assert.Same(oCompaniesBack.Row(1), oCompaniesBack.Item("comp-1"))
        Assert.Equal("Smith", oOther.FileOps.LoadOwnerList("LIB-1").Item("OWN-1").LastName)
        ' The product's owner link survives the file as an ID; Row(1) is again the first row.
        Assert.Equal("OWN-1", oOther.FileOps.LoadProductList("LIB-1").Row(1).ParentInfo.Owner_ID)
        Assert.Equal("http://127.0.0.1/lib", oOther.LibraryCache.Item("LIB-1").WebAppPath)
    End Sub

    <Fact>
    Public Sub LibraryCache_AfterARefusedDuplicate_StillSavesTheNextLibrary()
        Dim oDFM As GarviTo.DFM_Loose = NewLoose()
        Dim oLibrary As New GarviTo.LANLAREL_LibraryRow
        oLibrary.LibraryID = "LIB-1"
        oDFM.LibraryCache.Add(oLibrary)
        Dim oSameInOtherCase As New GarviTo.LANLAREL_LibraryRow
        oSameInOtherCase.LibraryID = "lib-1"
        ' LIB-1 and lib-1 count as the same library, so this second Add throws.
        Assert.ThrowsAny(Of Exception)(Sub() oDFM.LibraryCache.Add(oSameInOtherCase))

        Dim oNext As New GarviTo.LANLAREL_LibraryRow
        oNext.LibraryID = "LIB-2"
        oDFM.LibraryCache.Add(oNext)
        Dim oOther As New GarviTo.DFM_Loose
        oOther.Settings.Core.DesignSpacePath = oDFM.Settings.Core.DesignSpacePath
        Assert.True(oOther.LibraryCache.Contains("LIB-2"))
    End Sub

    <Fact>
    Public Sub CreateMultiPageTIF_WritesTheFramesAsPagesOfABilevelTiff()
        Dim oDFM As GarviTo.DFM_Loose = NewLoose()
        Dim sFolder As String = oServer.NewFolder()
        Dim saFrames(1) As String
        For iFrame As Integer = 0 To 1
            saFrames(iFrame) = Path.Combine(sFolder, "Frame" & iFrame & ".png")
            ' Frames of crossing orientation: 100 x 40, then 40 x 100. Every page is 100 x 100.
            ' Each frame is black above y = 20 and white below it. Frame 1 is saved as a 1-bit
            ' image, whose stride differs from the page's.
            Using oFrame As New Bitmap(100 - 60 * iFrame, 40 + 60 * iFrame)
                Using oGraphics As Graphics = Graphics.FromImage(oFrame)
                    oGraphics.Clear(Color.White)
                    oGraphics.FillRectangle(Brushes.Black, 0, 0, oFrame.Width, 20)
                End Using
                ' libgdiplus gives a new bitmap no resolution, which the 1-bit copy takes on.
                oFrame.SetResolution(96, 96)
                ' Frame 0 is saved as drawn. For frame 1, oSaved goes in as Nothing, and
                ' ConvertToG4Tiff must set it through the argument, since Save is called on it
                ' next.
                Dim oSaved As Bitmap = If(iFrame = 0, oFrame, Nothing)
                If oSaved Is Nothing Then oDFM.ConvertToG4Tiff(oFrame, oSaved, False)
                oSaved.Save(saFrames(iFrame), Imaging.ImageFormat.Png)
            End Using
        Next
        Dim sTiff As String = Path.Combine(sFolder, "Combined.tif")

        ' True reports that the tiff was written; the checks below then open it as an ordinary
        ' multi-page bitmap.
        Assert.True(oDFM.CreateMultiPageTIF(sTiff, saFrames))

        Using oTiff As New Bitmap(sTiff)
            ' Two frames give two pages. Height is that of page one, which is active at first, so
            ' 100 shows the 40-row frame was placed on a full 100 x 100 page.
            Assert.Equal(2, oTiff.GetFrameCount(Imaging.FrameDimension.Page))
            Assert.Equal(100, oTiff.Height)
            ' Frame 0 is centred on page one, from y = 30 to 69, as drawn.
            Assert.Equal(Color.Black.ToArgb(), oTiff.GetPixel(20, 35).ToArgb())
            Assert.Equal(Color.White.ToArgb(), oTiff.GetPixel(20, 60).ToArgb())
            ' Frame 1 sits on page two from x = 30 to 69, as drawn.
            oTiff.SelectActiveFrame(Imaging.FrameDimension.Page, 1)
            Assert.Equal(Color.Black.ToArgb(), oTiff.GetPixel(40, 15).ToArgb())
            Assert.Equal(Color.White.ToArgb(), oTiff.GetPixel(40, 45).ToArgb())
        End Using
        ' An output that is not 1-bit is refused with the format error.
        Using oWrongOutput As New Bitmap(10, 10)
            Dim oOutput As Bitmap = oWrongOutput
            Assert.Contains("Invalid output", Assert.ThrowsAny(Of Exception)(Sub() oDFM.ConvertToG4Tiff(oWrongOutput, oOutput, False)).Message)
        End Using
    End Sub

    <Fact>
    Public Sub Settings_AreWrittenToAndReadFromTheRegistry()
        ' With AllowServerOverride off, setting AutoExpandFolders to True is written through, so
        ' the registry holds True before override is switched on.
        GarviTo.DFM_Settings.AllowServerOverride = False
        GarviTo.DFM_Settings.AutoExpandFolders = True
        ' While the server may override, a change stays in memory only.
        GarviTo.DFM_Settings.AllowServerOverride = True
        GarviTo.DFM_Settings.AutoExpandFolders = False
        ' ViewAction is kept as the member's name.
        SaveSetting("Garvador DFM", "DFM_LooseFileClient", "ViewAction", "Printable_Format")

        ' Building a DFM_Settings reads the shared values back from the registry.
        ' AutoExpandFolders returns to the True stored above, dropping the in-memory False, and
        ' ViewAction takes the text written by SaveSetting.
        Dim oSettings As New GarviTo.DFM_Settings
        Assert.True(GarviTo.DFM_Settings.AllowServerOverride)
        Assert.True(GarviTo.DFM_Settings.AutoExpandFolders)
        Assert.Equal(GarviTo.DFM_Settings.ViewActionType.Printable_Format, GarviTo.DFM_Settings.ViewAction)
    End Sub

    <Fact>
    Public Sub SetFunctionality_RefusedLicenceLeavesBasicTier()
        ' The server stand-in refuses every licence.
        Dim oDFM As GarviTo.DFM_Loose = oServer.Client()
        oDFM.SetFunctionality()
        ' A refused licence must leave both tiers off and the name No License; any other outcome
        ' of SetFunctionality fails one of these three checks.
        Assert.False(oDFM.Best_Functionality)
        Assert.False(oDFM.Medium_Functionality)
        Assert.Equal("No License", oDFM.ApplicationName)
    End Sub

    <Fact>
    Public Sub Resequence_ReordersByButtonsAndByDrag()
        ' Each item's ID is its name plus -ID, and the order of adding is the order the dialog
        ' first shows.
        Dim oItems As New PelnoRa.DORVODOR_LANLAREL_FolderItemCollection
        For Each sName As String In New String() {"First", "Second"}
            Dim oItem As New PelnoRa.DORVODOR_LANLAREL_FolderItem
            oItem.ID = sName & "-ID"
            oItem.DisplayName = sName
            oItems.Add(oItem)
        Next
        Dim dlg As New GarviTo.dlgResequence
        dlg.ItemCollection = oItems
        ' The dialog is shown modelessly, and Pump gives it 300 ms to build its rows before they
        ' are located by screen position.
        dlg.Show()
        Pump(300)
        Dim tvw As TreeList = CType(dlg.Controls.Find("tvwItems", True)(0), TreeList)
        Dim tlb As ToolBar = CType(dlg.Controls.Find("tlbSequence", True)(0), ToolBar)

        ' Select "Second" and press Up.
        ClickAt(RowPoint(tvw, tvw.Nodes(1)))
        ' Button index 3 is taken as Up, and the click lands on its centre, converted from toolbar
        ' to screen coordinates.
        Dim oUp As Rectangle = tlb.Buttons(3).Rectangle
        ClickAt(tlb.PointToScreen(New Point(oUp.X + oUp.Width \ 2, oUp.Y + oUp.Height \ 2)))
        ' Each node keeps its item in the Item_Object column, and that item's name shows the new
        ' order.
        Assert.Equal("Second", CType(tvw.Nodes(0).GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem).DisplayName)

        ' Drag "First" back above "Second".
        Dim oFrom As Point = RowPoint(tvw, tvw.Nodes(1))
        Dim oTo As Point = RowPoint(tvw, tvw.Nodes(0))
        ' The mouse steps run on their own thread while the UI thread waits in WaitFor, so the
        ' dialog handles each step, including the drag, as it arrives. A move 12 pixels below the
        ' pressed point, past the usual drag size, comes before the move to oTo.
        Dim oDrag As New Thread(Sub()
                                    FakeMouse(oFrom, 1)
                                    FakeMouse(New Point(oFrom.X, oFrom.Y + 12), 0)
                                    FakeMouse(oTo, 0)
                                    FakeMouse(oTo, -1)
                                End Sub)
        oDrag.Start()
        ' WaitFor returns once the thread has sent its last step, and Pump then gives the drop
        ' time to finish.
        WaitFor(Function() Not oDrag.IsAlive)
        Pump(300)

        ' Apply writes the shown order back to ItemCollection. Row counts from 1, and Sequence_New
        ' numbers the rows 1 and 2 in their new order.
        CType(dlg.Controls.Find("btnApply", True)(0), Button).PerformClick()
        Assert.Equal("First", dlg.ItemCollection.Row(1).DisplayName)
        Assert.Equal(1, dlg.ItemCollection.Row(1).Sequence_New)
        Assert.Equal(2, dlg.ItemCollection.Row(2).Sequence_New)
        dlg.Close()
    End Sub

    <Fact>
    Public Sub Resequence_MovesTwoRowsDownAsABlock_AndDropsThemInRowOrder()
        Dim oItems As New PelnoRa.DORVODOR_LANLAREL_FolderItemCollection
        For Each sName As String In New String() {"First", "Second", "Third"}
            Dim oItem As New PelnoRa.DORVODOR_LANLAREL_FolderItem
            oItem.ID = sName & "-ID"
            oItem.DisplayName = sName
            oItems.Add(oItem)
        Next
        Dim dlg As New GarviTo.dlgResequence
        dlg.ItemCollection = oItems
        dlg.Show()
        Pump(300)
        Dim tvw As TreeList = CType(dlg.Controls.Find("tvwItems", True)(0), TreeList)
        ' fOrder reads the shown names top-down, for example Third,First,Second, so each step is
        ' checked as one string.
        Dim fOrder As Func(Of String) = Function() String.Join(",", Enumerable.Range(0, tvw.Nodes.Count).Select(Function(i) CType(tvw.Nodes(i).GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem).DisplayName))

        ' "First" and "Second", selected top-down, moved Down
        tvw.Selection.Clear()
        tvw.Selection.Add(tvw.Nodes(0))
        tvw.Selection.Add(tvw.Nodes(1))
        dlg.GetType().GetMethod("MoveDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(dlg, Nothing)
        ' With First and Second selected in First,Second,Third, the block moves down one place
        ' past Third and keeps its inner order.
        Assert.Equal("Third,First,Second", fOrder())

        ' "Third" and "First" (rows 0 and 1) dropped on "Second" keep their row order
        tvw.Selection.Clear()
        tvw.Selection.Add(tvw.Nodes(0))
        tvw.Selection.Add(tvw.Nodes(1))
        Dim oTo As Point = RowPoint(tvw, tvw.Nodes(2))
        ' The drop handler is called directly with a DataObject holding the selection and the
        ' screen point of Second's row. The pair lands after Second in row order, Third then
        ' First, with no mouse drag needed.
        dlg.GetType().GetMethod("tvwItems_DragDrop", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(dlg, New Object() {tvw, New DragEventArgs(New DataObject(tvw.Selection), 0, oTo.X, oTo.Y, DragDropEffects.Move, DragDropEffects.Move)})
        Assert.Equal("Second,Third,First", fOrder())

        ' the two bottom rows moved Down stay as they are
        tvw.Selection.Clear()
        tvw.Selection.Add(tvw.Nodes(1))
        tvw.Selection.Add(tvw.Nodes(2))
        dlg.GetType().GetMethod("MoveDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(dlg, Nothing)
        ' The selected block already ends at the last node, so it cannot move, and the row above
        ' it is not moved either.
        Assert.Equal("Second,Third,First", fOrder())
        dlg.Close()
    End Sub

    <Fact>
    Public Sub SelectLANLARELItem_PicksItemOfSecondLocalProject()
        Dim oDFM As GarviTo.DFM_Loose = NewLoose()
        ' Each of the two projects gets a document, a root folder with no parent, a Sheets folder
        ' under that root and a content row placing the document in Sheets, all joined by matching
        ' IDs.
        For Each sProject As String In New String() {"1", "2"}
            Dim oDoc As New DFMcore.DFM_TablesDocumentsRow
            oDoc.Design_ID = "DOC-" & sProject
            oDoc.Design_Name = "Drawing " & sProject
            oDoc.Design_Type = "File Sharing"
            oDoc.Parent_Product_ID = "PROJ-" & sProject
            oDoc.Parent_Product_Name = "Project " & sProject
            oDFM.Tables.DesignIndex.Documents.AddAsDocumentRow(oDoc)
            Dim oRoot As New DFMcore.DFM_TablesFolderTreeRow
            oRoot.ChildFolderID = "ROOT-" & sProject
            oRoot.ChildFolderDisplayName = "Project " & sProject
            oRoot.ProductID = "PROJ-" & sProject
            oDFM.Tables.DesignIndex.FolderTree.Add(oRoot)
            Dim oFolder As New DFMcore.DFM_TablesFolderTreeRow
            oFolder.ChildFolderID = "FOLDER-" & sProject
            oFolder.ChildFolderDisplayName = "Sheets"
            oFolder.ParentFolderID = "ROOT-" & sProject
            oFolder.ProductID = "PROJ-" & sProject
            oDFM.Tables.DesignIndex.FolderTree.Add(oFolder)
            Dim oContent As New DFMcore.DFM_TablesFolderContentsRow
            oContent.FolderID = "FOLDER-" & sProject
            oContent.ItemID = "DOC-" & sProject
            oContent.ProductID = "PROJ-" & sProject
            oContent.DisplayOrder = "1"
            oDFM.Tables.DesignIndex.FolderContents.Add(oContent)
        Next

        ' iProjects stays -1 unless the timer found the dialog, so the check for 2 also shows that
        ' the picker ran.
        Dim iProjects As Integer = -1
        ' SelectLANLARELItem shows a modal dialog. This WinForms timer still ticks on the UI
        ' thread during it and answers it, stopping itself first so that it acts only once.
        Dim tmrPick As New System.Windows.Forms.Timer
        tmrPick.Interval = 200
        AddHandler tmrPick.Tick, Sub()
                                     For Each frmOpen As Form In Application.OpenForms
                                         If frmOpen.Visible AndAlso frmOpen.Name = "dlgLocalSelectByType" Then
                                             tmrPick.Stop()
                                             Dim cbo As DevExpress.XtraEditors.ImageComboBoxEdit = CType(frmOpen.Controls.Find("cboProjects", True)(0), DevExpress.XtraEditors.ImageComboBoxEdit)
                                             iProjects = cbo.Properties.Items.Count
                                             ' Index 1 is the second project. Once it is chosen,
                                             ' the folder tree's first root holds that project's
                                             ' Sheets folder as its first child, and that folder's
                                             ' first item is DOC-2.
                                             cbo.SelectedIndex = 1
                                             Dim tvwFolders As TreeList = CType(frmOpen.Controls.Find("tvwFolders", True)(0), TreeList)
                                             tvwFolders.FocusedNode = tvwFolders.Nodes(0).Nodes(0)
                                             Dim tvwItems As TreeList = CType(frmOpen.Controls.Find("tvwItems", True)(0), TreeList)
                                             tvwItems.FocusedNode = tvwItems.Nodes(0)
                                             tvwItems.Selection.Clear()
                                             tvwItems.Selection.Add(tvwItems.Nodes(0))
                                             CType(frmOpen.Controls.Find("btnSelect", True)(0), Button).PerformClick()
                                             Exit For
                                         End If
                                     Next
                                 End Sub
        tmrPick.Start()

        ' The call returns once btnSelect has closed the dialog, and it gives back the selected
        ' row.
        Dim oPicked As DFMcore.DFM_TablesDocumentsRow = oDFM.SelectLANLARELItem()
        tmrPick.Dispose()
        Assert.Equal(2, iProjects)
        Assert.Equal("DOC-2", oPicked.Design_ID)
    End Sub

    ''' <summary>
    ''' This presses, waits 100 ms, releases, then waits 300 ms so the control acts on the click
    ''' before the caller checks anything.
    ''' </summary>
    Private Shared Sub ClickAt(ByVal oAt As Point)
        FakeMouse(oAt, 1)
        Pump(100)
        FakeMouse(oAt, -1)
        Pump(300)
    End Sub

    ''' <summary>
    ''' This waits by time through WaitFor; for example, Pump(300) returns once Now is 300 ms past
    ''' the call.
    ''' </summary>
    Private Shared Sub Pump(ByVal iMilliseconds As Integer)
        Dim dUntil As Date = Now.AddMilliseconds(iMilliseconds)
        WaitFor(Function() Now >= dUntil)
    End Sub

    ''' <summary>
    ''' The screen point in the middle of the node's row.
    ''' </summary>
    Private Shared Function RowPoint(ByVal tvw As TreeList, ByVal oNode As Nodes.TreeListNode) As Point
        ' Each client row of pixels at x = 40 is scanned, keeping the first and last y whose hit
        ' test gives oNode. For a row covering y 20 to 38, the point is y = (20 + 38) \ 2 = 29. A
        ' node not on screen leaves both at -1, giving y = -1, just above the list.
        Dim iTop As Integer = -1, iBottom As Integer = -1
        For y As Integer = 0 To tvw.ClientSize.Height - 1
            If tvw.CalcHitInfo(New Point(40, y)).Node Is oNode Then
                If iTop < 0 Then iTop = y
                iBottom = y
            End If
        Next
        Return tvw.PointToScreen(New Point(40, (iTop + iBottom) \ 2))
    End Function

End Class
