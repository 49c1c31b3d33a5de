' Brings the local design index in line with the server's folder contents and handles the portal
' link menu for the browser tree. PrepareSyncInfo walks a folder and, if asked, its child folders.
' It collects the server's items, the processed folders and the projects into three hash tables
' keyed by ID. CleanUpOldVersions must run after it with the same ItemList and FolderList: it
' deletes local rows the server no longer lists, refreshes kept rows, and prunes ItemList down to
' items whose files still need fetching. The other two methods fill in tree node display values
' and build portal URLs for the selected item, folder or project.
Imports PelnoRa
Imports DFMcore
Imports GarviTo
Imports System.IO
Imports DevExpress.XtraTreeList

Partial Public Class frmMain
  Inherits System.Windows.Forms.Form

#Region "Local Variables"
#End Region

  ''' <summary>
  ''' Fills the three tables cumulatively, so one set can be passed across several calls and
  ''' duplicates are skipped by key. Each project's folder tree is fetched and synced into the local
  ''' index once, the first time any folder of that project is seen. Any failure, including the
  ''' argument checks below, is rethrown wrapped in a "Sync Contents Error" exception; on recursion
  ''' each level wraps it again.
  ''' </summary>
  Public Sub PrepareSyncInfo(ByRef ItemList As Hashtable, ByRef FolderList As Hashtable, ByRef ProjectList As Hashtable, ByVal Folder As DORVODOR_LANLAREL_Folder, ByVal Recursive As Boolean)
'Uses Hash Tables because we can be pretty efficient about Reading Values and testing if the Value we have exists in the hash.  
    Try
      If Folder Is Nothing OrElse Folder.ParentInfo Is Nothing OrElse Folder.ParentInfo.Product_ID Is Nothing Then Throw New ArgumentNullException("Sync Contents was passed a Null folder object")
      If Folder.ParentInfo.Product_ID = "" Then Throw New ArgumentException("ProjectID can not be blank for folder " + Folder.DisplayName)
      If ItemList Is Nothing OrElse FolderList Is Nothing OrElse ProjectList Is Nothing Then Throw New ArgumentNullException("Sync Contents was passed a Null hashtable")
      ' ProjectList guards the costly remote folder-tree call: a second folder in the same project
      ' skips this whole block.
      If Not ProjectList.ContainsKey(Folder.ParentInfo.Product_ID) Then
        'Adds any Projects (Collapsed or Expanded) That we don't already have to the list
        staStatus.Text = "Loading Project Folders"
        staStatus.Refresh()
        'Get Project and Product Folder Tree and sync it to the DB.
        Dim oProduct As DORVODOR_LANLAREL_ProductInfo = GetProjectOutOfCombobox(Folder.ParentInfo.Product_ID)
        Dim oProductFolderTree As DORVODOR_LANLAREL_FolderTree = oDFM.Remote.GetProductFolderTree(oProduct)
        ' The folder tree is written to the local index first because the child-folder lookup
        ' further down reads it from there, not from the server.
        oDFM.Tables.DesignIndex.SyncProductFolderTree(oProductFolderTree)
        ProjectList.Add(oProduct.Id, oProduct)
      End If

      staStatus.Text = "Loading Folder " & Folder.DisplayName
      staStatus.Refresh()
      ' A root folder (empty ParentFolderId) is never added to FolderList and its contents are not
      ' loaded, but its children are still processed when Recursive is set. Checking FolderList
      ' also stops a folder that was reached twice from being fetched twice.
      If Folder.ParentFolderId <> "" AndAlso Not FolderList.ContainsKey(Folder.ID) Then
        'If Folder isn't Root then Add it to the list, Then Load Items in the Folder
        FolderList.Add(Folder.ID, Folder)
        Dim oFolderContents As DORVODOR_LANLAREL_FolderItemCollection3
        Try
          ' Uses the newest contents call the server offers. Older results are converted so the
          ' loop below only handles DORVODOR_LANLAREL_FolderItemCollection3.
          If oDFM.Remote.FunctionalityExists("GetFolderContents3") Then
            oFolderContents = oDFM.Remote.GetFolderContents3(Folder)
          ElseIf oDFM.Remote.FunctionalityExists("GetFolderContents2") Then
            oFolderContents = New DORVODOR_LANLAREL_FolderItemCollection3
            Dim oFolderContents2 As DORVODOR_LANLAREL_FolderItemCollection2 = oDFM.Remote.GetFolderContents2(Folder)
            oDFM.Remote.TransformFolderItemCollection2(oFolderContents2, oFolderContents)
          Else
            oFolderContents = New DORVODOR_LANLAREL_FolderItemCollection3
            Dim oFolderContents1 As DORVODOR_LANLAREL_FolderItemCollection = oDFM.Remote.GetFolderContents(Folder)
            oDFM.Remote.TransformFolderItemCollection1(oFolderContents1, oFolderContents)
          End If
        Catch ex As Exception
          DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve the Document List", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
          ' Removing the folder keeps CleanUpOldVersions from treating its local contents as
          ' deleted on the server. Exiting also skips this folder's children, and the caller's
          ' loop carries on with the next sibling.
          FolderList.Remove(Folder.ID)
          Exit Sub
        End Try
        'Load Items in the Folder into the Array.
        For Each oItem As DORVODOR_LANLAREL_FolderItem3 In oFolderContents
          ' An item that sits in several folders is stored once, under the first folder that lists
          ' it.
          If Not ItemList.ContainsKey(oItem.ID) Then
            ItemList.Add(oItem.ID, oItem)
          End If
        Next
      End If

      ' Child folders are read from the local index that was synced above, and a folder object is
      ' built for each so the same checks and fetches apply at every depth.
      If Recursive = True Then
        'Process Child Folders of this Folder
        Dim oChildFolders As DFM_TablesFolderTree = oDFM.Tables.DesignIndex.FolderTree.GetChildFolders(Folder.ID)
        ' Rows of the local tables are indexed from 1 to Count, as in the other loops in this
        ' file.
        For i As Integer = 1 To oChildFolders.Count
          Dim oDFM_TablesFolderTreeRow1 As DFM_TablesFolderTreeRow = oChildFolders.Row(i)
          Dim oFolder2 As New DORVODOR_LANLAREL_Folder
          oFolder2.ParentInfo = Folder.ParentInfo
          ' oFolder2 gets the same ParentInfo object as Folder, so these two assignments also
          ' change what Folder.ParentInfo holds.
          oFolder2.ParentInfo.Folder_ID = oDFM_TablesFolderTreeRow1.ChildFolderID
          oFolder2.ParentInfo.Folder_DisplayName = oDFM_TablesFolderTreeRow1.ChildFolderDisplayName
          oFolder2.DisplayName = oDFM_TablesFolderTreeRow1.ChildFolderDisplayName
          oFolder2.ExpireDate = oDFM_TablesFolderTreeRow1.ChildFolderExpireDate
          oFolder2.ID = oDFM_TablesFolderTreeRow1.ChildFolderID
          oFolder2.OwnerId = Folder.ParentInfo.Owner_ID
          oFolder2.ParentFolderId = oDFM_TablesFolderTreeRow1.ParentFolderID
          oFolder2.ReleaseDate = oDFM_TablesFolderTreeRow1.ChildFolderReleaseDate
          oFolder2.Status = oDFM_TablesFolderTreeRow1.ChildFolderStatus
          oFolder2.StatusDisplayName = oDFM_TablesFolderTreeRow1.ChildFolderStatus
          ' Depth is bounded only by the folder tree; each child repeats the project check, which
          ' hits the ProjectList key after the first time.
          PrepareSyncInfo(ItemList, FolderList, ProjectList, oFolder2, Recursive)
          oDFM_TablesFolderTreeRow1 = Nothing
        Next
      End If
    Catch ex As Exception
      Throw New Exception("Sync Contents Error", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Linear scan of the project combo items, returning the first one whose Id matches exactly.
  ''' </summary>
  Private Function GetProjectOutOfCombobox(ByVal ProjectId As String) As DORVODOR_LANLAREL_ProductInfo
    For i As Integer = 0 To cboProjects.Properties.Items.Count - 1
      ' Every combo item's Value must be an DORVODOR_LANLAREL_ProductInfo, or the cast throws.
      Dim ProdInfo As DORVODOR_LANLAREL_ProductInfo = CType((CType(cboProjects.Properties.Items(i), DevExpress.XtraEditors.Controls.ComboBoxItem)).Value, DORVODOR_LANLAREL_ProductInfo)
      If ProdInfo.Id = ProjectId Then Return ProdInfo
    Next
    ' Never returns Nothing. An unknown project yields an empty DORVODOR_LANLAREL_ProductInfo.
    Return New DORVODOR_LANLAREL_ProductInfo
  End Function

  ''' <summary>
  ''' Runs in two passes over local tables. Pass one drops folder links the server no longer
  ''' reports. Pass two walks every document row and either refreshes it, deletes it, or leaves it
  ''' when it belongs to no listed folder but is still linked somewhere. When it returns, ItemList
  ''' holds only the items whose local files are incomplete.
  ''' </summary>
  Public Sub CleanUpOldVersions(ByRef ItemList As Hashtable, ByRef FolderList As Hashtable)
