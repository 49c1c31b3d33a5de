' A modal picker that loads products from a remote server and shows them in a tree. It lets the
' user choose one or more products and returns them through SelectedProjects. The caller sets the
' properties first, because Load sets up the tree with AllowMultiSelect and then runs
' PopulateProjectList. That list is filtered by portal membership, by release and expiry dates,
' and by the ProductStatus bit flags. Select copies the chosen nodes' product objects into
' SelectedProjects and closes the form. Cancel, or a server error while loading, closes it with
' SelectedProjects left empty.
Imports PelnoRa

Friend Class frmRemoteSelectProjects
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' ParentClass is only needed when no CurrentProductList was supplied or when PortalID is not
    ''' blank, because those are the only paths that call it.
    ''' </summary>
    Private oParent As DFM_Remote
    ''' <summary>
    ''' Created once and reused, so callers can keep this reference. Each Select or Cancel clears it
    ''' before anything else happens.
    ''' </summary>
    Private oSelectedProjects As New DORVODOR_LANLAREL_ProductList
    Private Constants As DFM_Constants
    Private DFMex As New DFM_Exception

    Private sProductID As String = ""
    Private sDefaultApplication As String = ""
    ''' <summary>
    ''' If this is still Nothing at load time, the full list fetched from the server is stored here.
    ''' The CurrentProductList getter then returns that list.
    ''' </summary>
    Private oCurrentProductList As DORVODOR_LANLAREL_ProductList = Nothing
    Private bObserveReleaseAndExpireDates As Boolean = True
    Private sPortalID As String = ""
    ''' <summary>
    ''' This is a bit mask of the ProductStatus_* flags. With the default of 0 no status matches, so
    ''' the tree stays empty.
    ''' </summary>
    Private iProductStatus As Integer = 0
    Private bAllowMultiSelect As Boolean
    ''' <summary>
    ''' Set when there is no portal filter. Nothing in this form sets it back to False.
    ''' </summary>
    Private bShowAllProjects As Boolean = False

    Public Property AllowMultiSelect() As Boolean
        Get
            Return bAllowMultiSelect
        End Get
        Set(ByVal Value As Boolean)
            bAllowMultiSelect = Value
        End Set
    End Property

    Public Property CurrentProductList() As DORVODOR_LANLAREL_ProductList
        Get
            Return oCurrentProductList
        End Get
        Set(ByVal Value As DORVODOR_LANLAREL_ProductList)
            oCurrentProductList = Value
        End Set
    End Property

    Public Property DefaultApplication() As String
        Get
            Return sDefaultApplication
        End Get
        Set(ByVal Value As String)
            sDefaultApplication = Value
        End Set
    End Property

    Public Property ParentClass() As DFM_Remote
        Get
            Return oParent
        End Get
        Set(ByVal Value As DFM_Remote)
            oParent = Value
        End Set
    End Property

    Public Property PortalID() As String
        Get
            Return sPortalID
        End Get
        Set(ByVal Value As String)
            sPortalID = Value
        End Set
    End Property

    Public Property ObserveReleaseAndExpireDates() As Boolean
        Get
            Return bObserveReleaseAndExpireDates
        End Get
        Set(ByVal Value As Boolean)
            bObserveReleaseAndExpireDates = Value
        End Set
    End Property

    Public Property ProductID() As String
        Get
            Return sProductID
        End Get
        Set(ByVal Value As String)
            sProductID = Value
        End Set
    End Property

    Public Property ProductStatus() As Integer
        Get
            Return iProductStatus
        End Get
        Set(ByVal Value As Integer)
            iProductStatus = Value
        End Set
    End Property

    Public ReadOnly Property SelectedProjects() As DORVODOR_LANLAREL_ProductList
        Get
            Return oSelectedProjects
        End Get
    End Property

    Private sDummy As String = ""

    ''' <summary>
    ''' Fetches the lists, keeps each product that passes the portal, date and status checks, and
    ''' adds it as a root node. It then focuses the node for ProductID, if one exists.
    ''' </summary>
    Private Sub PopulateProjectList()

        Dim lProductInfo As DORVODOR_LANLAREL_ProductInfo
        Dim bDoAdd As Boolean = False
        Dim oNewNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim oPortalProjects As DORVODOR_LANLAREL_NameIdCollection = Nothing

        Cursor = Cursors.WaitCursor

        Try
            If oCurrentProductList Is Nothing Then
                oCurrentProductList = ParentClass.GetProductList("")
            End If
            ' The portal filter is used only when PortalID is not blank and the server reports
            ' that it supports the lookup. Otherwise every product in the list is a candidate.
            If Not (PortalID.Trim = "") AndAlso ParentClass.FunctionalityExists("GetProductListForPortal") Then
                oPortalProjects = ParentClass.GetProductListForPortal(sPortalID, False, False)
            Else
                bShowAllProjects = True
                ' This empty collection is never searched, because bShowAllProjects short-circuits
                ' the Contains check in the loop.
                oPortalProjects = New DORVODOR_LANLAREL_NameIdCollection
            End If
        Catch ex As Exception
            ' Any failure while fetching is shown to the user. The dialog is then cancelled, which
            ' leaves SelectedProjects empty and closes the form.
            Cursor = Cursors.Default
            DFM_Core.Functions.ShowMessage( _
                "Server Error", _
                "Can Not Connect to Server", _
                DFMex.FormatMessage(ex.Message), _
                ex.ToString, _
                True, _
                0, _
                False)
            Cursor = Cursors.Default
            btnCancel.PerformClick()
            Exit Sub
        End Try

        tvwProjects.Nodes.Clear()

        For Each lProductInfo In oCurrentProductList

            ' Reset for each product, so a product that is skipped or filtered out is not added
            ' because of the previous one.
            bDoAdd = False

            If bShowAllProjects OrElse oPortalProjects.Contains(lProductInfo.Id) Then

                If (ObserveReleaseAndExpireDates) Then
                    Dim iReleaseStatus As Integer
                    Dim iExpiryStatus As Integer

                    ' A blank release date counts as out of range. Otherwise the product becomes
                    ' in range from the moment Now reaches its release date.
                    If lProductInfo.ReleaseDate <> "" AndAlso Date.Now >= CDate(lProductInfo.ReleaseDate) Then
                        iReleaseStatus = Constants.InDateRange
                    Else
                        iReleaseStatus = Constants.OutOfDateRange
                    End If

                    ' A blank expiry date means the product never expires. Once Now reaches the
                    ' expiry date, the product is out of range.
                    If lProductInfo.ExpireDate <> "" AndAlso Date.Now >= CDate(lProductInfo.ExpireDate) Then
                        iExpiryStatus = Constants.OutOfDateRange
                    Else
                        iExpiryStatus = Constants.InDateRange
                    End If

                    ' Jumping to NextProduct skips the status check, so bDoAdd stays False and the
                    ' product is left out.
                    If (iReleaseStatus And iExpiryStatus) = Constants.OutOfDateRange Then GoTo NextProduct
                End If

                ' Each status string maps to one flag, and the product is added only when that
                ' flag is set in ProductStatus. For example, ProductStatus =
                ' ProductStatus_Complete Or ProductStatus_Draft shows only "Active" and "Draft"
                ' products. Any other status string is never shown.
                Select Case lProductInfo.Status
                    Case "Active"
                        If (ProductStatus And Constants.ProductStatus_Complete) = Constants.ProductStatus_Complete Then _
                            bDoAdd = True
                    Case "Deleted"
                        If (ProductStatus And Constants.ProductStatus_Deleted) = Constants.ProductStatus_Deleted Then _
                            bDoAdd = True
                    Case "Draft"
                        If (ProductStatus And Constants.ProductStatus_Draft) = Constants.ProductStatus_Draft Then _
                            bDoAdd = True
                    Case "InActive"
                        If (ProductStatus And Constants.ProductStatus_Inactive) = Constants.ProductStatus_Inactive Then _
                            bDoAdd = True
                    Case "UnderChange_Available"
                        If (ProductStatus And Constants.ProductStatus_Undercahnge_Available) = Constants.ProductStatus_Undercahnge_Available Then _
                            bDoAdd = True
                    Case "UnderChange_Unavailable"
                        If (ProductStatus And Constants.ProductStatus_Undercahnge_Unavailable) = Constants.ProductStatus_Undercahnge_Unavailable Then _
                            bDoAdd = True
                    Case Else
                        bDoAdd = False

                End Select
            End If
' Both the date-filter jump and the normal path land here, and only bDoAdd decides whether a node
' is added.
NextProduct:

            If bDoAdd Then
                ' The array order follows the tree's columns. btnSelect reads the product info
                ' back through the "LANLAREL Project" column.
                oNewNode = tvwProjects.AppendNode(New Object() {lProductInfo, lProductInfo.Id}, -1)
                DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Product(oNewNode)
            End If
        Next

        ' Clears any selection the appends may have made, so only the ProductID lookup below sets
        ' a starting node.
        tvwProjects.Selection.Clear()
        If Not (ProductID.Trim = "") Then
            ' A ProductID that matches no node is ignored, and the list still opens without a
            ' focused node.
            Try
                tvwProjects.FocusedNode = tvwProjects.FindNodeByKeyID(ProductID)
            Catch ex As Exception
                'Do Nothing
            End Try
        End If

        Cursor = Cursors.Default

        oPortalProjects = Nothing

    End Sub

    ''' <summary>
    ''' Needs at least one selected node. Without one it shows an alert and keeps the dialog open.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        If tvwProjects.Selection.Count = 0 Then
            sDummy = DFM_Core.Functions.ShowAlert( _
                "There is not a project currently selected.", _
                "No Project Selected", _
                "OK", _
                "", _
                "", _
                1, _
                0, _
                False)
            Exit Sub
        End If

        ' Cleared first so that SelectedProjects holds only the current selection and never adds
        ' to an earlier one.
        oSelectedProjects.ClearAll()

        Dim oItem As DevExpress.XtraTreeList.Nodes.TreeListNode
        For Each oItem In tvwProjects.Selection
            ' Each node's cell holds the product object stored by PopulateProjectList, so it is
            ' cast back rather than looked up again.
            oSelectedProjects.Add(CType(oItem.GetValue("LANLAREL Project"), DORVODOR_LANLAREL_ProductInfo))
        Next

        If oSelectedProjects.Count > 0 Then
            ' Closing a modal dialog does not dispose it, so the caller can still read
            ' SelectedProjects afterwards.
            Close()
        End If
    End Sub

    ''' <summary>
    ''' An empty SelectedProjects after closing is how the caller can tell the dialog was cancelled.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        oSelectedProjects.ClearAll()
        Close()
    End Sub

    Private Sub frmSelectProjects_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        ' The label text comes from the VB application settings store, and "Project" is used when
        ' no value is saved.
        lblProjects.Text = GetSetting("Garvador DFM", "DFM_LooseFileClient", "ProjectLabel", "Project")

        ' The tree must be set up, including multi-select, before it is filled. AllowMultiSelect
        ' therefore has to be set before the form is shown.
        DFM_Core.Functions.UI.InitializeTreeList_Product(tvwProjects, AllowMultiSelect, True)


        PopulateProjectList()

        DFM_Core.Functions.UI.ValidateFormPosition(Me)

    End Sub

    Private Sub frmSelectProjects_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        GC.Collect()
    End Sub

    ''' <summary>
    ''' The focused node keeps its default drawing and every other cell gets the product formatting.
    ''' When no node is focused, no cell is reformatted.
    ''' </summary>
    Private Sub tvwProjects_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tvwProjects.CustomDrawNodeCell

        If DirectCast(sender, DevExpress.XtraTreeList.TreeList).FocusedNode Is Nothing Then Exit Sub

        If Not (e.Node.Id = DirectCast(sender, DevExpress.XtraTreeList.TreeList).FocusedNode.Id) Then _
        DFM_Core.Functions.UI.FormatTreeListNodeColor_Remote_Product(e, System.Drawing.FontStyle.Regular)
    End Sub

    ''' <summary>
    ''' A double-click runs the same selection checks as the Select button.
    ''' </summary>
    Private Sub tvwProjects_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwProjects.DoubleClick
        btnSelect.PerformClick()
    End Sub
End Class
