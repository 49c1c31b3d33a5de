' Runs the Edit context-menu command on the document under the tree-list hit point. When online,
' it checks the selected server item in order: source application and type, pending status, folder
' Edit permission, role-based default, and whether this or another revision is under change. It
' then either resumes an existing edit copy in the Editspace or checks the document out, copies
' its folder into a new GUID-named Editspace folder as "Edit of <name>", records the new design in
' Design.xml and the design index, adds a tree node, and launches the file. When offline, it can
' only resume an edit that Design.xml already points to. All steps share the single
' oDFM.Tables.Design record, so the order of ClearAll, setting Design_ID and LoadDesignXML decides
' which design each later step reads or saves.
#Region "Imports"
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Web.HttpUtility
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DFMcore
Imports GarviTo
Imports PelnoRa
Imports DFMcore.DFM_Core
Imports DFMcore.DFM_CoreTables

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each refusal shows an alert and leaves through Exit Sub, and nothing is changed on the
    ''' server or on disk before the CheckOut call, so every early exit before it leaves state as it
    ''' was. The outer Finally disposes whichever Process object the variable holds at that point.
    ''' </summary>
    Private Sub cmnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuEdit.Click
        ' Script to edit a docuemnt
        Dim process As New Diagnostics.Process
        ' Stays empty unless an unfinished edit copy is found on this workstation; a non-empty
        ' value switches the method into the resume path, which launches that file and never
        ' checks out again.
        Dim FilePath As String = ""
        ' Read only after GetFolderPermissions, which receives it as its third argument; if that
        ' call does not set it, it stays False and the edit is refused.
        Dim EditEnabled As Boolean
        ' -1 makes AppendNode add the new node at the root; otherwise it holds the tree node Id of
        ' the previous version so the edit copy is nested under it.
        Dim placement As Integer = -1
        ' One GUID serves three roles for the new edit: the Editspace subfolder name (through
        ' RelativeDesignPath), the new Design_ID and its EditGUID.
        Dim newGUID As String = ""
        ' Both this and EditUserRoleDefault are filled by GetFileShareDefaultYesNo and are used
        ' only to choose which refusal message is shown when edit is not allowed.
        Dim EditDefaultLevel As String = ""
        Dim EditUserRoleDefault As String = ""

        ' Any exception not caught by an inner handler reaches the outer Catch, which tries to log
        ' it on the server, ignores a logging failure, and then shows the error.
        Try
            ' Online mode can start a new edit; the Else branch (offline) can only resume one,
            ' because starting an edit needs server calls for permissions, item details and
            ' checkout.
            If oDFM.Online = True Then
                ' Only server folder items of this type are handled; any other object stored in
                ' Item_Object while online falls through with no message and no action.
                If TypeOf oHitInfoItem.Node.GetValue("Item_Object") Is DORVODOR_LANLAREL_FolderItem3 Then
                    Dim mItem As DORVODOR_LANLAREL_FolderItem3
                    mItem = CType(oHitInfoItem.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)
                    ' This source application is refused outright, before any type, status or
                    ' permission check.
                    If mItem.SourceApplication = "AutoCAD" Then
                        DFMcore.DFM_Core.Functions.ShowAlert("Can not Edit " & mItem.DisplayName & " because it is a Managed AutoCAD Document." & vbNewLine & _
                            "Managed AutoCAD Formats are encrypted and password protected, so opening the Compressed Document is not possible.", oDFM.ApplicationName, "OK", "", "", AlertButtons.OK, 0, False)
                        Exit Sub
                    ElseIf mItem.SourceApplication <> "File Sharing" Then
                        ' Any source application other than "File Sharing" is refused; the message
                        ' names the actual application and subtype so the user can see why.
                        DFMcore.DFM_Core.Functions.ShowAlert("Can not Edit " & mItem.DisplayName & " because it is not a File Sharing Document." & vbNewLine & _
                            mItem.DisplayName & " is from Application '" & mItem.SourceApplication & "' Subtype is '" & mItem.SourceType & "'.", _
                            oDFM.ApplicationName, "OK", "", "", AlertButtons.OK, 0, False)
                        Exit Sub
                    Else
                        ' Share File, Share Folder, Share DWG and Publish & Share DWG fall through
                        ' to the checks below. Publish Sheet is refused because it has no design
                        ' format, and any other value is refused as an unknown type, with the
                        ' running version shown.
                        Select Case mItem.SourceType
                            Case "Share File"
                                'OK
                            Case "Share Folder"
                                'OK
                            Case "Publish Sheet"
                                DFMcore.DFM_Core.Functions.ShowAlert("This document cannot be edited because it was Published with the DFM AutoCAD Plug-In." & vbCrLf & _
                                    "Published files only have viewable and printable formats; they do not have a design format to edit." & vbCrLf & vbCrLf & _
                                    "Have the originator do a 'Publish & Share' then try again.", "Cannot Edit " & mItem.DisplayName, "OK", "", "", AlertButtons.OK, 0, False)
                                Exit Sub
                            Case "Share DWG"
                                'OK
                            Case "Publish & Share DWG"
                                'OK
                            Case Else
                                DFMcore.DFM_Core.Functions.ShowAlert("Can not Check Out " & mItem.DisplayName & " because '" & mItem.SourceType & "' is not one of the known file types." & vbNewLine & vbNewLine & _
                                    "This is version " & Application.ProductVersion & "  Please download and install the latest version of GarraRio", oDFM.ApplicationName, "OK", "", "", AlertButtons.OK, 0, False)
                                Exit Sub
                        End Select
                        ' Pending items are refused before any permission call, so no server round
                        ' trip is spent on them.
                        If mItem.Status = "Pending" Then
                            DFMcore.DFM_Core.Functions.ShowAlert("This document cannot be edited because it is pending." & vbCrLf & _
                                "Pending items are on the design server waiting to be processed into the LANLAREL system.", "Cannot Edit " & mItem.DisplayName, "OK", "", "", AlertButtons.OK, 0, False)
                            Exit Sub
                        Else
                            ' Get the folder permission
                            Try
                                ' Permissions are read for the parent folder, not for the item
                                ' itself. A failure here shows a server error and stops, rather
                                ' than treating the user as lacking permission.
                                oDFM.Remote.GetFolderPermissions(mItem.ParentInfo.Folder_ID, _
                                    False, EditEnabled, False)
                            Catch ex As Exception
                                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve the Folder Permissions", oDFM.DFMex.FormatMessage(ex.Message), _
                                                                       Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                                Exit Sub
                            End Try
                            ' Verify that we hae permission to edit the document
                            If EditEnabled = False Then
                                ' The message names the parent folder, because Edit permission is
                                ' granted per folder.
                                DFMcore.DFM_Core.Functions.ShowAlert("You do not have 'Edit' permission for folder '" & mItem.ParentInfo.Folder_DisplayName & "', so you can not edit documents." & vbCrLf & _
                                    "Please contact your LANLAREL administrator to set up your user account.", "No Edit Permission", "OK", "", "", AlertButtons.OK, 0, False)
                                Exit Sub
                            End If
                            ' Check for "Allow By Role" to see if we are allowed to edit
                            Try
                                ' A False result from the ALLOWCHECKOUT default blocks the edit.
                                ' The two output strings then pick the message: both empty means
                                ' never enabled; only a level means disabled at that level; the
                                ' exact role text "User not found in specified roles." means the
                                ' user has none of the allowed roles; any other role text names
                                ' the role that is disabled.
                                If oDFM.GetFileShareDefaultYesNo("ALLOWCHECKOUT", EditDefaultLevel, EditUserRoleDefault, mItem.ParentInfo) = False Then
                                    ' The order of these tests matters: the empty checks must come
                                    ' before the role-text comparison, or an empty role string
                                    ' would be reported as a named role.
                                    If EditDefaultLevel = "" And EditUserRoleDefault = "" Then
                                        DFMcore.DFM_Core.Functions.ShowAlert("Edit has not been enabled by the LANLAREL Administrator.", "Edit not allowed", "OK", "", "", AlertButtons.OK, 0, False)
                                        Exit Sub
                                    ElseIf EditUserRoleDefault = "" Then
                                        DFMcore.DFM_Core.Functions.ShowAlert("Edit has been disabled by the LANLAREL Administrator (at the " & EditDefaultLevel & " level).", "Edit has been disabled", "OK", "", "", AlertButtons.OK, 0, False)
                                        Exit Sub
                                    ElseIf EditUserRoleDefault = "User not found in specified roles." Then
                                        DFMcore.DFM_Core.Functions.ShowAlert("You are not in any of the Roles that allow Edit.  Allow by Role is set at the " & EditDefaultLevel & " level.", "Edit has been disabled", "OK", "", "", AlertButtons.OK, 0, False)
                                        Exit Sub
                                    Else
                                        DFMcore.DFM_Core.Functions.ShowAlert("Edit has been disabled by the LANLAREL Administrator for User Role " & EditUserRoleDefault & " (at the " & EditDefaultLevel & " level).", "Edit has been disabled", "OK", "", "", AlertButtons.OK, 0, False)
                                        Exit Sub
                                    End If
                                End If
                            Catch ex As Exception
                                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Error getting Default Value", oDFM.DFMex.FormatMessage(ex.Message), _
                                                                       Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                                Exit Sub
                            End Try
                            ' Check to see if another version is being changed - allow Admin to Override check out ONLY
                            Dim vItem As DORVODOR_LANLAREL_Item_Heavy
                            ' Any exception inside this block, including a failed server call, is
                            ' reported and the edit stops. The Finally
                            ' still runs when one of the Exit Sub statements leaves early.
                            Try
                                ' UserID is compared with each UnderChangeEntityId below, so a
                                ' change held by the current user is never reported as a conflict.
                                Dim UserFirstName As String = ""
                                Dim UserID As String = ""

                                ' Get Information about the current user
                                oDFM.Remote.GetLANLARELCreationInfo(UserFirstName, Nothing, UserID)
                                ' An item already in Edit status is itself a local edit copy, so
                                ' the version to check is the one it was made from
                                ' (PreviousVersionId). Otherwise every version of the item is
                                ' checked.
                                If mItem.Status = "Edit" Then
                                    vItem = oDFM.Remote.GetItemDetails(mItem.PreviousVersionId)
                                    ' A change held by another user stops a non-administrator. An
                                    ' administrator is asked instead, and only the Cancel answer
                                    ' stops.
                                    If Not vItem.UnderChangeStatus = "NotUnderChange" Then
                                        If Not vItem.UnderChangeEntityId = UserID Then
                                            If Not oDFM.Remote.UserIsAdmin() Then
                                                DFMcore.DFM_Core.Functions.ShowAlert(UserFirstName & " can not Edit this document because it is " & vItem.UnderChangeStatusDisplayName & _
                                                    " by " & vItem.UnderChangeEntityName & "." & vbCrLf & "Ask " & _
                                                    vItem.UnderChangeEntityName & " (or a LANLAREL Administrator) to Submit the Edit then try again." & vbCrLf & vbCrLf & _
                                                    "Reason: " & vItem.UnderChangeComment, "Can not Edit " & mItem.DisplayName, "OK", "", "", AlertButtons.OK, 0, False)
                                                Exit Sub
                                            Else
                                                ' ShowAlert's result is compared with the second
                                                ' button's caption, so "Cancel" stops the edit and
                                                ' any other result, including "Continue", goes on.
                                                If DFMcore.DFM_Core.Functions.ShowAlert("This document is " & vItem.UnderChangeStatusDisplayName & _
                                                    " by " & vItem.UnderChangeEntityName & "." & vbCrLf & "You (" & UserFirstName & _
                                                    ") are an Administrator so you are allowed to Edit documents that other people are changing.  " & _
                                                    "Would you like to continue Edit of this document?", "Edit " & vItem.DisplayName & "?", _
                                                    "Continue", "Cancel", "", AlertButtons.OK, 0, False) = "Cancel" Then
                                                    Exit Sub
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Mode is not Edit on the main file so loop through all other revisions of this file
                                    Dim sItem As DORVODOR_LANLAREL_ItemInfo
                                    ' Each version under change is handled in one of two ways. If
                                    ' another user holds it, a different revision gives the
                                    ' "another revision" message and the selected one gives the
                                    ' plain message, each with the administrator override. If the
                                    ' current user holds it, a local edit record must exist on
                                    ' this workstation.
                                    For Each sItem In oDFM.Remote.GetAllItemVersions(mItem.ID)
                                        If Not sItem.UnderChangeStatus = "NotUnderChange" Then
                                            If Not sItem.UnderChangeEntityId = UserID Then
                                                ' The full details are fetched only to show the
                                                ' holder's name, status text and comment; the list
                                                ' entry is enough for the tests.
                                                vItem = oDFM.Remote.GetItemDetails(sItem.ID)
                                                ' Matching IDs means the conflict is on the selected
                                                ' item itself, so the message leaves out the
                                                ' revision number.
                                                If Not mItem.ID = sItem.ID Then
                                                    If Not oDFM.Remote.UserIsAdmin() Then
                                                        DFMcore.DFM_Core.Functions.ShowAlert(UserFirstName & " can not Edit this document because another revision (" & _
                                                            sItem.Revision & ") is " & vItem.UnderChangeStatusDisplayName & _
                                                            " by " & vItem.UnderChangeEntityName & "." & vbCrLf & "Ask " & _
                                                            vItem.UnderChangeEntityName & " (or a LANLAREL Administrator) to Submit the Edit then try again." & vbCrLf & vbCrLf & _
                                                            "Reason: " & vItem.UnderChangeComment, "Can not Edit " & mItem.DisplayName, "OK", "", "", AlertButtons.OK, 0, False)
                                                        Exit Sub
                                                    Else
                                                        If DFMcore.DFM_Core.Functions.ShowAlert("Another revision (" & sItem.Revision & _
                                                            ") of this document is " & vItem.UnderChangeStatusDisplayName & _
                                                            " by " & vItem.UnderChangeEntityName & "." & vbCrLf & "You (" & UserFirstName & _
                                                            ") are an Administrator so you are allowed to Edit documents that other people are changing.  " & _
                                                            "Would you like to continue Edit of this document?", "Edit " & vItem.DisplayName & "?", _
                                                            "Continue", "Cancel", "", AlertButtons.OK, 0, False) = "Cancel" Then
                                                            Exit Sub
                                                        End If
                                                    End If
                                                Else
                                                    ' Same rule as the revision case above: a
                                                    ' non-administrator is stopped, and an administrator
                                                    ' may continue after confirming.
                                                    If Not oDFM.Remote.UserIsAdmin() Then
                                                        DFMcore.DFM_Core.Functions.ShowAlert(UserFirstName & " can not Edit this document because it is " & vItem.UnderChangeStatusDisplayName & _
                                                            " by " & vItem.UnderChangeEntityName & "." & vbCrLf _
                                                            & "Ask " & vItem.UnderChangeEntityName & " (or a LANLAREL Administrator) to Submit the Edit then try again." & vbCrLf & vbCrLf & _
                                                            "Reason: " & vItem.UnderChangeComment, "Can not Edit " & mItem.DisplayName, "OK", "", "", AlertButtons.OK, 0, False)
                                                        Exit Sub
                                                    Else
                                                        If DFMcore.DFM_Core.Functions.ShowAlert("This document is " & vItem.UnderChangeStatusDisplayName & _
                                                            " by " & vItem.UnderChangeEntityName & "." & vbCrLf & "You (" & UserFirstName & _
                                                            ") are an Administrator so you are allowed to Edit documents that other people are changing.  " & _
                                                            "Would you like to continue Edit of this document?", "Edit " & vItem.DisplayName & "?", _
                                                            "Continue", "Cancel", "", AlertButtons.OK, 0, False) = "Cancel" Then
                                                            Exit Sub
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' Check if design file on hard drive is part of an unfinished Edit/Revise/Split/Merge... in the Editspace
                                                ' wanted to move this to one place in the Download procedures to clean all of this.
                                                ' *** 2010-02-09 starting to uncover some problems with the comparision below
                                                oDFM.Tables.Design.ClearAll()
                                                ' The local check uses the selected item's design
                                                ' folder (mItem.ID), not the matching version's ID.
                                                ' Design_ID is set after ClearAll and before
                                                ' DesignPath is read for the existence test.
                                                oDFM.Tables.Design.Design_ID = mItem.ID
                                                If File.Exists(oDFM.Tables.Design.DesignPath & "\Design.xml") Then
                                                    ' Load the design information - to get the EditGUID for comparison to the ROSpace folder
                                                    oDFM.FileOps.LoadDesignXML(mItem.ID)
                                                End If
                                                ' An empty EditGUID means this workstation has no
                                                ' record of the user's own edit: either Design.xml
                                                ' is missing or it names no edit copy. The change is
                                                ' then treated as held elsewhere and the edit is
                                                ' refused.
                                                If oDFM.Tables.Design.EditGUID = "" Then
                                                    ' If no EditGUID is found then rag it as an error
                                                    vItem = oDFM.Remote.GetItemDetails(sItem.ID)
                                                    DFMcore.DFM_Core.Functions.ShowAlert(UserFirstName & " can not Edit this document because another version is " & vItem.UnderChangeStatusDisplayName & _
                                                        " by " & vItem.UnderChangeEntityName & "." & vbCrLf & "Ask " & _
                                                        vItem.UnderChangeEntityName & " (or a LANLAREL Administrator) to Submit the Edit then try again." & vbCrLf & vbCrLf & _
                                                        "Reason: " & vItem.UnderChangeComment, "Can not Edit " & mItem.DisplayName, "OK", "", "", AlertButtons.OK, 0, False)
                                                    Exit Sub
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Catch ex As Exception
                                ' Any failure while checking change status, including a server
                                ' call, stops the edit rather than risking a second checkout.
                                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Verify the Edit Status", oDFM.DFMex.FormatMessage(ex.Message), _
                                                                       Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                                Exit Sub
                            Finally
                                ' Runs on every exit from the Try, including each Exit Sub inside
                                ' it.
                                vItem = Nothing
                            End Try

                            ' Check to see if user has Design file someplace else in the Edigspace
                            ' FilePath will contain the information necessary to start the Editing
                            FilePath = ""
                            ' first check to see if the file is present in the Editspace from this workstation
                            ' This is used to resume a previously Edit of the design.xml file points to a file in the Editspace
                            oDFM.Tables.Design.ClearAll()
                            ' The Design record is rebuilt for the selected item so the resume
                            ' test reads only this item's Design.xml. A record left over from the
                            ' loop above must not be reused.
                            oDFM.Tables.Design.Design_ID = mItem.ID
                            If File.Exists(oDFM.Tables.Design.DesignPath & "\Design.xml") Then
                                ' Load the design information - to get the EditGUID for comparison to the ROSpace folder
                                oDFM.FileOps.LoadDesignXML(mItem.ID)
                            End If
                            ' Three cases. EditGUID equal to Design_ID means this folder is itself
                            ' an edit copy. A different non-empty EditGUID means the edit copy
                            ' lives in the folder named by that GUID, and its Design.xml is loaded
                            ' in place of the current record. An empty EditGUID means there is no
                            ' edit to resume, and FilePath stays empty.
                            If oDFM.Tables.Design.EditGUID = oDFM.Tables.Design.Design_ID Then
                                ' Design.xml points to an Edit copy in the Editspace folder
                                FilePath = oDFM.Tables.Design.DesignFormatFullPath
                            ElseIf Not oDFM.Tables.Design.EditGUID = "" Then
                                ' The edit folder path is DesignSpacePath plus
                                ' RelativeDesignPath(EditGUID). If that folder has no Design.xml,
                                ' the pointer is broken, and the method stops instead of starting
                                ' a fresh checkout.
                                If File.Exists(oDFM.Settings.Core.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(oDFM.Tables.Design.EditGUID) & "\Design.xml") Then
                                    oDFM.FileOps.LoadDesignXML(oDFM.Tables.Design.EditGUID)
                                    FilePath = oDFM.Tables.Design.DesignFormatFullPath
                                Else
                                    DFMcore.DFM_Core.Functions.ShowAlert("An error has occured.  The design.xml information file was not found.  Please contact your LANLAREL Administrator.", "File not Found.", "OK", "", "", AlertButtons.OK, 0, False)
                                    Exit Sub
                                End If
                            End If
                            ' Resume path: it launches the existing edit copy and returns, so
                            ' nothing below (checkout, copy, index update) runs for an edit
                            ' already in progress.
                            If Not FilePath = "" Then
                                ' A design was found to edit in the Editspace.
                                ' Start with a quick check to see that the file path is ok - likely a file name change
                                If Not File.Exists(FilePath) Then
                                    ' Recovers an edit file whose "Edit of " prefix was lost. The
                                    ' part after the last backslash is skipped by 9 characters:
                                    ' the backslash plus the 8 of "Edit of ". For example,
                                    ' "C:\x\Edit of a.dwg" gives "C:\x\a.dwg", which, if found, is
                                    ' renamed back to "C:\x\Edit of a.dwg".
                                    Dim oFile As New FileInfo(FilePath.Substring(0, FilePath.LastIndexOf("\") + 1) & FilePath.Substring(FilePath.LastIndexOf("\") + 9))
                                    If oFile.Exists Then
                                        oFile.MoveTo(oFile.DirectoryName & "\Edit of " & oFile.Name)
                                        ' The recovered file now has the expected name, so
                                        ' FilePath is still valid for the launch below.
                                        oFile = Nothing
                                    Else
                                        ' With neither name present there is nothing to launch,
                                        ' and the method stops without a new checkout.
                                        DFMcore.DFM_Core.Functions.ShowAlert("Error in Edit procedure - the edit file was not found." & vbCrLf & _
                                            "Please contact your LANLAREL Administrator." & vbCrLf & vbCrLf & "Filename: " & FilePath, "Edit file not found", "OK", "", "", AlertButtons.OK, 0, False)
                                        Exit Sub
                                    End If
                                End If
                                Try
                                    ' The local log entry marks a resumed edit, as distinct from
                                    ' "[Edit Started]" below.
                                    oDFM.LogLocal(mItem.DisplayName & " [Edit Continued]")
                                    process = New Diagnostics.Process
                                    process.StartInfo.FileName = FilePath
                                    process.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                                    ' Verbs lists the shell verbs registered for the file's
                                    ' extension. With none, ErrorDialog lets the shell show its
                                    ' own error if the file cannot be opened. Otherwise the first
                                    ' verb equal to "edit", ignoring case, is chosen; if there is
                                    ' none, the default verb applies.
                                    If process.StartInfo.Verbs.Length = 0 Then
                                        process.StartInfo.ErrorDialog = True
                                    Else
                                        For Each action As String In process.StartInfo.Verbs
                                            If action.ToLower = "edit" Then
                                                process.StartInfo.Verb = action
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' Process.Start returns True only when a new process is
                                    ' started. When the shell hands the file to an already running
                                    ' program, nothing is recorded, so oEditProcess (process Id to
                                    ' design ID) tracks only new processes.
                                    If process.Start Then
                                        oEditProcess.Add(process.Id, oDFM.Tables.Design.Design_ID)
                                    End If
                                    ' Returns right after launching so the checkout path below is
                                    ' never reached for a resumed edit.
                                    Exit Sub
                                Catch ex As Exception
                                    Try
                                        ' A launch failure is logged on the server with the file
                                        ' name appended. If that logging also fails it is
                                        ' swallowed, and the method exits without telling the
                                        ' user.
                                        oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf) & Chr(13) & _
                                                                            Chr(10) & process.StartInfo.FileName, ex.ToString, _
                                                                            "Start Process Failed for Edit [Edit Continued]", _
                                                                            Application.ProductName, Application.ProductVersion, "", "")
                                    Catch
                                        ' No error handling for this nor resume, just exit
                                    End Try
                                    Exit Sub
                                End Try
                            End If
                            ' Editing is enabled, the vItem will contain the information about this document on the server
                            vItem = oDFM.Remote.GetItemDetails(mItem.ID)
                            ' Editing is enabled, so checkout the document
                            If Not vItem.UnderChangeStatus = "NotUnderChange" Then
                                ' The current version of this document is already being modified by another user
                                Dim whosChecking As String = "''"
                                ' The holder's name is wrapped in single quotes for both places it
                                ' appears in the message.
                                whosChecking = "'" & vItem.UnderChangeEntityName & "'"
                                ' This re-checks the selected version with fresh server details
                                ' right before checkout, so a change started by anyone, including
                                ' the current user on another workstation, blocks it.
                                DFMcore.DFM_Core.Functions.ShowAlert("This document can not be edited because it is already checked out by " & whosChecking & _
                                    "." & vbCrLf & "Please have " & whosChecking & " check it back in (or contact your LANLAREL Administrator to override), then try again." & _
                                    vbCrLf & vbCrLf & vItem.UnderChangeComment, "Cannot edit " & vItem.DisplayName, "OK", "", "", AlertButtons.OK, 0, False)
                                Exit Sub
                            End If
                            ' The current version of this document is not being modified - Editing is enabled so edit it
                            If vItem.IsCurrentVersion = False Then
                                ' An older version may still be edited, but only after the user
                                ' confirms that later changes will be lost.
                                If DFMcore.DFM_Core.Functions.ShowAlert("Warning!  This is not the current version of " & mItem.DisplayName & "." & vbCrLf & _
                                            "If you continue you will lose changes made in later versions.  Do you want to edit this version anyway?", _
                                            "Non-Current Version", "Continue", "Cancel", "", AlertButtons.OK, 0, False) = "Cancel" Then
                                    Exit Sub
                                End If
                            End If
                            ' Without a default design format there is no file to edit, and it is
                            ' also the key used to read the hash attribute further down.
                            If vItem.DefaultDesignFormatId.Trim = "" Then
                                DFMcore.DFM_Core.Functions.ShowAlert("This document can not be edited because it does not have a Design Format.  This is a " & vItem.SourceType & _
                                    " document.  Please choose a File Sharing document.", "Cannot edit " & vItem.DisplayName, "OK", "", "", AlertButtons.OK, 0, False)
                                Exit Sub
                            End If
                            ' Logged before the local copy is made, so the log shows the attempt
                            ' even if a later step fails.
                            oDFM.LogLocal(mItem.DisplayName & " [Edit Started]")
                            ' DesignFormatFullPath comes from whatever Design.xml the resume check
                            ' loaded. Empty means no local copy of the design file is recorded, so
                            ' it is fetched with ReferenceOutHelper: Copy_To_DWG when
                            ' Best_Functionality is on, Copy_To_Web otherwise.
                            If oDFM.Tables.Design.DesignFormatFullPath = "" Then
                                ' no copy of this document exists on this computer so copy it
                                If oDFM.Best_Functionality = True Then
                                    ' ReferenceOutHelper is expected to refill oDFM.Tables.Design,
                                    ' since FilePath is taken from its DesignFormatFullPath right
                                    ' afterwards.
                                    ReferenceOutHelper(mItem, DFM_Loose.GetAction.Copy_To_DWG, False, Nothing)
                                Else
                                    ReferenceOutHelper(mItem, DFM_Loose.GetAction.Copy_To_Web, False, Nothing)
                                End If
                                ' Update the FilePath for the new design either downloaded or replaced
                                FilePath = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                            Else
                                Dim keepDownloaded As String
                                ' The SYS_ATTR202 attribute of the default design format is
                                ' compared with GetFileHash of the local file. A match means the
                                ' local copy equals the server's, so no download is needed.
                                keepDownloaded = vItem.Formats.Item(vItem.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value
                                ' ChooseComponent maps the recorded path to the file that will
                                ' actually be edited; the same mapping is applied after each
                                ' download below.
                                Dim oFile As New FileInfo(ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath))
                                ' AndAlso skips hashing when the file does not exist. A missing or
                                ' changed local copy is downloaded again in the same way as when
                                ' no copy exists.
                                If oFile.Exists AndAlso keepDownloaded = DFMcore.DFM_Core.Functions.GetFileHash(oFile.FullName) Then
                                    FilePath = oFile.FullName
                                Else
                                    If oDFM.Best_Functionality = True Then
                                        ReferenceOutHelper(mItem, DFM_Loose.GetAction.Copy_To_DWG, False, Nothing)
                                    Else
                                        ReferenceOutHelper(mItem, DFM_Loose.GetAction.Copy_To_Web, False, Nothing)
                                    End If
                                    ' Update the FilePath for the new design either downloaded or replaced
                                    FilePath = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                                End If
                            End If
                            ' An empty result after download means no design file could be
                            ' located, and the method stops before the server checkout.
                            If FilePath = "" Then
                                DFMcore.DFM_Core.Functions.ShowAlert("Error in edit procedure - the design file was not found" & vbCrLf & "Please contact your LANLAREL Administrator", "Design Format not found", "OK", "", "", AlertButtons.OK, 0, False)
                                Exit Sub
                            End If

                            ' Checkout the design by updating the server, the local database, moving the file into the EditSpace folder
                            ' and launching the program
                            Dim chkResults As DFM_CheckOutResult
                            ' This is the first step that changes state on the server. A cancelled
                            ' checkout form exits here, before any local file or index change.
                            chkResults = oDFM.Remote.CheckOut(mItem, False, Nothing)
                            If chkResults.FormCancelled Then
                                Exit Sub
                            End If
                            ' The selected item takes the status returned by checkout, and is
                            ' written back into its tree node with a refreshed icon, so the
                            ' original row shows it is now under change.
                            mItem.UnderChangeStatus = chkResults.NewUnderChangeStatus
                            mItem.UnderChangeStatusDisplayName = DFMcore.DFM_Core.Functions.FormatConstant(chkResults.NewUnderChangeStatus)
                            oHitInfoItem.Node.SetValue("Item_Object", mItem)
                            DFMcore.DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Item(oHitInfoItem.Node)
                            ' All files are copied into the Editspace
                            newGUID = DFMcore.DFM_Core.Functions.GetGUID
                            ' This sets EditGUID on the original's record, which is saved by the
                            ' SaveDesignXML call below. The resume check above reads that value
                            ' later to find this edit folder.
                            oDFM.Tables.Design.EditGUID = newGUID
                            ''' Perform the edit locally
                            ' Get the file information
                            Dim editFile As New FileInfo(FilePath)
                            ' Copy the file to the Editspace
                            My.Computer.FileSystem.CopyDirectory(editFile.DirectoryName, oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID), True)

                            ' No support for ROSpace for Edit (there is for Check-Out)
                            ' At this point the Editspace contains: 
                            '   Design.xml (copied from ROSpace
                            '   Filename.ext (copied from ROSpace)

                            If Directory.Exists(System.IO.Path.Combine(oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID), "HASH Backups")) Then
                                ' This eliminates the Backups that were just copied over with the complete edit space folder
                                DFMcore.DFM_Core.Functions.DeleteDirectory(System.IO.Path.Combine(oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID), "HASH Backups"), False)
                            End If
                            ' The plain-named design file copied with the folder is removed,
                            ' leaving only the "Edit of" copy. A failure is logged on the server
                            ' and the edit goes on.
                            Try
                                ' Delete the file just copied over - this file is not in SSI register or copy documents
                                oDFM.DeleteROFile(oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID) & "\" & editFile.Name)
                            Catch ex As Exception
                                Try
                                    ' Logging is best effort; its own failure is ignored, so a
                                    ' locked file never stops the edit.
                                    oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, _
                                        "Unable to Delete design file when starting an Edit", Application.ProductName, _
                                        Application.ProductVersion, "", "")
                                Catch
                                End Try
                            End Try
                            ' Create a copy with the standard Prefix; this file will be launched and optionally checked out
                            If File.Exists(oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID) & _
                                    "\Edit of " & editFile.Name) Then
                                ' the compressed file needs to be present
                                ' check to see if the file is the same before replacing.
                                If DFMcore.DFM_Core.Functions.GetFileHash(editFile.FullName) <> _
                                        DFMcore.DFM_Core.Functions.GetFileHash(oDFM.FileOps.DesignSpacePath & _
                                        DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID) & "\Edit of " & editFile.Name) Then
                                    ' file is different from the existing (edit of) file so backup the original and copy this one.
                                    If Not Directory.Exists(DFMcore.DFM_Core.Functions.CombinePath(oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID), "HASH Backups", "", "", "", "", "", "")) Then
                                        ' The backup folder is created only when an older "Edit
                                        ' of" file differs from the new design file, because it
                                        ' was deleted right after the folder copy.
                                        Directory.CreateDirectory(DFMcore.DFM_Core.Functions.CombinePath(oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID), "HASH Backups", "", "", "", "", "", ""))
                                    End If
                                    ' The older edit file is kept, not overwritten: it is moved
                                    ' into HASH Backups with Now.ToOADate inserted before the
                                    ' extension. For example, "a.dwg" becomes "HASH Backups\Edit
                                    ' of a<OADate>.dwg", so repeated backups get distinct names.
                                    My.Computer.FileSystem.MoveFile(oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID) & _
                                        "\Edit of " & editFile.Name, _
                                        oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID) & "\HASH Backups\Edit of " & _
                                        editFile.Name.Substring(0, editFile.Name.LastIndexOf(".")) & _
                                        Now.ToOADate & editFile.Extension)
                                    oDFM.LogLocal(editFile.Name & " copied to 'HASH Backups to avoid overwrite. [Backup-Edit]")
                                    ' Copied only after the move, so the target name is free. When
                                    ' the hashes match, the existing "Edit of" file is kept as it
                                    ' is.
                                    editFile.CopyTo(oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID) & _
                                        "\Edit of " & editFile.Name)
                                End If
                            Else
                                ' existing edit of file was not found
                                editFile.CopyTo(oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID) & "\Edit of " & editFile.Name)
                            End If
                            ' Update the oFile to be the newly copied (or old exisiting) file with the Edit of prefix
                            editFile = New FileInfo(oDFM.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(newGUID) & "\Edit of " & editFile.Name)
                            ' The ReadOnly flag is cleared so the program launched below can save
                            ' its changes to the file.
                            editFile.Attributes = editFile.Attributes And Not FileAttributes.ReadOnly
                            ' Saves the record loaded earlier, now carrying the new EditGUID,
                            ' before the record is switched to the new folder.
                            oDFM.FileOps.SaveDesignXML()

                            ' Switching Design_ID to newGUID makes DesignPath point at the new
                            ' edit folder, while the thumbnail, printable, viewable and markup
                            ' names still come from the original's record. Only the design file
                            ' and Design.xml are meant to stay in the edit folder.
                            Try
                                ' Eliminate the 'Best Functionality' files zip files & DesignId files
                                oDFM.Tables.Design.Design_ID = newGUID
                                If Not oDFM.Tables.Design.Thumbnail_FileName = "" Then
                                    ' Each derived file is deleted only when its name is set and
                                    ' it exists, so an empty field never turns into a folder path.
                                    If File.Exists(DFMcore.DFM_Core.Functions.CombinePath(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.Thumbnail_FileName, "", "", "", "", "", "")) Then
                                        oDFM.DeleteROFile(DFMcore.DFM_Core.Functions.CombinePath(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.Thumbnail_FileName, "", "", "", "", "", ""))
                                    End If
                                End If
                                If Not oDFM.Tables.Design.PrintableFormat = "" Then
                                    If File.Exists(DFMcore.DFM_Core.Functions.CombinePath(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.PrintableFormat, "", "", "", "", "", "")) Then
                                        oDFM.DeleteROFile(DFMcore.DFM_Core.Functions.CombinePath(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.PrintableFormat, "", "", "", "", "", ""))
                                    End If
                                End If
                                If Not oDFM.Tables.Design.ViewableFormat = "" Then
                                    If File.Exists(DFMcore.DFM_Core.Functions.CombinePath(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.ViewableFormat, "", "", "", "", "", "")) Then
                                        oDFM.DeleteROFile(DFMcore.DFM_Core.Functions.CombinePath(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.ViewableFormat, "", "", "", "", "", ""))
                                    End If
                                End If
                                If Not oDFM.Tables.Design.MarkupFormat = "" Then
                                    If File.Exists(DFMcore.DFM_Core.Functions.CombinePath(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.MarkupFormat, "", "", "", "", "", "")) Then
                                        oDFM.DeleteROFile(DFMcore.DFM_Core.Functions.CombinePath(oDFM.Tables.Design.DesignPath, oDFM.Tables.Design.MarkupFormat, "", "", "", "", "", ""))
                                    End If
                                End If
                                ' The manifest copied from the source folder is removed as well.
                                If File.Exists(DFMcore.DFM_Core.Functions.CombinePath(oDFM.Tables.Design.DesignPath, "Manifest.xml", "", "", "", "", "", "")) Then
                                    oDFM.DeleteROFile(DFMcore.DFM_Core.Functions.CombinePath(oDFM.Tables.Design.DesignPath, "Manifest.xml", "", "", "", "", "", ""))
                                End If
                                Dim di As New DirectoryInfo(oDFM.Tables.Design.DesignPath)
                                ' Only zip files whose names start with the original item ID are
                                ' considered, and the name filter below narrows them further.
                                Dim zFiles As FileInfo() = di.GetFiles(mItem.ID & "*.zip")
                                For Each zFile As FileInfo In zFiles
                                    ' Counts are taken by comparing lengths after Replace. For
                                    ' example, "a-b-c-d-e_f.g.zip" is 17 characters with 13 left
                                    ' after removing hyphens, so it has 4 hyphens, 1 underscore
                                    ' and 2 dots and is deleted. "a-b-c-d-e.zip" has no underscore
                                    ' and is kept.
                                    If (zFile.Name.Length - zFile.Name.Replace("-", String.Empty).Length = 4 AndAlso _
                                            zFile.Name.Length - zFile.Name.Replace("_", String.Empty).Length = 1 AndAlso _
                                            zFile.Name.Length - zFile.Name.Replace(".", String.Empty).Length = 2) Then
                                        oDFM.DeleteROFile(zFile.FullName)
                                    End If
                                Next
                                zFiles = Nothing
                                ' Every .DesignId file in the edit folder is deleted, with no name
                                ' filter.
                                zFiles = di.GetFiles("*.DesignId")
                                For Each zFile As FileInfo In zFiles
                                    oDFM.DeleteROFile(zFile.FullName)
                                Next
                            Catch ex As Exception
                                Try
                                    ' Cleanup failures are logged, if the server is reachable, and
                                    ' are otherwise ignored. Leftover files do not stop the edit.
                                    oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, _
                                        "Unable to Delete Files when starting an Edit", Application.ProductName, _
                                        Application.ProductVersion, "", "")
                                Catch
                                End Try
                            End Try
                            ''  Now the Editspace folder contains the complete Edit version of the design (dwg or document)


                            ' Update the design index so the user will see that it is checked out (or download if Editing is not enabled
                            oDFM.Tables.Design.ClearAll()
                            ' Design_ID equal to EditGUID is the marker that the resume check
                            ' reads as "this folder is an edit copy". Previous_Version_ID links it
                            ' back to the checked-out original.
                            oDFM.Tables.Design.Design_ID = newGUID
                            oDFM.Tables.Design.EditGUID = newGUID
                            oDFM.Tables.Design.Previous_Version_ID = mItem.ID
                            oDFM.Tables.Design.Previous_Version_Name = mItem.DisplayName
                            oDFM.Tables.Design.Source_Item_ID = mItem.SourceItemId
                            oDFM.Tables.Design.DesignFormatFullPath = editFile.FullName
                            ' The hash of the "Edit of" file is stored at the start of the edit.
                            oDFM.Tables.Design.DesignFormatFullPathHASH = DFMcore.DFM_Core.Functions.GetFileHash(editFile.FullName)
                            oDFM.Tables.Design.Design_Name = editFile.Name
                            oDFM.Tables.Design.ParentInfo = mItem.ParentInfo
                            oDFM.Tables.Design.Design_Status = "Edit"
                            ' Version comes from the current time, and Revision is NextVersion of
                            ' the original's revision, so the edit copy appears as the next
                            ' revision.
                            oDFM.Tables.Design.Design_Version = DFMcore.DFM_Core.Functions.FormatTimeForVersion()
                            oDFM.Tables.Design.Design_Revision = DFMcore.DFM_Core.Functions.NextVersion(mItem.Revision)
                            oDFM.Tables.Design.Design_Type = mItem.SourceApplication
                            oDFM.Tables.Design.Design_Source = mItem.SourceType
                            ' This Design.xml is saved into the new GUID folder, because Design_ID
                            ' now names it.
                            oDFM.FileOps.SaveDesignXML()

                            ' LoadDesignIndexHelper returns a string. "Cancel" ends the whole
                            ' application at once with End, skipping any Finally blocks and form
                            ' close handlers. "Delete" calls the helper a second time.
                            Dim checkresults As String = oDFM.LoadDesignIndexHelper
                            If checkresults = "Cancel" Then
                                End
                            ElseIf checkresults = "Delete" Then
                                ' Need to serialize an empty structure
                                ' design index not loaded because it does not exist
                                oDFM.LoadDesignIndexHelper()
                            End If
                            ' The new edit record goes into the index. The original's entry,
                            ' looked up by mItem.ID, then gets its change status and a
                            ' Next_Version_ID pointing at the edit.
                            oDFM.Tables.DesignIndex.Documents.Add(oDFM.Tables.Design)
                            oDFM.Tables.DesignIndex.Documents.Item(mItem.ID).UnderChangeStatus = mItem.UnderChangeStatus
                            oDFM.Tables.DesignIndex.Documents.Item(mItem.ID).Next_Version_ID = newGUID
                            ' Update folder contents if the new version of this document is not in the index
                            If oDFM.Tables.DesignIndex.FolderContents.Contains(oDFM.Tables.Design.Design_ID, oDFM.Tables.Design.ParentInfo.Folder_ID, oDFM.Tables.Design.ParentInfo.Product_ID) = False Then
                                Dim contents As New DFM_TablesFolderContentsRow
                                ' DisplayOrder is the original's Sequence plus 0.1, so the edit
                                ' sorts right after the original; for example, Sequence "3" gives
                                ' "3.1".
                                contents.DisplayOrder = CStr(CDec(mItem.Sequence) + 0.1)
                                contents.FolderID = oDFM.Tables.Design.ParentInfo.Folder_ID
                                contents.ItemID = oDFM.Tables.Design.Design_ID
                                contents.ProductID = oDFM.Tables.Design.ParentInfo.Product_ID
                                oDFM.Tables.DesignIndex.FolderContents.Add(contents)
                            End If
                            ' Saving the index makes the new edit visible in offline mode, whose
                            ' Else branch reads document rows instead of server items.
                            oDFM.FileOps.SaveDesignIndexXML()


                            ' Update the tree view and launch the system to edit the document.
                            Dim nItem As New DORVODOR_LANLAREL_FolderItem3
                            ' The tree item is built from the Design record just saved, so the
                            ' node shows the same ID, status, version and revision as the index.
                            With oDFM.Tables.Design
                                nItem.ID = .Design_ID
                                nItem.DisplayName = .Design_Name
                                nItem.StatusDisplayName = .Design_Status
                                nItem.Status = .Design_Status
                                nItem.Version = .Design_Version
                                nItem.Revision = .Design_Revision
                                nItem.SourceApplication = .Design_Type
                                nItem.SourceType = .Design_Source
                                nItem.ParentInfo = .ParentInfo
                                nItem.PreviousVersionId = .Previous_Version_ID
                            End With
                            ' Looks up the previous version's node to nest the edit under it; when
                            ' it is not in the tree, placement stays -1 and the node goes to the
                            ' root.
                            If tvwItems.FindNodeByKeyID(oDFM.Tables.Design.Previous_Version_ID) Is Nothing Then
                                placement = -1
                            Else
                                placement = tvwItems.FindNodeByKeyID(oDFM.Tables.Design.Previous_Version_ID).Id
                            End If
                            ' Values follow the tree's column order: item object, ID, name,
                            ' status, version, revision, application, type, the first image from
                            ' ItemHasImages, and the edit-file bitmap.
                            tvwItems.AppendNode(New Object() {nItem, nItem.ID, nItem.DisplayName, nItem.StatusDisplayName, nItem.Version, nItem.Revision, _
                                nItem.SourceApplication, nItem.SourceType, _
                                DFMcore.DFM_Core.Functions.UI.ItemHasImages.Images(0), bmpEditFile}, placement)
                            ' The parent node is expanded only when one was found, so the new edit
                            ' node is visible.
                            If placement > -1 Then
                                tvwItems.FindNodeByID(placement).Expanded = True
                            End If
                            ' Columns are refitted because the new row may hold longer text than
                            ' the existing ones.
                            tvwItems.BestFitColumns()
                            nItem = Nothing

                            Try
                                ' Same launch rules as in the resume path. The newly copied "Edit
                                ' of" file is opened, preferring a shell "edit" verb.
                                process = New Diagnostics.Process
                                process.StartInfo.FileName = editFile.FullName
                                process.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                                If process.StartInfo.Verbs.Length = 0 Then
                                    process.StartInfo.ErrorDialog = True
                                Else
                                    For Each action As String In process.StartInfo.Verbs
                                        If action.ToLower = "edit" Then
                                            process.StartInfo.Verb = action
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' A new process is recorded against the new design ID. If the
                                ' shell reuses a running program, nothing is recorded.
                                If process.Start Then
                                    oEditProcess.Add(process.Id, oDFM.Tables.Design.Design_ID)
                                End If
                                Exit Sub
                            Catch ex As Exception
                                Try
                                    ' Launch failures are logged on the server only. By this point
                                    ' checkout, local copy and index update have all been done, so
                                    ' the edit stays in place and can be resumed later.
                                    oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf) & Chr(13) & Chr(10) & _
                                        process.StartInfo.FileName, ex.ToString, "Start Process Failed for Edit [Edit Started]", Application.ProductName, _
                                                                        Application.ProductVersion, "", "")
                                Catch
                                    ' No error handling for this nor resume, just exit
                                End Try
                                Exit Sub
                            End Try
                        End If
                    End If
                End If

            Else
                ' When offline, the node holds a local document row rather than a server item, so
                ' only its Design_ID is used.
                Dim mItem As DFM_TablesDocumentsRow = CType(oHitInfoItem.Node.GetValue("Item_Object"), DFM_TablesDocumentsRow)
                ' Check to see if user has Design file someplace else in the Editspace
                ' FilePath will contain the information necessary to start the Editing
                FilePath = ""
                ' first check to see if the file is present in the Editspace from this workstation
                oDFM.Tables.Design.ClearAll()
                ' Same resume detection as online, but without the existence check on the edit
                ' folder's Design.xml and without recovering a renamed edit file.
                oDFM.Tables.Design.Design_ID = mItem.Design_ID
                If File.Exists(oDFM.Tables.Design.DesignPath & "\Design.xml") Then
                    ' Load the design information - to get the EditGUID for comparison to the ROSpace folder
                    oDFM.FileOps.LoadDesignXML(mItem.Design_ID)
                End If
                ' Equal IDs mean this row is itself the edit copy. A different non-empty EditGUID
                ' loads that edit's Design.xml. Empty means no edit is in progress on this
                ' workstation.
                If oDFM.Tables.Design.EditGUID = oDFM.Tables.Design.Design_ID Then
                    ' Design.xml points to an Edit copy in the Editspace folder
                    FilePath = oDFM.Tables.Design.DesignFormatFullPath
                ElseIf Not oDFM.Tables.Design.EditGUID = "" Then
                    oDFM.FileOps.LoadDesignXML(oDFM.Tables.Design.EditGUID)
                    FilePath = oDFM.Tables.Design.DesignFormatFullPath
                End If
                ' An empty FilePath here always means a new edit would be needed, which the Else
                ' branch refuses while offline.
                If Not FilePath = "" Then
                    ' A design was found to edit in the Editspace.
                    Try
                        ' The design name comes from the loaded record, because the document row
                        ' only supplies its ID here.
                        oDFM.LogLocal(oDFM.Tables.Design.Design_Name & " [Edit Continued Offline]")
                        process = New Diagnostics.Process
                        process.StartInfo.FileName = FilePath
                        process.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                        ' Verb choice follows the online launch: the "edit" verb is used if one is
                        ' registered, otherwise the error dialog is enabled.
                        If process.StartInfo.Verbs.Length = 0 Then
                            process.StartInfo.ErrorDialog = True
                        Else
                            For Each action As String In process.StartInfo.Verbs
                                If action.ToLower = "edit" Then
                                    process.StartInfo.Verb = action
                                    Exit For
                                End If
                            Next
                        End If
                        ' The result of Start is ignored and nothing is added to oEditProcess, so
                        ' edits resumed offline are not tracked.
                        process.Start()
                        Exit Sub
                    Catch ex As Exception
                        Try
                            ' The failure is logged locally through DFMex, not on the server,
                            ' because this branch runs offline.
                            oDFM.DFMex.LogException("Start Process Failed for Edit" & vbCrLf & ex.Message & vbCrLf & ex.ToString)
                        Catch
                            ' No error handling for this nor resume, just exit
                        End Try
                        Exit Sub
                    End Try
                Else
                    ' Offline with no edit copy on this workstation: a new edit always needs the
                    ' server, so the user is asked to reconnect.
                    DFMcore.DFM_Core.Functions.ShowAlert("You are currently offline so a new Edit can not be started.  Connect to the network to start a new edit.", "Edit not available offline", "OK", "", "", AlertButtons.OK, 0, False)
                End If
            End If
        Catch ex As System.Exception
            Try
                ' The server log is tried first and its own failure is ignored, so the error
                ' dialog below is always shown.
                oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, _
                    "Unhandled exception in cmnuEdit_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch
            End Try
            DFMcore.DFM_Core.Functions.ShowMessage("Error", "Cannot Edit the Document", oDFM.DFMex.FormatMessage(ex.Message), _
                                                   Now.ToString & vbCrLf & ex.ToString, True, 0, True)
        Finally
            ' Disposes the last Process object assigned, which is the launched one when a launch
            ' was attempted.
            process.Dispose()
        End Try
    End Sub

End Class
