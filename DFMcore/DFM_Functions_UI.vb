' Builds the icon lists, configures DevExpress tree lists and image combo boxes, sets each row's
' colour and icon from the status of the object it carries, and reads the 8-bit preview bitmap
' stored inside a DWG file. The constructor fills every ImageList from embedded resources. The
' Initialize methods attach those lists to controls and create columns whose captions are the same
' strings the Format methods later pass to GetValue, so image indexes and captions must stay in
' step on both sides. The two mouse handlers share hit and selection-mode state and expect
' MouseDown before MouseMove. DWG previews come from one private reader and are either painted
' through a one-entry bitmap cache or saved as JPEG.
Option Explicit On
Option Strict On

Imports PelnoRa

Public Class DFM_Functions_UI

#Region " Structures "

    ''' <summary>
    ''' One palette entry in blue, green, red, reserved order. The DWG reader fills each byte with
    ''' its own FileGet call in this order, so the order of the reads decides which byte lands
    ''' where.
    ''' </summary>
    Private Structure RGBQUAD
        Dim rgbBlue As Byte
        Dim rgbGreen As Byte
        Dim rgbRed As Byte
        Dim rgbReserved As Byte
    End Structure

    ''' <summary>
    ''' Mirrors the BMP info header: three Integers, two Shorts, then six Integers. It is read one
    ''' field at a time, so the reader advances 4+4+4+2+2+6*4 = 40 bytes before reaching the
    ''' palette.
    ''' </summary>
    Private Structure BITMAPINFOHEADER
        Dim biSize As Integer
        Dim biWidth As Integer
        Dim biHeight As Integer
        Dim biPlanes As Short
        Dim biBitCount As Short
        Dim biCompression As Integer
        Dim biSizeImage As Integer
        Dim biXPelsPerMeter As Integer
        Dim biYPelsPerMeter As Integer
        Dim biClrUsed As Integer
        Dim biClrImportant As Integer
    End Structure

    Private Structure BITMAPFILEHEADER
        Dim bfType As Short '//must be BM
        Dim bfSize As Integer
        Dim bfReserved1 As Short
        Dim bfReserved2 As Short
        Dim bfOffBits As Integer
    End Structure

    ''' <summary>
    ''' Locator for the preview image inside the DWG: a one-byte type, then a zero-based start
    ''' offset and a byte length. Each field is fetched at an explicit position computed from
    ''' Marshal.SizeOf of the previous field.
    ''' </summary>
    Private Structure IMGREC
        Dim bytType As Byte
        Dim lngStart As Integer
        Dim lngLen As Integer
    End Structure
#End Region

#Region " Private Variables "

    ''' <summary>
    ''' Built once by the constructor and handed out by the read-only properties. Every control
    ''' bound to one of these lists shares the same instance and the same index order.
    ''' </summary>
    Private ilDesignImages As New ImageList
    Private ilFolderImages As New ImageList
    Private ilItemImages As New ImageList
    Private ilItemHasImages As New ImageList
    Private ilPortalImages As New ImageList
    Private ilProductImages As New ImageList
    Private ilToolBarImages As New ImageList
    Private ilThumbnailImages As New ImageList

    ''' <summary>
    ''' Hit result of the latest left-button MouseDown or MouseMove; it is a field only because both
    ''' handlers write it.
    ''' </summary>
    Private oHitInfoItem As DevExpress.XtraTreeList.TreeListHitInfo
    ''' <summary>
    ''' Set on MouseDown to whether the clicked node was already selected. MouseMove then removes
    ''' nodes while it is True and adds them while it is False. It keeps its previous value when
    ''' MouseDown lands outside a cell.
    ''' </summary>
    Private bSelectModeUnSelect As Boolean = False
    ''' <summary>
    ''' One-entry preview cache: a private clone of the last decoded DWG bitmap and the exact path
    ''' string it came from. The paths are compared as plain strings, so two spellings of one file
    ''' miss the cache.
    ''' </summary>
    Private CachedBitmap As System.Drawing.Bitmap
    Private CachedBitmapPath As String = ""

#End Region

#Region " Constructor "

    ''' <summary>
    ''' PopulateImageLists has no error handling, so any failure while loading an embedded resource
    ''' propagates out of New.
    ''' </summary>
    Public Sub New()
        PopulateImageLists()
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Each property returns the live list, not a copy. Adding or removing images through it shifts
    ''' the indexes that the Format methods hard-code.
    ''' </summary>
    Public ReadOnly Property DesignImages() As ImageList
        Get
            Return ilDesignImages
        End Get
    End Property

    Public ReadOnly Property FolderImages() As ImageList
        Get
            Return ilFolderImages
        End Get
    End Property

    Public ReadOnly Property ItemImages() As ImageList
        Get
            Return ilItemImages
        End Get
    End Property

    Public ReadOnly Property ItemHasImages() As ImageList
        Get
            Return ilItemHasImages
        End Get
    End Property

    Public ReadOnly Property PortalImages() As ImageList
        Get
            Return ilPortalImages
        End Get
    End Property

    Public ReadOnly Property ProductImages() As ImageList
        Get
            Return ilProductImages
        End Get
    End Property

    Public ReadOnly Property ThumbnailImages() As ImageList
        Get
            Return ilThumbnailImages
        End Get
    End Property

    Public ReadOnly Property ToolbarImages() As ImageList
        Get
            Return ilToolBarImages
        End Get
    End Property

#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Builds the manifest resource name from the executing assembly's simple name, a dot, and the
    ''' given name. For an assembly named DFMcore, "DWG16x16.ico" becomes "DFMcore.DWG16x16.ico".
    ''' The executing assembly is the one that contains this class, not the caller's, and the name
    ''' lookup is case-sensitive.
    ''' </summary>
    Public Function GetEmbeddedImage(ByVal sEmbeddedImageConstant As String) As Image
        Dim sNameSpace As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name.ToString
        Dim sEmbeddedImageLocation As String = ""

        sEmbeddedImageLocation = sNameSpace & "." & sEmbeddedImageConstant
        Return System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(sEmbeddedImageLocation))
    End Function

    ''' <summary>
    ''' The order of the Add calls fixes each image's index. The Format methods and
    ''' FormatImageComboBoxEditImage use these numbers directly, for example folder index 7 for bid
    ''' packages and item index 4 for under-change, so add new images only at the end of a list.
    ''' ImageList draws every image at the list's ImageSize, so the 16x16 icons in the 24x16 folder
    ''' list appear at 24x16.
    ''' </summary>
    Private Sub PopulateImageLists()
        ilDesignImages.ImageSize = New Size(16, 16)
        ilDesignImages.Images.Add(GetEmbeddedImage("DWG16x16.ico"))                     'Index 0
        ilDesignImages.Images.Add(GetEmbeddedImage("Sheet16x16.ico"))                   'Index 1
        ilDesignImages.Images.Add(GetEmbeddedImage("Document16x16.ico"))                'Index 2
        ilDesignImages.Images.Add(GetEmbeddedImage("XRefs16x16.ico"))                   'Index 3

        ilFolderImages.ImageSize = New Size(24, 16)
        ilFolderImages.Images.Add(GetEmbeddedImage("YellowOpen-24x16.ico"))             'Index 0
        ilFolderImages.Images.Add(GetEmbeddedImage("NotRecentVersion-16x16.ico"))       'Index 1
        ilFolderImages.Images.Add(GetEmbeddedImage("RevCtrlOpen-24x16.ico"))            'Index 2
        ilFolderImages.Images.Add(GetEmbeddedImage("UnderCtrlRedopen24x16.ico"))        'Index 3
        ilFolderImages.Images.Add(GetEmbeddedImage("StaticFolderOpen-Blue24x16.ico"))   'Index 4
        ilFolderImages.Images.Add(GetEmbeddedImage("EmptyOpen-24x16.ico"))              'Index 5
        ilFolderImages.Images.Add(GetEmbeddedImage("EmptyRevCtrlOpen-24x16.ico"))       'Index 6
        ilFolderImages.Images.Add(GetEmbeddedImage("BidPackageFolder-16x16.ico"))      'Index 7
        ilFolderImages.Images.Add(GetEmbeddedImage("BidPackagesFolder-24x16.ico"))      'Index 8
        ilFolderImages.Images.Add(GetEmbeddedImage("CompanyMngr16x16.ico"))             'Index 9
        ilFolderImages.Images.Add(GetEmbeddedImage("OwnerMngr16x16.ico"))               'Index 10
        ilFolderImages.Images.Add(GetEmbeddedImage("User-16x16.ico"))                   'Index 11


        ilItemImages.ImageSize = New Size(22, 16)
        ilItemImages.Images.Add(GetEmbeddedImage("Item20x16.ico"))                           'Index 0
        ilItemImages.Images.Add(GetEmbeddedImage("Item-Red-20x16.ico"))                      'Index 1
        ilItemImages.Images.Add(GetEmbeddedImage("Item-UnderCtrl-20x16.ico"))                'Index 2
        ilItemImages.Images.Add(GetEmbeddedImage("Item-Red-UnderCtrl-20x16.ico"))            'Index 3
        ilItemImages.Images.Add(GetEmbeddedImage("CheckedOut22x16.ico"))                     'Index 4

        ilItemImages.Images.Add(GetEmbeddedImage("ItemDFM20x16.ico"))                        'Index 5
        ilItemImages.Images.Add(GetEmbeddedImage("ItemRedDFM20x16.ico"))                     'Index 6

        ilItemImages.Images.Add(GetEmbeddedImage("ItemFileShare20x16.ico"))                  'Index 7
        ilItemImages.Images.Add(GetEmbeddedImage("ItemRedFileShare20x16.ico"))               'Index 8

        ' FormatTreeListNodeHasImage_Remote_Item stores image 0 or 1 of this nine-pixel-wide list
        ' as the HasIcon cell value.
        ilItemHasImages.ImageSize = New Size(9, 16)
        ilItemHasImages.Images.Add(GetEmbeddedImage("Blank.gif"))                            'Index 0
        ilItemHasImages.Images.Add(GetEmbeddedImage("PaperClip22.gif"))                      'Index 1

        ilPortalImages.ImageSize = New Size(16, 16)
        ilPortalImages.Images.Add(GetEmbeddedImage("Portals16x16.ico"))                      'Index 0
        ilPortalImages.Images.Add(GetEmbeddedImage("PortalsAll16x16.ico"))                   'Index 1

        ilProductImages.ImageSize = New Size(20, 16)
        ilProductImages.Images.Add(GetEmbeddedImage("Product16x16.ico"))                     'Index 0
        ilProductImages.Images.Add(GetEmbeddedImage("ProductRed20x16.ico"))                  'Index 1
        ilProductImages.Images.Add(GetEmbeddedImage("Product-UnderCtrl-20x16.ico"))          'Index 2
        ilProductImages.Images.Add(GetEmbeddedImage("Product-Red-UnderCtrl-20x16.ico"))      'Index 3

        ilToolBarImages.ImageSize = New Size(16, 16)
        ilToolBarImages.Images.Add(GetEmbeddedImage("Move_Top_16x16.png"))                   'Index 0
        ilToolBarImages.Images.Add(GetEmbeddedImage("Move_Up_16x16.png"))                    'Index 1
        ilToolBarImages.Images.Add(GetEmbeddedImage("Move_Down_16x16.png"))                  'Index 2
        ilToolBarImages.Images.Add(GetEmbeddedImage("Move_Bottom_16x16.png"))                'Index 3
        ilToolBarImages.Images.Add(GetEmbeddedImage("Sort_Ascending_16x16.png"))             'Index 4
        ilToolBarImages.Images.Add(GetEmbeddedImage("Sort_Descending_16x16.png"))            'Index 5
        ilToolBarImages.Images.Add(GetEmbeddedImage("Undo_16x16.png"))                       'Index 6

        ' Same 225x150 size that DWGPreview_SaveJPG writes by default.
        ilThumbnailImages.ImageSize = New Size(225, 150)
        ilThumbnailImages.Images.Add(GetEmbeddedImage("imgNoThumbnail.gif"))                 'Index 0
        ilThumbnailImages.Images.Add(GetEmbeddedImage("unknownFileType.jpg"))                'Index 1
        ilThumbnailImages.Images.Add(GetEmbeddedImage("unknownFolderType.jpg"))              'Index 2
        ilThumbnailImages.Images.Add(GetEmbeddedImage("PdfFileType.jpg"))                    'Index 3
        ilThumbnailImages.Images.Add(GetEmbeddedImage("xRefThumb.png"))                      'Index 4
        ilThumbnailImages.Images.Add(GetEmbeddedImage("DFMedit225x150.jpg"))                 'Index 5

    End Sub

    ''' <summary>
    ''' Hides the text box so that only the image and the drop-down remain. Both small and large
    ''' images point at the portal list, so the index 0 or 1 set by FormatImageComboBoxEditImage
    ''' resolves against it.
    ''' </summary>
    Public Sub InitializeImageComboBoxEdit_Portals(ByRef cmbImageComboBoxEdit As DevExpress.XtraEditors.ImageComboBoxEdit)

        cmbImageComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        cmbImageComboBoxEdit.Properties.AutoComplete = True
        cmbImageComboBoxEdit.Properties.SmallImages = ilPortalImages
        cmbImageComboBoxEdit.Properties.LargeImages = ilPortalImages
        cmbImageComboBoxEdit.Properties.PopupSizeable = True

    End Sub

    ''' <summary>
    ''' Same set-up as the portal version, but bound to the product list; index 0 is the only index
    ''' FormatImageComboBoxEditImage gives products.
    ''' </summary>
    Public Sub InitializeImageComboBoxEdit_Products(ByRef cmbImageComboBoxEdit As DevExpress.XtraEditors.ImageComboBoxEdit)

        cmbImageComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        cmbImageComboBoxEdit.Properties.AutoComplete = True
        cmbImageComboBoxEdit.Properties.SmallImages = ilProductImages
        cmbImageComboBoxEdit.Properties.LargeImages = ilProductImages
        cmbImageComboBoxEdit.Properties.PopupSizeable = True

    End Sub

    ''' <summary>
    ''' Picks the icon from the type of the item's Value. A portal whose ID is empty gets index 1,
    ''' any other portal gets index 0, and any product gets index 0. Values of other types keep
    ''' whatever ImageIndex they already had.
    ''' </summary>
    Public Sub FormatImageComboBoxEditImage(ByVal oImageComboBoxItem As DevExpress.XtraEditors.Controls.ImageComboBoxItem)

        If TypeOf oImageComboBoxItem.Value Is DORVODOR_LANLAREL_PortalInfo Then
            If CType(oImageComboBoxItem.Value, DORVODOR_LANLAREL_PortalInfo).ID = "" Then
                oImageComboBoxItem.ImageIndex = 1
            Else
                oImageComboBoxItem.ImageIndex = 0
            End If
        ElseIf TypeOf oImageComboBoxItem.Value Is DORVODOR_LANLAREL_ProductInfo Then
            oImageComboBoxItem.ImageIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Owner-draw handler for the drop-down list: reads Status from the portal or product behind
    ''' the item and sets that row's text colour. Draft is blue, Deleted and InActive are grey, both
    ''' under-change states are red, and Active or any unknown value is black. Items of any other
    ''' type return before the colour is touched.
    ''' </summary>
    Public Sub HandleImageComboBoxEvent_DrawItem(ByRef e As DevExpress.XtraEditors.ListBoxDrawItemEventArgs)

        Dim sStatus As String = ""

        If TypeOf CType(e.Item, DevExpress.XtraEditors.Controls.ImageComboBoxItem).Value Is DORVODOR_LANLAREL_PortalInfo Then
            sStatus = CType(CType(e.Item, DevExpress.XtraEditors.Controls.ImageComboBoxItem).Value, DORVODOR_LANLAREL_PortalInfo).Status
        ElseIf TypeOf CType(e.Item, DevExpress.XtraEditors.Controls.ImageComboBoxItem).Value Is DORVODOR_LANLAREL_ProductInfo Then
            sStatus = CType(CType(e.Item, DevExpress.XtraEditors.Controls.ImageComboBoxItem).Value, DORVODOR_LANLAREL_ProductInfo).Status
        Else
            Exit Sub
        End If

        Select Case sStatus
            Case "Active" : e.Appearance.ForeColor = Color.Black
            Case "Deleted" : e.Appearance.ForeColor = Color.Gray
            Case "Draft" : e.Appearance.ForeColor = Color.Blue
            Case "InActive" : e.Appearance.ForeColor = Color.Gray
            Case "UnderChange_Available" : e.Appearance.ForeColor = Color.Red
            Case "UnderChange_Unavailable" : e.Appearance.ForeColor = Color.Red
            Case Else : e.Appearance.ForeColor = Color.Black
        End Select

    End Sub

    ''' <summary>
    ''' Applies the same status-to-colour mapping as the DrawItem handler, but to the editor's own
    ''' ForeColor, so the closed combo shows the chosen entry in its list colour. Change the two
    ''' Select blocks together.
    ''' </summary>
    Public Sub HandleImageComboBoxEvent_SelectedIndexChanged(ByRef sender As DevExpress.XtraEditors.ImageComboBoxEdit)

        Dim sStatus As String = ""

        If TypeOf sender.EditValue Is DORVODOR_LANLAREL_PortalInfo Then
            sStatus = (CType(sender.EditValue, DORVODOR_LANLAREL_PortalInfo).Status)
        ElseIf TypeOf sender.EditValue Is DORVODOR_LANLAREL_ProductInfo Then
            sStatus = (CType(sender.EditValue, DORVODOR_LANLAREL_ProductInfo).Status)
        Else
            Exit Sub
        End If

        Select Case sStatus
            Case "Active" : sender.ForeColor = Color.Black
            Case "Deleted" : sender.ForeColor = Color.Gray
            Case "Draft" : sender.ForeColor = Color.Blue
            Case "InActive" : sender.ForeColor = Color.Gray
            Case "UnderChange_Available" : sender.ForeColor = Color.Red
            Case "UnderChange_Unavailable" : sender.ForeColor = Color.Red
            Case Else : sender.ForeColor = Color.Black
        End Select

    End Sub

    ''' <summary>
    ''' Starts a drag-select gesture. Only a left click on a cell sets the mode: clicking an already
    ''' selected node arms un-select mode, and clicking an unselected node arms select mode.
    ''' </summary>
    Public Sub HandleTreeListEvent_MouseDown(ByVal e As System.Windows.Forms.MouseEventArgs, ByRef tvwTreeView As DevExpress.XtraTreeList.TreeList)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            oHitInfoItem = tvwTreeView.CalcHitInfo(New Point(e.X, e.Y))

            If oHitInfoItem.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell Then
                bSelectModeUnSelect = tvwTreeView.Selection.Contains(oHitInfoItem.Node)
            End If

        End If

    End Sub


    ''' <summary>
    ''' While the left button is held, each cell the pointer crosses is removed from or added to the
    ''' selection, following the mode MouseDown chose. The Contains checks make repeated moves over
    ''' the same node change nothing further. Moves over areas that are not cells are ignored.
    ''' </summary>
    Public Sub HandleTreeListEvent_MouseMove(ByVal e As System.Windows.Forms.MouseEventArgs, ByRef tvwTreeView As DevExpress.XtraTreeList.TreeList)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            oHitInfoItem = tvwTreeView.CalcHitInfo(New Point(e.X, e.Y))

            If oHitInfoItem.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell Then
                If bSelectModeUnSelect Then
                    If tvwTreeView.Selection.Contains(oHitInfoItem.Node) Then
                        tvwTreeView.Selection.Remove(oHitInfoItem.Node)
                    End If
                Else
                    If Not tvwTreeView.Selection.Contains(oHitInfoItem.Node) Then
                        tvwTreeView.Selection.Add(oHitInfoItem.Node)
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Locks a column to read-only display: no editing, focus, moving or customisation form, while
    ''' sizing and sorting stay allowed. Caption is cleared, so callers set it after this call.
    ''' SortOrder is only ever set here, never reset, so passing False leaves the column's current
    ''' sort order as it is.
    ''' </summary>
    Public Sub InitializeTreeListColumn_Shared(ByVal objColumn As DevExpress.XtraTreeList.Columns.TreeListColumn, Optional ByVal bSorted As Boolean = False)

        objColumn.OptionsColumn.AllowEdit = False
        objColumn.OptionsColumn.AllowFocus = False
        objColumn.OptionsColumn.AllowMove = False
        objColumn.OptionsColumn.AllowMoveToCustomizationForm = False
        objColumn.OptionsColumn.AllowSize = True
        objColumn.OptionsColumn.AllowSort = True
        objColumn.Caption = ""
        objColumn.OptionsColumn.FixedWidth = False
        objColumn.OptionsColumn.ReadOnly = True
        objColumn.OptionsColumn.ShowInCustomizationForm = False

        If bSorted = True Then
            objColumn.SortOrder = SortOrder.Ascending
        End If

    End Sub

    ''' <summary>
    ''' Resets behaviour and view options to a bare baseline, each group inside
    ''' BeginUpdate/EndUpdate. Multi-select and drag-drop are only ever switched on here, never off,
    ''' so a later call with False does not undo an earlier True. Base_List, Base_Tree and
    ''' InitializeTreeList_Product call this first and then re-enable what they need; calling it
    ''' after them would clear their settings again.
    ''' </summary>
    Public Sub InitializeTreeList_Base_Shared(ByRef tvwTree As DevExpress.XtraTreeList.TreeList, _
                                              Optional ByVal bAllowMultiSelect As Boolean = False, _
                                              Optional ByVal bAllowDragDrop As Boolean = False)

        With tvwTree.OptionsBehavior
            .BeginUpdate()
            .AllowExpandOnDblClick = False
            .AutoChangeParent = False
            .AutoFocusNewNode = False
            .AutoMoveRowFocus = False
            .AutoNodeHeight = False
            .AutoSelectAllInEditor = False
            .CanCloneNodesOnDrop = False
            .CloseEditorOnLostFocus = False
            .DragNodes = False
            .Editable = False
            .EnterMovesNextColumn = False
            .ExpandNodeOnDrag = False
            .KeepSelectedOnClick = False
            .MoveOnEdit = False
            .PopulateServiceColumns = False
            .ResizeNodes = False
            .ShowEditorOnMouseUp = False
            .ShowToolTips = False
            .SmartMouseHover = False
            .UseTabKey = False
            .EndUpdate()
        End With

        With tvwTree.OptionsMenu
            .EnableColumnMenu = False
            .EnableFooterMenu = False
        End With

        With tvwTree.OptionsView
            .BeginUpdate()
            .AutoCalcPreviewLineCount = False
            .AutoWidth = False
            .EnableAppearanceEvenRow = False
            .EnableAppearanceOddRow = False
            .ShowButtons = False
            .ShowColumns = False
            .ShowFocusedFrame = False
            .ShowHorzLines = False
            .ShowIndentAsRowStyle = False
            .ShowIndicator = False
            .ShowPreview = False
            .ShowRoot = False
            .ShowRowFooterSummary = False
            .ShowSummaryFooter = False
            .ShowVertLines = False
            .EndUpdate()
        End With

        If bAllowMultiSelect = True Then
            tvwTree.OptionsSelection.MultiSelect = True
        End If

        If bAllowDragDrop = True Then
            tvwTree.AllowDrop = True
            tvwTree.OptionsBehavior.Editable = True
            tvwTree.OptionsBehavior.ExpandNodeOnDrag = True
            tvwTree.OptionsBehavior.AutoChangeParent = True
            tvwTree.OptionsBehavior.KeepSelectedOnClick = True
        End If

    End Sub

    ''' <summary>
    ''' Flat-list variant: after the shared baseline it turns on column headers, horizontal lines,
    ''' expand buttons, auto node height and alternating row colours.
    ''' </summary>
    Public Sub InitializeTreeList_Base_List(ByRef tvwTreeList As DevExpress.XtraTreeList.TreeList, _
                                            Optional ByVal bAllowMultiSelect As Boolean = False, _
                                            Optional ByVal bAllowDragDrop As Boolean = False)

        InitializeTreeList_Base_Shared(tvwTreeList, bAllowMultiSelect, bAllowDragDrop)

        tvwTreeList.OptionsBehavior.AutoNodeHeight = True
        tvwTreeList.OptionsBehavior.MoveOnEdit = True
        tvwTreeList.OptionsBehavior.ResizeNodes = True
        tvwTreeList.OptionsBehavior.SmartMouseHover = True

        tvwTreeList.OptionsView.EnableAppearanceEvenRow = True
        tvwTreeList.OptionsView.EnableAppearanceOddRow = True
        tvwTreeList.OptionsView.ShowButtons = True
        tvwTreeList.OptionsView.ShowColumns = True
        tvwTreeList.OptionsView.ShowHorzLines = True

        ' FocusedCell styling is cleared and FocusedRow styling is enabled for the focused row.
        ' ORing StyleEnabled into the header style keeps whatever other options it already had,
        ' and the header background comes from an OLE colour value.
        tvwTreeList.Styles("FocusedCell").Options = Nothing
        tvwTreeList.Styles("FocusedRow").Options = DevExpress.Utils.StyleOptions.StyleEnabled
        With tvwTreeList.Styles("HeaderPanel")
            .Options = .Options Or DevExpress.Utils.StyleOptions.StyleEnabled
            .BackColor = ColorTranslator.FromOle(14933984)
        End With


        With tvwTreeList
            .Appearance.EvenRow.BackColor = System.Drawing.Color.White
            ' Even rows are white and odd rows a pale tint. Focused and selected rows share one
            ' colour, and the lighter HideSelectionRow colour applies to the selection when the
            ' control does not have focus.
            .Appearance.OddRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(254, Byte), Integer))
            ' Bold 8.25-point Arial for the whole control. FormatTreeListNodeColor_Remote_Item and
            ' _Remote_Product rebuild each cell's font with their own style, so their Regular
            ' default decides the weight of those cells.
            .Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
            .Appearance.FocusedRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(197, Byte), Integer))
            .Appearance.SelectedRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(49, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(197, Byte), Integer))
            .Appearance.HideSelectionRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(223, Byte), Integer))

        End With

    End Sub

    ''' <summary>
    ''' Hierarchical variant: on top of the baseline it enables root display, expand buttons, auto
    ''' width and the focus frame. It sets AutoChangeParent, ExpandNodeOnDrag and
    ''' KeepSelectedOnClick to True whatever bAllowDragDrop is, so those three are on for every tree
    ''' built this way. Tree lines are hidden.
    ''' </summary>
    Public Sub InitializeTreeList_Base_Tree(ByRef tvwTree As DevExpress.XtraTreeList.TreeList, _
                                            Optional ByVal bAllowMultiSelect As Boolean = False, _
                                            Optional ByVal bAllowDragDrop As Boolean = False)

        InitializeTreeList_Base_Shared(tvwTree, bAllowMultiSelect, bAllowDragDrop)

        tvwTree.OptionsBehavior.AutoNodeHeight = True
        tvwTree.OptionsBehavior.MoveOnEdit = True
        tvwTree.OptionsBehavior.SmartMouseHover = True
        tvwTree.OptionsBehavior.AutoSelectAllInEditor = True
        tvwTree.OptionsBehavior.AutoChangeParent = True
        tvwTree.OptionsBehavior.CloseEditorOnLostFocus = True
        tvwTree.OptionsBehavior.ExpandNodeOnDrag = True
        tvwTree.OptionsBehavior.KeepSelectedOnClick = True

        tvwTree.OptionsView.AutoWidth = True
        tvwTree.OptionsView.ShowButtons = True
        tvwTree.OptionsView.ShowRoot = True
        tvwTree.OptionsView.ShowFocusedFrame = True

        tvwTree.Styles("FocusedCell").Options = Nothing
        tvwTree.Styles("FocusedRow").Options = DevExpress.Utils.StyleOptions.StyleEnabled


        With tvwTree
            .Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
            .TreeLineStyle = DevExpress.XtraTreeList.LineStyle.None

            .Appearance.HideSelectionRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(223, Byte), Integer))
        End With

    End Sub

    ''' <summary>
    ''' Folder tree with three columns in this order: a hidden Folder_Object holding the object the
    ''' Format methods read, a hidden Folder_KeyID, and the visible Folder. Node images come from
    ''' the folder list, so the indexes used by FormatTreeListNodeImage_Remote_Folder apply here.
    ''' </summary>
    Public Sub InitializeTreeList_Folder(ByRef tvwFolders As DevExpress.XtraTreeList.TreeList, _
                                         Optional ByVal bAllowMultiSelect As Boolean = False, _
                                         Optional ByVal bAllowDragDrop As Boolean = False, _
                                         Optional ByVal bSorted As Boolean = False)

        InitializeTreeList_Base_Tree(tvwFolders, bAllowMultiSelect, bAllowDragDrop)

        tvwFolders.KeyFieldName = "Folder_KeyID"
        tvwFolders.SelectImageList = ilFolderImages
        tvwFolders.Columns.Clear()

        With tvwFolders.Columns.Add
            ' The column just added is reached again as the last item in Columns, and that is what
            ' InitializeTreeListColumn_Shared receives. Because the helper clears Caption, the
            ' caption is set after the call. VisibleIndex -1 hides the column while keeping its
            ' values available.
            InitializeTreeListColumn_Shared(CType(tvwFolders.Columns.Item(tvwFolders.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), False)
            .Caption = "Folder_Object"
            .VisibleIndex = -1
        End With

        With tvwFolders.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwFolders.Columns.Item(tvwFolders.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), False)
            .Caption = "Folder_KeyID"
            .VisibleIndex = -1
        End With

        With tvwFolders.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwFolders.Columns.Item(tvwFolders.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), bSorted)
            .Caption = "Folder"
            .VisibleIndex = 0
        End With

    End Sub

    ''' <summary>
    ''' Document list for items. The HasIcon and Thumbnail columns are visible only when their
    ''' repository editors are passed; otherwise they still exist but are hidden.
    ''' </summary>
    Public Sub InitializeTreeList_Item(ByRef tvwItems As DevExpress.XtraTreeList.TreeList, _
                                       Optional ByVal bAllowMultiSelect As Boolean = False, _
                                       Optional ByVal bAllowDragDrop As Boolean = False, _
                                       Optional ByVal bSorted As Boolean = False, _
                                       Optional ByVal riHasColumn As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit = Nothing, _
                                       Optional ByVal riThumbnailColumn As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit = Nothing)

        ' With a thumbnail editor the text cells align to the top, otherwise to the centre. The
        ' icon and thumbnail columns always centre, whatever this value is.
        Dim VertAlign As DevExpress.Utils.VertAlignment = Nothing

        If Not riThumbnailColumn Is Nothing Then
            VertAlign = DevExpress.Utils.VertAlignment.Top
        Else
            VertAlign = DevExpress.Utils.VertAlignment.Center
        End If

        InitializeTreeList_Base_List(tvwItems, bAllowMultiSelect, bAllowDragDrop)

        tvwItems.KeyFieldName = "Item_KeyID"
        tvwItems.SelectImageList = ilItemImages
        tvwItems.Columns.Clear()

        With tvwItems.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwItems.Columns.Item(tvwItems.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), False)
            .Caption = "Item_Object"
            .VisibleIndex = -1
        End With

        With tvwItems.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwItems.Columns.Item(tvwItems.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), False)
            .Caption = "Item_KeyID"
            .VisibleIndex = -1
        End With

        With tvwItems.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwItems.Columns.Item(tvwItems.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), bSorted)
            .Caption = "Document"
            .AppearanceCell.TextOptions.VAlignment = VertAlign
            ' Visible indexes 0 and 1 are kept for the optional HasIcon and Thumbnail columns, so
            ' Document starts at 2.
            .VisibleIndex = 2
        End With

        With tvwItems.Columns.Add
            ' Status, Source Application and Source Type are never sorted at set-up: no bSorted is
            ' passed, so the helper's False default applies.
            InitializeTreeListColumn_Shared(CType(tvwItems.Columns.Item(tvwItems.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn))
            .Caption = "Status"
            .AppearanceCell.TextOptions.VAlignment = VertAlign
            .VisibleIndex = 3
        End With

        With tvwItems.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwItems.Columns.Item(tvwItems.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), bSorted)
            .Caption = "Version"
            .AppearanceCell.TextOptions.VAlignment = VertAlign
            .VisibleIndex = 4
        End With

        With tvwItems.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwItems.Columns.Item(tvwItems.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), bSorted)
            .Caption = "Revision"
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            .AppearanceCell.TextOptions.VAlignment = VertAlign
            .VisibleIndex = 5
        End With

        With tvwItems.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwItems.Columns.Item(tvwItems.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn))
            .Caption = "Source Application"
            .AppearanceCell.TextOptions.VAlignment = VertAlign
            .VisibleIndex = 6
        End With

        With tvwItems.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwItems.Columns.Item(tvwItems.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn))
            .Caption = "Source Type"
            .AppearanceCell.TextOptions.VAlignment = VertAlign
            .VisibleIndex = -1
        End With

        ' FieldName "HasIcon" is the key that FormatTreeListNodeHasImage_Remote_Item writes with
        ' SetValue. Sorting is switched off again after the shared helper enabled it.
        With tvwItems.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwItems.Columns.Item(tvwItems.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), bSorted)
            .Caption = ""
            .FieldName = "HasIcon"
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            .AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            .OptionsColumn.AllowSort = False
            If Not riHasColumn Is Nothing Then
                .VisibleIndex = 0
                .ColumnEdit = riHasColumn
            Else
                .VisibleIndex = -1
            End If
        End With

        ' Like HasIcon, this column has sorting switched off after the helper enabled it, and it
        ' is shown only when riThumbnailColumn is given.
        With tvwItems.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwItems.Columns.Item(tvwItems.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), bSorted)
            .Caption = "Thumbnail"
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            .AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            .OptionsColumn.AllowSort = False
            If Not riThumbnailColumn Is Nothing Then
                .VisibleIndex = 1
                .ColumnEdit = riThumbnailColumn
            Else
                .VisibleIndex = -1
            End If
        End With

    End Sub

    ''' <summary>
    ''' Sheet list built on the flat-list base and the design image list; unlike the folder and item
    ''' lists, it sets no KeyFieldName. Its named columns are a hidden Sheet_Object, a visible Sheet
    ''' that follows bSorted, and a visible Description that is never sorted.
    ''' </summary>
    Public Sub InitializeTreeList_Sheet(ByRef tvwSheets As DevExpress.XtraTreeList.TreeList, _
                                        Optional ByVal bAllowMultiSelect As Boolean = False, _
                                        Optional ByVal bAllowDragDrop As Boolean = False, _
                                        Optional ByVal bSorted As Boolean = False)

        InitializeTreeList_Base_List(tvwSheets, bAllowMultiSelect, bAllowDragDrop)

        tvwSheets.SelectImageList = ilDesignImages
        tvwSheets.Columns.Clear()

        With tvwSheets.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwSheets.Columns.Item(tvwSheets.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), False)
            .Caption = "Sheet_Object"
            .VisibleIndex = -1
        End With

        With tvwSheets.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwSheets.Columns.Item(tvwSheets.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), bSorted)
            .Caption = "Sheet"
            .VisibleIndex = 0
        End With

        With tvwSheets.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwSheets.Columns.Item(tvwSheets.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), False)
            .Caption = "Description"
            .VisibleIndex = 1
        End With

        With tvwSheets.Columns.Add
        End With

    End Sub

    ''' <summary>
    ''' Same shape as the sheet list: a hidden RootFile_Object, a visible File that follows bSorted,
    ''' and a visible Type that is never sorted.
    ''' </summary>
    Public Sub InitializeTreeList_RootFiles(ByRef tvwRootFiles As DevExpress.XtraTreeList.TreeList, _
                                            Optional ByVal bAllowMultiSelect As Boolean = False, _
                                            Optional ByVal bAllowDragDrop As Boolean = False, _
                                            Optional ByVal bSorted As Boolean = False)

        InitializeTreeList_Base_List(tvwRootFiles, bAllowMultiSelect, bAllowDragDrop)

        tvwRootFiles.SelectImageList = ilDesignImages
        tvwRootFiles.Columns.Clear()

        With tvwRootFiles.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwRootFiles.Columns.Item(tvwRootFiles.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), False)
            .Caption = "RootFile_Object"
            .VisibleIndex = -1
        End With

        With tvwRootFiles.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwRootFiles.Columns.Item(tvwRootFiles.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), bSorted)
            .Caption = "File"
            .VisibleIndex = 0
        End With

        With tvwRootFiles.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwRootFiles.Columns.Item(tvwRootFiles.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), False)
            .Caption = "Type"
            .VisibleIndex = 1
        End With

        With tvwRootFiles.Columns.Add
        End With

    End Sub

    ''' <summary>
    ''' Products use only the shared baseline, so drag-drop is never enabled. "LANLAREL Project" is
    ''' the caption the product formatters pass to GetValue.
    ''' </summary>
    Public Sub InitializeTreeList_Product(ByRef tvwProducts As DevExpress.XtraTreeList.TreeList, _
                                          Optional ByVal bAllowMultiSelect As Boolean = False, _
                                          Optional ByVal bSorted As Boolean = False)

        InitializeTreeList_Base_Shared(tvwProducts, bAllowMultiSelect)

        tvwProducts.KeyFieldName = "Product_KeyID"
        tvwProducts.SelectImageList = ilProductImages

        ' The shared baseline turned AutoWidth off; here it is switched back on so the visible
        ' column spans the control.
        tvwProducts.OptionsView.AutoWidth = True

        tvwProducts.Columns.Clear()

        ' Add Portal Product Name Column
        With tvwProducts.Columns.Add()
            InitializeTreeListColumn_Shared(CType(tvwProducts.Columns.Item(tvwProducts.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), False)
            .Caption = "LANLAREL Project"
            .VisibleIndex = 0
        End With

        With tvwProducts.Columns.Add
            InitializeTreeListColumn_Shared(CType(tvwProducts.Columns.Item(tvwProducts.Columns.Count - 1), DevExpress.XtraTreeList.Columns.TreeListColumn), False)
            .Caption = "Product_KeyID"
            .VisibleIndex = -1
        End With

    End Sub

    ''' <summary>
    ''' Chooses the folder icon from the object in the Folder_Object column. A Folder supplies
    ''' status, type, previous-version ID and version-control type. A ChildFolder supplies only
    ''' status and type, so its version fields are forced empty. Any other value leaves iFolderType
    ''' at -1, which matches no case, so the node's images stay as they were.
    ''' </summary>
    Public Sub FormatTreeListNodeImage_Remote_Folder(ByRef oNode As DevExpress.XtraTreeList.Nodes.TreeListNode)

        Dim sFolderStatus As String = ""

        Dim iFolderType As Integer = -1
        Dim sPrevVersionId As String = ""
        Dim sVersionControlType As String = ""
        Dim oFolder As DORVODOR_LANLAREL_Folder
        Dim oChildFolder As DORVODOR_LANLAREL_ChildFolder

        If TypeOf oNode.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then
            oFolder = CType(oNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)
            sFolderStatus = oFolder.Status
            iFolderType = oFolder.Type
            sPrevVersionId = oFolder.PreviousVersionId
            sVersionControlType = oFolder.VersionControlType
        ElseIf TypeOf oNode.GetValue("Folder_Object") Is DORVODOR_LANLAREL_ChildFolder Then
            oChildFolder = CType(oNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_ChildFolder)
            sFolderStatus = oChildFolder.Status
            iFolderType = oChildFolder.Type
            sPrevVersionId = ""
            sVersionControlType = ""
        End If

        ' Bid package and bid packages folders get the fixed icons 7 and 8. Dynamic and static
        ' folders get 2 or 3 when the version-control type is "Version" and the status is not
        ' Draft, otherwise 0 or 1. The second index of each pair is used when a previous version
        ' ID exists. Example: a static Folder with "Version", status Active and a non-empty
        ' PreviousVersionId gets 3; in Draft it gets 1. Dynamic or static child folders always
        ' land on 0.
        Select Case iFolderType
            Case DORVODOR_LANLAREL_FolderType.BidPackage
                oNode.ImageIndex = 7
                ' SelectImageIndex is kept equal so the icon stays the same when the node is
                ' selected.
                oNode.SelectImageIndex = oNode.ImageIndex
            Case DORVODOR_LANLAREL_FolderType.BidPackages
                oNode.ImageIndex = 8
                oNode.SelectImageIndex = oNode.ImageIndex
            Case DORVODOR_LANLAREL_FolderType.DynamicFolder, DORVODOR_LANLAREL_FolderType.StaticFolder
                If sVersionControlType = "Version" AndAlso Not sFolderStatus = "Draft" Then
                    If sPrevVersionId = "" Then
                        oNode.ImageIndex = 2
                    Else
                        oNode.ImageIndex = 3
                    End If
                    oNode.SelectImageIndex = oNode.ImageIndex
                Else
                    If sPrevVersionId = "" Then
                        oNode.ImageIndex = 0
                    Else
                        oNode.ImageIndex = 1
                    End If
                    oNode.SelectImageIndex = oNode.ImageIndex
                End If
        End Select

        oFolder = Nothing
        oChildFolder = Nothing

    End Sub

    ''' <summary>
    ''' Shows the paper clip, image 1, when the item has discussions, markup or links, and the
    ''' blank image 0 otherwise. Or evaluates all three properties. Nodes that do not hold an
    ''' DORVODOR_LANLAREL_FolderItem3 are left unchanged.
    ''' </summary>
    Public Sub FormatTreeListNodeHasImage_Remote_Item(ByRef oNode As DevExpress.XtraTreeList.Nodes.TreeListNode)

        If Not TypeOf oNode.GetValue("Item_Object") Is DORVODOR_LANLAREL_FolderItem3 Then Exit Sub

        Dim oFolderItem As DORVODOR_LANLAREL_FolderItem3 = CType(oNode.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)

        If oFolderItem.HasDiscussions Or oFolderItem.HasMarkup Or oFolderItem.HasLinks Then
            oNode.SetValue("HasIcon", ilItemHasImages.Images.Item(1))
        Else
            oNode.SetValue("HasIcon", ilItemHasImages.Images.Item(0))
        End If

        oFolderItem = Nothing

    End Sub

    ''' <summary>
    ''' Sets the item icon in two steps: first from IsCurrentVersion and SourceApplication, then an
    ''' under-change override. Current versions get 5 or 7 for the two named source applications and
    ''' 0 otherwise; older versions get 6, 8 or 1. An UnderChangeStatus of "UnderChangeAvailable" or
    ''' "UnderChangeUnavailable" then replaces any of these with 4. These values have no underscore,
    ''' unlike the Status values the colour methods test.
    ''' </summary>
    Public Sub FormatTreeListNodeImage_Remote_Item(ByRef oNode As DevExpress.XtraTreeList.Nodes.TreeListNode)

        If Not TypeOf oNode.GetValue("Item_Object") Is DORVODOR_LANLAREL_FolderItem Then Exit Sub

        Dim bIsCurrentVersion As Boolean = CType(oNode.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem).IsCurrentVersion

        If bIsCurrentVersion = False Then
            Dim sSourceApp2 As String = CType(oNode.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem).SourceApplication
            Select Case sSourceApp2
                Case "AutoCAD" : oNode.ImageIndex = 6
                Case "File Sharing" : oNode.ImageIndex = 8
                Case Else : oNode.ImageIndex = 1
            End Select

        ElseIf bIsCurrentVersion = True Then

            Dim sSourceApp1 As String = CType(oNode.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem).SourceApplication
            Select Case sSourceApp1
                Case "AutoCAD" : oNode.ImageIndex = 5
                Case "File Sharing" : oNode.ImageIndex = 7
                Case Else : oNode.ImageIndex = 0
            End Select

        End If

        Dim sUnderChangeStatus As String = CType(oNode.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem).UnderChangeStatus
        Select Case sUnderChangeStatus
            Case "UnderChangeAvailable" : oNode.ImageIndex = 4
            Case "UnderChangeUnavailable" : oNode.ImageIndex = 4
        End Select

        ' Set last, so the selected icon matches whichever step won, including the override.
        oNode.SelectImageIndex = oNode.ImageIndex

    End Sub

    ''' <summary>
    ''' Every product node gets image 0; only the type of the "LANLAREL Project" value is checked.
    ''' </summary>
    Public Sub FormatTreeListNodeImage_Remote_Product(ByRef oNode As DevExpress.XtraTreeList.Nodes.TreeListNode)

        If Not TypeOf oNode.GetValue("LANLAREL Project") Is DORVODOR_LANLAREL_ProductInfo Then Exit Sub

        oNode.ImageIndex = 0

        oNode.SelectImageIndex = oNode.ImageIndex

    End Sub

    ''' <summary>
    ''' Text colour for folder rows, taken from the Status of whichever of four types sits in
    ''' Folder_Object: Folder, ChildFolder, CompanyInfo or OwnerInfo. Any other value leaves the
    ''' status empty, which falls through to black. Draft is blue, either under-change state is red,
    ''' InActive and Deleted are grey, and everything else is black.
    ''' </summary>
    Public Sub FormatTreeListNodeColor_Remote_Folder(ByRef e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs)

        Dim sFolderStatus As String = ""

        If TypeOf e.Node.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then
            sFolderStatus = (CType(e.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)).Status
        ElseIf TypeOf e.Node.GetValue("Folder_Object") Is DORVODOR_LANLAREL_ChildFolder Then
            sFolderStatus = (CType(e.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_ChildFolder)).Status
        ElseIf TypeOf e.Node.GetValue("Folder_Object") Is DORVODOR_LANLAREL_CompanyInfo Then
            sFolderStatus = (CType(e.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_CompanyInfo)).Status
        ElseIf TypeOf e.Node.GetValue("Folder_Object") Is DORVODOR_LANLAREL_OwnerInfo Then
            sFolderStatus = (CType(e.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_OwnerInfo)).Status
        End If

        Select Case sFolderStatus
            Case "Active" : e.Appearance.ForeColor = Color.Black
            Case "Draft" : e.Appearance.ForeColor = Color.Blue
            Case "UnderChange_Available", "UnderChange_Unavailable" : e.Appearance.ForeColor = Color.Red
            Case "InActive", "Deleted" : e.Appearance.ForeColor = Color.Gray
            Case Else : e.Appearance.ForeColor = Color.Black
        End Select

    End Sub

    ''' <summary>
    ''' Status picks the base colour: the folder mapping plus green for Pending, Edit, CheckIn and
    ''' New. An under-change UnderChangeStatus then forces red over any Status colour, so a Draft
    ''' item that is under change shows red, not blue.
    ''' </summary>
    Public Sub FormatTreeListNodeColor_Remote_Item(ByRef e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs, _
                                                   Optional ByVal oFontStyle As System.Drawing.FontStyle = FontStyle.Regular)

        If Not TypeOf e.Node.GetValue("Item_Object") Is DORVODOR_LANLAREL_FolderItem Then Exit Sub

        Dim sItemStatus As String = CType(e.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem).Status

        Select Case sItemStatus
            Case "Active" : e.Appearance.ForeColor = Color.Black
            Case "Draft" : e.Appearance.ForeColor = Color.Blue
            Case "UnderChange_Available", "UnderChange_Unavailable" : e.Appearance.ForeColor = Color.Red
            Case "InActive", "Deleted" : e.Appearance.ForeColor = Color.Gray
            Case "Pending" : e.Appearance.ForeColor = Color.Green
            Case "Edit" : e.Appearance.ForeColor = Color.Green
            Case "CheckIn" : e.Appearance.ForeColor = Color.Green
            Case "New" : e.Appearance.ForeColor = Color.Green
            Case Else : e.Appearance.ForeColor = Color.Black
        End Select

        Dim sUnderChangeStatus As String = CType(e.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem).UnderChangeStatus
        Select Case sUnderChangeStatus
            Case "UnderChangeAvailable" : e.Appearance.ForeColor = Color.Red
            Case "UnderChangeUnavailable" : e.Appearance.ForeColor = Color.Red
        End Select

        ' Rebuilds the cell font with the requested style while keeping its family and size, so
        ' oFontStyle alone decides the weight of each cell.
        e.Appearance.Font = New System.Drawing.Font(e.Appearance.Font.FontFamily, e.Appearance.Font.Size, oFontStyle)


    End Sub

    ''' <summary>
    ''' Product rows use the folder colour mapping, read from the ProductInfo in the "LANLAREL
    ''' Project" column, followed by the same per-cell font rebuild as the item method.
    ''' </summary>
    Public Sub FormatTreeListNodeColor_Remote_Product(ByRef e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs, _
                                                      Optional ByVal oFontStyle As System.Drawing.FontStyle = FontStyle.Regular)

        If Not TypeOf e.Node.GetValue("LANLAREL Project") Is DORVODOR_LANLAREL_ProductInfo Then Exit Sub

        Dim sProductStatus As String = CType(e.Node.GetValue("LANLAREL Project"), DORVODOR_LANLAREL_ProductInfo).Status

        Select Case sProductStatus
            Case "Active" : e.Appearance.ForeColor = Color.Black
            Case "Draft" : e.Appearance.ForeColor = Color.Blue
            Case "UnderChange_Available", "UnderChange_Unavailable" : e.Appearance.ForeColor = Color.Red
            Case "InActive", "Deleted" : e.Appearance.ForeColor = Color.Gray
            Case Else : e.Appearance.ForeColor = Color.Black
        End Select

        e.Appearance.Font = New System.Drawing.Font(e.Appearance.Font.FontFamily, e.Appearance.Font.Size, oFontStyle)

    End Sub

    ''' <summary>
    ''' Local counterpart of the remote item icon, driven by a DFM_TablesDocumentsRow and keyed by
    ''' Design_Type. An empty Next_Version_ID is treated like IsCurrentVersion True in the remote
    ''' method, giving 0, 5 or 7; otherwise the icon is 1, 6 or 8. The override to 4 and the
    ''' SelectImageIndex sync match the remote method.
    ''' </summary>
    Public Sub FormatTreeListNodeImage_Local_Item(ByRef oNode As DevExpress.XtraTreeList.Nodes.TreeListNode)

        If Not TypeOf oNode.GetValue("Item_Object") Is DFM_TablesDocumentsRow Then Exit Sub

        If CType(oNode.GetValue("Item_Object"), DFM_TablesDocumentsRow).Next_Version_ID = "" Then
            Select Case CType(oNode.GetValue("Item_Object"), DFMcore.DFM_TablesDocumentsRow).Design_Type
                Case "AutoCAD" : oNode.ImageIndex = 5
                Case "File Sharing" : oNode.ImageIndex = 7
                Case Else : oNode.ImageIndex = 0
            End Select
        Else
            Select Case CType(oNode.GetValue("Item_Object"), DFMcore.DFM_TablesDocumentsRow).Design_Type
                Case "AutoCAD" : oNode.ImageIndex = 6
                Case "File Sharing" : oNode.ImageIndex = 8
                Case Else : oNode.ImageIndex = 1
            End Select
        End If

        Dim sUnderChangeStatus As String = CType(oNode.GetValue("Item_Object"), DFMcore.DFM_TablesDocumentsRow).UnderChangeStatus
        Select Case sUnderChangeStatus
            Case "UnderChangeAvailable" : oNode.ImageIndex = 4
            Case "UnderChangeUnavailable" : oNode.ImageIndex = 4
        End Select

        oNode.SelectImageIndex = oNode.ImageIndex

    End Sub

    Public Sub FormatTreeListNodeImage_Local_Folder(ByRef oNode As DevExpress.XtraTreeList.Nodes.TreeListNode)

    End Sub

    ''' <summary>
    ''' Reads Design_Status and adds one case to the remote mapping: "Out" is shown red. The
    ''' under-change override is the same as in the remote method. This version leaves the font as
    ''' it is.
    ''' </summary>
    Public Sub FormatTreeListNodeColor_Local_Item(ByRef e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs)

        If Not TypeOf e.Node.GetValue("Item_Object") Is DFM_TablesDocumentsRow Then Exit Sub

        Dim sItemStatus As String = CType(e.Node.GetValue("Item_Object"), DFMcore.DFM_TablesDocumentsRow).Design_Status

        Select Case sItemStatus
            Case "Active" : e.Appearance.ForeColor = Color.Black
            Case "Draft" : e.Appearance.ForeColor = Color.Blue
            Case "UnderChange_Available", "UnderChange_Unavailable" : e.Appearance.ForeColor = Color.Red
            Case "InActive", "Deleted" : e.Appearance.ForeColor = Color.Gray
            Case "Pending" : e.Appearance.ForeColor = Color.Green
            Case "Edit" : e.Appearance.ForeColor = Color.Green
            Case "CheckIn" : e.Appearance.ForeColor = Color.Green
            Case "New" : e.Appearance.ForeColor = Color.Green
            Case "Out" : e.Appearance.ForeColor = Color.Red
            Case Else : e.Appearance.ForeColor = Color.Black
        End Select

        Dim sUnderChangeStatus As String = CType(e.Node.GetValue("Item_Object"), DFMcore.DFM_TablesDocumentsRow).UnderChangeStatus
        Select Case sUnderChangeStatus
            Case "UnderChangeAvailable" : e.Appearance.ForeColor = Color.Red
            Case "UnderChangeUnavailable" : e.Appearance.ForeColor = Color.Red
        End Select

    End Sub

    ''' <summary>
    ''' Root rows, whose ParentFolderID is empty, are always black whatever their status. Only child
    ''' rows are coloured from ChildFolderStatus, using the shared mapping.
    ''' </summary>
    Public Sub FormatTreeListNodeColor_Local_Folder(ByRef e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs)

        If Not TypeOf e.Node.GetValue("Folder_Object") Is DFM_TablesFolderTreeRow Then Exit Sub

        If CType(e.Node.GetValue("Folder_Object"), DFM_TablesFolderTreeRow).ParentFolderID = "" Then
            e.Appearance.ForeColor = Color.Black
        Else
            Dim sFolderStatus As String = CType(e.Node.GetValue("Folder_Object"), DFM_TablesFolderTreeRow).ChildFolderStatus
            Select Case sFolderStatus
                Case "Active" : e.Appearance.ForeColor = Color.Black
                Case "Draft" : e.Appearance.ForeColor = Color.Blue
                Case "UnderChange_Available", "UnderChange_Unavailable" : e.Appearance.ForeColor = Color.Red
                Case "InActive", "Deleted" : e.Appearance.ForeColor = Color.Gray
                Case Else : e.Appearance.ForeColor = Color.Black
            End Select
        End If

    End Sub