'Remove all Documents From Folder Contents that are not in the New Item List, But are in the Folder List
    Dim strt As Integer = Environment.TickCount
    staStatus.Text = "Removing Orphaned Documents"
    staStatus.Refresh()
    ' Walks backwards so that removing a row does not shift the index of rows not yet visited.
    For RowNum As Integer = oDFM.Tables.DesignIndex.FolderContents.Count To 1 Step -1
      Dim oFolderContentRow As DFM_TablesFolderContentsRow = oDFM.Tables.DesignIndex.FolderContents.Row(RowNum)
      ' Only folders that were actually fetched are judged, so a link in an unfetched or failed
      ' folder is never removed here.
      If FolderList.ContainsKey(oFolderContentRow.FolderID) AndAlso Not ItemList.ContainsKey(oFolderContentRow.ItemID) Then
' Folder was logically Processed but the item wasn't listed (it was deleted)
        If oDFM.Tables.DesignIndex.Documents.Contains(oFolderContentRow.ItemID) AndAlso _
         (oDFM.Tables.DesignIndex.Documents.Item(oFolderContentRow.ItemID).Design_Status = "Edit" Or _
         oDFM.Tables.DesignIndex.Documents.Item(oFolderContentRow.ItemID).Design_Status = "CheckIn" Or _
         oDFM.Tables.DesignIndex.Documents.Item(oFolderContentRow.ItemID).Design_Status = "Out") Then
