' Shows a read-only properties dialog for one document and fills DevExpress tree lists from
' objects the caller stores through write-only properties before the form loads. On Load, the
' online path reads the folder item, the optional heavy item and the version list, and queries the
' remote server for under-change contacts, RFI links and format sizes; the offline path reads a
' single local document row. The Transactions, Access and History tabs are filled lazily the first
' time each is selected, guarded by per-tab flags, while the Defaults and Offline rows are filled
' on first focus. A mouse-down on a version row records hit info that the View, Transactions,
' Properties and Where Used menu handlers then read to act on that row, and Properties can open a
' nested copy of this dialog.
Imports System.Windows.Forms
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Public Class dlgItemProperties
    ''' <summary>
    ''' Host object that supplies the Online flag, the Remote server proxy, the shared Design table,
    ''' download helpers and the application name. Load and the menu handlers dereference it, so
    ''' ParentClass must be set before the dialog is shown.
    ''' </summary>
    Private oParent As DFM_Loose
    ''' <summary>
    ''' Optional full item. When it is Nothing, Load skips the heavy-only rows (dates, document
    ''' type, attributes, links, formats) and takes Status from the folder item instead. Its ID also
    ''' marks the current row in Versions and decides when the Properties menu entry is hidden.
    ''' </summary>
    Private oHeavyItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy
    ''' <summary>
    ''' Optional version list; Nothing or an empty list leaves the Versions tab with no rows.
    ''' </summary>
    Private oItemList As PelnoRa.DORVODOR_LANLAREL_ItemList
    ''' <summary>
    ''' Needed in online mode: Load reads its display name, dates, status and ParentInfo. The lazy
    ''' tabs use its ID or SourceItemId as the lookup key, and the Defaults expansion uses its
    ''' ParentInfo IDs.
    ''' </summary>
    Private oFolderItem3 As PelnoRa.DORVODOR_LANLAREL_FolderItem3
    ''' <summary>
    ''' Local document row read when the parent is offline, both by Load and by the Offline row
    ''' expansion to pick the design ID.
    ''' </summary>
    Private oOfflineItem As DFMcore.DFM_TablesDocumentsRow

    ''' <summary>
    ''' Width of the Properties Value column right after Load's best fit. Resize only stretches that
    ''' column when the space left over is larger than this recorded width.
    ''' </summary>
    Private m_lLastColumnWidth As Int64 = 0
    ''' <summary>
    ''' Set True by the first change of the top visible row in Properties and never reset, after
    ''' which Resize takes 17 pixels off the Value column width.
    ''' </summary>
    Private m_bVScroll As Boolean = False
    ''' <summary>
    ''' Each of these three flags marks its lazy tab as attempted. They are set in Finally blocks,
    ''' so a load that fails, is cancelled or comes back empty is not retried while this dialog
    ''' stays open.
    ''' </summary>
    Private m_DoneTransactions As Boolean = False
    Private m_DoneHistory As Boolean = False
    Private m_DoneAccess As Boolean = False

    Private oItemVersionsRootNode As DevExpress.XtraTreeList.Nodes.TreeListNode

#Region " Inserted code "
    ''' <summary>
    ''' These setters only store references. Load reads the stored fields, so a caller assigns
    ''' ParentClass and either FolderItem (online) or OfflineItem (offline) before ShowDialog; Item
    ''' and ItemList are optional.
    ''' </summary>
    Public WriteOnly Property ParentClass() As DFM_Loose
        Set(ByVal Value As DFM_Loose)
            oParent = Value
        End Set
    End Property
    Public WriteOnly Property Item() As PelnoRa.DORVODOR_LANLAREL_Item_Heavy
        Set(ByVal Value As PelnoRa.DORVODOR_LANLAREL_Item_Heavy)
            oHeavyItem = Value
        End Set
    End Property
    Public WriteOnly Property ItemList() As PelnoRa.DORVODOR_LANLAREL_ItemList
        Set(ByVal Value As PelnoRa.DORVODOR_LANLAREL_ItemList)
            oItemList = Value
        End Set
    End Property
    Public WriteOnly Property FolderItem() As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Set(ByVal Value As PelnoRa.DORVODOR_LANLAREL_FolderItem3)
            oFolderItem3 = Value
        End Set
    End Property
    Public WriteOnly Property OfflineItem() As DFMcore.DFM_TablesDocumentsRow
        Set(ByVal Value As DFMcore.DFM_TablesDocumentsRow)
            oOfflineItem = Value
        End Set
    End Property