#End Region

#Region " DWG Preview Functions "

    ''' <summary>
    ''' Abort callback for GetThumbnailImage; because it returns False, thumbnail generation is
    ''' never cancelled.
    ''' </summary>
    Private Function ThumbnailCallback() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Reads the preview bitmap stored in a DWG using legacy VB file I/O, whose Seek and FileGet
    ''' positions are 1-based; that is why 1 is added to zero-based offsets read from the file. It
    ''' returns Nothing when the file is missing, when the checked byte is not 2, when the header is
    ''' not 8 bits per pixel, or when the image record fails the bounds check.
    ''' </summary>
    Private Function DWGPreview_GetBitmapFromHeader(ByVal sFullDWGPath As String) As System.Drawing.Bitmap

        Dim Imgs() As Byte      '//array to hold color and pixel data
        Dim ImgE As Byte        '//array to hold end region data
        Dim Img As Bitmap = Nothing '//Bitmap object used to show color preview
        Dim lHeaderFooter As Integer = 0
        Dim lCurPalI As Integer = 0
        Dim lOffset As Integer = 0
        Dim iPalCnt As Integer = 0
        Dim ii As Integer = 0
        Dim lCurColorI As Integer = 0
        Dim lStep As Integer = 0

        Dim BH As BITMAPINFOHEADER
        Dim IRec As IMGREC
        Dim RGBQ() As RGBQUAD
        Dim ff As Integer = 0       '//the file number data is read from

        If Not System.IO.File.Exists(sFullDWGPath) Then Exit Function

        '//initalize!
        lHeaderFooter = 0
        lStep = 0
        ff = 0
        ii = 0
        lCurColorI = 0
        iPalCnt = 0
        lOffset = 0
        lCurPalI = 0

        ' FreeFile returns an unused file number. The file is opened read-only and shared, and
        ' once the Try below is entered, its Finally closes the file on every exit.
        ff = FreeFile()

        '//open drawing in binary mode for READ access
        FileOpen(ff, sFullDWGPath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        Try

        '//get the header address 
        Seek(ff, 14)
        ' Reads a 4-byte Integer at 1-based position 14, then the single byte 21 bytes past that
        ' address. The rest is parsed only when that byte is 2. After the byte read, Seek reports
        ' the position just past it, and that position becomes the base for the image record.
        FileGet(ff, lHeaderFooter)
        FileGet(ff, ImgE, lHeaderFooter + 21)

        '//check end region is 02
        If ImgE = 2 Then
            '//get the header info
            lHeaderFooter = CInt(Seek(ff))
            ' Worked offsets from that base: the type byte is at +9; Marshal.SizeOf of a Byte is
            ' 1, so the start offset is at +10; Integer size 4 then puts the length at +14.
            lStep = 9

            '//get the picture data
            FileGet(ff, IRec.bytType, lHeaderFooter + lStep)
            lStep = lStep + System.Runtime.InteropServices.Marshal.SizeOf(IRec.bytType)
            FileGet(ff, IRec.lngStart, lHeaderFooter + lStep)
            lStep = lStep + System.Runtime.InteropServices.Marshal.SizeOf(IRec.lngStart)
            FileGet(ff, IRec.lngLen, lHeaderFooter + lStep)

            '//get the bmp info starting with +1 after the start address
            Seek(ff, IRec.lngStart + 1)

            ' The info header is read in declaration order from the record start. Afterwards the
            ' file position sits on the palette, which the loop below reads without seeking.
            FileGet(ff, BH.biSize)
            FileGet(ff, BH.biWidth)
            FileGet(ff, BH.biHeight)
            FileGet(ff, BH.biPlanes)
            FileGet(ff, BH.biBitCount)
            FileGet(ff, BH.biCompression)
            FileGet(ff, BH.biSizeImage)
            FileGet(ff, BH.biXPelsPerMeter)
            FileGet(ff, BH.biYPelsPerMeter)
            FileGet(ff, BH.biClrUsed)
            FileGet(ff, BH.biClrImportant)

            '//if the color region data is 07 and 81 then bit count is 8
            If BH.biBitCount = 8 Then

                '//-----------ONLY IF COLOR FORMAT IS BITCOUNT=8----------------
                '//image record must lie within the file and hold every pixel
                If IRec.lngStart < 0 OrElse IRec.lngLen <= 0 _
                    OrElse CLng(IRec.lngStart) + IRec.lngLen > LOF(ff) _
                    OrElse BH.biWidth <= 0 OrElse BH.biHeight <= 0 _
                    OrElse CLng(BH.biWidth) * BH.biHeight > CLng(IRec.lngLen) + 1 Then
                    FileClose(ff)
                    Exit Function
                End If

                ' The bounds check guarantees that width times height fits in the lngLen + 1 bytes
                ' read below, so the backwards index UBound(Imgs) - lOffset never falls below 0.
                ' Example: a 4 by 2 image needs 8 bytes and passes only with lngLen 7 or more.
                ' ReDim Imgs(n) creates n + 1 elements, and RGBQ(256) creates 257 entries, so any
                ' palette byte from 0 to 255 is a valid index.
                ReDim Imgs(IRec.lngLen)
                ReDim RGBQ(256)

                '//get color palette data
                For lCurPalI = 0 To UBound(RGBQ)
                    ' Each entry takes four bytes in blue, green, red, reserved order, so the 257
                    ' entries advance 1028 bytes.
                    FileGet(ff, RGBQ(lCurPalI).rgbBlue)
                    FileGet(ff, RGBQ(lCurPalI).rgbGreen)
                    FileGet(ff, RGBQ(lCurPalI).rgbRed)
                    FileGet(ff, RGBQ(lCurPalI).rgbReserved)
                Next lCurPalI

                '//BMP RESOURCE
                '//! --> Also add .lngLen to show last line of bmp
                Seek(ff, IRec.lngStart + 1)
                ' Re-reads from the start of the record, so Imgs begins with the header and
                ' palette bytes. Only its tail ends up as pixels, because the loop below walks
                ' backwards from the last byte.
                For lCurPalI = 0 To UBound(Imgs)
                    FileGet(ff, Imgs(lCurPalI))
                Next lCurPalI

                '//done with file
                FileClose(ff)

                ' Fills rows top to bottom and each row right to left, taking bytes from the end
                ' of Imgs. Example for width 3: Imgs(n), Imgs(n-1) and Imgs(n-2) fill (2,0), (1,0)
                ' and (0,0), then Imgs(n-3) starts row 1 at (2,1). The reserved palette byte is
                ' ignored and every pixel is opaque.
                Img = New Bitmap(BH.biWidth, BH.biHeight)

                '//loop through all vertical pixels top to bottom
                For ii = 0 To BH.biHeight - 1

                    '//loop through all horizontal pixels right to left
                    '//eg. (this top to bottom, left to right)
                    For lCurColorI = BH.biWidth - 1 To 0 Step -1

                        '//set passed color to current color based on passed index
                        iPalCnt = Imgs(UBound(Imgs) - lOffset)


                        '//pay attention!
                        Img.SetPixel(lCurColorI, ii, Color.FromArgb(RGBQ(iPalCnt).rgbRed, RGBQ(iPalCnt).rgbGreen, RGBQ(iPalCnt).rgbBlue))

                        ' lOffset counts the pixels written so far and is the distance back from
                        ' the end of Imgs.
                        lOffset = lOffset + 1

                    Next lCurColorI
                Next ii

                ' Assigned to the function name; every other path leaves the result Nothing.
                DWGPreview_GetBitmapFromHeader = Img

            End If
        End If
        Finally
            FileClose(ff)
        End Try

    End Function

    ''' <summary>
    ''' Draws a DWG preview at xOffset, yOffset: at its natural size when either requested dimension
    ''' is 0, otherwise stretched to iWidth by iHeight. Repeated calls for the same path reuse the
    ''' cached clone instead of reopening the file. Exceptions are caught and ignored, so a failure
    ''' ends the call silently.
    ''' </summary>
    Public Sub DWGPreview_PaintBitmap(ByVal sFullDWGPath As String, ByVal g As Graphics, Optional ByVal iWidth As Integer = 0, Optional ByVal iHeight As Integer = 0, Optional ByVal xOffset As Integer = 5, Optional ByVal yOffset As Integer = 10)

        Dim myBitmap As Bitmap = Nothing

        Try


            'Get bitmap either from cache or from DWG file
            If CachedBitmapPath = sFullDWGPath AndAlso Not CachedBitmap Is Nothing Then
                ' On a hit, the cached bitmap itself is drawn; the Finally recognises it by
                ' reference and does not dispose it.
                myBitmap = CachedBitmap
            Else
                ' On a miss, the freshly read bitmap is drawn and a clone of it replaces the
                ' cache. The previous cached bitmap is disposed only after the new clone is in
                ' place. The fresh bitmap is disposed in the Finally, so the cache owns only its
                ' clone.
                myBitmap = DWGPreview_GetBitmapFromHeader(sFullDWGPath)
                Dim oOldCachedBitmap As Bitmap = CachedBitmap
                CachedBitmap = CType(myBitmap.Clone(), Bitmap)
                CachedBitmapPath = sFullDWGPath
                If Not oOldCachedBitmap Is Nothing Then oOldCachedBitmap.Dispose()
            End If

            'Paint bitmap, with or without resizing 
            If iWidth = 0 Or iHeight = 0 Then
                ' Or evaluates both tests, so a 0 in either dimension means natural size.
                g.DrawImage(myBitmap, xOffset, yOffset, myBitmap.Width, myBitmap.Height)
            Else
                g.DrawImage(myBitmap, xOffset, yOffset, iWidth, iHeight)
            End If


        Catch ex As Exception


        Finally
            If Not myBitmap Is Nothing AndAlso Not myBitmap Is CachedBitmap Then
                myBitmap.Dispose()
            End If
            myBitmap = Nothing


        End Try

    End Sub

    ''' <summary>
    ''' Writes the preview as a JPEG. With either size at 0 the full bitmap is saved; otherwise a
    ''' thumbnail of exactly iWidth by iHeight is saved, 225 by 150 by default, stretched without
    ''' keeping the aspect ratio. It returns True only after Save succeeds. Any exception returns
    ''' False, including the one raised when the reader returned Nothing. The decoded bitmap is
    ''' disposed in every case.
    ''' </summary>
    Public Function DWGPreview_SaveJPG(ByVal sFullDWGPath As String, ByVal sTargetFileName As String, Optional ByVal iWidth As Integer = 225, Optional ByVal iHeight As Integer = 150) As Boolean

        Dim Img As Bitmap = Nothing
        Dim myCallBack As Image.GetThumbnailImageAbort
        Dim myThumb As Image
        Dim MyIntPtr As IntPtr

        Try

            Img = DWGPreview_GetBitmapFromHeader(sFullDWGPath)

            If iWidth = 0 Or iHeight = 0 Then
                Img.Save(sTargetFileName, Imaging.ImageFormat.Jpeg)

            Else
                myCallBack = New Image.GetThumbnailImageAbort(AddressOf Me.ThumbnailCallback)
                ' MyIntPtr is never assigned, so IntPtr.Zero is passed as the callback data.
                myThumb = Img.GetThumbnailImage(iWidth, iHeight, myCallBack, MyIntPtr)
                myThumb.Save(sTargetFileName, Imaging.ImageFormat.Jpeg)
                'Release resources
                myThumb.Dispose()
                myThumb = Nothing
                MyIntPtr = Nothing
                myCallBack = Nothing
            End If

            Return True

        Catch ex As Exception
            Return False

        Finally
            If Not Img Is Nothing Then
                Img.Dispose()
            End If
            Img = Nothing

        End Try

    End Function

#End Region

#Region " Other functions "

    ''' <summary>
    ''' Shows the vertical scroll bar only when the text needs it. The text is measured wrapped at
    ''' the box width. If that height times 1.15 exceeds the box height, the vertical bar is added
    ''' and any horizontal bar kept; otherwise the vertical bar is removed and any horizontal bar
    ''' kept. Example: a box 100 high with text measuring 90 gives 103.5, so None becomes Vertical
    ''' and Horizontal becomes Both.
    ''' </summary>
    Public Sub SetTextBoxVerticalScrollBar(ByRef oTextBox As TextBox)

        Dim gr As System.Drawing.Graphics = Nothing
        Dim sizeString As System.Drawing.SizeF
        Dim strW As Integer = 0

        ' A Nothing box is ignored. Exceptions while measuring are caught and ignored, and the
        ' Graphics created for measuring is disposed in every case.
        If oTextBox Is Nothing Then Exit Sub

        Try

            gr = oTextBox.CreateGraphics()
            sizeString = gr.MeasureString(oTextBox.Text, oTextBox.Font, oTextBox.Width)
            ' CInt rounds the measured height before the 1.15 margin is applied.
            strW = CInt(sizeString.Height)

            If strW * 1.15 > oTextBox.Height Then
                Select Case oTextBox.ScrollBars
                    Case ScrollBars.Horizontal : oTextBox.ScrollBars = ScrollBars.Both
                    Case ScrollBars.None : oTextBox.ScrollBars = ScrollBars.Vertical
                    Case Else
                End Select
            Else
                Select Case oTextBox.ScrollBars
                    Case ScrollBars.Both : oTextBox.ScrollBars = ScrollBars.Horizontal
                    Case ScrollBars.Vertical : oTextBox.ScrollBars = ScrollBars.None
                    Case Else
                End Select
            End If

        Catch ex As Exception


        Finally
            If Not gr Is Nothing Then
                gr.Dispose()
                gr = Nothing
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Moves a form to a visible spot. A form whose top sits exactly on its screen's working-area
    ''' top is shown and centred on the screen under the mouse cursor. Any other form stays where it
    ''' is unless its bottom or right edge runs past its own screen's working area; then only the
    ''' overflowing axis is centred on that screen.
    ''' </summary>
    Public Sub ValidateFormPosition(ByRef oForm As Form)

        Dim oCPointScreen As Screen = Screen.FromPoint(Cursor.Position)
        ' The form's screen is found from its top-left corner, so a form spanning two monitors is
        ' measured against the one holding that corner.
        Dim oFPointScreen As Screen = Screen.FromPoint(New Point(oForm.Left, oForm.Top))

        Dim iLeft As Integer = oForm.Left
        Dim iTop As Integer = oForm.Top

        Dim iFormsTops As Integer = 0
        Dim iFormsLeft As Integer = 0

        Try
            If oForm.Top = oFPointScreen.WorkingArea.Top Then
                ' Show runs before the new Location is assigned below.
                oForm.Show()
                ' Centre offsets use integer division and are clamped so the form never starts
                ' above or left of the working area. Example: a working area with top 0 and height
                ' 1040 and a form 600 high give 0 + 440 \ 2 = 220. A form 1200 high gives -80,
                ' which is clamped to 0.
                iFormsTops = oCPointScreen.WorkingArea.Top + CInt(oCPointScreen.WorkingArea.Height - oForm.Height) \ 2
                iFormsLeft = oCPointScreen.WorkingArea.Left + CInt(oCPointScreen.WorkingArea.Width - oForm.Width) \ 2

                If iFormsTops > oCPointScreen.WorkingArea.Top Then iTop = iFormsTops Else iTop = oCPointScreen.WorkingArea.Top
                If iFormsLeft > oCPointScreen.WorkingArea.Left Then iLeft = iFormsLeft Else iLeft = oCPointScreen.WorkingArea.Left

            Else
                ' Bottom-overflow test against the form's own screen. With a working area of top 0
                ' and height 1040, a 600-high form at top 500 reaches 1100, so it is re-centred to
                ' 220. At top 400 it reaches 1000 and stays.
                If oForm.Top - oFPointScreen.WorkingArea.Top + oForm.Height > oFPointScreen.WorkingArea.Height Then
                    iFormsTops = oFPointScreen.WorkingArea.Top + CInt(oFPointScreen.WorkingArea.Height - oForm.Height) \ 2
                    If iFormsTops > oFPointScreen.WorkingArea.Top Then iTop = iFormsTops Else iTop = oFPointScreen.WorkingArea.Top
                End If
                If oForm.Left - oFPointScreen.WorkingArea.Left + oForm.Width > oFPointScreen.WorkingArea.Width Then
                    iFormsLeft = oFPointScreen.WorkingArea.Left + CInt(oFPointScreen.WorkingArea.Width - oForm.Width) \ 2
                    If iFormsLeft > oFPointScreen.WorkingArea.Left Then iLeft = iFormsLeft Else iLeft = oFPointScreen.WorkingArea.Left
                End If
            End If

            ' Location is assigned even when nothing changed. Any exception is caught and ignored.
            oForm.Location = New Point(iLeft, iTop)

        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