' Document is Checked Out but is no longer listed in Servers Folder, Leave it be (For now)
        Else
          oDFM.Tables.DesignIndex.FolderContents.Remove(oFolderContentRow.ItemID, oFolderContentRow.FolderID)
        End If
      End If
      oFolderContentRow = Nothing
    Next
    staStatus.Text = "Updating Existing Offline Content"
    staStatus.Refresh()
    ' i only moves forward when the current row stays. When a row is removed, the next row slides
    ' into position i. For example, with 5 rows, deleting row 2 leaves i at 2, which now points at
    ' the old row 3.
    Dim i As Integer = 1
    While i <= oDFM.Tables.DesignIndex.Documents.Count
      staStatus.Text = i.ToString & " of " & oDFM.Tables.DesignIndex.Documents.Count.ToString & " Updating Existing Offline Content"
      staStatus.Refresh()
      'If Document Can be found in Contents Table
      If ItemList.ContainsKey(oDFM.Tables.DesignIndex.Documents.Row(i).Design_ID) Then
        Dim oFolderItem As DORVODOR_LANLAREL_FolderItem3 = ItemList.Item(oDFM.Tables.DesignIndex.Documents.Row(i).Design_ID)
        staStatus.Text = i.ToString & " of " & oDFM.Tables.DesignIndex.Documents.Count.ToString & " Updating Existing Offline Content for '" & oFolderItem.DisplayName & "'"
        staStatus.Refresh()
        ' Clearing the design and setting its ID makes DesignPath point at this item's folder.
        ' Loading Design.xml fills the format fields that the file checks below read; without that
        ' file they stay in their cleared state.
        oDFM.Tables.Design.ClearAll()
        oDFM.Tables.Design.Design_ID = oFolderItem.ID
        If File.Exists(oDFM.Tables.Design.DesignPath & "\Design.xml") Then
          oDFM.FileOps.LoadDesignXML(oFolderItem.ID)
        End If
        ' Only Active or Draft items can be kept; any other status drops to the deletion branch at
        ' the end, which also deletes the item's local folder.
        If oFolderItem.Status = "Active" OrElse oFolderItem.Status = "Draft" Then
          Dim ReleaseDate As Integer = 1
          If Not oFolderItem.ReleaseDate = "" Then
            ' Compare > 0 means now is after the release date. An item whose release date equals
            ' now, or is still ahead, gets ReleaseDate = 0.
            If Not Date.Compare(Now(), CDate(oFolderItem.ReleaseDate)) > 0 Then 'True is now is prior to the release date (not ok to include)
              ReleaseDate = 0
            End If
          End If
          Dim ExpireDate As Integer = 1
          If Not oFolderItem.ExpireDate = "" Then
            ' Compare >= 0 means the expiry moment has been reached, so an item expiring exactly
            ' now is treated as expired.
            If Date.Compare(Now(), CDate(oFolderItem.ExpireDate)) >= 0 Then 'True is now is later than the expire date (not ok to include)
              ExpireDate = 0
            End If
          End If
          ' Both flags are Integers, so And works bitwise: 1 And 1 gives 1 (True), while 1 And 0
          ' or 0 And 1 gives 0 (False) and the item is deleted as expired.
          If ReleaseDate And ExpireDate Then
            Dim oDocDBRow As DFM_TablesDocumentsRow = oDFM.Tables.DesignIndex.Documents.Item(oFolderItem.ID)
            oDocDBRow.Design_Name = oFolderItem.DisplayName
            oDocDBRow.Design_Number = oFolderItem.Number
            oDocDBRow.Design_Revision = oFolderItem.Revision
            oDocDBRow.Design_Status = oFolderItem.Status
            oDocDBRow.Design_Version = oFolderItem.Version
            oDocDBRow.UnderChangeStatus = oFolderItem.UnderChangeStatus
            oDocDBRow.LANLAREL_ID = oFolderItem.ParentInfo.LANLAREL_ID
            oDocDBRow.Next_Version_ID = oFolderItem.NextVersionId
            oDocDBRow = Nothing

            'Delete all the Rows from the Design's Content table that relate to this folder, then add the links again from the Server data.
            oDFM.Tables.DesignIndex.FolderContents.Remove(oFolderItem.ID, "")
            Dim DocsWhereUsed2 As DORVODOR_LANLAREL_FolderList = oDFM.Remote.GetItemWhereUsed2(oFolderItem.ID)
            For Each oLink As DORVODOR_LANLAREL_FolderList_Row In DocsWhereUsed2
              Dim oContentsRow As New DFM_TablesFolderContentsRow
              ' An empty Item_ID or Product_ID on a link falls back to this item's own ID or its
              ' parent's project.
              If oLink.Item_ID = "" Then oContentsRow.ItemID = oFolderItem.ID Else oContentsRow.ItemID = oLink.Item_ID
              oContentsRow.FolderID = oLink.ID
              If oLink.Product_ID = "" Then oContentsRow.ProductID = oFolderItem.ParentInfo.Product_ID Else oContentsRow.ProductID = oLink.Product_ID
              oContentsRow.DisplayOrder = oLink.Display_Order

              oDFM.Tables.DesignIndex.FolderContents.Add(oContentsRow)
              oContentsRow = Nothing
            Next

            'Test if all the Files needed for the Files shown in the Browser are present.  If so then remove the item from the list, if not leave it for to hit later sync command.
            Dim bDesignExists As Boolean
            ' A format that is not being synced counts as present, so it never holds an item in
            ' ItemList. A path containing "|" always counts as missing, even when a file exists.
            If DFM_Settings.SyncDesign Then
              If Not oDFM.Tables.Design.DesignFormatFullPath.Contains("|") AndAlso _
               File.Exists(Path.Combine(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.DesignFormatFullPath)) Then
                bDesignExists = True
              Else
                bDesignExists = False
              End If
            Else
              bDesignExists = True
            End If
            Dim bPrintableExists As Boolean
            If DFM_Settings.SyncPrintable Then
              If Not oDFM.Tables.Design.PrintableFormat.Contains("|") AndAlso _
               File.Exists(Path.Combine(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.PrintableFormat)) Then
                bPrintableExists = True
              Else
                bPrintableExists = False
              End If
            Else
              bPrintableExists = True
            End If
            Dim bViewableExists As Boolean
            If DFM_Settings.SyncViewable Then
              If Not oDFM.Tables.Design.ViewableFormat.Contains("|") AndAlso _
               File.Exists(Path.Combine(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.ViewableFormat)) Then
                bViewableExists = True
              Else
                bViewableExists = False
              End If
            Else
              bViewableExists = True
            End If
            ' All three checks must pass before the item is removed from ItemList. If any one
            ' fails, the item stays in the list for a later fetch.
            If bDesignExists Then
              If bPrintableExists Then
                If bViewableExists Then
                  ItemList.Remove(oFolderItem.ID)
                End If
              End If
            End If
            i = i + 1

          Else
            ' A design that has an edit in progress has its checkout undone before its rows are
            ' deleted.
            If oDFM.Tables.Design.EditGUID <> "" Then UndoCheckout(oFolderItem)
            If oDFM.Tables.DesignIndex.Documents.Contains(oFolderItem.ID) Then
              ' Removing the row shifts the next row into position i, which is why i is not
              ' advanced on this path.
              oDFM.Tables.DesignIndex.Documents.Remove(oFolderItem.ID)
            Else
              i = i + 1 'Necessary to handle the case where the Document isn't found.  Otherwise an infinite loop happens.
            End If
            ' The empty folder and product arguments make this match the item's links in any
            ' folder.
            If oDFM.Tables.DesignIndex.FolderContents.Contains(oFolderItem.ID, "", "") Then
              oDFM.Tables.DesignIndex.FolderContents.Remove(oFolderItem.ID, "")
            End If
            oDFM.LogLocal(oFolderItem.DisplayName & " [Delete-Expired]")
            ' Expired items keep their local folder on disk; only the database entries are
            ' deleted, unlike the status branch below.
            oDFM.Tables.DesignIndex.DeleteDocumentFromDatabase(oFolderItem.ID)
            ItemList.Remove(oFolderItem.ID)
          End If
        Else
          If oDFM.Tables.Design.EditGUID <> "" Then UndoCheckout(oFolderItem)
          If oDFM.Tables.DesignIndex.Documents.Contains(oFolderItem.ID) Then
            oDFM.Tables.DesignIndex.Documents.Remove(oFolderItem.ID)
          Else
            i = i + 1 'Necessary to handle the case where the Document isn't found.  Otherwise an infinite loop happens.
          End If
          If oDFM.Tables.DesignIndex.FolderContents.Contains(oFolderItem.ID, "", "") Then
            oDFM.Tables.DesignIndex.FolderContents.Remove(oFolderItem.ID, "")
          End If
          oDFM.LogLocal(oFolderItem.DisplayName & " [Delete-Status]")
          oDFM.Tables.DesignIndex.DeleteDocumentFromDatabase(oFolderItem.ID)
          ' Unlike the expired branch, a status other than Active or Draft also deletes the
          ' design's local folder.
          DFM_Core.Functions.DeleteDirectory(oDFM.Tables.Design.DesignPath, True)
          ItemList.Remove(oFolderItem.ID)
        End If

      Else
        'If Database Row with this ID isn't found in the New Folder Contents list then Remove the Documents row and remove any related Folder_Contents entries.
        Dim oDoc As DFM_TablesDocumentsRow = oDFM.Tables.DesignIndex.Documents.Row(i)
        ' After pass one, a link that remains means another folder still holds this document, so
        ' it is kept. Its index still advances so the loop moves on.
        If Not oDFM.Tables.DesignIndex.FolderContents.Contains(oDoc.Design_ID, "", "") Then
          'Test that the contents table can't find this connection before deleting it.
          oDFM.LogLocal(oDoc.Design_Name & " " & oDoc.Design_ID & " [Delete-NotInAnyFolder]")
          DFM_Core.Functions.DeleteDirectory(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(oDoc.Design_ID), True)
          oDFM.Tables.DesignIndex.DeleteDocumentFromDatabase(oDoc.Design_ID)
        End If
        oDoc = Nothing
        i = i + 1
      End If
    End While
  End Sub

  ''' <summary>
  ''' Shows the "has extras" icon for every item. The thumbnail and the multi-line caption are
  ''' filled in only when thumbnail view is on. Nodes whose Item_Object is not a server folder item
  ''' are left untouched.
  ''' </summary>
  Public Sub FormatTreeListNodeThumbnailAndHasImage_Remote_Item(ByRef oNode As DevExpress.XtraTreeList.Nodes.TreeListNode)
    'If the Thumbnail button is pressed , do the work to actually load the values into the node
    If Not TypeOf (oNode.GetValue("Item_Object")) Is DORVODOR_LANLAREL_FolderItem3 Then Exit Sub
    Dim sDisplayName As String
    Dim bmpThumbnail As Bitmap
    Dim oItem As DORVODOR_LANLAREL_FolderItem3 = CType(oNode.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)
    ' Links count toward the flag only when oDFM.Best_Functionality is off.
    If oItem.HasDiscussions OrElse oItem.HasMarkup OrElse (oItem.HasLinks AndAlso Not oDFM.Best_Functionality) Then
      oNode.SetValue("HasIcon", DFM_Core.Functions.UI.ItemHasImages.Images.Item(1))
    Else
      oNode.SetValue("HasIcon", DFM_Core.Functions.UI.ItemHasImages.Images.Item(0))
    End If
    If mnuThumbnailView.Checked Then
      ' The thumbnail path is built from the design space root, the item's relative design path
      ' and the file name stored in its document row. That row must exist in the local index for
      ' this lookup to work.
      If File.Exists(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(oItem.ID) & "\" & oDFM.Tables.DesignIndex.Documents.Item(oItem.ID).Thumbnail_FileName) Then
        bmpThumbnail = New Bitmap(oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(oItem.ID) & "\" & oDFM.Tables.DesignIndex.Documents.Item(oItem.ID).Thumbnail_FileName)
        ' A scaled copy goes into the node and the loaded bitmap is disposed right away, which
        ' frees the file it was read from.
        oNode.SetValue("Thumbnail", New Bitmap(bmpThumbnail, oThumbnailSize))
        bmpThumbnail.Dispose()
      Else
        oNode.SetValue("Thumbnail", bmpMissingThumbnail)
      End If
      sDisplayName = oItem.DisplayName
      ' The caption grows to name, then description when it differs from the name, then a blank
      ' line and the change status unless the status is "NotUnderChange".
      If oItem.Description <> oItem.DisplayName Then sDisplayName = sDisplayName & vbCrLf & oItem.Description
      If oItem.UnderChangeStatus <> "NotUnderChange" Then
        sDisplayName = sDisplayName & vbCrLf & vbCrLf & "Status: " & oItem.UnderChangeStatusDisplayName
      End If
      oNode.SetValue("Document", sDisplayName)
    End If

    oItem = Nothing
  End Sub

  ''' <summary>
  ''' One handler serves six menu items. The sender decides both the target (item, folder or
  ''' project) and the action (open in browser or copy to clipboard). Each branch builds the URL
  ''' from the library web app path and the selected portal.
  ''' </summary>
  Private Sub cmnuURLGoto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuURLGotoItem.Click, cmnuURLCopyItem.Click, cmnuURLGotoFolder.Click, cmnuURLCopyFolder.Click, cmnuURLGotoProject.Click, cmnuURLCopyProject.Click
    Dim oClipBoard As DataObject = New DataObject
    Dim FormattedFragment, URL, UserID As String
    UserID = ""
    ' Offline mode and a portal with an empty ID both stop here with an alert, and no URL is
    ' built.
    If oDFM.Online Then
      Dim oPortalInfo As DORVODOR_LANLAREL_PortalInfo = cboPortals.EditValue
      If oPortalInfo.ID <> "" Then
        If oDFM.LibraryWebAppPath.Contains("https://") Then
          oDFM.Remote.GetLANLARELCreationInfo(Nothing, Nothing, UserID)
        End If

        If sender Is cmnuURLGotoItem OrElse sender Is cmnuURLCopyItem Then
          ' The node comes from the last tree hit info, so a right-click must already have set
          ' oHitInfoItem; the folder and project branches read oHitInfoFolder and the project
          ' combo in the same way.
          Dim Item As DORVODOR_LANLAREL_FolderItem3 = DirectCast(oHitInfoItem.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)
          URL = DFM_Core.Functions.Portal.ItemURL(oDFM.LibraryWebAppPath, oPortalInfo.ID, Item.ID)
          FormattedFragment = "<U>LANLAREL Portal Document Link</U><BR>Document: " & _
            "<a href='" & URL & "'>" & Item.DisplayName & "</a>"
          FormattedFragment = MakeFragment(FormattedFragment)
          If sender Is cmnuURLGotoItem Then
            If UserID <> "" Then
              URL = URL & "&userid=" & UserID
            End If
            System.Diagnostics.Process.Start(URL)
          Else
            ' The clipboard gets two formats: the HTML fragment for rich-text targets and the bare
            ' URL as plain text.
            oClipBoard.SetData(DataFormats.Html, FormattedFragment)
            oClipBoard.SetData(DataFormats.Text, DirectCast(URL, Object))
            Clipboard.SetDataObject(oClipBoard)
            DFM_Core.Functions.ShowAlert("Hyperlink for '" & Item.DisplayName & "' was copied to the clipboard.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
          End If
        End If
        If sender Is cmnuURLGotoFolder OrElse sender Is cmnuURLCopyFolder Then
          Dim Folder As DORVODOR_LANLAREL_Folder = DirectCast(oHitInfoFolder.Node.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)
          Dim oProj As DORVODOR_LANLAREL_ProductInfo = cboProjects.EditValue
          URL = DFM_Core.Functions.Portal.ProductFolderURL(oDFM.LibraryWebAppPath, oPortalInfo.ID, oProj.Id, Folder.ID)
          ' The folder link text includes the project name and the full folder path from
          ' GetFolderFullPath, not just the folder name.
          FormattedFragment = "<U>LANLAREL Portal Folder Link</U><BR>Project: " & oProj.DisplayName & _
            "<BR>Folder: " & GetFolderFullPath() & _
            "<BR><a href='" & URL & "'>" & Folder.DisplayName & "</a>"
          FormattedFragment = MakeFragment(FormattedFragment)
          If sender Is cmnuURLGotoFolder Then
            If UserID <> "" Then
              URL = URL & "&userid=" & UserID
            End If
            System.Diagnostics.Process.Start(URL)
          Else
            oClipBoard.SetData(DataFormats.Html, FormattedFragment)
            oClipBoard.SetData(DataFormats.Text, DirectCast(URL, Object))
            Clipboard.SetDataObject(oClipBoard)
            DFM_Core.Functions.ShowAlert("Hyperlink for '" & Folder.DisplayName & "' was copied to the clipboard.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
          End If
        End If
        If sender Is cmnuURLGotoProject OrElse sender Is cmnuURLCopyProject Then
          Dim oProj As DORVODOR_LANLAREL_ProductInfo = cboProjects.EditValue
          URL = DFM_Core.Functions.Portal.ProductURL(oDFM.LibraryWebAppPath, oPortalInfo.ID, oProj.Id)
          FormattedFragment = "<U>LANLAREL Portal Project Link</U><BR>Project: " & _
            "<a href='" & URL & "'>" & oProj.DisplayName & "</a>"
          FormattedFragment = MakeFragment(FormattedFragment)
          If sender Is cmnuURLGotoProject Then
            If UserID <> "" Then
              URL = URL & "&userid=" & UserID
            End If
            System.Diagnostics.Process.Start(URL)
          Else
            oClipBoard.SetData(DataFormats.Html, FormattedFragment)
            oClipBoard.SetData(DataFormats.Text, DirectCast(URL, Object))
            Clipboard.SetDataObject(oClipBoard)
            DFM_Core.Functions.ShowAlert("Hyperlink for '" & oProj.DisplayName & "' was copied to the clipboard.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
          End If
        End If
      Else
        DFM_Core.Functions.ShowAlert("There is no portal selected.  Please select a portal and try again.  If there are no portals to select, you may be connected with an old (pre 2.5) server, or you may not have permission to any portals on this server.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
      End If
    Else
      DFM_Core.Functions.ShowAlert("Can not view the Portal at this time because your mode is set to Local.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
    End If
  End Sub
End Class
