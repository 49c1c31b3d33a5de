' Loads icons embedded in this assembly into five WinForms ImageLists and exposes them with
' integer index constants, so tree views, grids and context menus can pick an icon by number. The
' constructor calls PopulateImageLists, which reads each resource through GetEmbeddedImage and
' adds it in a fixed order. Each public index constant is only correct because of that order. The
' item grid list is Shared, so every instance returns the same list, while the other four lists
' belong to each instance.
Option Explicit On


Public Class Images

    ''' <summary>
    ''' These four lists are per instance and are filled only in PopulateImageLists, during
    ''' construction.
    ''' </summary>
    Private ilFolderImages As New System.Windows.Forms.ImageList
    Private ilItemImages As New System.Windows.Forms.ImageList
    Private ilItemHasImages As New System.Windows.Forms.ImageList
    Private ilContextFolderImages As New System.Windows.Forms.ImageList

#Region " Embedded Resource Names "

    ''' <summary>
    ''' Resource file names, not full resource names. GetEmbeddedImage puts the executing assembly's
    ''' simple name and a dot in front of each one. The result must match an embedded resource name
    ''' exactly, because manifest resource lookup is case-sensitive.
    ''' </summary>
    Private Const UI_Embedded_Folder_Default As String = "YellowOpen-24x16.ico"
    Private Const UI_Embedded_Folder_RedDot As String = "NotRecentVersion-16x16.ico"
    Private Const UI_Embedded_Folder_Locked As String = "RevCtrlOpen-24x16.ico"
    Private Const UI_Embedded_Folder_RedLock As String = "UnderCtrlRedopen24x16.ico"
    Private Const UI_Embedded_Folder_Static As String = "StaticFolderOpen-Blue24x16.ico"
    Private Const UI_Embedded_Folder_Empty As String = "EmptyOpen-24x16.ico"
    Private Const UI_Embedded_Folder_EmptyLocked As String = "EmptyRevCtrlOpen-24x16.ico"
    Private Const UI_Embedded_Folder_BidPackage As String = "BidPackageFolder-16x16.ico"
    Private Const UI_Embedded_Folder_BidPackages As String = "BidPackagesFolder-24x16.ico"
    Private Const UI_Embedded_Folder_Company As String = "CompanyMngr16x16.ico"
    Private Const UI_Embedded_Folder_Owner As String = "OwnerMngr16x16.ico"
    Private Const UI_Embedded_Folder_User As String = "User-16x16.ico"

    Private Const UI_Embedded_Item_Default As String = "Item20x16.ico"
    Private Const UI_Embedded_Item_RedDot As String = "Item-Red-20x16.ico"
    Private Const UI_Embedded_Item_Locked As String = "Item-UnderCtrl-20x16.ico"
    Private Const UI_Embedded_Item_RedLock As String = "Item-Red-UnderCtrl-20x16.ico"
    Private Const UI_Embedded_Item_CheckedOut As String = "CheckedOut22x16.ico"
    Private Const UI_Embedded_Item_AutoCAD As String = "ItemDFM20x16.ico"
    Private Const UI_Embedded_Item_AutoCAD_RedDot As String = "ItemRedDFM20x16.ico"
    Private Const UI_Embedded_Item_FileShare As String = "ItemFileShare20x16.ico"
    Private Const UI_Embedded_Item_FileShare_RedDot As String = "ItemRedFileShare20x16.ico"

    ''' <summary>
    ''' These two GIFs go into the narrow 9x16 list that shows whether an item has something
    ''' attached.
    ''' </summary>
    Private Const UI_Embedded_ItemHas_Blank As String = "Blank.gif"
    Private Const UI_Embedded_ItemHas_PaperClip As String = "PaperClip22.gif"

    Private Const UI_Embedded_ItemGrid_DupKey As String = "DupKey16x16.ico"
    Private Const UI_Embedded_ItemGrid_DupKeyIncremental As String = "DupKeyIncremental16x16.ico"
    Private Const UI_Embedded_ItemGrid_DupKeyIncrementalRequired As String = "DupKeyIncrementalRequired16x16.ico"
    Private Const UI_Embedded_ItemGrid_DupKeyRequired As String = "DupKeyRequired16x16.ico"
    Private Const UI_Embedded_ItemGrid_Required As String = "Required16x16.ico"

    Private Const UI_Embedded_Context_Folder_NewFolder As String = "FolderNew16x16.ico"
    Private Const UI_Embedded_Context_Folder_EditFolder As String = "FolderEdit16x16.ico"
    Private Const UI_Embedded_Context_Folder_Delete As String = "DeleteHS.png"
    Private Const UI_Embedded_Context_Folder_Permission As String = "security.ico"
    Private Const UI_Embedded_Context_Folder_Refresh As String = "Refresh16x16.ico"

#End Region

#Region " ImageList Indexes "

    ''' <summary>
    ''' Each index is a position in its ImageList and equals the order of the Add calls in
    ''' PopulateImageLists. For example, Folder_Static is 4 because it is the fifth image added to
    ''' ilFolderImages. Inserting or reordering an Add shifts every later index, so the constants
    ''' must be changed with it.
    ''' </summary>
    Public Const UI_Image_Folder_Default As Integer = 0
    Public Const UI_Image_Folder_RedDot As Integer = 1
    Public Const UI_Image_Folder_Locked As Integer = 2
    Public Const UI_Image_Folder_RedLock As Integer = 3
    Public Const UI_Image_Folder_Static As Integer = 4
    Public Const UI_Image_Folder_Empty As Integer = 5
    Public Const UI_Image_Folder_EmptyLocked As Integer = 6
    Public Const UI_Image_Folder_BidPackage As Integer = 7
    Public Const UI_Image_Folder_BidPackages As Integer = 8
    Public Const UI_Image_Folder_Company As Integer = 9
    Public Const UI_Image_Folder_Owner As Integer = 10
    Public Const UI_Image_Folder_User As Integer = 11

    ''' <summary>
    ''' This group starts again at 0 because it indexes ilItemImages, not the folder list.
    ''' </summary>
    Public Const UI_Image_Item_Default As Integer = 0
    Public Const UI_Image_Item_RedDot As Integer = 1
    Public Const UI_Image_Item_Locked As Integer = 2
    Public Const UI_Image_Item_RedLock As Integer = 3
    Public Const UI_Image_Item_CheckedOut As Integer = 4
    Public Const UI_Image_Item_AutoCAD As Integer = 5
    Public Const UI_Image_Item_AutoCAD_RedDot As Integer = 6
    Public Const UI_Image_Item_FileShare As Integer = 7
    Public Const UI_Image_Item_FileShare_RedDot As Integer = 8

    ''' <summary>
    ''' Indexes into ilItemHasImages: 0 is the blank image and 1 is the paper clip.
    ''' </summary>
    Public Const UI_Image_ItemHas_Blank As Integer = 0
    Public Const UI_Image_ItemHas_PaperClip As Integer = 1

    ''' <summary>
    ''' Indexes into the shared ilItemGridImages, in the order its five images are added.
    ''' </summary>
    Public Const UI_Image_ItemGrid_DupKey As Integer = 0
    Public Const UI_Image_ItemGrid_DupKeyIncremental As Integer = 1
    Public Const UI_Image_ItemGrid_DupKeyIncrementalRequired As Integer = 2
    Public Const UI_Image_ItemGrid_DupKeyRequired As Integer = 3
    Public Const UI_Image_ItemGrid_Required As Integer = 4

    ''' <summary>
    ''' Indexes into ilContextFolderImages, the list returned by FolderContextImages.
    ''' </summary>
    Public Const UI_Image_Context_Folder_NewFolder As Integer = 0
    Public Const UI_Image_Context_Folder_EditFolder As Integer = 1
    Public Const UI_Image_Context_Folder_Delete As Integer = 2
    Public Const UI_Image_Context_Folder_Permission As Integer = 3
    Public Const UI_Image_Context_Folder_Refresh As Integer = 4

#End Region

    ''' <summary>
    ''' All lists are filled before the constructor returns, so the properties never return an
    ''' unpopulated list once an instance exists. A missing resource makes construction throw.
    ''' </summary>
    Sub New()

        MyBase.New()
        PopulateImageLists()

    End Sub

    Public ReadOnly Property FolderImages() As System.Windows.Forms.ImageList
        Get
            Return ilFolderImages
        End Get
    End Property

    Public ReadOnly Property ItemImages() As System.Windows.Forms.ImageList
        Get
            Return ilItemImages
        End Get
    End Property

    Public ReadOnly Property ItemHasImages() As System.Windows.Forms.ImageList
        Get
            Return ilItemHasImages
        End Get
    End Property

    Public ReadOnly Property FolderContextImages() As System.Windows.Forms.ImageList
        Get
            Return ilContextFolderImages
        End Get
    End Property

    ''' <summary>
    ''' Shared, unlike the other lists, so one ImageList object is returned by ItemGridImages on
    ''' every instance.
    ''' </summary>
    Private Shared ilItemGridImages As New System.Windows.Forms.ImageList
    Public ReadOnly Property ItemGridImages() As System.Windows.Forms.ImageList
        Get
            Return ilItemGridImages
        End Get
    End Property

    ''' <summary>
    ''' Builds the full resource name as assembly name + "." + file name, for example
    ''' "&lt;AssemblyName&gt;.Blank.gif", and decodes the stream into an Image. GetExecutingAssembly
    ''' is the assembly that contains this class, not the caller's, so the icons must be embedded
    ''' here. When no resource has that name, GetManifestResourceStream returns Nothing and
    ''' Image.FromStream fails instead of returning Nothing.
    ''' </summary>
    Public Function GetEmbeddedImage(ByVal sEmbeddedImageConstant As String) As System.Drawing.Image

        Dim sExecutingAssemblyName As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name.ToString
        Dim sEmbeddedImageName As String = sExecutingAssemblyName + "." + sEmbeddedImageConstant

        ' The stream is not closed here, and Image.FromStream needs its stream to stay open for as
        ' long as the image is used.
        Return System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(sEmbeddedImageName))

    End Function

    Private Sub PopulateImageLists()

        ' ImageSize is set before any Add because an ImageList scales every added image to this
        ' size. Twelve folder icons are added, giving indexes 0 through 11.
        ilFolderImages.ImageSize = New Size(24, 16)
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_Default))
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_RedDot))
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_Locked))
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_RedLock))
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_Static))
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_Empty))
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_EmptyLocked))
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_BidPackage))
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_BidPackages))
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_Company))
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_Owner))
        ilFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Folder_User))

        ' Nine item icons are added at 22x16, giving indexes 0 through 8. Any source icon of a
        ' different size is stretched to fit.
        ilItemImages.ImageSize = New Size(22, 16)
        ilItemImages.Images.Add(GetEmbeddedImage(UI_Embedded_Item_Default))
        ilItemImages.Images.Add(GetEmbeddedImage(UI_Embedded_Item_RedDot))
        ilItemImages.Images.Add(GetEmbeddedImage(UI_Embedded_Item_Locked))
        ilItemImages.Images.Add(GetEmbeddedImage(UI_Embedded_Item_RedLock))
        ilItemImages.Images.Add(GetEmbeddedImage(UI_Embedded_Item_CheckedOut))
        ilItemImages.Images.Add(GetEmbeddedImage(UI_Embedded_Item_AutoCAD))
        ilItemImages.Images.Add(GetEmbeddedImage(UI_Embedded_Item_AutoCAD_RedDot))
        ilItemImages.Images.Add(GetEmbeddedImage(UI_Embedded_Item_FileShare))
        ilItemImages.Images.Add(GetEmbeddedImage(UI_Embedded_Item_FileShare_RedDot))

        ' A 9-pixel-wide slot, so each of the two GIFs is scaled to a thin 9x16 strip.
        ilItemHasImages.ImageSize = New Size(9, 16)
        ilItemHasImages.Images.Add(GetEmbeddedImage(UI_Embedded_ItemHas_Blank))
        ilItemHasImages.Images.Add(GetEmbeddedImage(UI_Embedded_ItemHas_PaperClip))

        ' Images are added to the shared list here, in the order that the ItemGrid index constants
        ' 0 through 4 assume.
        ilItemGridImages.ImageSize = New Size(16, 16)
        ' These 32-bit lists keep per-pixel alpha. The three lists above use the ImageList's
        ' default color depth.
        ilItemGridImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        ilItemGridImages.Images.Add(GetEmbeddedImage(UI_Embedded_ItemGrid_DupKey))
        ilItemGridImages.Images.Add(GetEmbeddedImage(UI_Embedded_ItemGrid_DupKeyIncremental))
        ilItemGridImages.Images.Add(GetEmbeddedImage(UI_Embedded_ItemGrid_DupKeyIncrementalRequired))
        ilItemGridImages.Images.Add(GetEmbeddedImage(UI_Embedded_ItemGrid_DupKeyRequired))
        ilItemGridImages.Images.Add(GetEmbeddedImage(UI_Embedded_ItemGrid_Required))

        ilContextFolderImages.ImageSize = New Size(16, 16)
        ' As with the grid list, ColorDepth is set before the images are added. The five
        ' context-menu images then take indexes 0 through 4, with the PNG delete icon at 2.
        ilContextFolderImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        ilContextFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Context_Folder_NewFolder))
        ilContextFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Context_Folder_EditFolder))
        ilContextFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Context_Folder_Delete))
        ilContextFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Context_Folder_Permission))
        ilContextFolderImages.Images.Add(GetEmbeddedImage(UI_Embedded_Context_Folder_Refresh))

    End Sub

End Class
