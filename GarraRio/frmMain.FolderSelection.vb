' Refreshes the item list whenever a folder gains focus in the folder tree, loading either from a
' remote service or from the locally stored design index, depending on which mode menu item is
' checked. In remote mode the handler first fills group folders on demand. It then fetches folder
' contents through the newest retrieval call the server supports and, when needed, fetches links
' and stores them in the design index. Items are filtered by status, release/expire date and
' source. Link child nodes, pending items and locally edited designs are added, and missing
' thumbnails are downloaded. In local mode it reads folder contents and links from
' oDFM.Tables.DesignIndex, appending non-edited documents first and edited ones second so edits
' can nest under their previous version. Progress text goes to m_frmConnecting when that form
' exists and to staStatus otherwise; the handler ends by focusing the item named by
' sCommandItemID, and the wait cursor is reset in the Finally block.
Imports System.IO
Imports DFMcore
Imports GarviTo.DFM_Settings
Imports PelnoRa

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs whenever tvwFolders moves focus; e.Node is the newly focused node and e.OldNode the
    ''' previous one. All work runs inside the event handler, so status labels are repainted with
    ''' explicit Refresh calls, because the form does not repaint on its own until the handler
    ''' returns.
    ''' </summary>
    Private Sub tvwFolders_FocusedNodeChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles tvwFolders.FocusedNodeChanged
        ' Starts as an empty list rather than Nothing, so the bold-marking test works even when no
        ' design-index list is fetched; GetDocumentList results replace it later.
        Dim oDocumentList As New DFMcore.DFM_ListDesign
        ' -1 is the parent ID passed to AppendNode for a root-level node; it is overwritten with a
        ' node ID when an edited design's previous version is already in the list.
        Dim iNodeID As Integer = -1
        Dim iDocumentCount As Integer = 0
        ' One-based position shown in the "Processing Document n of m" messages; it is reset to 1
        ' before the thumbnail pass.
        Dim iItemNumber As Integer = 1
        Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        ' Starts True and turns False once any folder item needs links; only the False state
        ' triggers the link request.
        Dim bExecuteGetFolderContents As Boolean
        Dim sParts() As String
        Dim iParentFolderID As Integer
        Dim oProductInfo As PelnoRa.DORVODOR_LANLAREL_ProductInfo
        Dim oFolderTree As PelnoRa.DORVODOR_LANLAREL_FolderTree
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder
        Dim oChildFolder As PelnoRa.DORVODOR_LANLAREL_Folder
        Dim oFolderContents As PelnoRa.DORVODOR_LANLAREL_FolderItemCollection3
        Dim oFolderContents2 As PelnoRa.DORVODOR_LANLAREL_FolderItemCollection2
        Dim oFolderContents1 As PelnoRa.DORVODOR_LANLAREL_FolderItemCollection
        Dim oFolderItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Dim oLinkList As PelnoRa.DORVODOR_LANLAREL_LinkList
        Dim oLinkInfoRow As PelnoRa.DORVODOR_LANLAREL_LinkInfo
        Dim iIndex As Integer
        Dim oFolderStructure_Row As PelnoRa.DORVODOR_FolderStructure_Row
        Dim oFolderStructure As PelnoRa.DORVODOR_FolderStructure
        Dim oCurrentChildNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim iStartGetAllFolderContentLinks As Integer
        Dim oLinkTable_Row As DFMcore.DFM_TablesLinksRow
        Dim oDesignTableSource_Row As DFMcore.DFM_TablesDocumentsRow
        Dim oDesignTableTarget_Row As DFMcore.DFM_TablesDocumentsRow
        Dim oDesignIndexRow As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Dim sRet As String
        Dim bDisplayFolderItem As Boolean
        Dim oDesignDBrow As GarviTo.DFM_FileSharingDesignRow
        Dim oDocumentContentsNew As DFMcore.DFM_TablesFolderContentsRow
        Dim oThumbnail As Bitmap
        Dim oBmp As Bitmap
        Dim oDesignTableRow As DFMcore.DFM_TablesDocumentsRow
        Dim oDesignList As DFMcore.DFM_List
        Dim oDesignFolderTableRow As DFMcore.DFM_TablesFolderTreeRow
        Dim oLinkNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim oChildLinkNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim oDORVODORLinkRow As DFMcore.DFM_TablesLinksRow
        Dim oGrandChildDocumentsRow As DFMcore.DFM_TablesDocumentsRow
        Dim oLinksTable As DFMcore.DFM_TablesLinks
        Dim oChildLinksTable As DFMcore.DFM_TablesLinks
        Dim oLocalFolder_ItemRow As DFMcore.DFM_ListItem
        Dim oLocalFolder_ItemRowNew As DFMcore.DFM_ListItem
        Dim iLinkIndex As Integer
        Dim iChildLinkIndex As Integer

        Try

            ' Set before any early Exit Sub; the Finally block restores the default cursor on
            ' every exit path, including the Exit Sub statements inside the Try.
            Me.Cursor = Cursors.WaitCursor

            ' The mode is chosen by which menu item is checked; if neither is checked, no list is
            ' loaded and only the sCommandItemID focus step at the end runs.
            If Me.mnuRemote.Checked = True Then

                ' A fresh empty list, so the link checks further down see an empty list rather
                ' than Nothing when no links are requested.
                oLinkList = New PelnoRa.DORVODOR_LANLAREL_LinkList
                bExecuteGetFolderContents = True

                ' There is nothing to load when no node has focus.
                If IsNothing(e.Node) = True Then
                    Exit Sub
                End If

                ' Only nodes whose Folder_Object column holds a DORVODOR_LANLAREL_Folder are
                ' treated as folders; any other node takes the Else branch that just empties the
                ' item list.
                If TypeOf e.Node.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then

                    ' Focusing the same node again leaves tmrNewItems running; moving to another
                    ' folder stops it, and the pending-item step below restarts it if the new
                    ' folder has pending items.
                    If e.OldNode Is e.Node Then
                    Else
                        'changing folder
                        If tmrNewItems.Enabled = True Then
                            tmrNewItems.Stop()
                        End If
                    End If

                    ' The item list is rebuilt from scratch on every focus change.
                    Me.tvwItems.ClearNodes()

                    ' With Medium_Functionality, the three group nodes named below get their child
                    ' folders on first selection rather than up front.
                    If Me.oDFM.Medium_Functionality Then
                        'populate the child folder tree if not completed
                        'status on form
                        If Not m_frmConnecting Is Nothing Then
                            m_frmConnecting.lblStatus.Text = "Processing My Documents"
                            'refresh screen
                            m_frmConnecting.Refresh()
                        Else
                            Me.staStatus.Text = "Processing My Documents"
                            'refresh screen
                            Me.staStatus.Refresh()
                        End If
                        ' The match is on the node's Folder column text, so only group nodes with
                        ' exactly these captions are filled on demand.
                        Select Case e.Node.GetValue("Folder").ToString
                            Case "Company Folders", "Owner Folders", "My Folders"
                                ' A group node that already has children was filled on an earlier
                                ' visit and is not fetched again.
                                If e.Node.HasChildren = False Then
                                    oFolder = CType(e.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)
                                    ' The product info comes from cboProjects.EditValue through
                                    ' CloneObject; its FolderId and ParentInfo are then set from
                                    ' the selected group folder before it is passed to
                                    ' GetProductFolderTree.
                                    oProductInfo = CType(DFM_Core.Functions.Serialization.CloneObject(Me.cboProjects.EditValue), PelnoRa.DORVODOR_LANLAREL_ProductInfo)
                                    oProductInfo.FolderId = oFolder.ID
                                    oProductInfo.ParentInfo = oFolder.ParentInfo
                                    oFolderTree = oDFM.Remote.GetProductFolderTree(oProductInfo)
                                    ' BeginUnboundLoad and EndUnboundLoad bracket the appends, so
                                    ' the tree is updated once after the batch rather than once
                                    ' per node.
                                    tvwFolders.BeginUnboundLoad()
                                    ' A child is attached only when a node keyed by its
                                    ' ParentFolderId already exists, so the returned collection
                                    ' must list parents before their children. For example, with A
                                    ' (parent is the group) listed before B (parent is A), B finds
                                    ' A's new node; with B listed first, B is dropped. Folders
                                    ' with an empty ParentFolderId are skipped.
                                    For Each oChildFolder In oFolderTree
                                        If oChildFolder.ParentFolderId = "" Then
                                        Else
                                            If tvwFolders.FindNodeByKeyID(oChildFolder.ParentFolderId) Is Nothing Then
                                            Else
                                                iParentFolderID = tvwFolders.FindNodeByKeyID(oChildFolder.ParentFolderId).Id
                                                ' The value array fills the tree columns in order:
                                                ' the folder object, its ID (the key that later
                                                ' FindNodeByKeyID calls match against parent IDs),
                                                ' and its display name.
                                                oNode = tvwFolders.AppendNode(New Object() {oChildFolder, oChildFolder.ID, oChildFolder.DisplayName}, iParentFolderID)
                                            End If
                                        End If
                                    Next
                                    tvwFolders.EndUnboundLoad()
                                    ' The group is expanded only if the fetch actually appended
                                    ' child folders.
                                    If e.Node.HasChildren = True Then
                                        e.Node.Expanded = True
                                    End If
                                End If

                        End Select
                    End If

                    'status on form
                    If CType(e.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ParentFolderId <> "" Then

                        'status on form
                        If Not m_frmConnecting Is Nothing Then
                            ' Reached only for folders with a non-empty ParentFolderId; any other
                            ' folder falls to the Else branch that blanks staStatus.
                            m_frmConnecting.lblStatus.Text = "Retrieving Folder Contents"
                            'refresh screen
                            m_frmConnecting.Refresh()
                        Else
                            Me.staStatus.Text = "Retrieving Folder Contents"
                            'refresh screen
                            Me.staStatus.Refresh()
                        End If

                        'get folder contents
                        Try

                            ' Uses the newest contents call the server reports. GetFolderContents3
                            ' is used directly, while version 2 and version 1 results are
                            ' converted into a FolderItemCollection3, so the rest of the method
                            ' handles one shape.
                            If oDFM.Remote.FunctionalityExists("GetFolderContents3") = True Then
                                'IMPORTANT
                                oFolderContents = oDFM.Remote.GetFolderContents3(CType(e.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder))
                            Else
                                oFolderContents = New PelnoRa.DORVODOR_LANLAREL_FolderItemCollection3
                                If oDFM.Remote.FunctionalityExists("GetFolderContents2") = True Then
                                    oFolderContents2 = oDFM.Remote.GetFolderContents2(CType(e.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder))
                                    oDFM.Remote.TransformFolderItemCollection2(oFolderContents2, oFolderContents)
                                Else
                                    oFolderContents1 = oDFM.Remote.GetFolderContents(CType(e.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder))
                                    oDFM.Remote.TransformFolderItemCollection1(oFolderContents1, oFolderContents)
                                End If
                            End If

                            'this saves the last folder selected (even in local mode so it can go directly from local to remote
                            sCommandFolderID = CType(e.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ID
                            ' Reached only after the contents call succeeds, so a failed fetch
                            ' leaves both sCommandFolderID and the saved setting at the previous
                            ' folder.
                            SaveSetting("Garvador DFM", "DFM_LooseFileClient", "LastFolderGUID", sCommandFolderID)

                        Catch ex As Exception
                            ' A contents failure ends the handler after the message; the item list
                            ' was already cleared above, so the user is left with an empty list.
                            DFM_Core.Functions.ShowMessage("Server Error", _
                                                              "Cannot Retrieve the Document List", _
                                                              oDFM.DFMex.FormatMessage(ex.Message), _
                                                              Now.ToString & vbNewLine & ex.ToString, True, 0, True)
                            Exit Sub
                        End Try

                        ' Scans until the first item whose DfmObjectVersion is below 3 or that
                        ' reports HasLinks. For versions 3, 3, 2 with no links, the loop stops at
                        ' the third item. Links are requested only when such an item exists.
                        For Each oFolderItem In oFolderContents
                            If CType(oFolderItem.DfmObjectVersion, Integer) < 3 OrElse oFolderItem.HasLinks = True Then
                                bExecuteGetFolderContents = False
                                Exit For
                            End If
                        Next

                        ' Needs both Best_Functionality and the flag turned False above; otherwise
                        ' oLinkList stays the empty list created at the start.
                        If oDFM.Best_Functionality = True AndAlso bExecuteGetFolderContents = False Then
                            'status on form
                            Try

                                If Not m_frmConnecting Is Nothing Then
                                    m_frmConnecting.lblStatus.Text = "Retrieving Folder Links"
                                    'refresh screen
                                    m_frmConnecting.Refresh()
                                Else
                                    Me.staStatus.Text = "Retrieving Folder Links"
                                    'refresh screen
                                    Me.staStatus.Refresh()
                                End If

                                ' If the server lacks GetAllFolderContentLinks, oLinkList keeps
                                ' its empty initial value, and no links are shown or saved.
                                If oDFM.Remote.FunctionalityExists("GetAllFolderContentLinks") = True Then
                                    iStartGetAllFolderContentLinks = Environment.TickCount
                                    ' Requests the links for the whole folder in one call, passing
                                    ' the "RFI" and False arguments through unchanged.
                                    oLinkList = oDFM.Remote.GetAllFolderContentLinks(CType(e.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder), "RFI", False)
                                    ' An empty result becomes Nothing, and every later link step
                                    ' tests for Nothing first, so an empty answer removes nothing
                                    ' from the design index.
                                    If oLinkList.Count = 0 Then
                                        oLinkList = Nothing
                                    End If

                                End If

                            Catch ex As Exception
                                DFM_Core.Functions.ShowMessage("Server Error", _
                                                                  "Cannot Retrieve the Link List", _
                                                                  oDFM.DFMex.FormatMessage(ex.Message), _
                                                                  Now.ToString & vbNewLine & ex.ToString, True, 0, True)
                                ' A link failure is reported but does not stop the handler: items
                                ' still load, only without link child nodes.
                                oLinkList = Nothing
                            End Try
                        End If

                        If oDFM.Best_Functionality = True Then
                            ' The design-index list used for bold marking is fetched only when the
                            ' index already holds documents.
                            If oDFM.Tables.DesignIndex.Documents.Count > 0 Then
                                'get design files
                                Try
                                    ' iIndex is a flag value passed to GetDocumentList: 0 when
                                    ' ShowAllDocuments is True, and 256 otherwise.
                                    iIndex = 0
                                    If ShowAllDocuments = False Then
                                        'filter
                                        iIndex = iIndex + 256
                                    End If

                                    ' Scoped to the product in the selected folder's ParentInfo;
                                    ' the 0 and empty-string arguments are passed unchanged.
                                    oDocumentList = oDFM.Tables.DesignIndex.Documents.GetDocumentList(iIndex, 0, CType(e.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ParentInfo.Product_ID, "", "")
                                Catch ex As Exception
                                    ' On failure oDocumentList keeps its earlier value, the empty
                                    ' list, so no items are bolded.
                                    DFM_Core.Functions.ShowMessage("Server Error", _
                                               "oDFM.Tables.DesignIndex.GetDesignList", _
                                               oDFM.DFMex.FormatMessage(ex.Message), _
                                               Now.ToString & vbNewLine & ex.ToString, True, 0, True)
                                End Try

                            End If
                        End If

                        'output
                        If Not oFolderContents Is Nothing Then
                            ' Paired with the EndUnboundLoad that follows the local edited
                            ' designs, so every append up to that point is batched.
                            Me.tvwItems.BeginUnboundLoad()
                            ' Counts every returned item, including those the filters below hide,
                            ' while iDocumentCount counts only the displayed ones. The status text
                            ' at the end uses both.
                            iFolderItemCount = oFolderContents.Count

                            'build parent folder structure
                            oFolderStructure = New PelnoRa.DORVODOR_FolderStructure
                            oFolderStructure.ClearAll()
                            Dim oparentNode As DevExpress.XtraTreeList.Nodes.TreeListNode = e.Node
                            oCurrentChildNode = Nothing
                            ' The walk goes from the selected folder up to the first node that
                            ' holds no DORVODOR_LANLAREL_Folder. Each row records the folder, the child it
                            ' was reached from, and its parent, so the rows run from the selected
                            ' folder to the root.
                            While IsNothing(oparentNode) = False AndAlso TypeOf oparentNode.GetValue("Folder_Object") Is PelnoRa.DORVODOR_LANLAREL_Folder
                                oFolderStructure_Row = New PelnoRa.DORVODOR_FolderStructure_Row
                                oFolderStructure_Row.FolderDisplayName = CType(oparentNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName
                                oFolderStructure_Row.FolderID = CType(oparentNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ID
                                ' The selected folder's row gets no child fields, because no node
                                ' has been visited yet. Example: selecting C under B under A,
                                ' where A's parent is not a folder node, gives rows C (child none,
                                ' parent B), B (child C, parent A), and A (child B, parent none).
                                If IsNothing(oCurrentChildNode) = False Then
                                    oFolderStructure_Row.ChildFolderDisplayName = CType(oCurrentChildNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName
                                    oFolderStructure_Row.ChildFolderID = CType(oCurrentChildNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ID
                                End If
                                ' Parent fields are filled only when the parent node itself holds
                                ' a folder, so the topmost folder row has none.
                                If IsNothing(oparentNode.ParentNode) = False AndAlso TypeOf oparentNode.ParentNode.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then
                                    oFolderStructure_Row.ParentFolderDisplayName = CType(oparentNode.ParentNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).DisplayName
                                    oFolderStructure_Row.ParentFolderId = CType(oparentNode.ParentNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder).ID
                                End If
                                oFolderStructure.Add(oFolderStructure_Row)
                                oFolderStructure_Row = Nothing
                                ' Steps upward: the node just recorded becomes the child of the
                                ' next row.
                                oCurrentChildNode = oparentNode
                                oparentNode = oparentNode.ParentNode
                            End While

                            ' Only the walk variables are cleared; oFolderStructure is kept and
                            ' assigned to each item below as the same instance.
                            oFolderStructure_Row = Nothing
                            oCurrentChildNode = Nothing
                            oparentNode = Nothing

                            'save links
                            If Not oLinkList Is Nothing AndAlso oLinkList.Count > 0 Then
                                'load Design Index
                                sRet = oDFM.LoadDesignIndexHelper()
                                ' LoadDesignIndexHelper runs before links are written. A "Cancel"
                                ' answer ends the whole application with End, and a "Delete"
                                ' answer leads to one more call.
                                If sRet = "Cancel" Then
                                    End 'bad design index
                                ElseIf sRet = "Delete" Then
                                    oDFM.LoadDesignIndexHelper()
                                End If

                                'Add new links
                                If Not oLinkList Is Nothing Then
                                    ' Existing links of the folder's items are removed first, so
                                    ' the refetched list replaces them rather than adding
                                    ' duplicates; links of items outside this folder are
                                    ' untouched.
                                    For Each oFolderItem In oFolderContents
                                        oDFM.Tables.DesignIndex.Links.RemoveObjectLinks(oFolderItem.ID)
                                    Next

                                    For Each oLinkInfoRow In oLinkList
                                        ' Each Add has its own Try, so a row the index rejects is
                                        ' skipped without stopping the remaining rows.
                                        Try
                                            oDFM.Tables.DesignIndex.Links.Add(oLinkInfoRow)
                                        Catch ex As Exception
                                        End Try
                                    Next

                                End If

                                'save index
                                oDFM.FileOps.SaveDesignIndexXML()

                            End If

                            ' Each item passes three filters in order: status, then release/expire
                            ' date, then source application. Only the status step can turn
                            ' bDisplayFolderItem on; the later two can only turn it off.
                            For Each oFolderItem In oFolderContents

                                'set parent folder structure
                                oFolderItem.ParentFolders = oFolderStructure

                                'determine to assign a value
                                bDisplayFolderItem = False
                                'status on form
                                If Not m_frmConnecting Is Nothing Then
                                    ' The total shown is the full returned count, hidden items
                                    ' included.
                                    m_frmConnecting.lblStatus.Text = "Processing Document " & iItemNumber.ToString & " of " & oFolderContents.Count.ToString
                                    'refresh screen
                                    m_frmConnecting.Refresh()
                                Else
                                    Me.staStatus.Text = "Processing Document " & iItemNumber.ToString & " of " & oFolderContents.Count.ToString
                                    'refresh screen
                                    Me.staStatus.Refresh()
                                End If

                                ' When the status menu is visible, the user's status menu checks
                                ' decide. UnderChange_Available and UnderChange_Unavailable are
                                ' shown regardless of the checks, and any status not listed stays
                                ' hidden.
                                If Me.mnuStatus.Visible = True Then
                                    'check Support add-ins - Observe Release/Expire Date
                                    Select Case CType(oFolderItem.Status, String)
                                        Case "Active"
                                            If mnuActive.Checked = True Then
                                                bDisplayFolderItem = True
                                            End If
                                        Case "InActive"
                                            If mnuInactive.Checked = True Then
                                                bDisplayFolderItem = True
                                            End If
                                        Case "Draft"
                                            If mnuDraft.Checked = True Then
                                                bDisplayFolderItem = True
                                            End If
                                        Case "Deleted"
                                            If mnuDeleted.Checked = True Then
                                                bDisplayFolderItem = True
                                            End If
                                        Case "UnderChange_Available"
                                            bDisplayFolderItem = True
                                        Case "UnderChange_Unavailable"
                                            bDisplayFolderItem = True
                                    End Select

                                    ' In this branch the date filter applies only when
                                    ' mnuObserveReleaseExpireDate is checked.
                                    If mnuObserveReleaseExpireDate.Checked = True Then
                                        'check release/expire date
                                        Dim iReleaseCheck As Integer
                                        ' An empty ReleaseDate passes. Otherwise the item is held
                                        ' back while Now is on or before the release date; for
                                        ' example, a release date of tomorrow gives iReleaseCheck
                                        ' 0.
                                        If CType(oFolderItem.ReleaseDate, String) <> "" AndAlso Now <= CType(oFolderItem.ReleaseDate, Date) Then
                                            iReleaseCheck = 0
                                        Else
                                            iReleaseCheck = 1
                                        End If
                                        Dim iExpireCheck As Integer
                                        ' An empty ExpireDate passes; once Now reaches the expire
                                        ' date, the check gives 0.
                                        If CType(oFolderItem.ExpireDate, String) <> "" AndAlso Now >= CType(oFolderItem.ExpireDate, Date) Then
                                            iExpireCheck = 0
                                        Else
                                            iExpireCheck = 1
                                        End If
                                        ' The integer And of the two 0/1 checks is nonzero only
                                        ' for 1 And 1, which converts to True; 1 And 0 gives 0 and
                                        ' hides the item.
                                        If iReleaseCheck And iExpireCheck Then
                                            'release/Expire date are good
                                        Else
                                            'release date/expire date prohibit this user from seeing this document
                                            bDisplayFolderItem = False
                                        End If
                                    End If
                                Else
                                    ' Without the status menu, a fixed set applies: only Active,
                                    ' Draft and UnderChange_Available items are shown, and the
                                    ' date check below is applied unconditionally.
                                    Select Case CType(oFolderItem.Status, String)
                                        Case "Active", "Draft", "UnderChange_Available"
                                            bDisplayFolderItem = True
                                    End Select

                                    'check release/expire date
                                    Dim iReleaseCheck As Integer
                                    ' This is the same release/expire test as in the menu branch,
                                    ' but here it runs without any menu condition.
                                    If CType(oFolderItem.ReleaseDate, String) <> "" AndAlso Now <= CType(oFolderItem.ReleaseDate, Date) Then
                                        iReleaseCheck = 0
                                    Else
                                        iReleaseCheck = 1
                                    End If
                                    Dim iExpireCheck As Integer
                                    If CType(oFolderItem.ExpireDate, String) <> "" AndAlso Now >= CType(oFolderItem.ExpireDate, Date) Then
                                        iExpireCheck = 0
                                    Else
                                        iExpireCheck = 1
                                    End If
                                    If iReleaseCheck And iExpireCheck Then
                                        'release/Expire date are good
                                    Else
                                        'release date/expire date prohibit this user from seeing this document
                                        bDisplayFolderItem = False
                                    End If
                                End If

                                ' Items from any source other than "File Sharing" are hidden
                                ' unless ShowAllDocuments is True, overriding the status and date
                                ' results.
                                If ShowAllDocuments = True OrElse CType(oFolderItem.SourceApplication, String) = "File Sharing" Then
                                    'display all items
                                Else
                                    'hiding the dwg/dtl files from garrario alpha
                                    bDisplayFolderItem = False
                                End If

                                If bDisplayFolderItem = True Then
                                    'assign value
                                    Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode
                                    ' A parent of -1 puts the item at root level. The value array
                                    ' fills the item columns in order, starting with the item
                                    ' object and its ID as the key.
                                    node = Me.tvwItems.AppendNode(New Object() {oFolderItem, oFolderItem.ID, oFolderItem.DisplayName, oFolderItem.StatusDisplayName, oFolderItem.Version, oFolderItem.Revision, oFolderItem.SourceApplication, oFolderItem.SourceType}, -1)

                                    DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Item(node)
                                    ' After the images are set, the node's Tag is set to
                                    ' FontStyle.Bold when its ID appears in oDocumentList. By then
                                    ' that list holds either the design-index list fetched above
                                    ' or the empty list it started as.
                                    FormatTreeListNodeThumbnailAndHasImage_Remote_Item(node)

                                    'increment document count
                                    iDocumentCount = iDocumentCount + 1

                                    'check if new or updated record
                                    If Not oDocumentList Is Nothing AndAlso oDocumentList.Count > 0 AndAlso oDocumentList.ContainsID(oFolderItem.ID) = True Then
                                        'assign value
                                        node.Tag = FontStyle.Bold
                                    End If

                                    'add link records
                                    If Not oLinkList Is Nothing Then
                                        ' Every link in the folder-wide list is tested against
                                        ' each shown item; a link becomes a child node of the item
                                        ' whose ID equals its LoadingObjectID.
                                        For Each oLinkInfoRow In oLinkList
                                            ' ExtendedInformation is split on "||" before the ID
                                            ' test. When it is non-empty, the child node uses
                                            ' fields 0, 2, 5, 6, 11 and 12, so such a value is
                                            ' expected to carry at least 13 fields.
                                            sParts = Split(oLinkInfoRow.ExtendedInformation, "||")
                                            If oLinkInfoRow.LoadingObjectID = oFolderItem.ID Then
                                                If oLinkInfoRow.ExtendedInformation = "" Then
                                                    ' With no extended information, the label depends
                                                    ' only on RelationShip: "Child" gives "Linked
                                                    ' Document", and any other value gives "Linked RFI".
                                                    If oLinkInfoRow.RelationShip = "Child" Then
                                                        'append child node 
                                                        Me.tvwItems.AppendNode(New Object() {oLinkInfoRow, oLinkInfoRow.ObjectId, "Linked Document"}, node.Id)
                                                    Else
                                                        'append child node 
                                                        Me.tvwItems.AppendNode(New Object() {oLinkInfoRow, oLinkInfoRow.ObjectId, "Linked RFI"}, node.Id)
                                                    End If
                                                Else
                                                    'append child node 
                                                    Me.tvwItems.AppendNode(New Object() {oLinkInfoRow, oLinkInfoRow.ObjectId, sParts(0), sParts(2), sParts(5), sParts(6), sParts(11), sParts(12)}, node.Id)

                                                End If
                                            End If
                                        Next
                                    End If
                                End If

                                'increment item number
                                iItemNumber = iItemNumber + 1

                            Next
                        End If

                        ' Pending items whose Folder_ID matches this node's Folder_KeyID are shown
                        ' as placeholders. A pending item that is already in the tree, because the
                        ' server listed it, is dropped from the collection instead.
                        If Not oPendingItemCollection Is Nothing Then
                            Dim l As Integer = 1
                            ' The one-based index advances only when a row is kept. Remove shifts
                            ' later rows down: after row 2 of 3 is removed, index 2 holds the
                            ' former row 3 and the Count bound falls to 2.
                            Do While l <= oPendingItemCollection.Count
                                oDesignIndexRow = oPendingItemCollection.Row(l)

                                If CType(oDesignIndexRow.ParentInfo.Folder_ID, String) = CType(e.Node.GetValue("Folder_KeyID"), String) Then

                                    If IsNothing(Me.tvwItems.FindNodeByKeyID(CType(oDesignIndexRow.ID, String))) = True Then

                                        'append child node 
                                        oNode = Me.tvwItems.AppendNode(New Object() {oDesignIndexRow, oDesignIndexRow.ID, oDesignIndexRow.DisplayName, oDesignIndexRow.StatusDisplayName, oDesignIndexRow.Version, oDesignIndexRow.Revision}, -1)

                                        'set image
                                        DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Item(oNode)
                                        ' Pending placeholders get the unknown-file thumbnail and
                                        ' the first ItemHasImages image instead of the remote item
                                        ' formatting used for thumbnails.
                                        oNode.SetValue("Thumbnail", bmpUnknownFile)
                                        ' The first placeholder starts tmrNewItems with TimerState
                                        ' set to WaitingPendingToActive; a timer that is already
                                        ' running is left alone.
                                        oNode.SetValue("HasIcon", DFM_Core.Functions.UI.ItemHasImages.Images(0))

                                        'start pending File change
                                        If tmrNewItems.Enabled = False Then
                                            'pending file change flag
                                            Me.TimerState = ProgramState.WaitingPendingToActive

                                            'start the timer
                                            tmrNewItems.Start()
                                        End If

                                        l = l + 1
                                    Else
                                        'item already found in DORVODOR - remove and refresh the screen
                                        oPendingItemCollection.Remove(oDesignIndexRow)
                                    End If
                                Else
                                    l = l + 1

                                End If

                            Loop

                            ' When every pending row has been removed, the timer is stopped and
                            ' TimerState returns to Idle. A collection that still has rows, even
                            ' rows of other folders, leaves the timer as it was.
                            If oPendingItemCollection.Count = 0 Then
                                If tmrNewItems.Enabled = True Then
                                    tmrNewItems.Stop()
                                    TimerState = ProgramState.Idle
                                End If
                            End If

                        End If

                        'output
                        If oDFM.Tables.DesignIndex.Documents.Count > 0 Then

                            'get LOCAL design files
                            Try
                                ' Local query flags: 1024, plus 256 when ShowAllDocuments is
                                ' False, which gives 1024 or 1280.
                                iIndex = 0
                                iIndex = iIndex + 1024
                                If ShowAllDocuments = False Then
                                    'filter
                                    iIndex = iIndex + 256
                                End If

                                oDocumentList = oDFM.Tables.DesignIndex.Documents.GetDocumentList(iIndex, 0, CType(e.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ParentInfo.Product_ID, "", "")
                                ' Designs with no Design.xml under DesignSpacePath plus their
                                ' relative design path are skipped.
                                For Each oDesignTableRow In oDocumentList
                                    If File.Exists(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(oDesignTableRow.Design_ID) & "\Design.xml") = True Then
                                        ' LoadDesignXML fills oDFM.Tables.Design, and every field
                                        ' read below comes from that table, so each read must
                                        ' follow the load of the same design.
                                        oDFM.FileOps.LoadDesignXML(oDesignTableRow.Design_ID)

                                        ' For the two shared-DWG sources, CleanUpAutoCADShare runs
                                        ' and the XML is loaded again, so the values read below
                                        ' come from the load made after the cleanup.
                                        If oDFM.Tables.Design.Design_Source = "Publish & Share DWG" OrElse oDFM.Tables.Design.Design_Source = "Share DWG" Then
                                            CleanUpAutoCADShare()
                                            oDFM.FileOps.LoadDesignXML(oDesignTableRow.Design_ID)
                                        End If

                                        ' Only designs in "Edit" status become nodes here; Case
                                        ' Else adds nothing.
                                        Select Case oDFM.Tables.Design.Design_Status
                                            Case "Edit"
                                                ' A FolderItem3 is built from the loaded design, so
                                                ' the edit node holds the same object type that the
                                                ' thumbnail pass tests for with TypeOf.
                                                oDesignIndexRow = New PelnoRa.DORVODOR_LANLAREL_FolderItem3
                                                oDesignIndexRow.ID = oDFM.Tables.Design.Design_ID
                                                oDesignIndexRow.DisplayName = oDFM.Tables.Design.Design_Name
                                                oDesignIndexRow.Status = oDFM.Tables.Design.Design_Status
                                                oDesignIndexRow.StatusDisplayName = oDFM.Tables.Design.Design_Status
                                                oDesignIndexRow.Version = oDFM.Tables.Design.Design_Version
                                                oDesignIndexRow.Revision = oDFM.Tables.Design.Design_Revision
                                                oDesignIndexRow.SourceApplication = oDFM.Tables.Design.Design_Type
                                                oDesignIndexRow.SourceType = oDFM.Tables.Design.Design_Source
                                                oDesignIndexRow.ParentInfo = oDFM.Tables.Design.ParentInfo
                                                oDesignIndexRow.PreviousVersionId = oDFM.Tables.Design.Previous_Version_ID

                                                ' An edit is nested under the node of its
                                                ' Previous_Version_ID when that version is listed;
                                                ' otherwise iNodeID is -1 and the edit goes at root
                                                ' level.
                                                If tvwItems.FindNodeByKeyID(oDFM.Tables.Design.Previous_Version_ID) Is Nothing Then
                                                    iNodeID = -1
                                                Else
                                                    iNodeID = tvwItems.FindNodeByKeyID(oDFM.Tables.Design.Previous_Version_ID).Id
                                                End If
                                                ' The edit is shown only when the design index's
                                                ' FolderContents pairs its ID with the selected
                                                ' folder's ID (the third argument is empty), which
                                                ' keeps edits from other folders of the product out.
                                                If oDFM.Tables.DesignIndex.FolderContents.Contains(oDesignIndexRow.ID, CType(e.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ID, "") Then

                                                    'append child node 
                                                    oNode = Me.tvwItems.AppendNode(New Object() {oDesignIndexRow, oDesignIndexRow.ID, oDesignIndexRow.DisplayName, oDesignIndexRow.StatusDisplayName, oDesignIndexRow.Version, oDesignIndexRow.Revision, oDesignIndexRow.SourceApplication, oDesignIndexRow.SourceType}, iNodeID)
                                                    'set image
                                                    oNode.SetValue("Thumbnail", bmpEditFile)
                                                    oNode.SetValue("HasIcon", DFM_Core.Functions.UI.ItemHasImages.Images(0))

                                                    ' Expanding the previous-version node makes the
                                                    ' nested edit visible at once.
                                                    If Not oNode.ParentNode Is Nothing Then
                                                        If oNode.ParentNode.Nodes.Count > 0 Then
                                                            oNode.ParentNode.Expanded = True
                                                        End If
                                                    End If
                                                End If
                                                oDesignIndexRow = Nothing
                                            Case Else
                                        End Select
                                    End If

                                Next
                            Catch ex As Exception
                                ' An error here stops the remaining edits for this folder, but the
                                ' rest of the handler still runs.
                                DFM_Core.Functions.ShowMessage("Server Error", _
                                                                  "Append Edits", _
                                                                  oDFM.DFMex.FormatMessage(ex.Message), _
                                                                  Now.ToString & vbNewLine & ex.ToString, True, 0, True)
                            End Try
                        End If

                        ' Closes the batch opened before the item loop; BestFitColumns then sizes
                        ' the columns to the final contents.
                        tvwItems.EndUnboundLoad()
                        tvwItems.BestFitColumns()

                        'append thumbnails
                        If mnuThumbnailView.Checked = True AndAlso oFolderContents.Count > 0 Then
                            ' Thumbnail downloads need thumbnail view, a non-empty folder and
                            ' server support for AddLANLARELFileToDownloadQueue. The design index
                            ' is loaded first because its entries are updated or added below.
                            If oDFM.Remote.FunctionalityExists("AddLANLARELFileToDownloadQueue") = True Then
                                'load Design Index
                                sRet = oDFM.LoadDesignIndexHelper()
                                ' Handles LoadDesignIndexHelper's Cancel and Delete answers the
                                ' same way as in the link save above.
                                If sRet = "Cancel" Then
                                    End 'bad design index
                                ElseIf sRet = "Delete" Then
                                    oDFM.LoadDesignIndexHelper()
                                End If

                                'status on form
                                If Not m_frmConnecting Is Nothing Then
                                    m_frmConnecting.lblStatus.Text = "Downloading Thumbnails"
                                    'refresh screen
                                    m_frmConnecting.Refresh()
                                Else
                                    Me.staStatus.Text = "Downloading Thumbnails"
                                    'refresh screen
                                    Me.staStatus.Refresh()
                                End If

                                Dim sNewfilename1 As String = ""

                                'loop through nodes
                                iItemNumber = 1
                                ' Iterates the root-level nodes of tvwItems, so link child nodes
                                ' and nested edits are not processed.
                                For Each oNode In tvwItems.Nodes
                                    'status on form
                                    If Not m_frmConnecting Is Nothing Then
                                        m_frmConnecting.lblStatus.Text = "Processing Thumbnail " & iItemNumber.ToString & " of " & tvwItems.Nodes.Count.ToString
                                        'refresh screen
                                        m_frmConnecting.Refresh()
                                    Else
                                        Me.staStatus.Text = "Processing Thumbnail " & iItemNumber.ToString & " of " & tvwItems.Nodes.Count.ToString
                                        'refresh screen
                                        Me.staStatus.Refresh()
                                    End If
                                    ' Only server items whose Thumbnail value is the
                                    ' bmpMissingThumbnail object, compared by reference, and whose
                                    ' default thumbnail file ID is not blank go on to a download.
                                    If TypeOf oNode.GetValue("Item_Object") Is PelnoRa.DORVODOR_LANLAREL_FolderItem3 Then
                                        If oNode.GetValue("Thumbnail") Is bmpMissingThumbnail Then
                                            oFolderItem = CType(oNode.GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3)
                                            If CType(oFolderItem.DefaultThumbnailFileID.Trim, String) <> "" Then
                                                ' The download is skipped when the design index
                                                ' already names a thumbnail file and that file
                                                ' exists on disk.
                                                If oDFM.Tables.DesignIndex.Documents.Item(oFolderItem.ID).Thumbnail_FileName.Trim = "" OrElse _
                                                    File.Exists(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(oFolderItem.ID) & "\" & oDFM.Tables.DesignIndex.Documents.Item(oFolderItem.ID).Thumbnail_FileName) = False Then
                                                    ' Errors for one node are swallowed, so the loop
                                                    ' moves on to the next node.
                                                    Try
                                                        ' Queues the default thumbnail and returns the file
                                                        ' name to download. An empty name ends the whole
                                                        ' loop, so later nodes keep the missing thumbnail.
                                                        sNewfilename1 = oDFM.Remote.AddLANLARELFileToDownloadQueue(oFolderItem.DefaultThumbnailFileID.Trim)

                                                        If sNewfilename1 = String.Empty Then
                                                            'break as no approved file found
                                                            Exit For
                                                        Else

                                                            'add to  oDesignIndex documents table
                                                            If Not Directory.Exists(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(oFolderItem.ID)) Then
                                                                ' The design's folder under DesignSpacePath is
                                                                ' created on demand before the download writes into
                                                                ' it.
                                                                Directory.CreateDirectory(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(oFolderItem.ID))
                                                            End If
                                                            ' The target path is DesignSpacePath, plus the
                                                            ' relative design path, plus "\", plus the queued
                                                            ' name. Index entries are touched only when
                                                            ' FileDownload returns True.
                                                            If Me.oDFM.Remote.FileDownload(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(oFolderItem.ID) & "\" & sNewfilename1, "Remote Download", "Download Thumbnail for " & oFolderItem.DisplayName, True, False, True, "") = True Then

                                                                ' A design already in the index only gets its
                                                                ' Thumbnail_FileName updated; a design that is not
                                                                ' there gets a full Documents row built from the
                                                                ' server item.
                                                                If oDFM.Tables.DesignIndex.Documents.Contains(oFolderItem.ID) = True Then
                                                                    'update
                                                                    oDFM.Tables.DesignIndex.Documents.Item(oFolderItem.ID).Thumbnail_FileName = sNewfilename1
                                                                Else
                                                                    'add new as this design is no longer missing from design index
                                                                    oDesignDBrow = New GarviTo.DFM_FileSharingDesignRow
                                                                    oDesignDBrow.Design_ID = oFolderItem.ID
                                                                    oDesignDBrow.Design_Name = oFolderItem.DisplayName
                                                                    oDesignDBrow.Design_Number = oFolderItem.Number
                                                                    oDesignDBrow.Design_Revision = oFolderItem.Revision
                                                                    oDesignDBrow.Design_Version = oFolderItem.Version
                                                                    oDesignDBrow.Design_Source = oFolderItem.SourceType
                                                                    oDesignDBrow.Design_Status = oFolderItem.Status
                                                                    oDesignDBrow.Design_Type = oFolderItem.SourceApplication
                                                                    oDesignDBrow.ParentInfo.Product_ID = oFolderItem.ParentInfo.Product_ID
                                                                    oDesignDBrow.ParentInfo.Product_DisplayName = oFolderItem.ParentInfo.Product_DisplayName
                                                                    oDesignDBrow.Thumbnail_FileName = sNewfilename1
                                                                    oDesignDBrow.UnderChangeStatus = oFolderItem.UnderChangeStatus
                                                                    oDesignDBrow.ParentInfo.LANLAREL_ID = oFolderItem.ParentInfo.LANLAREL_ID
                                                                    oDesignDBrow.Next_Version_ID = oFolderItem.NextVersionId
                                                                    'add record
                                                                    oDFM.Tables.DesignIndex.Documents.Add(oDesignDBrow)
                                                                    oDesignDBrow = Nothing

                                                                    'verify that the design is not already in the design index multiple locations
                                                                    If Not oDFM.Tables.DesignIndex.FolderContents.Contains(oFolderItem.ID, oFolderItem.ParentInfo.Folder_ID, oFolderItem.ParentInfo.Product_ID) Then
                                                                        ' A FolderContents row is added only when the item,
                                                                        ' folder and product triple is not already present,
                                                                        ' so repeated downloads do not duplicate folder
                                                                        ' entries.
                                                                        oDocumentContentsNew = New DFMcore.DFM_TablesFolderContentsRow
                                                                        oDocumentContentsNew.FolderID = CType(oFolderItem.ParentInfo.Folder_ID, String)
                                                                        oDocumentContentsNew.ItemID = CType(oFolderItem.ID, String)
                                                                        oDocumentContentsNew.ProductID = CType(oFolderItem.ParentInfo.Product_ID, String)
                                                                        ' DisplayOrder is stored as the text form of the
                                                                        ' item's Sequence.
                                                                        oDocumentContentsNew.DisplayOrder = oFolderItem.Sequence.ToString
                                                                        oDFM.Tables.DesignIndex.FolderContents.Add(oDocumentContentsNew)
                                                                    End If

                                                                End If

                                                                If File.Exists(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(oFolderItem.ID) & "\" & sNewfilename1) = True Then
                                                                    ' The file bitmap is copied at oThumbnailSize and
                                                                    ' then disposed, which releases the file while the
                                                                    ' node keeps the scaled copy.
                                                                    oBmp = New Bitmap(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(oFolderItem.ID) & "\" & sNewfilename1)
                                                                    oNode.SetValue("Thumbnail", New Bitmap(oBmp, oThumbnailSize))
                                                                    oBmp.Dispose()
                                                                End If
                                                            End If
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            End If
                                        End If
                                    End If
                                    iItemNumber = iItemNumber + 1
                                Next
                                ' The index is saved once after the loop, covering the thumbnail
                                ' names and new rows added above.
                                oDFM.FileOps.SaveDesignIndexXML()
                            End If
                        End If

                        'displaying how many documents are in the folder
                        Select Case CType(e.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder).ContentChangeStyle
                            ' The folder's ContentChangeStyle sets the status prefix; any other
                            ' value leaves the prefix empty.
                            Case "AllVersions"
                                'Show all versions
                                staStatus.Text = "This is an All Versions folder"
                            Case "CurrentVersion"
                                'Show current version
                                staStatus.Text = "This is a Current Version folder"
                            Case Else
                                staStatus.Text = ""
                        End Select

                        ' Counts are shown only when the server returned items. Example: a
                        ' CurrentVersion folder with 3 shown items reads "This is a Current
                        ' Version folder (3 Documents)", and a folder with no style and 1 shown
                        ' item reads "1 Document".
                        If iFolderItemCount > 0 Then
                            If staStatus.Text = "" Then
                                If iDocumentCount = 1 Then
                                    staStatus.Text = iDocumentCount.ToString & " Document"
                                Else
                                    staStatus.Text = iDocumentCount.ToString & " Documents"
                                End If
                            Else
                                If iDocumentCount = 1 Then
                                    staStatus.Text = staStatus.Text & " (" & iDocumentCount.ToString & " Document)"
                                Else
                                    staStatus.Text = staStatus.Text & " (" & iDocumentCount.ToString & " Documents)"
                                End If
                            End If
                        End If

                    Else
                        'nothing to show
                        staStatus.Text = ""
                    End If

                Else

                    'remove items because no longer in this folder
                    If e.OldNode Is e.Node Then

                    Else
                        'changing folder
                        If tmrNewItems.Enabled = True Then
                            tmrNewItems.Stop()
                        End If
                    End If
                    ' A node that does not hold an DORVODOR_LANLAREL_Folder has no items, so the list and
                    ' status text are cleared.
                    Me.tvwItems.ClearNodes()
                    staStatus.Text = ""
                End If

            ElseIf Me.mnuLocal.Checked = True Then
                ' Local mode reads everything from oDFM.Tables.DesignIndex and makes no server
                ' calls.
                If IsNothing(e.Node) = True Then
                    Exit Sub
                End If

                ' One links table is passed to GetAllLinks for every document; rows are filtered
                ' by LoadingObjectID below, so only links of the current document become child
                ' nodes.
                oLinksTable = New DFMcore.DFM_TablesLinks

                'status on form
                If Not m_frmConnecting Is Nothing Then
                    m_frmConnecting.lblStatus.Text = "Loading Folder Contents"
                    'refresh screen
                    m_frmConnecting.Refresh()
                Else
                    Me.staStatus.Text = "Loading Folder Contents"
                    'refresh screen
                    Me.staStatus.Refresh()
                End If

                'load folder contents from local table
                oDesignFolderTableRow = CType(e.Node.GetValue(0), DFMcore.DFM_TablesFolderTreeRow)
                ' Column 0 of a local folder node holds its FolderTree row, and that row's
                ' ChildFolderID names the folder whose contents are read.
                oDesignList = oDFM.Tables.DesignIndex.FolderContents.GetFolderContents(oDesignFolderTableRow.ChildFolderID)
                ' A folder with an empty ParentFolderID is not saved as the last folder.
                If oDesignFolderTableRow.ParentFolderID = "" Then
                    'no command folder to save
                Else
                    sCommandFolderID = oDesignFolderTableRow.ChildFolderID
                    'this saves the last folder selected by the offline client
                    SaveSetting("Garvador DFM", "DFM_LooseFileClient", "LastFolderGUID", CType(sCommandFolderID, String))
                End If

                ' Cleared only after the contents are read, so a failure in that read leaves the
                ' previous list on screen.
                Me.tvwItems.ClearNodes()

                'output
                Me.tvwItems.BeginUnboundLoad()
                ' The first pass handles documents not in "Edit" status. Edited designs follow in
                ' a second pass, so the previous-version node they nest under already exists.
                For Each oLocalFolder_ItemRow In oDesignList

                    'status on form
                    If Not m_frmConnecting Is Nothing Then
                        'status on form
                        m_frmConnecting.lblStatus.Text = "Processing Document " & iItemNumber.ToString & " of " & oDesignList.Count.ToString
                        'refresh screen
                        m_frmConnecting.Refresh()
                    Else
                        'status on form
                        Me.staStatus.Text = "Processing Document " & iItemNumber.ToString & " of " & oDesignList.Count.ToString
                        'refresh screen
                        Me.staStatus.Refresh()
                    End If

                    ' Reset on each iteration because oNode decides below whether links are
                    ' loaded; a filtered-out document must not reuse the previous document's node.
                    oNode = Nothing

                    oDesignTableSource_Row = oDFM.Tables.DesignIndex.Documents.Item(oLocalFolder_ItemRow.ID)
                    With oDesignTableSource_Row
                        ' A document is shown when it is not being edited and either its type is
                        ' "File Sharing" or ShowAllDocuments is True.
                        If .Design_Status <> "Edit" AndAlso (.Design_Type = "File Sharing" OrElse ShowAllDocuments = True) Then

                            ' A blank Design_ID is shown as a "Missing Document" placeholder that
                            ' names the folder entry's GUID, and no thumbnail is loaded for it.
                            If .Design_ID.Trim = "" Then
                                oNode = Me.tvwItems.AppendNode(New Object() {oDesignTableSource_Row, .Design_ID, "Missing Document: GUID = " & oLocalFolder_ItemRow.ID, .Design_Status, .Design_Version, .Design_Revision, .Design_Type, .Design_Source, DFMcore.DFM_Core.Functions.UI.ItemHasImages.Images(0)}, -1)
                            Else
                                'append parent node
                                oNode = Me.tvwItems.AppendNode(New Object() {oDesignTableSource_Row, .Design_ID, .Design_Name, .Design_Status, .Design_Version, .Design_Revision, .Design_Type, .Design_Source, DFMcore.DFM_Core.Functions.UI.ItemHasImages.Images(0)}, -1)

                                If mnuThumbnailView.Checked = True Then
                                    ' A thumbnail file is read only when a name is recorded and
                                    ' the file exists; a missing or unreadable file falls back to
                                    ' bmpMissingThumbnail.
                                    If .Thumbnail_FileName.Trim <> "" AndAlso File.Exists(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(.Design_ID) & "\" & .Thumbnail_FileName) Then
                                        Try
                                            oThumbnail = New Bitmap(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(.Design_ID) & "\" & .Thumbnail_FileName)
                                        Catch ex As Exception
                                            oThumbnail = bmpMissingThumbnail
                                        End Try
                                    Else
                                        oThumbnail = bmpMissingThumbnail
                                    End If

                                    ' The node gets a scaled copy. The loaded file bitmap is then
                                    ' disposed, but the shared bmpMissingThumbnail is not, because
                                    ' it is reused for other nodes.
                                    If Not oThumbnail Is Nothing Then oNode.SetValue("Thumbnail", New Bitmap(oThumbnail, oThumbnailSize))
                                    If Not oThumbnail Is bmpMissingThumbnail Then oThumbnail.Dispose()
                                End If
                            End If

                            DFM_Core.Functions.UI.FormatTreeListNodeImage_Local_Item(oNode)

                            'increment document count
                            iDocumentCount = iDocumentCount + 1

                        End If
                    End With

                    'loading links
                    If oNode Is Nothing = False Then

                        'added option to export all links at once
                        oDFM.Tables.DesignIndex.Links.GetAllLinks(oDesignTableSource_Row.Design_ID, oLinksTable, False)

                        ' Link rows are read by one-based index, from 1 up to the table's Count.
                        For iLinkIndex = 1 To oLinksTable.Count
                            oLinkTable_Row = oLinksTable.Row(iLinkIndex)

                            ' Only rows loaded from this document become children, which matters
                            ' because the same table instance is reused across documents.
                            If oLinkTable_Row.LoadingObjectID = oDesignTableSource_Row.Design_ID Then

                                'mod look up design in master
                                'otherwise add to child link node
                                oDesignTableTarget_Row = oDFM.Tables.DesignIndex.Documents.Item(oLinkTable_Row.ObjectId)

                                ' A blank Design_ID on the looked-up target marks a linked
                                ' document the local index does not hold. It is still shown,
                                ' labelled with the link type and keyed by the link's ObjectId.
                                If oDesignTableTarget_Row.Design_ID = "" Then
                                    oLinkNode = Me.tvwItems.AppendNode(New Object() {oDesignTableTarget_Row, oLinkTable_Row.ObjectId, oLinkTable_Row.LinkType & " Link that is not available offline", oDesignTableTarget_Row.Design_Status, oDesignTableTarget_Row.Design_Version, oDesignTableTarget_Row.Design_Revision, oDesignTableTarget_Row.Design_Type, oDesignTableTarget_Row.Design_Source, DFMcore.DFM_Core.Functions.UI.ItemHasImages.Images(0), bmpUnknownFile}, oNode)
                                    DFM_Core.Functions.UI.FormatTreeListNodeImage_Local_Item(oLinkNode)
                                Else
                                    'append child node 
                                    oLinkNode = Me.tvwItems.AppendNode(New Object() {oDesignTableTarget_Row, oDesignTableTarget_Row.Design_ID, "Link to " & oDesignTableTarget_Row.Design_Name, oDesignTableTarget_Row.Design_Status, oDesignTableTarget_Row.Design_Version, oDesignTableTarget_Row.Design_Revision, oDesignTableTarget_Row.Design_Type, oDesignTableTarget_Row.Design_Source, DFMcore.DFM_Core.Functions.UI.ItemHasImages.Images(0), bmpUnknownFile}, oNode)
                                    DFM_Core.Functions.UI.FormatTreeListNodeImage_Local_Item(oLinkNode)
                                End If

                                ' One more level is added, with the links of each linked document
                                ' placed under its link node, so link nesting stops two levels
                                ' below the document.
                                If Not oLinkNode Is Nothing Then
                                    oChildLinksTable = oDFM.Tables.DesignIndex.Links.GetChildLinks(oLinkTable_Row.ObjectId)
                                    For iChildLinkIndex = 1 To oChildLinksTable.Count
                                        oDORVODORLinkRow = oChildLinksTable.Row(iChildLinkIndex)
                                        oGrandChildDocumentsRow = oDFM.Tables.DesignIndex.Documents.Item(oDORVODORLinkRow.ObjectId)
                                        If oGrandChildDocumentsRow.Design_ID = "" Then
                                            oChildLinkNode = Me.tvwItems.AppendNode(New Object() {oGrandChildDocumentsRow, oDORVODORLinkRow.ObjectId, oDORVODORLinkRow.LinkType & " Link that is not available offline", oGrandChildDocumentsRow.Design_Status, oGrandChildDocumentsRow.Design_Version, oGrandChildDocumentsRow.Design_Revision, oGrandChildDocumentsRow.Design_Type, oGrandChildDocumentsRow.Design_Source, DFMcore.DFM_Core.Functions.UI.ItemHasImages.Images(0), bmpUnknownFile}, oLinkNode)
                                            DFM_Core.Functions.UI.FormatTreeListNodeImage_Local_Item(oChildLinkNode)
                                        Else
                                            'append child node 
                                            oChildLinkNode = Me.tvwItems.AppendNode(New Object() {oGrandChildDocumentsRow, oGrandChildDocumentsRow.Design_ID, "Link to " & oGrandChildDocumentsRow.Design_Name, oGrandChildDocumentsRow.Design_Status, oGrandChildDocumentsRow.Design_Version, oGrandChildDocumentsRow.Design_Revision, oGrandChildDocumentsRow.Design_Type, oGrandChildDocumentsRow.Design_Source, DFMcore.DFM_Core.Functions.UI.ItemHasImages.Images(0), bmpUnknownFile}, oLinkNode)
                                            DFM_Core.Functions.UI.FormatTreeListNodeImage_Local_Item(oChildLinkNode)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If

                    oDesignTableSource_Row = Nothing
                    iItemNumber = iItemNumber + 1

                Next

                ' A second pass over the same list handles edited designs, nesting each under its
                ' previous version when the first pass appended that node.
                For Each oLocalFolder_ItemRowNew In oDesignList
                    oDesignTableSource_Row = oDFM.Tables.DesignIndex.Documents.Item(oLocalFolder_ItemRowNew.ID)
                    With oDesignTableSource_Row
                        If .Design_Status = "Edit" AndAlso (.Design_Type = "File Sharing" OrElse ShowAllDocuments = True) Then
                            ' LoadDesignXML fills oDFM.Tables.Design, from which the
                            ' Previous_Version_ID used for nesting is read.
                            oDFM.FileOps.LoadDesignXML(.Design_ID)
                            If tvwItems.FindNodeByKeyID(oDFM.Tables.Design.Previous_Version_ID) Is Nothing Then
                                iNodeID = -1
                            Else
                                iNodeID = tvwItems.FindNodeByKeyID(oDFM.Tables.Design.Previous_Version_ID).Id
                            End If
                            'append node 
                            oNode = Me.tvwItems.AppendNode(New Object() {oDesignTableSource_Row, .Design_ID, .Design_Name, .Design_Status, .Design_Version, .Design_Revision, .Design_Type, .Design_Source}, iNodeID)
                            'set image
                            oNode.SetValue("Thumbnail", bmpEditFile)
                            oNode.SetValue("HasIcon", DFM_Core.Functions.UI.ItemHasImages.Images(0))
                            ' Expanding the previous-version node makes the nested edit visible at
                            ' once.
                            If Not oNode.ParentNode Is Nothing Then
                                If oNode.ParentNode.Nodes.Count > 0 Then
                                    oNode.ParentNode.Expanded = True
                                End If
                            End If

                        End If
                    End With
                    oDesignTableSource_Row = Nothing

                Next

                ' Closes the local batch; BestFitColumns then sizes the columns to the final
                ' contents.
                tvwItems.EndUnboundLoad()
                tvwItems.BestFitColumns()

                ' Because the text is set to a non-empty value here, a count, when shown, is
                ' appended in parentheses. Example: folder "Specs" with 2 shown documents reads
                ' "Loaded LOCAL folder Specs (2 Documents)"; if every entry was filtered out, it
                ' reads "(0 Documents)".
                Me.staStatus.Text = "Loaded LOCAL folder " & oDesignFolderTableRow.ChildFolderDisplayName
                If Not oDesignList Is Nothing AndAlso oDesignList.Count > 0 Then
                    If staStatus.Text = "" Then
                        If iDocumentCount = 1 Then
                            staStatus.Text = CType(iDocumentCount, String) & " Document"
                        Else
                            staStatus.Text = CType(iDocumentCount, String) & " Documents"
                        End If
                    Else
                        If iDocumentCount = 1 Then
                            staStatus.Text = staStatus.Text & " (" & CType(iDocumentCount, String) & " Document)"
                        Else
                            staStatus.Text = staStatus.Text & " (" & CType(iDocumentCount, String) & " Documents)"
                        End If
                    End If
                End If
            End If

            ' After either mode has loaded, a non-empty sCommandItemID focuses that item if it
            ' appears in the new list; the selection is cleared first so the earlier selection
            ' does not remain alongside it.
            If sCommandItemID <> "" Then
                If Not Me.tvwItems.FindNodeByKeyID(sCommandItemID) Is Nothing Then

                    Me.tvwItems.Selection.Clear()

                    Me.tvwItems.FocusedNode = Me.tvwItems.FindNodeByKeyID(sCommandItemID)

                End If
            End If

        Catch ex As Exception
            ' Unexpected errors are sent to the remote exception log. If logging itself fails,
            ' that error is dropped and the handler simply returns.
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, "Unhandled exception in tvwFolders_FocusedNodeChanged", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception
            End Try

        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

End Class