#End Region

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' OK is the only result this dialog sets itself. The trees are configured as not editable,
        ' so there is nothing to save.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub dlgItemProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' n, ofNode and ocNode are reused as the current parent row for child appends. ofmNode
        ' stays Nothing unless the server version check creates the Size (Total) row.
        Dim n, ofmNode, ofNode, ocNode As TreeListNode
        Dim nlItem As PelnoRa.DORVODOR_LANLAREL_LinkList
        ' Accumulates the numeric values of component attributes whose ID is DFM_ATTR003 across
        ' every format, and the total goes into the Size (Total) row.
        Dim iColWidth As Long = 0
        Dim AttItem As PelnoRa.DORVODOR_LANLAREL_Attribute
        Dim ComponentAttItem As PelnoRa.DORVODOR_LANLAREL_Attribute
        Dim linkinfo As PelnoRa.DORVODOR_LANLAREL_LinkInfo
        Dim linkinfoSplit As String
        Dim linkinfoSplit2 As String()

        Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

        ' The wait cursor covers the server calls made during Load and is reset at the end of
        ' Load.
        Me.Cursor = Cursors.WaitCursor
        ' Only the four trees filled here enter unbound-load mode. Transactions, Access and
        ' History are batched separately when their tabs are first opened.
        tvwProperties.BeginUnboundLoad()
        tvwAttributes.BeginUnboundLoad()
        tvwVersions.BeginUnboundLoad()
        tvwFormats.BeginUnboundLoad()

        ' Columns are created inside InitializeTreeList, so it must run before any AppendNode
        ' call. The object arrays below are matched to columns by position, not by name.
        InitializeTreeList(tvwProperties)
        InitializeTreeList(tvwAttributes)
        InitializeTreeList(tvwVersions)
        InitializeTreeList(tvwFormats)
        InitializeTreeList(tvwTransactions)
        InitializeTreeList(tvwAccess)
        InitializeTreeList(tvwHistory)

        ' The two sources differ. Online mode reads the server-side folder and heavy items;
        ' offline mode reads only the local document row.
        If oParent.Online Then
            Me.Text = "Properties of " & oFolderItem3.DisplayName

            If oFolderItem3.Description.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Description", oFolderItem3.Description}, -1)

            ' Raw identifier rows are added only when the upper-cased machine name matches one of
            ' the listed names; on other machines they are left out.
            Select Case System.Environment.MachineName.ToUpper
                Case "DEVPC-A", "DEV TABLET", "DEVPC-B", "DEV_LAPTOP", "DEVPC-C"
                    'Test/development machine(s).
                    tvwProperties.AppendNode(New Object() {"Id", oFolderItem3.ID}, -1)
                    tvwProperties.AppendNode(New Object() {"Source Id", oFolderItem3.SourceItemId}, -1)
                    tvwProperties.AppendNode(New Object() {"Previous Id", oFolderItem3.PreviousVersionId}, -1)
                    tvwProperties.AppendNode(New Object() {"Next Id", oFolderItem3.NextVersionId}, -1)
            End Select

            ' Date rows are added only when their text is non-blank after trimming.
            If oFolderItem3.CreateDate.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Create Date", oFolderItem3.CreateDate}, -1)
            If oFolderItem3.ReleaseDate.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Release Date", oFolderItem3.ReleaseDate}, -1)
            If oFolderItem3.ExpireDate.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Expire Date", oFolderItem3.ExpireDate}, -1)

            If Not oHeavyItem Is Nothing Then
                tvwProperties.AppendNode(New Object() {"Add Date", oHeavyItem.EnterDateTime}, -1)
                tvwProperties.AppendNode(New Object() {"Last Edit Date", oHeavyItem.LastEditDateTime}, -1)
            End If

            ' With a heavy item, the status and under-change details come from it. Without one,
            ' the folder item's status names are used and no contact lookup happens.
            If Not oHeavyItem Is Nothing Then
                tvwProperties.AppendNode(New Object() {"Status", oHeavyItem.StatusDisplayName}, -1)
                tvwProperties.AppendNode(New Object() {"Under Change Status", oHeavyItem.UnderChangeStatusDisplayName}, -1)
                ' When the item is under change, contact rows are nested under the Under Change By
                ' row. They are fetched only if an entity ID is present and the server reports
                ' GetEntity support. Each phone, fax or email row is skipped when blank, and the
                ' parent is expanded only if at least one child was added.
                If oHeavyItem.UnderChangeStatus <> "NotUnderChange" Then
                    n = tvwProperties.AppendNode(New Object() {"Under Change By", oHeavyItem.UnderChangeEntityName}, -1)
                    If oHeavyItem.UnderChangeEntityId.Trim <> "" AndAlso oParent.Remote.FunctionalityExists("GetEntity") Then
                        Dim oUnderChangeBy As PelnoRa.DORVODOR_LANLAREL_Entity
                        oUnderChangeBy = oParent.Remote.GetEntity(oHeavyItem.UnderChangeEntityId)
                        If Not oUnderChangeBy Is Nothing Then
                            If oUnderChangeBy.WorkPhone.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Work Phone", oUnderChangeBy.WorkPhone}, n)
                            If oUnderChangeBy.CellPhone.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Mobile Phone", oUnderChangeBy.CellPhone}, n)
                            If oUnderChangeBy.Fax.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Fax", oUnderChangeBy.Fax}, n)
                            If oUnderChangeBy.EmailAddress.Trim <> "" Then tvwProperties.AppendNode(New Object() {"email", oUnderChangeBy.EmailAddress}, n)
                            If n.Nodes.Count > 0 Then n.Expanded = True
                        End If
                    End If
                    tvwProperties.AppendNode(New Object() {"Under Change Comment", oHeavyItem.UnderChangeComment}, -1)
                End If
            Else
                tvwProperties.AppendNode(New Object() {"Status", oFolderItem3.StatusDisplayName}, -1)
                tvwProperties.AppendNode(New Object() {"Under Change Status", oFolderItem3.UnderChangeStatusDisplayName}, -1)
            End If

            ' Version, Revision and Source Type rows are skipped when blank. Source Application,
            ' Is Current Version and Is Set are always listed.
            If oFolderItem3.Version.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Version", oFolderItem3.Version}, -1)
            If oFolderItem3.Revision.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Revision", oFolderItem3.Revision}, -1)
            tvwProperties.AppendNode(New Object() {"Source Application", oFolderItem3.SourceApplication}, -1)

            If oFolderItem3.SourceType.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Source Type", oFolderItem3.SourceType}, -1)
            If Not oHeavyItem Is Nothing Then tvwProperties.AppendNode(New Object() {"Document Type", oHeavyItem.ItemTypeName}, -1)
            tvwProperties.AppendNode(New Object() {"Is Current Version", oFolderItem3.IsCurrentVersion}, -1)
            tvwProperties.AppendNode(New Object() {"Is Set", oFolderItem3.IsSet}, -1)
            If Not oHeavyItem Is Nothing Then
                tvwProperties.AppendNode(New Object() {"Is Instant Printable", oHeavyItem.IsInstantPrintable}, -1)
                tvwProperties.AppendNode(New Object() {"Version Control Type", oHeavyItem.VersionControlType}, -1)
            End If

            ' Each version becomes one row. Column 0 gets the » marker when its ID equals the
            ' heavy item's ID. The hidden Preview column holds a summary of whichever dates are
            ' non-empty, one per CRLF-terminated line; a version with only a create date gets
            ' "Create Date: " plus that date and a single line break. The hidden Tag column, index
            ' 6, holds the ID that the context-menu handlers read.
            If Not oItemList Is Nothing AndAlso oItemList.Count > 0 Then
                Dim sMarker As String = ""
                Dim sSummary As String = ""
                For Each oItemInfo As PelnoRa.DORVODOR_LANLAREL_ItemInfo In oItemList
                    If Not oHeavyItem Is Nothing AndAlso oItemInfo.ID = oHeavyItem.ID Then sMarker = "»" Else sMarker = ""
                    sSummary = ""
                    If oItemInfo.CreateDate <> "" Then sSummary += "Create Date: " + oItemInfo.CreateDate + vbCrLf
                    If oItemInfo.ReleaseDate <> "" Then sSummary += "Release Date: " + oItemInfo.ReleaseDate + vbCrLf
                    If oItemInfo.ExpireDate <> "" Then sSummary += "Expire Date: " + oItemInfo.ExpireDate + vbCrLf
                    tvwVersions.AppendNode(New Object() {sMarker, oItemInfo.DisplayName, oItemInfo.StatusDisplayName, oItemInfo.Version, oItemInfo.Revision, sSummary, oItemInfo.ID}, -1)
                Next
            End If

            If Not oHeavyItem Is Nothing Then
                'Attributes
                If oHeavyItem.Attributes.Count > 0 Then
                    For Each AttItem In oHeavyItem.Attributes
                        tvwAttributes.AppendNode(New Object() {AttItem.DisplayName, AttItem.Value}, -1)
                    Next
                Else
                    ' An item with no attributes switches the tab control to index 1, the
                    ' Properties tab, so the dialog does not open on an empty Attributes list.
                    tabProperties.SelectedIndex = 1
                End If
            End If

            ' Child RFI links are listed under a row holding their count. Each link's
            ' ExtendedInformation is split on "||" and parts 0, 2, 4, 5 and 6 are read, so the
            ' string has to split into at least seven parts. Part 0 is the row name, part 4 the
            ' value, part 2 the status preview line, and parts 5 and 6 optional version and
            ' revision lines. The link's ObjectId goes into the hidden Tag column.
            If Not oHeavyItem Is Nothing AndAlso oParent.Remote.FunctionalityExists("GetAllChildLinks") Then
                nlItem = oParent.Remote.GetAllChildLinks(oHeavyItem.ID, "RFI", True)

                If nlItem.Count > 0 Then
                    ofNode = tvwProperties.AppendNode(New Object() {"Child RFI Links", nlItem.Count}, -1)

                    For Each linkinfo In nlItem
                        linkinfoSplit2 = Split(linkinfo.ExtendedInformation, "||")
                        linkinfoSplit = "Status: " & linkinfoSplit2(2)
                        If linkinfoSplit2(5) <> "" Then linkinfoSplit = linkinfoSplit & vbCrLf & "Version: " & linkinfoSplit2(5)
                        If linkinfoSplit2(6) <> "" Then linkinfoSplit = linkinfoSplit & vbCrLf & "Revision: " & linkinfoSplit2(6)
                        tvwProperties.AppendNode(New Object() {linkinfoSplit2(0), linkinfoSplit2(4), linkinfoSplit, linkinfo.ObjectId}, ofNode)
                    Next
                End If
            End If

            ' Parent RFI links use the same split and layout as the child links above, under their
            ' own count row.
            If Not oHeavyItem Is Nothing AndAlso oParent.Remote.FunctionalityExists("GetAllParentLinks") Then
                nlItem = oParent.Remote.GetAllParentLinks(oHeavyItem.ID, "RFI", True)

                If nlItem.Count > 0 Then
                    ofNode = tvwProperties.AppendNode(New Object() {"Parent RFI Links", nlItem.Count}, -1)

                    For Each linkinfo In nlItem
                        linkinfoSplit2 = Split(linkinfo.ExtendedInformation, "||")
                        linkinfoSplit = "Status: " & linkinfoSplit2(2)
                        If linkinfoSplit2(5) <> "" Then linkinfoSplit = linkinfoSplit & vbCrLf & "Version: " & linkinfoSplit2(5)
                        If linkinfoSplit2(6) <> "" Then linkinfoSplit = linkinfoSplit & vbCrLf & "Revision: " & linkinfoSplit2(6)
                        tvwProperties.AppendNode(New Object() {linkinfoSplit2(0), linkinfoSplit2(4), linkinfoSplit, linkinfo.ObjectId}, ofNode)
                    Next
                End If
            End If

            ' Defaults and Offline rows start with no children; tvwProperties_FocusedNodeChanged
            ' fills them the first time they are focused. The Offline row is added only when the
            ' parent's Best_Functionality is set.
            If Not oHeavyItem Is Nothing Then
                tvwProperties.AppendNode(New Object() {"Defaults", ""}, -1)
                If oParent.Best_Functionality Then tvwProperties.AppendNode(New Object() {"Offline", ""}, -1)

                ' The Size (Total) row is created only for servers whose version, as normalised by
                ' VersionNumberForCompare, is strictly greater than 2.4.0. Its value is written
                ' after the format loop.
                If DFMcore.DFM_Core.Functions.VersionNumberForCompare(oParent.Remote.DORVODORCoreVersion) > DFMcore.DFM_Core.Functions.VersionNumberForCompare("2.4.0") Then
                    ofmNode = tvwProperties.AppendNode(New Object() {"Size (Total)", ""}, -1)
                End If

                ' Each format becomes a top-level row. Its preview lists which of the five default
                ' format IDs point at it, then its status, optional description, orderable flag
                ' and optional SKU. For example, a format that is both the default viewable and
                ' the default printable format gets those two lines, then "Status: " with its
                ' status name, then the Orderable line.
                For Each Format As PelnoRa.DORVODOR_LANLAREL_Format In oHeavyItem.Formats
                    ' The empty-or-append pattern keeps a leading CRLF off the first preview line,
                    ' whichever flag comes first.
                    Dim sDefaultFlags As String = ""
                    If oHeavyItem.DefaultViewableFormatId = Format.ID Then
                        If sDefaultFlags = "" Then sDefaultFlags = "Default Viewable Format" Else sDefaultFlags += vbCrLf + "Default Viewable Format"
                    End If
                    If oHeavyItem.DefaultPrintableFormatId = Format.ID Then
                        If sDefaultFlags = "" Then sDefaultFlags = "Default Printable Format" Else sDefaultFlags += vbCrLf + "Default Printable Format"
                    End If
                    If oHeavyItem.DefaultElectronicFormatId = Format.ID Then
                        If sDefaultFlags = "" Then sDefaultFlags = "Default Electronic Format" Else sDefaultFlags += vbCrLf + "Default Electronic Format"
                    End If
                    If oHeavyItem.DefaultDesignFormatId = Format.ID Then
                        If sDefaultFlags = "" Then sDefaultFlags = "Default Design Format" Else sDefaultFlags += vbCrLf + "Default Design Format"
                    End If
                    If oHeavyItem.DefaultHalfSizeFormatId = Format.ID Then
                        If sDefaultFlags = "" Then sDefaultFlags = "Default Half Size Format" Else sDefaultFlags += vbCrLf + "Default Half Size Format"
                    End If
                    If sDefaultFlags = "" Then sDefaultFlags = "Status: " & Format.StatusDisplayName Else sDefaultFlags += vbCrLf + "Status: " & Format.StatusDisplayName
                    If Format.Description.Trim <> "" Then sDefaultFlags += vbCrLf + "Description: " & Format.Description
                    sDefaultFlags += vbCrLf + "Orderable: " & Format.Orderable
                    If Format.SKU.Trim <> "" Then sDefaultFlags += vbCrLf + "SKU: " & Format.SKU

                    ' n now holds the format row, and the Format Attributes and Components groups
                    ' are nested under it by node Id.
                    n = tvwFormats.AppendNode(New Object() {Format.DisplayName, Format.FormatTypeName, sDefaultFlags}, -1)

                    If Format.Attributes.Count > 0 Then
                        ofNode = tvwFormats.AppendNode(New Object() {"Format Attributes", Format.Attributes.Count}, n.Id)
                        For Each AttItem In Format.Attributes
                            tvwFormats.AppendNode(New Object() {AttItem.DisplayName, AttItem.Value}, ofNode.Id)
                        Next
                    End If

                    If Format.Components.Count > 0 Then
                        ofNode = tvwFormats.AppendNode(New Object() {"Components", Format.Components.Count}, n.Id)
                        ' Each component row shows its type name as the value, with a preview of
                        ' "Class:" plus an optional description. sDefaultFlags is reused here as
                        ' the preview buffer.
                        For Each cpComp As PelnoRa.DORVODOR_LANLAREL_Component In Format.Components
                            sDefaultFlags = "Class: " & cpComp.Class
                            If cpComp.Description.Trim <> "" Then sDefaultFlags += vbCrLf + "Description: " & cpComp.Description
                            ocNode = tvwFormats.AppendNode(New Object() {cpComp.DisplayName, cpComp.ComponentTypeName, sDefaultFlags}, ofNode.Id)

                            If cpComp.Attributes.Count > 0 Then
                                ' n is reassigned to the Component Attributes row. The format row
                                ' it held is not referenced again in this iteration.
                                n = tvwFormats.AppendNode(New Object() {"Component Attributes", cpComp.Attributes.Count}, ocNode.Id)
                                For Each ComponentAttItem In cpComp.Attributes
                                    ' Numeric DFM_ATTR003 values are shown through FormatFileLen
                                    ' and added to the running total; non-numeric ones are shown
                                    ' raw and not counted. For example, values 1024 and 2048 on
                                    ' two components give a total of 3072, which is formatted into
                                    ' Size (Total).
                                    If ComponentAttItem.ID = "DFM_ATTR003" AndAlso IsNumeric(ComponentAttItem.Value) Then
                                        tvwFormats.AppendNode(New Object() {ComponentAttItem.DisplayName, DFMcore.DFM_Core.Functions.FormatFileLen(CLng(ComponentAttItem.Value))}, n.Id)
                                    Else
                                        tvwFormats.AppendNode(New Object() {ComponentAttItem.DisplayName, ComponentAttItem.Value}, n.Id)
                                    End If
                                    If ComponentAttItem.ID = "DFM_ATTR003" AndAlso IsNumeric(ComponentAttItem.Value) Then iColWidth += CLng(ComponentAttItem.Value)
                                Next
                            End If
                        Next
                    End If
                Next

                ' ofmNode is Nothing when the version check did not create the row, so the total
                ' is written only when the row exists.
                If Not ofmNode Is Nothing Then ofmNode.SetValue("Value", DFMcore.DFM_Core.Functions.FormatFileLen(iColWidth))
            End If
        Else
            ' Offline mode shows the local row's fields and jumps to the Properties tab. The
            ' Versions, Attributes and Formats trees get no rows.
            Me.Text = "Properties of " & oOfflineItem.Design_Name

            If oOfflineItem.Design_Name.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Name", oOfflineItem.Design_Name}, -1)
            If oOfflineItem.Design_Number.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Number", oOfflineItem.Design_Number}, -1)
            If oOfflineItem.Design_Version.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Version", oOfflineItem.Design_Version}, -1)
            If oOfflineItem.Design_Revision.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Revision", oOfflineItem.Design_Revision}, -1)

            Select Case System.Environment.MachineName.ToUpper
                Case "DEVPC-A", "DEV TABLET", "DEVPC-B", "DEV_LAPTOP", "DEVPC-C"
                    'Test/development machine(s).
                    tvwProperties.AppendNode(New Object() {"Id", oOfflineItem.Design_ID}, -1)
            End Select

            tvwProperties.AppendNode(New Object() {"Status", oOfflineItem.Design_Status}, -1)
            tvwProperties.AppendNode(New Object() {"Under Change Status", oOfflineItem.UnderChangeStatus}, -1)
            tvwProperties.AppendNode(New Object() {"Source Application", oOfflineItem.Design_Type}, -1)
            If oOfflineItem.Design_Source.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Source Type", oOfflineItem.Design_Source}, -1)
            If oParent.Best_Functionality Then tvwProperties.AppendNode(New Object() {"Offline", ""}, -1)
            tabProperties.SelectedIndex = 1
        End If

        tvwProperties.EndUnboundLoad()
        tvwAttributes.EndUnboundLoad()
        tvwVersions.EndUnboundLoad()
        tvwFormats.EndUnboundLoad()

        ' The Properties Name column is pinned to 160 and the Versions marker column to 7, the
        ' same widths tabProperties_SelectedIndexChanged reapplies. The Value width recorded next
        ' becomes the threshold for Resize, which is then called once by hand with Nothing
        ' arguments because it ignores both.
        tvwProperties.BestFitColumns()
        tvwProperties.Columns(0).Width = 160
        tvwAttributes.BestFitColumns()
        tvwVersions.BestFitColumns()
        tvwVersions.Columns(0).Width = 7
        tvwFormats.BestFitColumns()
        m_lLastColumnWidth = tvwProperties.Columns(1).Width
        tvwProperties_Resize(Nothing, Nothing)

        DFMcore.DFM_Core.Functions.UI.ValidateFormPosition(Me)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shared by four trees. After a node expands, columns are refitted and focus moves to the
    ''' node's last child, which brings the expanded block into view. The type check keeps the cast
    ''' from failing if the sender is not a TreeList.
    ''' </summary>
    Private Sub tvwProperties_AfterExpand(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles tvwVersions.AfterExpand, tvwProperties.AfterExpand, tvwFormats.AfterExpand, tvwAttributes.AfterExpand
        Dim oView As DevExpress.XtraTreeList.TreeList

        If (Not e.Node Is Nothing) AndAlso TypeOf sender Is DevExpress.XtraTreeList.TreeList Then
            oView = DirectCast(sender, DevExpress.XtraTreeList.TreeList)
            oView.BestFitColumns()
            oView.FocusedNode = e.Node.LastNode
        End If
    End Sub

    ''' <summary>
    ''' Stretches the Value column over the width left after the Name column and a 2-pixel margin,
    ''' but only when that space is larger than the width recorded after Load. For example, a
    ''' 500-pixel tree with a 160-pixel Name column leaves 338. With a recorded width of 200, the
    ''' Value column becomes 338, or 321 once m_bVScroll is set.
    ''' </summary>
    Private Sub tvwProperties_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwProperties.Resize
        Dim tempwidth As Integer

        If tvwProperties.Columns.Count > 0 Then
            tempwidth = tvwProperties.Width - tvwProperties.Columns(0).Width - 2
            If tempwidth > m_lLastColumnWidth Then
                If m_bVScroll Then
                    tvwProperties.Columns(1).Width = tempwidth - 17
                Else
                    tvwProperties.Columns(1).Width = tempwidth
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the shared read-only look to a tree and creates its columns. The Is comparisons
    ''' against the form's tree fields select the per-tree settings, and a tree that matches none of
    ''' them gets the generic Name/Value column set.
    ''' </summary>
    Private Sub InitializeTreeList(ByRef tvwTree As DevExpress.XtraTreeList.TreeList)
        With tvwTree.OptionsBehavior
            .BeginUpdate()
            .AllowExpandOnDblClick = False
            .AutoChangeParent = True
            .AutoFocusNewNode = False
            .AutoMoveRowFocus = False
            .AutoNodeHeight = True
            .AutoSelectAllInEditor = True
            .CanCloneNodesOnDrop = False
            .CloseEditorOnLostFocus = True
            .DragNodes = False
            .Editable = False
            .EnterMovesNextColumn = False
            .ExpandNodeOnDrag = True
            .KeepSelectedOnClick = True
            .MoveOnEdit = True
            .PopulateServiceColumns = False
            .ResizeNodes = True
            .ShowEditorOnMouseUp = False
            .ShowToolTips = False
            .SmartMouseHover = True
            .UseTabKey = False
            .EndUpdate()
        End With

        With tvwTree.OptionsView
            .BeginUpdate()
            .AutoCalcPreviewLineCount = True
            .AutoWidth = False
            .EnableAppearanceEvenRow = True
            .EnableAppearanceOddRow = True
            .ShowButtons = True
            .ShowColumns = True
            .ShowFocusedFrame = True
            .ShowHorzLines = True
            .ShowIndentAsRowStyle = False
            .ShowIndicator = False
            .ShowPreview = True
            ' Root buttons are shown only on Properties and Formats, the two trees that receive
            ' nested rows in Load.
            If tvwTree Is tvwProperties OrElse tvwTree Is tvwFormats Then
                .ShowRoot = True
            Else
                .ShowRoot = False
            End If
            .ShowRowFooterSummary = False
            .ShowSummaryFooter = False
            .ShowVertLines = True
            .EndUpdate()
        End With

        With tvwTree
            .BestFitVisibleOnly = False
            ' Formats uses black preview text on white with WhiteSmoke even rows. The other trees
            ' use dim gray preview text on a pale blue band.
            If tvwTree Is tvwFormats Then
                .Appearance.EvenRow.BackColor = Color.WhiteSmoke
                .Appearance.Preview.ForeColor = Color.Black
                .Appearance.Preview.BackColor = Color.White
            Else
                .Appearance.EvenRow.BackColor = Color.White
                .Appearance.Preview.ForeColor = Color.DimGray
                .Appearance.Preview.BackColor = Color.FromArgb(237, 243, 254)
            End If
            .Appearance.OddRow.BackColor = Color.WhiteSmoke
            .Appearance.HeaderPanel.BackColor = System.Drawing.ColorTranslator.FromOle(&HE3DFE0)
            .OptionsMenu.EnableColumnMenu = False
            .OptionsMenu.EnableFooterMenu = False
            .OptionsSelection.EnableAppearanceFocusedCell = False
            ' Only Versions highlights the focused row, because its rows are what the right-click
            ' menu acts on.
            If tvwTree Is tvwVersions Then .OptionsSelection.EnableAppearanceFocusedRow = True Else .OptionsSelection.EnableAppearanceFocusedRow = False
            .Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
            .TreeLineStyle = DevExpress.XtraTreeList.LineStyle.None
        End With

        Dim oCol As TreeListColumn

        ' Versions has seven columns, and the AppendNode arrays and GetValue indexes depend on
        ' this order: 0 marker (red, 12 pt bold), 1 Document, 2 Status, 3 Version, 4 Revision, 5
        ' hidden Preview, 6 hidden Tag holding the item ID.
        If tvwTree Is tvwVersions Then
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = ""
                    .VisibleIndex = 0
                    .OptionsColumn.AllowSort = False
                    .AppearanceCell.ForeColor = Drawing.Color.Red
                    .AppearanceCell.Font = New Font("Arial", 12.0!, FontStyle.Bold)
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Document"
                    .VisibleIndex = 1
                    .OptionsColumn.AllowSort = False
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Status"
                    .VisibleIndex = 2
                    .OptionsColumn.AllowSort = False
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Version"
                    .VisibleIndex = 3
                    .OptionsColumn.AllowSort = False
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Revision"
                    .VisibleIndex = 4
                    .OptionsColumn.AllowSort = False
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Preview"
                    .VisibleIndex = -1
                    .OptionsColumn.AllowSort = False
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Tag"
                    .VisibleIndex = -1
                    .OptionsColumn.AllowSort = False
                End With

            ' Setting PreviewFieldName makes the hidden Preview column's text appear as the row's
            ' preview band, which ShowPreview turned on above.
            tvwTree.PreviewFieldName = "Preview"
        ElseIf tvwTree Is tvwTransactions Then
            ' Transactions has five columns matching the five values appended for each audit
            ' entry. The last one shows its text through riMemoEdit and is read-only.
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "User"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 0
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Date / Time"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 1
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Action"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 2
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Sub Action"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 3
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Additional Information"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 4
                    .ColumnEdit = riMemoEdit
                    .OptionsColumn.ReadOnly = True
                End With
        ElseIf tvwTree Is tvwHistory Then
            ' History has nine visible columns followed by two hidden integer columns, Status_Int
            ' and Under_Change_Status_Int. These receive the last two values of each row and drive
            ' the colouring in tvwHistory_CustomDrawNodeCell.
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "User"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 0
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Date / Time"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 1
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Document"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 2
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Status"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 3
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Version"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 4
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Revision"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 5
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Action"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 6
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Sub Action"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 7
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Additional Information"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 8
                    .ColumnEdit = riMemoEdit
                    .OptionsColumn.ReadOnly = True
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Status_Int"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = -1
                    .OptionsColumn.ReadOnly = True
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Under_Change_Status_Int"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = -1
                    .OptionsColumn.ReadOnly = True
                End With
        ElseIf tvwTree Is tvwAccess Then
            ' Access has six columns matching the six values built from each access-log row. The
            ' action integer is turned into text by AccessLogAction before it is stored.
            oCol = tvwTree.Columns.Add()
            DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
            With oCol
                .Caption = "User"
                .OptionsColumn.AllowSort = False
                .VisibleIndex = 0
            End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Date / Time"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 1
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Action"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 2
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Message"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 3
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Portal"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 4
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Project"
                    .OptionsColumn.AllowSort = False
                    .VisibleIndex = 5
                End With
        Else
            ' Properties, Attributes and Formats share Name, Value, hidden Preview and hidden Tag.
            ' This makes Value column 1 for the double-click copy and Tag column 3, where the RFI
            ' links keep their ObjectId.
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Name"
                    .VisibleIndex = 0
                    .OptionsColumn.AllowSort = False
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Value"
                    .VisibleIndex = 1
                    .OptionsColumn.AllowSort = False
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Preview"
                    .VisibleIndex = -1
                    .OptionsColumn.AllowSort = False
                End With
            oCol = tvwTree.Columns.Add()
                DFMcore.DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oCol, False)
                With oCol
                    .Caption = "Tag"
                    .VisibleIndex = -1
                    .OptionsColumn.AllowSort = False
                End With

            tvwTree.PreviewFieldName = "Preview"
        End If
    End Sub

    ''' <summary>
    ''' Raised when the first visible row changes, as it does on scrolling; from then on Resize
    ''' takes 17 pixels off the Value column.
    ''' </summary>
    Private Sub tvwProperties_TopVisibleNodeIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwProperties.TopVisibleNodeIndexChanged
        m_bVScroll = True
    End Sub

    ''' <summary>
    ''' Hit info from the latest mouse-down in Versions. The context-menu handlers read its node for
    ''' the item ID in column 6 and the display name in column 1.
    ''' </summary>
    Private oHitInfoItem As TreeListHitInfo

    ''' <summary>
    ''' Any mouse-down on a row makes it the only focused row. A right click on a row attaches the
    ''' context menu; any other click detaches it, so empty space shows no menu.
    ''' </summary>
    Private Sub tvwVersions_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwVersions.MouseDown
        oHitInfoItem = tvwVersions.CalcHitInfo(New Point(e.X, e.Y))
        If Not oHitInfoItem.Node Is Nothing Then
            tvwVersions.Selection.Clear()
            tvwVersions.FocusedNode = oHitInfoItem.Node
        End If

        If e.Button = MouseButtons.Right AndAlso Not oHitInfoItem Is Nothing AndAlso Not oHitInfoItem.Node Is Nothing Then
            ' Properties is hidden for the row of the item this dialog already shows. With
            ' prompting for an ID turned on, it stays visible, because the handler then lets the
            ' user replace the ID.
            If Not oHeavyItem Is Nothing AndAlso CType(oHitInfoItem.Node.GetValue(6), String) = oHeavyItem.ID AndAlso Not cmnuPromptForGUID.Checked Then
                cmnuProperties.Visible = False
            Else
                cmnuProperties.Visible = True
            End If

            ' The prompt-for-ID menu entry is shown only on the listed machine names.
            Select Case System.Environment.MachineName.ToUpper
                Case "DEVPC-A", "DEV TABLET", "DEVPC-B", "DEV_LAPTOP", "DEVPC-C"
                    'Test/development machine(s).
                    cmnuPromptForGUID.Visible = True
                Case Else
                    cmnuPromptForGUID.Visible = False
            End Select

            tvwVersions.ContextMenu = cmnuPropContextMenu
        Else
            tvwVersions.ContextMenu = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Opens the right-clicked version's default viewable format, or otherwise its default design
    ''' format, in the program the shell associates with the file. It first runs a library-level
    ''' permission check and an under-change lock check.
    ''' </summary>
    Private Sub cmnuView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuView.Click
        Dim sItemCode As String = ""
        Dim sComponent As String
        Dim sViewDetails As String = ""
        Dim sRole As String = ""
        Dim bAllow As Boolean
        Dim oFI As IO.FileInfo
        Dim oHeavyItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = Nothing
        Dim sFileSpec As String = ""
        Try
            ' GetFileShareDefaultYesNo fills sViewDetails and sRole, and the alert shown depends
            ' on which are empty. Both empty means the option was never enabled; an empty role
            ' means it is disabled at a level; the fixed not-found text means the user has no
            ' allowing role; any other role text names the role that is blocked. The whole check
            ' is skipped when the folder item has no Library_ID.
            If oFolderItem3.ParentInfo.Library_ID <> "" AndAlso _
                    oParent.GetFileShareDefaultYesNo("ALLOWALLITEMVERSIONS", sViewDetails, sRole, oFolderItem3.ParentInfo.Library_ID) = False Then
                If sViewDetails = "" AndAlso sRole = "" Then
                    DFMcore.DFM_Core.Functions.ShowAlert("View All Versions has not been enabled by the LANLAREL Administrator.", "View not allowed")
                    Return
                ElseIf sRole = "" Then
                    DFMcore.DFM_Core.Functions.ShowAlert("View All Versions has been disabled by the LANLAREL Administrator (at the " + sViewDetails + " level).", "View has been disabled")
                    Return
                ElseIf sRole = "User not found in specified roles." Then
                    DFMcore.DFM_Core.Functions.ShowAlert("You are not in any of the Roles that allow View All Versions.  Allow by Role is set at the " + sViewDetails + " level.", "View has been disabled")
                    Return
                Else
                    DFMcore.DFM_Core.Functions.ShowAlert("View All Versions has been disabled by the LANLAREL Administrator for User Role " + sRole + " (at the " + sViewDetails + " level).", "View has been disabled")
                    Return
                End If
            End If
            ' Column 6 holds the version's item ID. An empty value ends the handler before any
            ' server call.
            If Not IsNothing(oHitInfoItem.Node) Then sItemCode = CStr(oHitInfoItem.Node.GetValue(6))
            If sItemCode = "" Then Exit Sub

            If cmnuPromptForGUID.Checked Then
                sItemCode = DFMcore.DFM_Core.Functions.ShowInputBox("View Viewable for:", "GarraRio", sItemCode)
                If sItemCode = "" Then Exit Sub
            End If

            Try
                'Get heavy item so we have all the formats.
                oHeavyItem = oParent.Remote.GetItemDetails(sItemCode)
            Catch ex As Exception
                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Heavy Load Item " & CStr(oHitInfoItem.Node.GetValue(1)), oParent.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
            End Try

            ' The item needs at least one of the two default format IDs; when both are empty there
            ' is nothing to open.
            If oHeavyItem.DefaultViewableFormatId = "" AndAlso oHeavyItem.DefaultDesignFormatId = "" Then
                DFMcore.DFM_Core.Functions.ShowAlert("There is not a viewable  format or a design format to view for " + oHeavyItem.DisplayName, "Format not available")
                Exit Sub
            End If

            If oHeavyItem.UnderChangeStatus = "UnderChangeUnavailable" Then
                'Specifically allow the changer to view his changed unavailable document, 
                'and specifically don't allow anyone else to use it until the change is 
                'complete.
                sRole = ""
                ' GetLANLARELCreationInfo returns in its third argument a value that is compared
                ' with UnderChangeEntityId. Only when the two differ is the document blocked.
                ' sRole is then reused as the alert text naming the changer, their non-blank
                ' contact details and the change comment.
                oParent.Remote.GetLANLARELCreationInfo(Nothing, Nothing, sRole)
                If oHeavyItem.UnderChangeEntityId <> sRole Then
                    sRole = "Document '" & oHeavyItem.DisplayName & "' is being changed and has been marked unavailable by " & _
                            oHeavyItem.UnderChangeEntityName & "." & vbCrLf & vbCrLf & "Details:" & vbCrLf & _
                            "-----------" & vbCrLf
                    sRole += "Under Change By: " & oHeavyItem.UnderChangeEntityName & vbCrLf

                    If oHeavyItem.UnderChangeEntityId.Trim <> "" AndAlso oParent.Remote.FunctionalityExists("GetEntity") Then
                        Dim oUnderChangeBy As PelnoRa.DORVODOR_LANLAREL_Entity
                        oUnderChangeBy = oParent.Remote.GetEntity(oHeavyItem.UnderChangeEntityId)
                        If Not oUnderChangeBy Is Nothing Then
                            If oUnderChangeBy.WorkPhone.Trim <> "" Then sRole += "     Work Phone: " & oUnderChangeBy.WorkPhone & vbCrLf
                            If oUnderChangeBy.CellPhone.Trim <> "" Then sRole += "     Mobile Phone: " & oUnderChangeBy.CellPhone & vbCrLf
                            If oUnderChangeBy.Fax.Trim <> "" Then sRole += "     Fax: " & oUnderChangeBy.Fax & vbCrLf
                            If oUnderChangeBy.EmailAddress.Trim <> "" Then sRole += "     email: " & oUnderChangeBy.EmailAddress & vbCrLf
                        End If
                    End If

                    sRole += vbCrLf & "Under Change Comment: " & oHeavyItem.UnderChangeComment

                    Call DFMcore.DFM_Core.Functions.ShowAlert(sRole, oParent.ApplicationName)

                    Exit Sub
                End If
            End If

            'Get rid of any old design files.
            sFileSpec = ""
            ' The parent's Design table is shared state. It is cleared and pointed at this item's
            ' ID before its path is read, and reloaded from Design.xml when that file already
            ' exists there.
            oParent.Tables.Design.ClearAll()
            oParent.Tables.Design.Design_ID = oHeavyItem.ID
            If IO.File.Exists(oParent.Tables.Design.DesignPath & "\Design.xml") Then oParent.FileOps.LoadDesignXML(oHeavyItem.ID)

            ' For the viewable format, DownloadFormat must succeed. ViewableFormat is then read as
            ' a "|"-separated component list for ChooseComponent, and the chosen path is kept only
            ' if the file exists.
            If oHeavyItem.DefaultViewableFormatId <> "" Then
                bAllow = oParent.DownloadFormat(oHeavyItem.DefaultViewableFormatId, oHeavyItem, "Download Viewable for " + oHeavyItem.DisplayName, oParent.Tables.Design.ViewableFormat, oParent.Tables.Design.ViewableFormatHASH, "", 0, False)
                If Not bAllow Then Exit Sub
                sFileSpec = ChooseComponent(oParent.Tables.Design.ViewableFormat)
                oFI = New IO.FileInfo(sFileSpec)
                If oFI.Exists Then sFileSpec = oFI.FullName Else sFileSpec = ""
            ElseIf oHeavyItem.DefaultDesignFormatId <> "" Then
                'On View, get the design format if it isn't already latest and greatest.
                sComponent = ""
                ' The design file name comes from attribute SYS_ATTR172 on the default design
                ' format and falls back to the display name when blank.
                sComponent = oHeavyItem.Formats.Item(oHeavyItem.DefaultDesignFormatId).Attributes.Item("SYS_ATTR172").Value.Trim
                If sComponent = "" Then sComponent = oHeavyItem.DisplayName

                oFI = New IO.FileInfo(System.IO.Path.Combine(oParent.Tables.Design.DesignPath, sComponent))
                ' A local copy is reused only when its GetFileHash result equals SYS_ATTR202. A
                ' copy that does not match is deleted so the download below replaces it.
                If oFI.Exists Then
                    If oHeavyItem.Formats.Item(oHeavyItem.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value.Trim = DFMcore.DFM_Core.Functions.GetFileHash(oFI.FullName) Then
                        sFileSpec = oFI.FullName
                    Else
                        oParent.DeleteROFile(oFI.FullName)
                    End If
                End If
                ' With no reusable copy, the design format is downloaded as a zip, unpacked into
                ' the design folder, and the SYS_ATTR172 name is resolved again. A download
                ' without a .zip extension leaves sFileSpec empty, which leads to the
                ' missing-format alert.
                If sFileSpec.Trim = "" Then
                    bAllow = oParent.DownloadFormat(oHeavyItem.DefaultDesignFormatId, oHeavyItem, "Download Design Format for " + oHeavyItem.DisplayName, oParent.Tables.Design.DesignFormatZip, oParent.Tables.Design.DesignFormatZipHASH, "", 0, False)
                    If Not bAllow Then Exit Sub

                    oFI = New IO.FileInfo(oParent.Tables.Design.DesignPath & "\" & oParent.Tables.Design.DesignFormatZip)
                    If oFI.Exists AndAlso oFI.Extension.ToUpper = ".ZIP" Then
                        DFMcore.DFM_Core.Functions.UnZip(oFI.FullName, oParent.Tables.Design.DesignPath, "")
                        oFI = New IO.FileInfo(System.IO.Path.Combine(oParent.Tables.Design.DesignPath, oHeavyItem.Formats.Item(oHeavyItem.DefaultDesignFormatId).Attributes.Item("SYS_ATTR172").Value.Trim))
                        If oFI.Exists Then sFileSpec = oFI.FullName Else sFileSpec = ""
                    End If
                End If
            End If

            ' Starting a Process with a file name opens it in its associated program. The system
            ' error dialog is enabled only when the file offers no verbs, and any exception from
            ' starting is caught and ignored.
            If sFileSpec <> "" Then
                Try
                    Dim PJ As New System.Diagnostics.Process

                    PJ.StartInfo.FileName = sFileSpec
                    If PJ.StartInfo.Verbs.Length = 0 Then
                        PJ.StartInfo.ErrorDialog = True
                    End If
                    PJ.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    PJ.Start()
                Catch ex As Exception

                End Try
            Else
                DFMcore.DFM_Core.Functions.ShowAlert("The viewable or design format is missing.", oParent.ApplicationName)
            End If
        Catch ex As Exception
            ' Unexpected errors are written to the server's exception log with the calling
            ' assembly's product name and file version. A failure while logging is ignored.
            Try
                Dim vi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly.Location)
                oParent.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex), ex.ToString, "Unhandled exception in cmnuView_Click", vi.ProductName, vi.FileVersion)
            Catch iex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the audit log for the right-clicked version and shows it in a separate
    ''' dlgTransactions window. The Finally block disposes that window on every exit path, including
    ''' the early Exit Sub returns.
    ''' </summary>
    Private Sub cmnuTransactions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuTransactions.Click
        Dim oTransactions As New dlgTransactions
        Dim oAudit As PelnoRa.DORVODOR_LANLAREL_AuditLogCollection = Nothing
        Dim sItemCode As String = ""

        Try
            Try
                If Not IsNothing(oHitInfoItem.Node) Then sItemCode = CStr(oHitInfoItem.Node.GetValue(6))
                If sItemCode = "" Then Exit Sub

                If cmnuPromptForGUID.Checked Then
                    sItemCode = DFMcore.DFM_Core.Functions.ShowInputBox("Get Transactions for:", "GarraRio", sItemCode)
                    If sItemCode = "" Then Exit Sub
                End If

                Try
                    Dim sDORVODORCoreVersionNumber As String = ""
                    Try
                        ' The server version is read only for the unsupported-server message;
                        ' "Unknown" is used if reading it throws.
                        sDORVODORCoreVersionNumber = oParent.Remote.DORVODORCoreVersion
                    Catch ex As Exception
                        sDORVODORCoreVersionNumber = "Unknown"
                    End Try
                    'Get the audit trail.
                    If oParent.Remote.FunctionalityExists("SearchAuditLog") Then
                        oAudit = oParent.Remote.SearchAuditLog(sItemCode)
                    Else
                        Call DFMcore.DFM_Core.Functions.ShowAlert("This LANLAREL server does not support displaying the Transaction Log." & vbCrLf _
                                                           & "DORVODOR Virtual Directory must be '2.2.1310' or later; this server is version '" & sDORVODORCoreVersionNumber & "'.", "GarraRio")
                        Exit Sub
                    End If
                Catch ex As Exception
                    ' After a server error the window is still shown, with oAudit left at Nothing.
                    DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Load Audit Log for " & CStr(oHitInfoItem.Node.GetValue(1)), oParent.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                End Try

                oTransactions.Text = CStr(oHitInfoItem.Node.GetValue(1)) & " [Transaction Log]"
                oTransactions.Icon = Me.Icon
                oTransactions.AuditLog = oAudit
                oTransactions.ShowDialog()
            Catch ex As Exception
                Try
                    Dim vi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly.Location)
                    oParent.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex), ex.ToString, "Unhandled exception in cmnuTransactions_Click", vi.ProductName, vi.FileVersion)
                Catch iex As Exception
                End Try
            End Try
        Finally
            oTransactions.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens a second dlgItemProperties for the right-clicked version. It fetches that version's
    ''' heavy item and version list from the server and passes on this dialog's parent and icon.
    ''' </summary>
    Private Sub cmnuProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuProperties.Click
        Dim oItemPropersToShow As New dlgItemProperties
        Dim oItemVersions As PelnoRa.DORVODOR_LANLAREL_ItemList = Nothing
        Dim sItemCode As String = ""
        Dim oHeavyItem As New PelnoRa.DORVODOR_LANLAREL_Item_Heavy
        Dim oFolderItem3 As New PelnoRa.DORVODOR_LANLAREL_FolderItem3

        Try
            Try
                If Not IsNothing(oHitInfoItem.Node) Then sItemCode = CStr(oHitInfoItem.Node.GetValue(6))
                If sItemCode = "" Then Exit Sub

                If cmnuPromptForGUID.Checked Then
                    sItemCode = DFMcore.DFM_Core.Functions.ShowInputBox("Get Item Properties for:", "GarraRio", sItemCode)
                    If sItemCode = "" Then Exit Sub
                End If

                Try
                    'Get the item.
                    oHeavyItem = Nothing
                    oHeavyItem = oParent.Remote.GetItemDetails(sItemCode)
                    oItemVersions = oParent.Remote.GetAllItemVersions(sItemCode)
                Catch ex As Exception
                    DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Heavy Load Item " & CStr(oHitInfoItem.Node.GetValue(1)), oParent.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                End Try

                oItemPropersToShow.Item = oHeavyItem
                oItemPropersToShow.ItemList = oItemVersions
                oItemPropersToShow.ParentClass = oParent
                oItemPropersToShow.Icon = Me.Icon
                ' If the heavy load failed, the nested dialog gets a FolderItem3 holding only the
                ' ID and the row's display name, so its Load takes the branches for a missing
                ' heavy item. Otherwise the parent converts the heavy item into a folder item.
                If oHeavyItem Is Nothing Then
                    oFolderItem3.ID = sItemCode
                    oFolderItem3.DisplayName = CStr(oHitInfoItem.Node.GetValue(1))
                Else
                    oFolderItem3 = oParent.HeavyItemToFolderItem3(oHeavyItem)
                End If
                oItemPropersToShow.FolderItem = oFolderItem3
                oItemPropersToShow.ShowDialog()
            Catch ex As Exception
                Try
                    Dim vi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly.Location)
                    oParent.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex), ex.ToString, "Unhandled exception in cmnuProperties_Click", vi.ProductName, vi.FileVersion)
                Catch iex As Exception
                End Try
            End Try
        Finally
            If Not oItemPropersToShow Is Nothing Then oItemPropersToShow.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the Defaults or Offline row the first time it is focused while it has no children; the
    ''' Nodes.Count check stops a second fill once children exist.
    ''' </summary>
    Private Sub tvwProperties_FocusedNodeChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles tvwProperties.FocusedNodeChanged
        'If a node is on the "Defaults" or "Offline" single line, create child entries for the different default settings too.
        'And summary levels.
        Dim ParentNode As TreeListNode
        If e.Node.GetDisplayText(0) = "Defaults" AndAlso e.Node.Nodes.Count = 0 Then
            ' Defaults are fetched for each non-empty parent level in turn: Folder, Project,
            ' Owner, Company, then Library. Each level is queried for two categories,
            ' DFM_FILESHARING then DFM_GATEWAYPROCESSOR, and a group row is added only when a call
            ' returns name-value pairs. The Project level is keyed by ParentInfo.Product_ID.
            If oParent.Remote.FunctionalityExists("GetDefaults") Then
                Dim defaults As PelnoRa.DORVODOR_LANLAREL_Defaults

                'Summary levels
                ''Folder
                If oFolderItem3.ParentInfo.Folder_ID <> "" Then
                    defaults = oParent.Remote.GetDefaults(oFolderItem3.ParentInfo.Folder_ID, "Folder", "DFM_FILESHARING")
                    If defaults.NameValues.Count > 0 Then
                        ParentNode = tvwProperties.AppendNode(New Object() {"Folder - File Sharing", ""}, e.Node)
                        For Each oNV As PelnoRa.DORVODOR_LANLAREL_NameValue In defaults.NameValues
                            tvwProperties.AppendNode(New Object() {oNV.Name, oNV.Value}, ParentNode)
                        Next
                    End If

                    defaults = oParent.Remote.GetDefaults(oFolderItem3.ParentInfo.Folder_ID, "Folder", "DFM_GATEWAYPROCESSOR")
                    If defaults.NameValues.Count > 0 Then
                        ParentNode = tvwProperties.AppendNode(New Object() {"Folder - Gateway Processor", ""}, e.Node)
                        For Each oNV As PelnoRa.DORVODOR_LANLAREL_NameValue In defaults.NameValues
                            tvwProperties.AppendNode(New Object() {oNV.Name, oNV.Value}, ParentNode)
                        Next
                    End If
                End If

                ''Project
                If oFolderItem3.ParentInfo.Product_ID <> "" Then
                    defaults = oParent.Remote.GetDefaults(oFolderItem3.ParentInfo.Product_ID, "Project", "DFM_FILESHARING")
                    If defaults.NameValues.Count > 0 Then
                        ParentNode = tvwProperties.AppendNode(New Object() {"Project - File Sharing", ""}, e.Node)
                        For Each oNV As PelnoRa.DORVODOR_LANLAREL_NameValue In defaults.NameValues
                            tvwProperties.AppendNode(New Object() {oNV.Name, oNV.Value}, ParentNode)
                        Next
                    End If

                    defaults = oParent.Remote.GetDefaults(oFolderItem3.ParentInfo.Product_ID, "Project", "DFM_GATEWAYPROCESSOR")
                    If defaults.NameValues.Count > 0 Then
                        ParentNode = tvwProperties.AppendNode(New Object() {"Project - Gateway Processor", ""}, e.Node)
                        For Each oNV As PelnoRa.DORVODOR_LANLAREL_NameValue In defaults.NameValues
                            tvwProperties.AppendNode(New Object() {oNV.Name, oNV.Value}, ParentNode)
                        Next
                    End If
                End If

                ''Owner
                If oFolderItem3.ParentInfo.Owner_ID <> "" Then
                    defaults = oParent.Remote.GetDefaults(oFolderItem3.ParentInfo.Owner_ID, "Owner", "DFM_FILESHARING")
                    If defaults.NameValues.Count > 0 Then
                        ParentNode = tvwProperties.AppendNode(New Object() {"Owner - File Sharing", ""}, e.Node)
                        For Each oNV As PelnoRa.DORVODOR_LANLAREL_NameValue In defaults.NameValues
                            tvwProperties.AppendNode(New Object() {oNV.Name, oNV.Value}, ParentNode)
                        Next
                    End If

                    defaults = oParent.Remote.GetDefaults(oFolderItem3.ParentInfo.Owner_ID, "Owner", "DFM_GATEWAYPROCESSOR")
                    If defaults.NameValues.Count > 0 Then
                        ParentNode = tvwProperties.AppendNode(New Object() {"Owner - Gateway Processor", ""}, e.Node)
                        For Each oNV As PelnoRa.DORVODOR_LANLAREL_NameValue In defaults.NameValues
                            tvwProperties.AppendNode(New Object() {oNV.Name, oNV.Value}, ParentNode)
                        Next
                    End If
                End If

                ''Company
                If oFolderItem3.ParentInfo.Company_ID <> "" Then
                    defaults = oParent.Remote.GetDefaults(oFolderItem3.ParentInfo.Company_ID, "Company", "DFM_FILESHARING")
                    If defaults.NameValues.Count > 0 Then
                        ParentNode = tvwProperties.AppendNode(New Object() {"Company - File Sharing", ""}, e.Node)
                        For Each oNV As PelnoRa.DORVODOR_LANLAREL_NameValue In defaults.NameValues
                            tvwProperties.AppendNode(New Object() {oNV.Name, oNV.Value}, ParentNode)
                        Next
                    End If

                    defaults = oParent.Remote.GetDefaults(oFolderItem3.ParentInfo.Company_ID, "Company", "DFM_GATEWAYPROCESSOR")
                    If defaults.NameValues.Count > 0 Then
                        ParentNode = tvwProperties.AppendNode(New Object() {"Company - Gateway Processor", ""}, e.Node)
                        For Each oNV As PelnoRa.DORVODOR_LANLAREL_NameValue In defaults.NameValues
                            tvwProperties.AppendNode(New Object() {oNV.Name, oNV.Value}, ParentNode)
                        Next
                    End If
                End If

                ''Library
                If oFolderItem3.ParentInfo.Library_ID <> "" Then
                    defaults = oParent.Remote.GetDefaults(oFolderItem3.ParentInfo.Library_ID, "Library", "DFM_FILESHARING")
                    If defaults.NameValues.Count > 0 Then
                        ParentNode = tvwProperties.AppendNode(New Object() {"Library - File Sharing", ""}, e.Node)
                        For Each oNV As PelnoRa.DORVODOR_LANLAREL_NameValue In defaults.NameValues
                            tvwProperties.AppendNode(New Object() {oNV.Name, oNV.Value}, ParentNode)
                        Next
                    End If

                    defaults = oParent.Remote.GetDefaults(oFolderItem3.ParentInfo.Library_ID, "Library", "DFM_GATEWAYPROCESSOR")
                    If defaults.NameValues.Count > 0 Then
                        ParentNode = tvwProperties.AppendNode(New Object() {"Library - Gateway Processor", ""}, e.Node)
                        For Each oNV As PelnoRa.DORVODOR_LANLAREL_NameValue In defaults.NameValues
                            tvwProperties.AppendNode(New Object() {oNV.Name, oNV.Value}, ParentNode)
                        Next
                    End If
                End If
            End If

            e.Node.Expanded = True
        ElseIf e.Node.GetDisplayText(0) = "Offline" AndAlso e.Node.Nodes.Count = 0 Then
            ' Design_ID is assigned before DesignPath and Design.xml are read, so the parent's
            ' shared Design table now refers to this document rather than whatever it held before.
            If oParent.Online Then
                oParent.Tables.Design.Design_ID = oFolderItem3.ID
            Else
                oParent.Tables.Design.Design_ID = oOfflineItem.Design_ID
            End If
            If IO.File.Exists(DFMcore.DFM_Core.Functions.CombinePath(oParent.Tables.Design.DesignPath, "Design.xml")) Then
                ' Each format path and the thumbnail row are added only when non-blank; Status and
                ' Path rows are always added in this branch.
                oParent.FileOps.LoadDesignXML(oParent.Tables.Design.Design_ID)
                If oParent.Tables.Design.DesignFormatFullPath.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Design Format", _
                                    oParent.Tables.Design.DesignFormatFullPath}, e.Node)
                If oParent.Tables.Design.ViewableFormat.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Viewable Format", _
                                                    oParent.Tables.Design.ViewableFormat}, e.Node)
                If oParent.Tables.Design.PrintableFormat.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Printable Format", _
                                                    oParent.Tables.Design.PrintableFormat}, e.Node)
                If oParent.Tables.Design.MarkupFormat.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Markup Format", _
                                                    oParent.Tables.Design.MarkupFormat}, e.Node)
                If oParent.Tables.Design.Thumbnail_FileName.Trim <> "" Then tvwProperties.AppendNode(New Object() {"Thumbnail", _
                                                    oParent.Tables.Design.Thumbnail_FileName}, e.Node)
                tvwProperties.AppendNode(New Object() {"Status", _
                                    oParent.Tables.Design.Design_Status}, e.Node)
                tvwProperties.AppendNode(New Object() {"Path", _
                                    oParent.Tables.Design.DesignPath}, e.Node)
            Else
                tvwProperties.AppendNode(New Object() {"There is no offline content for this document", ""}, e.Node)
            End If
            e.Node.Expanded = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the Value column (index 1) of the row under the mouse to the clipboard and confirms
    ''' with an alert. Rows whose value is empty, such as Defaults, copy nothing.
    ''' </summary>
    Private Sub tvwProperties_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwProperties.DoubleClick, tvwFormats.DoubleClick, tvwAttributes.DoubleClick
        Try
            If TypeOf sender Is DevExpress.XtraTreeList.TreeList Then
                Dim oTree As DevExpress.XtraTreeList.TreeList = DirectCast(sender, DevExpress.XtraTreeList.TreeList)
                ' DoubleClick carries no location, so the hit test uses the current mouse position
                ' converted to the tree's client coordinates.
                Dim thi As DevExpress.XtraTreeList.TreeListHitInfo = oTree.CalcHitInfo(oTree.PointToClient(Control.MousePosition))
                If Not thi.Node Is Nothing Then
                    Dim sCopyText As String = CStr(thi.Node.GetValue(1))
                    If sCopyText.Length = 0 Then Exit Sub
                    My.Computer.Clipboard.SetText(sCopyText)
                    Call DFMcore.DFM_Core.Functions.ShowAlert("Value '" & sCopyText & "' was copied to the clipboard.", "GarraRio")
                End If
            End If
        Catch ex As Exception
            Try
                Dim vi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly.Location)
                oParent.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex), ex.ToString, "Unhandled exception in tvwProperties_DoubleClick", vi.ProductName, vi.FileVersion)
            Catch iex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Lists the folders that contain the right-clicked version, one per line as "name - (status)".
    ''' When there are none, the item is loaded again to show its name, version and revision; if
    ''' that load fails, a shorter message is shown.
    ''' </summary>
    Private Sub cmnuWhereUsed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuWhereUsed.Click
        Dim oFolders As PelnoRa.DORVODOR_LANLAREL_FolderList
        Dim sItemCode As String = ""
        Dim sOutString As String = ""

        If Not IsNothing(oHitInfoItem.Node) Then sItemCode = CStr(oHitInfoItem.Node.GetValue(6))
        If sItemCode = "" Then Exit Sub

        If cmnuPromptForGUID.Checked Then
            sItemCode = DFMcore.DFM_Core.Functions.ShowInputBox("Where Used for:", "GarraRio", sItemCode)
            If sItemCode = "" Then Exit Sub
        End If

        'Get the folders.
        oFolders = oParent.Remote.GetItemWhereUsed2(sItemCode)

        If oFolders.Count > 0 Then
            For Each oFI As PelnoRa.DORVODOR_LANLAREL_FolderList_Row In oFolders
                sOutString = sOutString & oFI.Display_Name & " - (" & DFMcore.DFM_Core.Functions.FormatConstantStatus(oFI.Status) & ")" & vbCrLf
            Next
            Call DFMcore.DFM_Core.Functions.ShowAlert(sOutString, "Where Used of " & CStr(oHitInfoItem.Node.GetValue(1)))
        Else
            'Doc is not in any folders.  Doesn't know where it's "really" used.
            Try
                Dim oHeavy As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = oParent.Remote.GetItemDetails(sItemCode)
                DFMcore.DFM_Core.Functions.ShowAlert(oHeavy.DisplayName & vbCrLf & _
                                "Version: " & oHeavy.Version & vbCrLf & _
                                "Revision: " & oHeavy.Revision & vbCrLf & vbCrLf & _
                                "This document is currently not in any folders.", oParent.ApplicationName)
            Catch ex As Exception
                DFMcore.DFM_Core.Functions.ShowAlert("This document is currently not in any folders.", oParent.ApplicationName)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Toggles whether the menu handlers and lazy tabs ask for an ID before querying; the current
    ''' ID is passed to the input box.
    ''' </summary>
    Private Sub cmnuPromptForGUID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuPromptForGUID.Click
        cmnuPromptForGUID.Checked = Not cmnuPromptForGUID.Checked
    End Sub 'cmnuPromptForGUID_Click()

    Private Sub tabProperties_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabProperties.SelectedIndexChanged
        ' Tabs 0 to 3 are filled in Load and only have their columns refitted here, with the same
        ' fixed widths Load applies. Tabs 4 to 6 load from the server the first time they are
        ' selected.
        Select Case tabProperties.SelectedIndex
            Case 0 'Attributes
                tvwAttributes.BestFitColumns()
            Case 1 'Properties
                tvwProperties.BestFitColumns()
                tvwProperties.Columns(0).Width = 160
            Case 2 'Versions
                tvwVersions.BestFitColumns()
                tvwVersions.Columns(0).Width = 7
            Case 3 'Formats
                tvwFormats.BestFitColumns()
            Case 4 'Transactions
                ' Keyed by the folder item's ID. An empty ID or an emptied prompt exits the Try,
                ' and its Finally still marks the tab done and restores the cursor. In offline
                ' mode a single notice row is added instead.
                If Not m_DoneTransactions Then
                    Try
                        If oParent.Online Then
                            Me.Cursor = Cursors.WaitCursor
                            Dim sItemCode As String = oFolderItem3.ID
                            Dim oTransactions As PelnoRa.DORVODOR_LANLAREL_AuditLogCollection = Nothing
                            If sItemCode = "" Then Exit Try

                            If cmnuPromptForGUID.Checked Then
                                sItemCode = DFMcore.DFM_Core.Functions.ShowInputBox("Get Transactions for:", oParent.ApplicationName, sItemCode)
                                If sItemCode = "" Then Exit Try
                            End If

                            Try
                                Dim sDORVODORCoreVersionNumber As String = ""
                                Try
                                    sDORVODORCoreVersionNumber = oParent.Remote.DORVODORCoreVersion
                                Catch exCore As Exception
                                    sDORVODORCoreVersionNumber = "Unknown"
                                End Try
                                'Get the audit trail.
                                If oParent.Remote.FunctionalityExists("SearchAuditLog") Then
                                    oTransactions = oParent.Remote.SearchAuditLog(sItemCode)
                                Else
                                    Call DFMcore.DFM_Core.Functions.ShowAlert("This LANLAREL server does not support displaying the Transaction Log." & vbCrLf _
                                                       & "DORVODOR Virtual Directory must be '2.2.1310' or later; this server is version '" & sDORVODORCoreVersionNumber & "'.", oParent.ApplicationName)
                                    ' Exit Sub still runs the outer Finally, so the tab is marked
                                    ' done and the cursor is restored.
                                    Exit Sub
                                End If
                            Catch exx As Exception
                                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Load Audit Log for " & oFolderItem3.DisplayName, oParent.DFMex.FormatMessage(exx.Message), exx.ToString, True, 0, False)
                            End Try

                            ' A server error leaves oTransactions at Nothing and ends the load
                            ' with an empty tree.
                            If oTransactions Is Nothing Then Exit Try
                            tvwTransactions.BeginUnboundLoad()
                            For Each oTLEntry As PelnoRa.DORVODOR_LANLAREL_AuditLogEntry In oTransactions
                                tvwTransactions.AppendNode(New Object() {oTLEntry.EntityDisplayName, _
                                    oTLEntry.AuditDateTime, oTLEntry.AuditAction_DisplayName, _
                                    oTLEntry.AuditSubAction_DisplayName, _
                                    oTLEntry.Message}, -1)
                            Next
                            tvwTransactions.EndUnboundLoad()
                            tvwTransactions.BestFitColumns()
                        Else
                            tvwTransactions.AppendNode(New Object() {"Transaction log is not available offline"}, -1)
                        End If
                    Finally
                        m_DoneTransactions = True
                        Me.Cursor = Cursors.Default
                    End Try
                End If
            Case 5 'Access
                If Not m_DoneAccess Then
                    Try
                        If oParent.Online Then
                            Me.Cursor = Cursors.WaitCursor
                            Dim sItemCode As String = oFolderItem3.ID
                            Dim AccessLog As DataSet = Nothing
                            If sItemCode = "" Then Exit Try

                            If cmnuPromptForGUID.Checked Then
                                sItemCode = DFMcore.DFM_Core.Functions.ShowInputBox("Get Access Log for:", oParent.ApplicationName, sItemCode)
                                If sItemCode = "" Then Exit Try
                            End If

                            Try
                                Dim sDORVODORCoreVersionNumber As String = ""
                                Try
                                    sDORVODORCoreVersionNumber = oParent.Remote.DORVODORCoreVersion
                                Catch exCore As Exception
                                    sDORVODORCoreVersionNumber = "Unknown"
                                End Try
                                'Get the access log.
                                If oParent.Remote.FunctionalityExists("GetLANLARELAccessLogByItem") Then
                                    ' The access log is read from the DataSet table named "Table";
                                    ' "None" is passed as the second argument.
                                    AccessLog = oParent.Remote.GetLANLARELAccessLogByItem(sItemCode, "None")
                                Else
                                    Call DFMcore.DFM_Core.Functions.ShowAlert("This LANLAREL server does not support displaying the Access Log." & vbCrLf _
                                                       & "DORVODOR Virtual Directory must be '2.6.2700' or later; this server is version '" & sDORVODORCoreVersionNumber & "'.", oParent.ApplicationName)
                                    Exit Sub
                                End If
                            Catch exx As Exception
                                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Load Access Log for " & oFolderItem3.DisplayName, oParent.DFMex.FormatMessage(exx.Message), Now.ToString & vbCrLf & exx.ToString, True, 0, True)
                            End Try

                            If AccessLog Is Nothing Then Exit Try
                            tvwAccess.BeginUnboundLoad()
                            ' Each access row is read by column name through the Database helpers,
                            ' and the Audit_Action integer is translated by AccessLogAction.
                            For Each TruRow As DataRow In AccessLog.Tables("Table").Rows
                                tvwAccess.AppendNode(New Object() {DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Entity_Display_Name"), _
                                    DFMcore.DFM_Core.Functions.Database.GetDateFieldFromRow(TruRow, "Audit_DateTime"), _
                                    AccessLogAction(DFMcore.DFM_Core.Functions.Database.GetIntegerFieldFromRow(TruRow, "Audit_Action")), _
                                    DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Message"), _
                                    DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Portal_Display_Name"), _
                                    DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Product_Display_Name")}, _
                                    -1)
                            Next
                            tvwAccess.EndUnboundLoad()
                            tvwAccess.BestFitColumns()
                        Else
                            tvwAccess.AppendNode(New Object() {"Access log is not available offline"}, -1)
                        End If
                    Catch
                        ' Rethrowing keeps the exception, and the Finally still marks the tab done
                        ' and restores the cursor.
                        Throw
                    Finally
                        m_DoneAccess = True
                        Me.Cursor = Cursors.Default
                    End Try
                End If
            Case 6 'History
                If Not m_DoneHistory Then
                    Try
                        If oParent.Online Then
                            Me.Cursor = Cursors.WaitCursor
                            ' History is keyed by SourceItemId rather than ID, unlike Transactions
                            ' and Access, and requests the CreateAndEdits log.
                            Dim sItemCode As String = oFolderItem3.SourceItemId
                            Dim History As DataSet = Nothing
                            If sItemCode = "" Then Exit Try

                            If cmnuPromptForGUID.Checked Then
                                sItemCode = DFMcore.DFM_Core.Functions.ShowInputBox("Get History for:", oParent.ApplicationName, sItemCode)
                                If sItemCode = "" Then Exit Try
                            End If

                            Try
                                Dim sDORVODORCoreVersionNumber As String = ""
                                Try
                                    sDORVODORCoreVersionNumber = oParent.Remote.DORVODORCoreVersion
                                Catch exCore As Exception
                                    sDORVODORCoreVersionNumber = "Unknown"
                                End Try
                                'Get the audit trail.
                                If oParent.Remote.FunctionalityExists("GetLANLARELEnhancedAuditLog") Then
                                    History = oParent.Remote.GetLANLARELEnhancedAuditLog(sItemCode, "CreateAndEdits")
                                Else
                                    Call DFMcore.DFM_Core.Functions.ShowAlert("This LANLAREL server does not support displaying the History Log." & vbCrLf _
                                                       & "DORVODOR Virtual Directory must be '2.6.2601' or later; this server is version '" & sDORVODORCoreVersionNumber & "'.", oParent.ApplicationName)
                                    Exit Sub
                                End If
                            Catch exx As Exception
                                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Load Audit Log for " & oFolderItem3.DisplayName, oParent.DFMex.FormatMessage(exx.Message), Now.ToString & vbCrLf & exx.ToString, True, 0, True)
                            End Try

                            If History Is Nothing Then Exit Try
                            tvwHistory.BeginUnboundLoad()
                            ' Eleven values per row: nine visible text and date fields, then
                            ' Status and Under_Change_Status as integers for the hidden columns
                            ' used by the colouring.
                            For Each TruRow As DataRow In History.Tables("Table").Rows
                                tvwHistory.AppendNode(New Object() { _
                                   DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Entity_Name"), _
                                   DFMcore.DFM_Core.Functions.Database.GetDateFieldFromRow(TruRow, "Audit_DateTime"), _
                                   DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Document_Name"), _
                                   DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Status_Text"), _
                                   DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Version"), _
                                   DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Revision"), _
                                   DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Audit_Action_Text"), _
                                   DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Audit_SubAction_Text"), _
                                   DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(TruRow, "Message"), _
                                   DFMcore.DFM_Core.Functions.Database.GetIntegerFieldFromRow(TruRow, "Status"), _
                                   DFMcore.DFM_Core.Functions.Database.GetIntegerFieldFromRow(TruRow, "Under_Change_Status")}, _
                                   -1)
                            Next
                            tvwHistory.EndUnboundLoad()
                            tvwHistory.BestFitColumns()
                        Else
                            tvwHistory.AppendNode(New Object() {"History log is not available offline"}, -1)
                        End If
                    Catch
                        Throw
                    Finally
                        m_DoneHistory = True
                        Me.Cursor = Cursors.Default
                    End Try
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Colours each History cell from the row's hidden integers: status 2 black, 1 blue, 16 or 32
    ''' red, 4 or 8 gray, anything else black. The under-change check runs second and overrides that
    ''' colour, so a row with status 1 and under-change 2 is drawn red, not blue.
    ''' </summary>
    Private Sub tvwHistory_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles tvwHistory.CustomDrawNodeCell
        Dim iStatusInt As Integer = CType(e.Node.GetValue("Status_Int"), Integer)
        Dim iUnderChangeStatusInt As Integer = CType(e.Node.GetValue("Under_Change_Status_Int"), Integer)

        Select Case iStatusInt
            Case 2
                'Available
                e.Appearance.ForeColor = Color.Black
            Case 1
                'Latest Version
                e.Appearance.ForeColor = Color.Blue
            Case 16, 32
                'In RFI, Unavailable
                e.Appearance.ForeColor = Color.Red
            Case 4, 8
                'In Review, Awaiting Latest Version
                e.Appearance.ForeColor = Color.Gray
            Case Else
                e.Appearance.ForeColor = Color.Black
        End Select

        Select Case iUnderChangeStatusInt
            Case 1
                'Under Change
                e.Appearance.ForeColor = Color.Red
            Case 2
                'Under Change Unavailable
                e.Appearance.ForeColor = Color.Red
        End Select
    End Sub
