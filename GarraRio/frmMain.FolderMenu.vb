' Handles the main form's context-menu commands: adding a subfolder, deleting a folder, clearing
' item sorting, and attaching a viewable format file to a document. The folder handlers read the
' folder object from the node held in oHitInfoFolder, and the document handler reads the item from
' oHitInfoItem, so those hit-test fields must be set before a menu command fires. Both folder
' handlers pass the same gates (folder type, server permissions and the administrator default)
' before they change anything, and each stops at the first failed gate after showing an alert.
' Server work goes through oDFM.Remote, and unexpected exceptions are logged to the server, with
' any failure of the logging itself ignored.
Imports System.Runtime.InteropServices
Imports GarviTo
Imports DFMcore
Imports DFMcore.DFM_Core
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Folder Menu "

    ''' <summary>
    ''' Creates a subfolder on the server under the right-clicked folder, appends a matching node to
    ''' tvwFolders and focuses it. When oDFM.Best_Functionality is set, it also adds a row to the
    ''' local design index and saves that XML.
    ''' </summary>
    Private Sub cmnuAddSubFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuAddSubFolder.Click
        Try
            ' GetFileShareDefaultYesNo fills these two strings ByRef, and they are read only when
            ' that check returns False, to choose which alert explains the refusal.
            Dim sFolderDefaultDisplayLevel As String = ""
            Dim sFolderDefaultDisplayName As String = ""
            Dim bEdit, bChangeLocked As Boolean

            ' The "Folder_Object" column of the node holds the folder object, and any other kind
            ' of node falls through to the "not a folder" alert at the end.
            If TypeOf oHitInfoFolder.Node.GetValue("Folder_Object") Is PelnoRa.DORVODOR_LANLAREL_Folder Then
                Dim oLANLAREL_Folder As PelnoRa.DORVODOR_LANLAREL_Folder = oHitInfoFolder.Node.GetValue("Folder_Object")

                Select Case oLANLAREL_Folder.Type
                    ' Only types 0, 1 and 3 may take subfolders; every other type shows an alert
                    ' naming its TypeDisplayName and stops.
                    Case 0, 1, 3
                        'Do nothing
                    Case Else
                        Functions.ShowAlert("This is a " & oLANLAREL_Folder.TypeDisplayName & " Folder.  Subfolders cannot be added directly to a " & oLANLAREL_Folder.TypeDisplayName & " Folder." & vbNewLine & vbNewLine & _
                        "Please select a different folder and try again.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        Exit Sub
                End Select

                Try
                    ' bEdit and bChangeLocked are filled ByRef. A server failure here aborts
                    ' before any prompt, so nothing is created while the permissions are unknown.
                    oDFM.Remote.GetFolderPermissions(oLANLAREL_Folder.ID, False, bEdit, bChangeLocked)
                Catch ex As Exception
                    Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbNewLine & ex.ToString(), True, 0, True)
                    Exit Sub
                End Try
                ' The lock is tested first, so a locked folder reports the lock even when the user
                ' also lacks Edit permission.
                If bChangeLocked = True Then
                    'Locked because of design index
                    Functions.ShowAlert("Subfolders can not be added to this folder." & vbNewLine & " This folder has version control turned on and is no longer draft.", "Folder Locked", "OK", "", "", 1, 0, False)
                    Exit Sub
                Else
                    If bEdit = False Then
                        'Locked because of lack of permission
                        Functions.ShowAlert("You do not have 'Edit' permission for this folder, so you can not add subfolders." & vbNewLine & "Please contact your LANLAREL administrator to set up your user account.", "No Edit Permission", "OK", "", "", 1, 0, False)
                        Exit Sub
                    End If
                End If

                Try
                    ' False means folder creation is not allowed, and the level/name pair picks
                    ' one of four alerts. Both empty means it was never enabled, an empty name
                    ' means it was disabled at that level, the fixed sentence "User not found in
                    ' specified roles." means a role-based allow excluded this user, and any other
                    ' name is the role it was disabled for.
                    If Not oDFM.GetFileShareDefaultYesNo("ALLOWFOLDERCREATE", sFolderDefaultDisplayLevel, sFolderDefaultDisplayName, oLANLAREL_Folder.ParentInfo) Then
                        If sFolderDefaultDisplayLevel = "" AndAlso sFolderDefaultDisplayName = "" Then
                            Functions.ShowAlert("Create Folder has not been enabled by the LANLAREL Administrator.", "Create Folder not allowed", "OK", "", "", 1, 0, False)
                            Exit Sub
                        ElseIf sFolderDefaultDisplayName = "" Then
                            Functions.ShowAlert("Create Folder has been disabled by the LANLAREL Administrator (at the " & sFolderDefaultDisplayLevel & " level).", "Create Folder has been disabled", "OK", "", "", 1, 0, False)
                            Exit Sub
                        ElseIf sFolderDefaultDisplayName = "User not found in specified roles." Then
                            Functions.ShowAlert("You are not in any of the Roles that allow Create Folder.  Allow by Role is set at the " & sFolderDefaultDisplayLevel & " level.", "Create Folder has been disabled", "OK", "", "", 1, 0, False)
                            Exit Sub
                        Else
                            Functions.ShowAlert("Create Folder has been disabled by the LANLAREL Administrator for User Role " & sFolderDefaultDisplayName & " (at the " & sFolderDefaultDisplayLevel & " level).", "Create Folder has been disabled", "OK", "", "", 1, 0, False)
                            Exit Sub
                        End If
                    End If
                Catch ex As Exception
                    Functions.ShowMessage("Server Error", "Error getting Default Value", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString() & vbNewLine & ex.ToString(), True, 0, True)
                    Exit Sub
                End Try

                ' An empty result, from a cancel or a blank entry, ends the handler without
                ' contacting the server again.
                Dim sNewFolderName As String = Functions.ShowInputBox("Folder Name:", "Create new Folder under " & oLANLAREL_Folder.DisplayName, "", True, False)
                If sNewFolderName = "" Then
                    Exit Sub
                End If

                Try
                    ' The name is checked before CreateSubFolder so that a duplicate is reported
                    ' by name and no creation is attempted.
                    If oDFM.Remote.SubFolderExists(oLANLAREL_Folder, sNewFolderName) Then
                        Functions.ShowAlert("A folder named '" & sNewFolderName & "' already exists in folder " & oLANLAREL_Folder.DisplayName & "." & vbNewLine & _
                                       "Please choose a different folder name and try again.", "Folder was not created", "OK", "", "", 1, 0, False)
                        Exit Sub
                    End If

                    Dim oLANLAREL_NewChildFolder As PelnoRa.DORVODOR_LANLAREL_Folder = oDFM.Remote.CreateSubFolder(oLANLAREL_Folder, sNewFolderName)
                    ' An empty ID on the returned folder is treated as failure, and in that case
                    ' no tree node or design-index row is added.
                    If oLANLAREL_NewChildFolder.ID = "" Then
                        Functions.ShowAlert("Folder could not be created.  You may not have edit permission on this folder.  Please contact your DFM System administrator.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Else
                        Dim oNewTreeNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                        ' The values array fills the node's columns in order (folder object, ID,
                        ' display name), so "Folder_Object" reads back the folder object. The
                        ' parent is the clicked node, passed by its Id.
                        oNewTreeNode = tvwFolders.AppendNode(New Object() {oLANLAREL_NewChildFolder, oLANLAREL_NewChildFolder.ID, oLANLAREL_NewChildFolder.DisplayName}, oHitInfoFolder.Node.Id)

                        Functions.UI.FormatTreeListNodeImage_Remote_Folder(oNewTreeNode)
                        tvwFolders.FocusedNode = oNewTreeNode

                        If oDFM.Best_Functionality Then
                            ' A result of "Cancel" ends the whole process through End, with no
                            ' further cleanup in this handler. A result of "Delete" calls the
                            ' loader a second time, and any other value continues straight on.
                            Dim sResult As String = oDFM.LoadDesignIndexHelper()

                            If sResult = "Cancel" Then
                                End 'Exit whole Application
                            ElseIf sResult = "Delete" Then
                                oDFM.LoadDesignIndexHelper()
                            End If

                            ' The row copies the new folder's name, dates, ID and status so that
                            ' the local design index matches the server. ParentFolderID and
                            ' ProductID come from the parent folder, and DisplayOrder is the fixed
                            ' value 9999 for every folder added here.
                            Dim oTablesFolderRow As DFM_TablesFolderTreeRow
                            oTablesFolderRow = New DFM_TablesFolderTreeRow
                            oTablesFolderRow.ChildFolderDisplayName = oLANLAREL_NewChildFolder.DisplayName
                            oTablesFolderRow.ChildFolderExpireDate = oLANLAREL_NewChildFolder.ExpireDate
                            oTablesFolderRow.ChildFolderID = oLANLAREL_NewChildFolder.ID
                            oTablesFolderRow.ChildFolderReleaseDate = oLANLAREL_NewChildFolder.ReleaseDate
                            oTablesFolderRow.ChildFolderStatus = oLANLAREL_NewChildFolder.Status
                            oTablesFolderRow.DisplayOrder = 9999
                            oTablesFolderRow.ParentFolderID = oLANLAREL_Folder.ID
                            oTablesFolderRow.ProductID = oLANLAREL_Folder.ParentInfo.Product_ID
                            oDFM.Tables.DesignIndex.FolderTree.Add(oTablesFolderRow)
                            ' The save follows the Add directly, so the design index on disk
                            ' includes the new row.
                            oDFM.FileOps.SaveDesignIndexXML()
                        End If
                    End If

                Catch ex As Exception
                    ' This catch covers the existence check, the creation and the index update. If
                    ' the exception comes after CreateSubFolder has returned, the server folder
                    ' already exists even though the tree or index step did not finish.
                    Functions.ShowMessage("Server Error", "Cannot Create Folder", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString() & vbNewLine & ex.ToString(), True, 0, True)
                End Try
            Else
                Functions.ShowAlert("This is not a folder.  Subfolders can not be added here.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
            End If
        Catch ex As Exception
            Try
                ' The outer catch only logs to the server and shows nothing to the user. An
                ' exception from the logging call is swallowed, so the handler never throws back
                ' into the menu.
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, "Unhandled exception in cmnuAddSubFolder_Click", _
                                            Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the right-clicked folder on the server and removes its node from tvwFolders. This
    ''' happens only after the type, root, administrator-default and permission checks and a
    ''' confirmation prompt.
    ''' </summary>
    Private Sub cmnuDeleteFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuDeleteFolder.Click
        Try
            Dim sFolderDefaultDisplayLevel As String = ""
            Dim sFolderDefaultDisplayName As String = ""
            If TypeOf oHitInfoFolder.Node.GetValue("Folder_Object") Is PelnoRa.DORVODOR_LANLAREL_Folder Then

                Dim oLANLAREL_Folder As PelnoRa.DORVODOR_LANLAREL_Folder = oHitInfoFolder.Node.GetValue("Folder_Object")
                Dim bEdit, bChangeLocked As Boolean

                Select Case oLANLAREL_Folder.Type
                    Case 0  'Only delete Public folders
                        'Do nothing
                    Case Else
                        Functions.ShowAlert(oLANLAREL_Folder.DisplayName & " is a " & oLANLAREL_Folder.TypeDisplayName & " Folder so it cannot be deleted." & vbNewLine & vbNewLine & _
                        "Please select a different folder and try again.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        Exit Sub
                End Select

                ' A node with no ParentNode is top-level in the tree, and such folders are never
                ' deleted here.
                If oHitInfoFolder.Node.ParentNode Is Nothing Then
                    Functions.ShowAlert("The root folder can not be removed from the project." & vbNewLine & vbNewLine & _
                    "Please select a sub-folder and try again.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Exit Sub
                End If

                Try
                    ' Here the administrator default is checked before folder permissions, which
                    ' is the reverse of the add handler. A folder that the administrator disabled
                    ' therefore reports that even when it is also locked. The four alert cases are
                    ' decoded the same way as for creation.
                    If Not oDFM.GetFileShareDefaultYesNo("ALLOWFOLDERDELETE", sFolderDefaultDisplayLevel, sFolderDefaultDisplayName, oLANLAREL_Folder.ParentInfo) Then
                        If sFolderDefaultDisplayLevel = "" AndAlso sFolderDefaultDisplayName = "" Then
                            Functions.ShowAlert("Delete Folder has not been enabled by the LANLAREL Administrator.", "Delete Folder not allowed", "OK", "", "", 1, 0, False)
                            Exit Sub
                        ElseIf sFolderDefaultDisplayName = "" Then
                            Functions.ShowAlert("Delete Folder has been disabled by the LANLAREL Administrator (at the " & sFolderDefaultDisplayLevel & " level).", "Delete Folder has been disabled", "OK", "", "", 1, 0, False)
                            Exit Sub
                        ElseIf sFolderDefaultDisplayName = "User not found in specified roles." Then
                            Functions.ShowAlert("You are not in any of the Roles that allow Delete Folder.  Allow by Role is set at the " & sFolderDefaultDisplayLevel & " level.", "Delete Folder has been disabled", "OK", "", "", 1, 0, False)
                            Exit Sub
                        Else
                            Functions.ShowAlert("Delete Folder has been disabled by the LANLAREL Administrator for User Role " & sFolderDefaultDisplayName & " (at the " & sFolderDefaultDisplayLevel & " level).", "Delete Folder has been disabled", "OK", "", "", 1, 0, False)
                            Exit Sub
                        End If
                    End If
                Catch ex As Exception
                    Functions.ShowMessage("Server Error", "Error getting Default Value", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString() & vbNewLine & ex.ToString(), True, 0, True)
                    Exit Sub
                End Try

                Try
                    ' A server failure while reading permissions aborts before the confirmation
                    ' prompt, so nothing is deleted.
                    oDFM.Remote.GetFolderPermissions(oLANLAREL_Folder.ID, False, bEdit, bChangeLocked)
                Catch ex As Exception
                    Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbNewLine & ex.ToString(), True, 0, True)
                    Exit Sub
                End Try
                If bChangeLocked = True Then
                    'Locked because of design index
                    Functions.ShowAlert("Folder can not be Deleted." & vbNewLine & " This folder has version control turned on and is no longer draft.", "Folder Locked", "OK", "", "", 1, 0, False)
                    Exit Sub
                Else
                    If bEdit = False Then
                        'Locked because of lack of permission
                        Functions.ShowAlert("You do not have 'Edit' permission for this folder." & vbNewLine & "Please contact your LANLAREL administrator to set up your user account.", "No Edit Permission", "OK", "", "", 1, 0, False)
                        Exit Sub
                    End If
                End If


                ' Only the "Delete" button text proceeds; "Cancel" or any other result exits
                ' without touching the server.
                If Functions.ShowAlert("Are you sure you want to delete folder:" & vbNewLine & oLANLAREL_Folder.DisplayName, "Confirm Folder Delete", "Delete", "Cancel", "", 1, 0, False) = "Delete" Then
                    Try
                        oDFM.Remote.DeleteFolder(oLANLAREL_Folder)
                        ' The node is removed only after DeleteFolder returns without an
                        ' exception, so a server failure leaves the tree unchanged.
                        tvwFolders.Nodes.Remove(oHitInfoFolder.Node)
                    Catch ex As Exception
                        Functions.ShowMessage("Server Error", "Cannot Delete Folder", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString() & vbNewLine & ex.ToString(), True, 0, True)
                        Exit Sub
                    End Try
                Else
                    Exit Sub
                End If
            Else
                Functions.ShowAlert("This is not a folder so it cannot be deleted.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
            End If
        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, "Unhandled exception in cmnuDeleteFolder_Click", _
                                            Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Clears column sorting on tvwItems, then calls the folder focus handler directly with Nothing
    ''' as sender. The current node is passed as both the old and the new focus, so whatever that
    ''' handler does for the focused folder runs again without the focus moving.
    ''' </summary>
    Private Sub cmnuClearSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuClearSort.Click
        tvwItems.ClearSorting()
        Dim ea As New DevExpress.XtraTreeList.FocusedNodeChangedEventArgs(tvwFolders.FocusedNode, tvwFolders.FocusedNode)
        tvwFolders_FocusedNodeChanged(Nothing, ea)
    End Sub
#End Region

#Region " Document Menu "

    ''' <summary>
    ''' Lets the user pick a local file and submits it through oDFM.AddFormat as an "Electronic"
    ''' format of the selected document, flagged as its default viewable format. The folder of the
    ''' chosen file is remembered under the current user's registry as the starting point for next
    ''' time.
    ''' </summary>
    Private Sub cmnuAddViewableFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuAddViewableFormat.Click
        Try
            ' oHitInfoItem may be Nothing when no item was hit, and then the handler does nothing.
            If Not oHitInfoItem Is Nothing Then
                If TypeOf oHitInfoItem.Node.GetValue("Item_Object") Is PelnoRa.DORVODOR_LANLAREL_FolderItem3 Then
                    Dim oManifest As New PelnoRa.DORVODOR_Manifest
                    Dim oAddFormat As New PelnoRa.DORVODOR_Manifest_AddFormat
                    Dim sFileNameArray(0) As String
                    Dim sLastAddViewableLocation As String = ""

                    Dim oLANLAREL_Item As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = oHitInfoItem.Node.GetValue("Item_Object")
                    ' Items whose Status is "Pending" or "Edit" are rejected before any server
                    ' call.
                    If oLANLAREL_Item.Status = "Pending" Then
                        Functions.ShowAlert("Formats can not be added to this document because it is pending." & vbNewLine & "Pending items are on the design server waiting to be processed into the LANLAREL system.", "Cannot Add Format to " & oLANLAREL_Item.DisplayName, "OK", "", "", 1, 0, False)
                        Exit Sub
                    ElseIf oLANLAREL_Item.Status = "Edit" Then
                        Functions.ShowAlert("Formats can not be added to this document because it is an Edit document." & vbNewLine & "Edit documents do not exist yet in the LANLAREL system.", "Cannot Add Format to " & oLANLAREL_Item.DisplayName, "OK", "", "", 1, 0, False)
                        Exit Sub
                    End If

                    ' Full item details are fetched here; EnterDateTime becomes the baseline for
                    ' the file-age warning, and Formats supplies the attributes compared below.
                    Dim oLANLAREL_Item_Heavy As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = oDFM.Remote.GetItemDetails(oLANLAREL_Item.ID)
                    Dim dtMarkup_CreationTime As Date
                    dtMarkup_CreationTime = oLANLAREL_Item_Heavy.EnterDateTime
                    ' Only items that already have a default viewable format are checked further.
                    If oLANLAREL_Item.DefaultViewableFormatID <> "" Then

                        ' The add is refused when there is no default design format, or when
                        ' DFM_ATTR002 on component row 1 of the viewable format differs from
                        ' SYS_ATTR202 on the design format. When the two values match, the item is
                        ' allowed another viewable format.
                        If oLANLAREL_Item_Heavy.DefaultDesignFormatId = "" OrElse oLANLAREL_Item_Heavy.Formats.Item(oLANLAREL_Item.DefaultViewableFormatID).Components.Row(1).Attributes.Item("DFM_ATTR002").Value <> oLANLAREL_Item_Heavy.Formats.Item(oLANLAREL_Item.DefaultDesignFormatID).Attributes.Item("SYS_ATTR202").Value Then
                            Functions.ShowAlert("A viewable format can not be added to this document because it already has a viewable format.", "Cannot Add Format to " & oLANLAREL_Item.DisplayName, "OK", "", "", 1, 0, False)
                            Exit Sub
                        End If
                    End If

                    Dim regkey As Microsoft.Win32.RegistryKey
                    ' If the key is missing, sLastAddViewableLocation stays empty and the picker
                    ' gets no remembered start folder.
                    regkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")
                    If Not regkey Is Nothing Then
                        sLastAddViewableLocation = regkey.GetValue("LastAddViewableLocation")
                        'Close the key
                        regkey.Close()
                        regkey = Nothing
                    End If


                    ' An empty return means no file was chosen, and then nothing else happens.
                    sFileNameArray(0) = Functions.GetFile(sLastAddViewableLocation, "Pick a file that is the Markup of " & oLANLAREL_Item.DisplayName, "File (*.*)|*.*", False)

                    If sFileNameArray(0) <> "" Then
                        Dim fiMarkup As New IO.FileInfo(sFileNameArray(0))
                        If fiMarkup.Exists Then
                            ' For example, a file created yesterday and picked for a document
                            ' entered today triggers the warning. Choosing "Cancel" stops, and
                            ' choosing "Add" continues with the upload.
                            If fiMarkup.CreationTime < dtMarkup_CreationTime Then
                                If Functions.ShowAlert("Warning: The file you picked is older than the document you are adding it to.  Are you sure this is the correct viewable file?" & vbNewLine & vbNewLine & _
                                   "     " & fiMarkup.Name & " was created at: " & fiMarkup.CreationTime.ToString("G") & _
                                   vbNewLine & "     " & oLANLAREL_Item_Heavy.DisplayName & " was created at: " & dtMarkup_CreationTime.ToString("G"), oDFM.ApplicationName, "Add", "Cancel", "", 2, 0, False) = "Cancel" Then
                                    Exit Sub
                                End If
                            End If

                            ' Of the four default flags, only SetDefaultViewable is True, so only
                            ' the viewable default is requested for the new format, and no
                            ' thumbnail clearing is requested.
                            oAddFormat.FormatType = "Electronic"
                            'Set the Defaults
                            oAddFormat.SetDefaultMarkUp = False
                            oAddFormat.SetDefaultElectronic = False
                            oAddFormat.SetDefaultPrintable = False
                            oAddFormat.SetDefaultViewable = True
                            oAddFormat.ClearThumbnail = False
                            oAddFormat.DisplayName = "Viewable Format (Added)"

                            ' The manifest names the target item by ID, display name and
                            ' ParentInfo and carries the format settings built above.
                            oManifest.Design_ID = oLANLAREL_Item.ID
                            oManifest.Item_Name = oLANLAREL_Item.DisplayName
                            oManifest.ParentInfo = oLANLAREL_Item.ParentInfo

                            oManifest.AddFormat = oAddFormat

                            oDFM.AddFormat(sFileNameArray(0), oManifest)

                            ' CreateSubKey opens the key or creates it. Only the file's directory
                            ' is stored, and only after AddFormat has returned, so an exception
                            ' during the upload leaves the remembered location unchanged.
                            regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")
                            'Set the name-value pair
                            regkey.SetValue("LastAddViewableLocation", IO.Path.GetDirectoryName(sFileNameArray(0)))
                            'close the key
                            regkey.Close()
                            regkey = Nothing
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Unlike the folder handlers, this catch both shows the error to the user and logs it
            ' to the server, and a failure of the logging is ignored.
            Functions.ShowMessage("Server Error", "Cannot Add Format", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString() & vbNewLine & ex.ToString(), True, 0, True)
            Try
                oDFM.Remote.CreateExceptionLogEntry(Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, "Unhandled exception in cmnuAddViewableFormat_Click", _
                                            Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception
            End Try
        End Try
    End Sub

#End Region

End Class
