' Checks pasted or dropped paths into the folder focused in tvwFolders as new items, either one at
' a time or, for a matched pair, as one item. Control passes through a fixed series of gates:
' folder type, server permissions, owner and company, upload extension rules, document type and
' status. Any failed gate shows an alert or ends quietly before anything is checked in. Each
' successful check-in is appended to tvwItems and added to the form's oPendingItemCollection, and
' tmrNewItems is started once at the end. The wait cursor is set for the whole run and restored
' however it ends.
Option Explicit On 

Imports DFMcore
Imports DFMcore.DFM_Core
Imports DevExpress.XtraTreeList.Nodes
Imports PelnoRa
Imports System.IO


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' FileList holds full paths from the paste or drop. When PreviousItem is given, every check-in
    ''' in this call carries a manifest pointing at PreviousItem.ID, so all paths in the drop are
    ''' linked to that same previous item. Unexpected exceptions are logged to the server and not
    ''' shown to the user.
    ''' </summary>
    Private Sub PasteOrDrop(ByVal FileList() As String, Optional ByVal PreviousItem As DORVODOR_LANLAREL_FolderItem3 = Nothing)

        Dim uFileCount As Integer
        Dim uCheckedInCount As Integer
        Dim oFolder As DORVODOR_LANLAREL_Folder
        Dim oParentNode As TreeListNode
        ' Starts as a new item and is overwritten only when CheckIn returns. A later check-in that
        ' throws therefore leaves the previous result in place, which the closing success test
        ' then reads.
        Dim oSSADFSFolderItem As DORVODOR_LANLAREL_FolderItem3 = New DORVODOR_LANLAREL_FolderItem3
        Dim oSDoc As New DORVODOR_LANLAREL_ItemType
        Dim IsFile As Boolean
        Dim objOldCursor As Cursor
        ' Stays "Draft" unless the STATUS default or the user's answer sets another value below.
        Dim ItemStatus As String = "Draft"
        Dim sMsg As String = ""
        Dim sltValue As String = ""

        Dim vvalue As String = ""
        Dim WhoModifiedValue As String = ""
        Dim sAllowString As String = ""
        Dim sBlockString As String = ""
        Dim sBlockLevel As String = ""

        Dim allowOwner As Boolean
        Dim allowGen As Boolean

        ' Set True only when the status comes from a recognised STATUS default or from the user's
        ' answer; in every other case it reaches CheckIn as False.
        IsFile = False

        ' Saved so the Finally block can restore it on every exit, including the many Exit Sub
        ' paths inside the Try.
        objOldCursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor


            ' The drop only acts when the focused folder node carries a DORVODOR_LANLAREL_Folder
            ' object; for any other node nothing happens. A missing focused node raises an
            ' exception that falls to the outer Catch and is only logged.
            If TypeOf tvwFolders.FocusedNode.GetValue("Folder_Object") Is DORVODOR_LANLAREL_Folder Then


                oFolder = CType(tvwFolders.FocusedNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)


                ' Folder type rules apply only when ObjectVersion is positive. A folder at zero or
                ' below is rejected only when it is a root node; otherwise it goes on with no type
                ' check.
                If oFolder.ObjectVersion > 0 Then


                    If oFolder.Type = DORVODOR_LANLAREL_FolderType.DynamicFolder Then

                        ' A dynamic folder accepts a drop only when every path is an existing
                        ' directory. One file, or one path that no longer exists, rejects the
                        ' whole drop. An empty list passes because the loop never clears the flag.
                        Dim isFolder As Boolean = True
                        For Each Fl As String In FileList
                            If Not IO.Directory.Exists(Fl) Then
                                isFolder = False
                                Exit For
                            End If
                        Next
                        If Not isFolder Then
                            Functions.ShowAlert("This is a " & oFolder.TypeDisplayName & " Folder.  Documents cannot be added directly to a " & oFolder.TypeDisplayName & " Folder." & ControlChars.CrLf & ControlChars.CrLf & "Please select a sub-folder or make sure you are only adding folders and try again.", oDFM.ApplicationName)
                            Exit Sub
                        End If

                    ElseIf oFolder.Type <> DORVODOR_LANLAREL_FolderType.StaticFolder Then
                        ' can't add to this folder 
                        Functions.ShowAlert("This is a " & oFolder.TypeDisplayName & " Folder.  Documents cannot be added directly to a " & oFolder.TypeDisplayName & " Folder." & ControlChars.CrLf & ControlChars.CrLf & "Please select a sub-folder and try again.", oDFM.ApplicationName)
                        Exit Sub
                    End If

                ElseIf IsNothing(tvwFolders.FocusedNode.ParentNode) Then
                    Functions.ShowAlert("This is a root folder.  Documents cannot be added directly to a root folder." & ControlChars.CrLf & ControlChars.CrLf & "Please select a sub-folder and try again.", oDFM.ApplicationName)
                    Exit Sub
                End If

                Try

                    ' allowOwner and allowGen are filled by this call and read right after. Any
                    ' server error ends the drop with a message rather than going on with unknown
                    ' permissions.
                    oDFM.Remote.GetFolderPermissions(oFolder.ID, False, allowOwner, allowGen)

                Catch ex As Exception
                    Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.CrLf & ex.ToString, True)

                    Exit Sub
                End Try

                ' allowGen is tested first, so a folder that reports it refuses new documents
                ' whatever allowOwner says.
                If allowGen Then
                    Functions.ShowAlert("Documents can not be added to this folder.  This folder has version control turned on and is no longer draft.", oDFM.ApplicationName)
                    Exit Sub

                End If

                If Not allowOwner Then
                    Functions.ShowAlert("You do not have permission to add documents to this folder." & ControlChars.CrLf & _
                                         "Please contact your LANLAREL administrator to set up your user account.", oDFM.ApplicationName)
                    Exit Sub

                End If

                ' When either the owner or the company is blank, the missing values are filled
                ' from oDFM.OwnerCache and written into oFolder. This happens before the later
                ' calls that take oFolder.ParentInfo.
                If oFolder.ParentInfo.Owner_ID = "" OrElse oFolder.ParentInfo.Company_ID = "" Then
                    ' Have to figure out if the user has access to the folder
                    If oFolder.ParentInfo.Owner_ID <> "" Then

                        ' With a known owner but no cache, the drop is refused. The alert names
                        ' the owner as "DisplayName (ID)." or, when no display name is stored,
                        ' just "ID.".
                        If Not oDFM.OwnerCache Is Nothing Then


                            ' A cache entry whose ID comes back empty is treated as no access to
                            ' that owner.
                            Dim OwnInfo As DORVODOR_LANLAREL_OwnerInfo = oDFM.OwnerCache.Item(oFolder.ParentInfo.Owner_ID)

                            If OwnInfo.ID = "" Then
                                ' no permission
                                Dim oName As String
                                If oFolder.ParentInfo.Owner_DisplayName = "" Then
                                    oName = oFolder.ParentInfo.Owner_ID & "."

                                Else
                                    oName = oFolder.ParentInfo.Owner_DisplayName & " (" & oFolder.ParentInfo.Owner_ID & ")."

                                End If


                                Functions.ShowAlert("You do not permission to the company and owner " & oName & ControlChars.CrLf & _
                                                     "Please contact your LANLAREL administrator to set up your user account.", oDFM.ApplicationName)
                                Exit Sub

                            End If


                            ' Only blank fields are filled from the cache entry; values already on
                            ' the folder are kept. Example: a folder Company_ID of "C1" stays "C1"
                            ' even when the cache entry says "C2".
                            If oFolder.OwnerId = "" Then

                                oFolder.OwnerId = OwnInfo.ID

                            End If

                            If oFolder.ParentInfo.Owner_DisplayName = "" Then

                                oFolder.ParentInfo.Owner_DisplayName = OwnInfo.DisplayName

                            End If

                            If oFolder.ParentInfo.Company_ID = "" Then

                                oFolder.ParentInfo.Company_ID = OwnInfo.CompanyID

                            End If

                            If oFolder.ParentInfo.Company_DisplayName = "" Then

                                oFolder.ParentInfo.Company_DisplayName = OwnInfo.CompanyDisplayName

                            End If
                            OwnInfo = Nothing

                        Else

                            Dim oName As String
                            If oFolder.ParentInfo.Owner_DisplayName = "" Then
                                oName = oFolder.ParentInfo.Owner_ID & "."

                            Else
                                oName = oFolder.ParentInfo.Owner_DisplayName & " (" & oFolder.ParentInfo.Owner_ID & ")."

                            End If


                            Functions.ShowAlert("You do not permission to the company and owner " & oName & ControlChars.CrLf & _
                                                 "Please contact your LANLAREL administrator to set up your user account. (OwnerCache is Nothing)", oDFM.ApplicationName)

                            Exit Sub
                        End If

                    Else

                        ' With no owner on the folder, the user must end up with one of the cached
                        ' owners. When the company is already known, only owners of that company
                        ' are offered; with no company, every cached owner is offered.
                        If Not oDFM.OwnerCache Is Nothing AndAlso oDFM.OwnerCache.Count > 0 Then

                            With New dlgListChooser
                                Try

                                    .Text = "Owner"
                                    .lblListTitle.Text = "Choose an Owner"

                                    For Each owninfo As DORVODOR_LANLAREL_OwnerInfo In oDFM.OwnerCache

                                        If oFolder.ParentInfo.Company_ID = "" Then
                                            ' add this
                                            .lstList.Items.Add(owninfo)

                                        ElseIf oFolder.ParentInfo.Company_ID = owninfo.CompanyID Then
                                            ' add this
                                            .lstList.Items.Add(owninfo)

                                        End If
                                    Next

                                    ' if no owners then you can not add to this folder
                                    If .lstList.Items.Count = 0 Then
                                        ' can't add to this folder

                                        Functions.ShowAlert("The OwnerId is blank for folder '" & oFolder.DisplayName & "'. " & _
                                                            "Additionally you do not have permission to any owners." & ControlChars.CrLf & _
                                                            "Please contact your LANLAREL administrator to set up your user account.", oDFM.ApplicationName)
                                        Exit Sub

                                    ' A single candidate is taken without showing the dialog. With
                                    ' two or more the user chooses, and Cancel ends the drop.
                                    ' Either way, all five owner and company fields on the folder
                                    ' are overwritten from the chosen entry.
                                    ElseIf .lstList.Items.Count = 1 Then
                                        Dim OwnInfo As DORVODOR_LANLAREL_OwnerInfo = .lstList.Items(0)
                                        oFolder.ParentInfo.Owner_ID = OwnInfo.ID
                                        oFolder.OwnerId = OwnInfo.ID
                                        oFolder.ParentInfo.Owner_DisplayName = OwnInfo.DisplayName
                                        oFolder.ParentInfo.Company_ID = OwnInfo.CompanyID
                                        oFolder.ParentInfo.Company_DisplayName = OwnInfo.CompanyDisplayName
                                        OwnInfo = Nothing

                                    Else
                                        ' use shows them the list of people pick one out

                                        If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                                            Dim OwnInfo As DORVODOR_LANLAREL_OwnerInfo = .lstList.SelectedItem
                                            oFolder.ParentInfo.Owner_ID = OwnInfo.ID
                                            oFolder.OwnerId = OwnInfo.ID

                                            oFolder.ParentInfo.Owner_DisplayName = OwnInfo.DisplayName
                                            oFolder.ParentInfo.Company_ID = OwnInfo.CompanyID
                                            oFolder.ParentInfo.Company_DisplayName = OwnInfo.CompanyDisplayName

                                            OwnInfo = Nothing

                                        Else  ' user hit cancel
                                            Exit Sub
                                        End If

                                    End If

                                Finally
                                    ' Disposes the chooser on every path out of the block,
                                    ' including the Exit Sub calls for no owners and for Cancel.
                                    .Dispose()
                                End Try
                            End With

                        Else
                            Functions.ShowAlert("The OwnerId is blank for folder '" & oFolder.DisplayName & "'. " & _
                                                "Additionally you do not have permission to any owners." & ControlChars.CrLf & _
                                                "Please contact your LANLAREL administrator to set up your user account. (OwnerCache is Nothing or .Count =0)", oDFM.ApplicationName)
                            Exit Sub

                        End If

                    End If

                End If

                Try
                    ' vvalue gets the allow list and sAllowString the level text shown in its
                    ' alerts; sBlockString gets the block list and sBlockLevel its level text.
                    ' Both lists are upper-cased here, so the later tests against "ALL" and
                    ' against upper-cased extensions ignore case.
                    vvalue = oDFM.GetFileShareDefaultString("ALLOWUPLOADBYEXTENSION", sAllowString, oFolder.ParentInfo).ToUpper
                    sBlockString = oDFM.GetFileShareDefaultString("BLOCKUPLOADBYEXTENSION", sBlockLevel, oFolder.ParentInfo).ToUpper
                Catch ex As Exception
                    Functions.ShowMessage("Server Error", "Error getting Default Values", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.CrLf & ex.ToString, True)
                    Exit Sub
                End Try

                ' When the allow list is not "ALL" and ScopeLevel ranks the allow level at or
                ' above the block level, the block list is emptied and only the allow list
                ' applies. When the allow list is "ALL", the block list stays in force.
                If Not vvalue.Trim = "ALL" Then
                    If ScopeLevel(sAllowString) >= ScopeLevel(sBlockLevel) Then
                        sBlockString = ""
                    End If
                End If

                'To get templates
                Dim oSSADFSItemTypeList As DORVODOR_LANLAREL_ItemTypeList

                ' Fetches the active item types for the folder's owner, filtered by folder
                ' resource type. The same list supplies the choices for SelectDocumentType and the
                ' LookupLists passed to every CheckIn below.
                oSSADFSItemTypeList = oDFM.Remote.GetItemTypes(oFolder.ParentInfo.Owner_ID, DORVODOR_LANLAREL_Enums.LANLAREL_ListFilterType.FILTER_BY_FOLDER_RESOURCE_TYPE, DORVODOR_Proxy_Constants.ItemType_Status_Active, "")

                ' With Best_Functionality on, the list is also saved locally under the folder's
                ' Library_ID.
                If oDFM.Best_Functionality Then
                    oDFM.FileOps.SaveItemTypeList(oFolder.ParentInfo.Library_ID, oSSADFSItemTypeList)
                End If



                'To select value of doment
                oSDoc = oDFM.Remote.SelectDocumentType("DFM_FILESHARING", oFolder.ParentInfo, oSSADFSItemTypeList, "")


                ' An empty ID from SelectDocumentType ends the drop with no alert and nothing
                ' checked in.
                If oSDoc.ID = "" Then
                    Exit Sub
                End If


                Try
                    ' WhoModifiedValue receives the second value from this call and is not read
                    ' again in this method.
                    sltValue = oDFM.GetFileShareDefaultString("STATUS", WhoModifiedValue, oFolder.ParentInfo)
                Catch ex As Exception
                    Functions.ShowMessage("Server Error", "Error getting Default Values", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.CrLf & ex.ToString, True)
                    Exit Sub
                End Try

                ' Example: a STATUS default of "inactive" becomes "INACTIVE" and sets ItemStatus
                ' to "InActive". Any value not listed leaves ItemStatus at "Draft" and IsFile
                ' False.
                Select Case sltValue.ToUpper
                    Case "", "PROMPT"
                        ' The user is asked only when the chosen document type has no required
                        ' attributes, and the text of the button pressed becomes the status. With
                        ' required attributes, no question is asked and the drop goes on as
                        ' "Draft" with IsFile False.
                        If Not oSDoc.HasRequiredAttributes Then
                            ItemStatus = Functions.ShowAlert("What status would you like these Documents to have?", oDFM.ApplicationName, "Draft", "Active")
                            IsFile = True
                        End If
                    Case "ACTIVE"
                        ItemStatus = "Active"
                        IsFile = True
                    Case "DRAFT"
                        ItemStatus = "Draft"
                        IsFile = True
                    Case "DELETED"
                        ItemStatus = "Deleted"
                        IsFile = True
                    Case "INACTIVE"
                        ItemStatus = "InActive"
                        IsFile = True
                End Select

                ' Exactly two paths that match once the text after their last dot is removed are
                ' checked in together as one item. Example: "C:\Plans\Pump.dwg" and
                ' "C:\Plans\Pump.pdf" both give "C:\Plans\Pump", so they pair. "Pump.dwg" with
                ' "Valve.pdf" do not, and go through the per-file loop.
                If FileList.Length = 2 AndAlso FileList(0).LastIndexOf(".") > -1 AndAlso FileList(1).LastIndexOf(".") > -1 AndAlso FileList(0).Substring(0, FileList(0).LastIndexOf(".")) = FileList(1).Substring(0, FileList(1).LastIndexOf(".")) Then
                    Dim DisplayFileName As String = ""

                    ' Both files of the pair must pass the allow and block tests, and either one
                    ' failing ends the whole drop. The loop below, by contrast, can skip a single
                    ' file.
                    Dim fInfo As New FileInfo(FileList(0))
                    If Not vvalue.Trim = "" AndAlso Not vvalue.ToUpper = "ALL" Then
                        ' The extension is matched against each whole entry of the pipe-joined
                        ' list. A file with no extension matches no entry, so it fails any allow
                        ' list.
                        If Not ExtensionInList(vvalue, fInfo.Extension.ToUpper.Replace(".", "")) Then
                            Functions.ShowAlert("Uploading documents has been restricted by the LANLAREL Administrator (at the " & sAllowString & "level." & ControlChars.CrLf & _
                                                "Only files with these extensions may be uploaded:" & vvalue.Replace("|", " ."), "Uploads limited by extension")
                            Exit Sub
                        End If
                    End If
                    ' And binds tighter than Or, so a block list of ALL rejects the file even when
                    ' the other tests fail. A file with no extension matches no entry of the block
                    ' list.
                    If Not sBlockString.Trim = "" And ExtensionInList(sBlockString, fInfo.Extension.ToUpper.Replace(".", "")) Or sBlockString.ToUpper = "ALL" Then
                        Functions.ShowAlert("Uploading documents has been restricted by the LANLAREL Administrator (at the " & sBlockLevel & "level." & ControlChars.CrLf & _
                                            "Files with these extensions are not allowed:" & sBlockString.Replace("|", " ."), "Uploads limited by extension")

                        Exit Sub
                    End If
                    fInfo = New FileInfo(FileList(1))
                    If Not vvalue.Trim = "" AndAlso Not vvalue.ToUpper = "ALL" Then
                        If Not ExtensionInList(vvalue, fInfo.Extension.ToUpper.Replace(".", "")) Then
                            Functions.ShowAlert("Uploading documents has been restricted by the LANLAREL Administrator (at the " & sAllowString & "level." & ControlChars.CrLf & _
                                                "Only files with these extensions may be uploaded:" & vvalue.Replace("|", " ."), "Uploads limited by extension")
                            Exit Sub
                        End If
                    End If
                    If Not sBlockString.Trim = "" And ExtensionInList(sBlockString, fInfo.Extension.ToUpper.Replace(".", "")) Or sBlockString.ToUpper = "ALL" Then
                        Functions.ShowAlert("Uploading documents has been restricted by the LANLAREL Administrator (at the " & sBlockLevel & "level." & ControlChars.CrLf & _
                                            "Files with these extensions are not allowed:" & sBlockString.Replace("|", " ."), "Uploads limited by extension")

                        Exit Sub
                    End If

                    ' The viewable file goes first in the pipe-joined name passed to CheckIn. A
                    ' path ending in PDF or DWF, in any case, counts as viewable, and the first
                    ' path wins when both qualify. Example: "C:\Plans\Pump.dwg" and
                    ' "C:\Plans\Pump.pdf" give "C:\Plans\Pump.pdf|C:\Plans\Pump.dwg".
                    If FileList(0).ToUpper.EndsWith("PDF") OrElse FileList(0).ToUpper.EndsWith("DWF") Then
                        DisplayFileName = FileList(0) & "|" & FileList(1)

                    ElseIf FileList(1).ToUpper.EndsWith("PDF") OrElse FileList(1).ToUpper.EndsWith("DWF") Then
                        DisplayFileName = FileList(1) & "|" & FileList(0)
                    Else

                        ' When neither path ends in PDF or DWF, the user picks the viewable one;
                        ' Cancel disposes the dialog and ends the drop.
                        With New dlgListChooser
                            .Text = "Choose the Viewable Format"
                            .lblListTitle.Text = "Which file is the Viewable format?"

                            .Icon = Me.Icon
                            .lstList.Items.Add(FileList(0))
                            .lstList.Items.Add(FileList(1))

                            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                If .lstList.SelectedIndex = 0 Then
                                    DisplayFileName = FileList(0) & "|" & FileList(1)
                                Else
                                    DisplayFileName = FileList(1) & "|" & FileList(0)
                                End If
                                .Dispose()
                            Else
                                .Dispose()
                                Exit Sub
                            End If
                        End With
                    End If
                    If Not DisplayFileName = "" Then
                        Try
                            ' With a PreviousItem, the check-in carries a manifest whose
                            ' Previous_Version_ID is that item's ID; otherwise CheckIn is called
                            ' without one. Both calls use NoDistribute.
                            If PreviousItem Is Nothing Then
                                oSSADFSFolderItem = oDFM.CheckIn(DisplayFileName, ItemStatus, IsFile, oSDoc, oSSADFSItemTypeList.LookupLists, GarviTo.DFM_Loose.CheckInAction.NoDistribute, oFolder)
                            Else
                                Dim SM As New DORVODOR_Manifest
                                SM.Previous_Version_ID = PreviousItem.ID

                                oSSADFSFolderItem = oDFM.CheckIn(DisplayFileName, ItemStatus, IsFile, oSDoc, oSSADFSItemTypeList.LookupLists, GarviTo.DFM_Loose.CheckInAction.NoDistribute, oFolder, SM)

                            End If
                        Catch ex As Exception
                            Functions.ShowMessage("Server Error", "GarraRio - Check In Error", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.CrLf & ex.ToString, True)
                            Exit Sub
                        End Try

                        ' An item returned with an empty ID counts as not checked in: nothing is
                        ' added to the tree or to the pending collection, and the drop ends.
                        If (oSSADFSFolderItem.ID = "") Then
                            Exit Sub
                        End If
                        ' The array follows tvwItems' column order: the item object, then ID,
                        ' name, status, version, revision, source application and source type,
                        ' then two images. A parent of -1 appends the node at root level.
                        oParentNode = tvwItems.AppendNode(New Object() {oSSADFSFolderItem, oSSADFSFolderItem.ID, oSSADFSFolderItem.DisplayName, oSSADFSFolderItem.StatusDisplayName, oSSADFSFolderItem.Version, oSSADFSFolderItem.Revision, oSSADFSFolderItem.SourceApplication, oSSADFSFolderItem.SourceType, Functions.UI.ItemHasImages.Images(0), bmpUnknownFile}, -1)
                        Functions.UI.FormatTreeListNodeImage_Remote_Item(oParentNode)
                        ' The pending collection is created on first use and never cleared here,
                        ' so items from successive drops accumulate in it.
                        If IsNothing(oPendingItemCollection) Then
                            oPendingItemCollection = New DORVODOR_LANLAREL_FolderItemCollection3
                        End If
                        oPendingItemCollection.Add(oSSADFSFolderItem)
                        uCheckedInCount += 1

                    End If

                Else

                    ' Paths are checked in one by one. A file that fails the extension rules can
                    ' be skipped or can end the loop, while a check-in error or an empty returned
                    ' ID always ends the loop. Items already checked in stay in the tree and the
                    ' pending collection either way.
                    For uFileCount = 0 To FileList.Length - 1

                        ' Example: the third of five paths shows "3 of 5", then " - Report.docx"
                        ' for an existing file or " - Directory [path]" otherwise.
                        staStatus.Text = (uFileCount + 1).ToString & " of " & FileList.Length.ToString

                        Dim uFile As New FileInfo(FileList(uFileCount))

                        ' Exists is False both for directories and for paths that are gone, so
                        ' both take the Else branch and are checked in without any extension test.
                        If uFile.Exists Then

                            staStatus.Text &= " - " & uFile.Name
                            staStatus.Refresh()
                            ' With And rather than AndAlso, ExtensionInList is called even when
                            ' the allow list is empty or "ALL". The outcome is unchanged, since
                            ' one of the other terms is then False.
                            If Not vvalue.Trim = "" And Not vvalue.ToUpper = "ALL" And Not ExtensionInList(vvalue, uFile.Extension.ToUpper.Replace(".", "")) Then
                                sMsg = "Uploading documents has been restricted by the LANLAREL Administrator"
                                If Not sAllowString = "" Then
                                    sMsg &= " (at the " & sAllowString & " level)."
                                End If
                                ' Choosing "Cancel" stops the remaining files, while any other
                                ' answer skips only this file and moves on to the next.
                                If Not Functions.ShowAlert(sMsg & ControlChars.CrLf & "Only files with these extensions may be uploaded:" & vvalue.Replace("|", " ."), _
                                                           "Uploads limited by extension", "Cancel") = "Cancel" Then
                                    Continue For
                                Else
                                    Exit For
                                End If
                            End If
                            ' The same whole-entry rule applies here: a file with no extension
                            ' matches no entry of the block list.
                            If Not sBlockString.Trim = "" And (ExtensionInList(sBlockString, uFile.Extension.ToUpper.Replace(".", "")) Or sBlockString.ToUpper = "ALL") Then
                                sMsg = "Uploading documents has been restricted by the LANLAREL Administrator"
                                If Not sBlockLevel = "" Then
                                    sMsg &= " (at the " & sBlockLevel & " level)."
                                End If
                                If Not Functions.ShowAlert(sMsg & ControlChars.CrLf & "Files with these extensions are not allowed:" & sBlockString.Replace("|", " ."), _
                                                           "Uploads limited by extension", "Cancel") = "Cancel" Then
                                    Continue For
                                Else
                                    Exit For
                                End If
                            End If

                            Try
                                If PreviousItem Is Nothing Then
                                    oSSADFSFolderItem = oDFM.CheckIn(FileList(uFileCount), ItemStatus, IsFile, oSDoc, oSSADFSItemTypeList.LookupLists, GarviTo.DFM_Loose.CheckInAction.NoDistribute, oFolder)
                                Else

                                    Dim SM As New DORVODOR_Manifest
                                    SM.Previous_Version_ID = PreviousItem.ID

                                    oSSADFSFolderItem = oDFM.CheckIn(FileList(uFileCount), ItemStatus, IsFile, oSDoc, oSSADFSItemTypeList.LookupLists, GarviTo.DFM_Loose.CheckInAction.NoDistribute, oFolder, SM)
                                End If
                            Catch ex As Exception
                                ' A check-in error stops the loop rather than skipping the file,
                                ' so later paths in the list are never tried.
                                Functions.ShowMessage("Server Error", "GarraRio - Check In Error", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.CrLf & ex.ToString, True)
                                Exit For
                            End Try

                            If (oSSADFSFolderItem.ID = "") Then
                                Exit For
                            End If
                            oParentNode = tvwItems.AppendNode(New Object() {oSSADFSFolderItem, oSSADFSFolderItem.ID, oSSADFSFolderItem.DisplayName, oSSADFSFolderItem.StatusDisplayName, oSSADFSFolderItem.Version, oSSADFSFolderItem.Revision, oSSADFSFolderItem.SourceApplication, oSSADFSFolderItem.SourceType, Functions.UI.ItemHasImages.Images(0), bmpUnknownFile}, -1)
                            Functions.UI.FormatTreeListNodeImage_Remote_Item(oParentNode)
                            If IsNothing(oPendingItemCollection) Then
                                oPendingItemCollection = New DORVODOR_LANLAREL_FolderItemCollection3
                            End If
                            oPendingItemCollection.Add(oSSADFSFolderItem)
                            uCheckedInCount += 1

                        Else
                            ' Uses the same check-in steps as an existing file, with the path
                            ' shown as a directory in the status bar and no extension tests.
                            staStatus.Text &= " - Directory [" & FileList(uFileCount) & "]"
                            staStatus.Refresh()

                            Try
                                If PreviousItem Is Nothing Then
                                    oSSADFSFolderItem = oDFM.CheckIn(FileList(uFileCount), ItemStatus, IsFile, oSDoc, oSSADFSItemTypeList.LookupLists, GarviTo.DFM_Loose.CheckInAction.NoDistribute, oFolder)
                                Else
                                    Dim SM As New DORVODOR_Manifest
                                    SM.Previous_Version_ID = PreviousItem.ID
                                    oSSADFSFolderItem = oDFM.CheckIn(FileList(uFileCount), ItemStatus, IsFile, oSDoc, oSSADFSItemTypeList.LookupLists, GarviTo.DFM_Loose.CheckInAction.NoDistribute, oFolder, SM)
                                End If
                            Catch ex As Exception
                                Functions.ShowMessage("Server Error", "GarraRio - Check In Error", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & ControlChars.CrLf & ex.ToString, True)
                                Exit For
                            End Try

                            If (oSSADFSFolderItem.ID = "") Then
                                Exit For
                            End If
                            oParentNode = tvwItems.AppendNode(New Object() {oSSADFSFolderItem, oSSADFSFolderItem.ID, oSSADFSFolderItem.DisplayName, oSSADFSFolderItem.StatusDisplayName, oSSADFSFolderItem.Version, oSSADFSFolderItem.Revision, oSSADFSFolderItem.SourceApplication, oSSADFSFolderItem.SourceType, Functions.UI.ItemHasImages.Images(0), bmpUnknownFile}, -1)
                            Functions.UI.FormatTreeListNodeImage_Remote_Item(oParentNode)
                            If IsNothing(oPendingItemCollection) Then
                                oPendingItemCollection = New DORVODOR_LANLAREL_FolderItemCollection3
                            End If
                            oPendingItemCollection.Add(oSSADFSFolderItem)
                            uCheckedInCount += 1

                        End If


                    Next

                End If

                ' Clears only the local parameter; the caller's array is not affected.
                FileList = Nothing

                ' Column widths are refit once, after all nodes are appended.
                tvwItems.BestFitColumns()
                ' The success message and timer depend on the last item returned, not on
                ' uCheckedInCount. Example: if the first of two files checks in and the second
                ' throws, "Successful Check in 1 file" still shows, because the variable still
                ' holds the first item. If the second instead returns an empty ID, no message
                ' shows.
                If Not oSSADFSFolderItem Is Nothing AndAlso oSSADFSFolderItem.ID <> "" Then
                    ' The interval is 5000 ms, so the timer's Tick comes five seconds after this
                    ' drop finishes.
                    tmrNewItems.Interval = 5000
                    tmrNewItems.Start()
                    ' uCheckedInCount counts the items listed as pending by this drop; a matched
                    ' pair checked in together counts as one.
                    staStatus.Text = "Successful Check in " & uCheckedInCount & " file to " & oDFM.Settings.Core.LANLAREL_Display_Name & " via " & oDFM.Settings.Core.DORVODOR_Display_Name

                End If

            End If

            ' Leaves straight from the Try, so the Catch is skipped while the Finally still
            ' restores the cursor.
            Exit Sub

        Catch ex As Exception
            ' An unexpected exception is logged to the server with the product name and version. A
            ' failure while logging is swallowed, so the Finally still runs.
            Try
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in PasteOrDrop", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception

            End Try
        Finally
            ' Runs on every exit, including each Exit Sub and any exception.
            Cursor.Current = objOldCursor

        End Try

    End Sub


End Class