#Region " Subroutines and Functions "
    ''' <summary>
    ''' Turns a "|"-separated list of component paths into one path. An empty string gives empty. A
    ''' single entry is returned unchanged when it already contains DesignPath, and is otherwise
    ''' combined with it. Several entries open a chooser, and cancelling returns empty. For example,
    ''' "a.pdf|b.pdf" lists both names, and choosing b.pdf returns DesignPath combined with b.pdf.
    ''' </summary>
    Private Function ChooseComponent(ByVal sFormatString As String) As String
        Dim iReturn As Integer = -1
        Dim sComponents() As String

        If sFormatString.Trim = "" Then Return ""
        sComponents = Split(sFormatString, "|")

        If sComponents.Length > 1 Then
            Dim dlgCompChooser As New DFMcore.dlgListChooser
            Dim iCounter As Integer

            dlgCompChooser.Text = "Components"
            dlgCompChooser.lblListTitle.Text = "Choose a Component to Open"
            For iCounter = 0 To sComponents.Length - 1
                ' Only the text after the last backslash is listed. The list keeps the order of
                ' sComponents, so SelectedIndex indexes that array directly.
                dlgCompChooser.lstList.Items.Add(sComponents(iCounter).Substring(sComponents(iCounter).LastIndexOf("\") + 1))
            Next

            If dlgCompChooser.ShowDialog = Windows.Forms.DialogResult.OK Then
                iReturn = dlgCompChooser.lstList.SelectedIndex
                dlgCompChooser.Dispose()
                If sComponents(iReturn).IndexOf(oParent.Tables.Design.DesignPath) > -1 Then
                    Return sComponents(iReturn)
                Else
                    Return System.IO.Path.Combine(oParent.Tables.Design.DesignPath, sComponents(iReturn))
                End If
            Else
                dlgCompChooser.Dispose()
                Return ""
            End If
        Else
            If sFormatString.IndexOf(oParent.Tables.Design.DesignPath) > -1 Then
                Return sFormatString
            Else
                Return System.IO.Path.Combine(oParent.Tables.Design.DesignPath, sFormatString)
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps an Audit_Action value to a label: 8, 16, 32, 64 and 128 each have their own label, so
    ''' 16 becomes Download. Any other value, including 0, becomes Unknown.
    ''' </summary>
    Private Function AccessLogAction(ByVal iAuditAction As Integer) As String
        Select Case iAuditAction
            Case 8
                Return "View"
            Case 16
                Return "Download"
            Case 32
                Return "Instant Print"
            Case 64
                Return "Takeoff"
            Case 128
                Return "DFM Download"
            Case Else
                Return "Unknown"
        End Select
    End Function
#End Region

End Class
