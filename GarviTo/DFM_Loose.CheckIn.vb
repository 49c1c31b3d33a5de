' Checks a local file, a folder or a "viewable|content" pair into a server folder as a new item or
' as the next version of a same-named item, and keeps the local design cache and index in step. It
' first resolves paths and the target folder. For server actions it then checks folder permissions
' and whether an earlier version is under change. Next it fills a DORVODOR_Manifest, builds an
' UploadRoot package, zips it and uploads it. The global Tables.Design object is cleared and
' refilled several times along the way, so the order of those steps matters. OfflineQueue stops
' once the package and a queued index row exist, and SubmitQueue later rebuilds its state from the
' Manifest.xml that run left behind.
Imports System.Threading
Imports System.IO
Imports System.Xml
Imports Microsoft.Win32
Imports PelnoRa
Imports DFMcore
Imports System.Reflection
Imports System.Windows.Forms


Partial Public NotInheritable Class DFM_Loose
	Inherits DFM_Core

#Region "'Loose Files' specific fuctions"

    ''' <summary>
    ''' Checks in a file, a folder (sent as "&lt;name&gt;.zip") or a "viewable|content" pair to
    ''' LANLAREL_Folder, asking for a folder when none is given. OnlineNormal validates and uploads at
    ''' once. OfflineQueue builds the package in UploadRoot and indexes it as queued. SubmitQueue
    ''' reloads that package, validates it and uploads it. Only a successful upload returns a
    ''' filled-in pending item.
    ''' </summary>
    Public Function CheckIn(ByVal FullPath As String, ByVal Status As String, ByVal ForceStatus As Boolean, _
     ByVal DocumentType As DORVODOR_LANLAREL_ItemType, ByVal ComboList As DORVODOR_LANLAREL_ListList, _
     ByVal Action As CheckInAction, Optional ByVal LANLAREL_Folder As DORVODOR_LANLAREL_Folder = Nothing, Optional ByVal oManifest As DORVODOR_Manifest = Nothing) As DORVODOR_LANLAREL_FolderItem3

        ' Both flags are passed to Remote.GetFolderPermissions and read only after that call, and
        ' only for OnlineNormal and SubmitQueue.
        Dim bAllowCreate As Boolean
        Dim bAllowEdit As Boolean

        ' Every early Return hands back this object untouched. Its fields, including ID, are
        ' filled only after a successful upload, so callers can tell success from its contents.
        Dim oDocument As New DORVODOR_LANLAREL_FolderItem3
        Dim sLogFile As String

        ' Set only for the "viewable|content" form. Everywhere below, a non-Nothing oZipFile that
        ' exists means the check-in has a separate viewable file.
        Dim oZipFile As FileInfo = Nothing

        ' oFile and oDirectory are built from the same path. Later branches test oDirectory.Exists
        ' to decide between folder handling and single-file handling.
        Dim oFile As FileInfo
        Dim oDirectory As DirectoryInfo

        ' The text before the pipe is the viewable file and the text after it is the content. For
        ' example, "C:\a\plan.pdf|C:\a\plan.dwg" gives oZipFile = plan.pdf and oFile = plan.dwg.
        If FullPath.IndexOf("|") > -1 Then
            oFile = New FileInfo(FullPath.Substring(FullPath.IndexOf("|") + 1))
            oZipFile = New FileInfo(FullPath.Substring(0, FullPath.IndexOf("|")))
            ' Built from the content part as well, so a folder to the right of the pipe is also
            ' accepted.
            oDirectory = New System.IO.DirectoryInfo(FullPath.Substring(FullPath.IndexOf("|") + 1))
        ElseIf (Action = CheckInAction.SubmitQueue) Then
            ' SubmitQueue needs the UploadRoot\Manifest.xml that an earlier OfflineQueue run saved
            ' under the same design folder. Without it, nothing is attempted and the empty item is
            ' returned.
            If (File.Exists(FileOps.DesignSpacePath & (Functions.RelativeDesignPath(FullPath) & "\UploadRoot\Manifest.xml"))) Then
                oManifest = New DORVODOR_Manifest
                oManifest.LoadManifestXML(FileOps.DesignSpacePath & (Functions.RelativeDesignPath(FullPath) & "\UploadRoot"))
                ' Both objects point at the queued copy inside UploadRoot\CheckIn. For a queued
                ' folder, Original_FileName already ends in ".zip" (for example "Specs.zip"), so
                ' oFile exists and oDirectory does not, and the rest of the method treats it as a
                ' single file.
                oFile = New FileInfo(FileOps.DesignSpacePath & (Functions.RelativeDesignPath(FullPath) & ("\UploadRoot\CheckIn\" & oManifest.Original_FileName)))
                oDirectory = New System.IO.DirectoryInfo(FileOps.DesignSpacePath & (Functions.RelativeDesignPath(FullPath) & ("\UploadRoot\CheckIn\" & oManifest.Original_FileName)))
                ' The target folder is rebuilt from the stored ParentInfo, so a queued submit
                ' never prompts for a folder.
                LANLAREL_Folder = New DORVODOR_LANLAREL_Folder
                LANLAREL_Folder.ID = oManifest.ParentInfo.Folder_ID
                LANLAREL_Folder.DisplayName = oManifest.ParentInfo.Folder_DisplayName
                LANLAREL_Folder.ParentInfo = oManifest.ParentInfo
            Else
                Return oDocument
            End If
        Else
            oFile = New FileInfo(FullPath)
            oDirectory = New System.IO.DirectoryInfo(FullPath)
        End If

        ' A path that is neither an existing file nor an existing folder ends the check-in with
        ' the empty item.
        If (Not oFile.Exists AndAlso Not oDirectory.Exists) Then
            Return oDocument
        End If

        Dim oFolderContents As DORVODOR_LANLAREL_FolderItemCollection3 = Nothing

        Dim sDocName As String = ""
        Dim bIsNew As Boolean = False
        Dim bNextVersion As Boolean = False

        ' The previous cursor is kept so it can be restored just before the final Return.
        Dim oCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor


        ' A caller-supplied manifest carries its values (name, previous version, attributes, log
        ' comment) into the checks below. Otherwise an empty one is started.
        If oManifest Is Nothing Then
            oManifest = New DORVODOR_Manifest
        End If

        Dim sFolderID As String
        Dim oLANLAREL_Folder As DORVODOR_LANLAREL_Folder
        ' When no folder is given, OfflineQueue cannot ask the server, so it alerts and stops. The
        ' other actions let the user pick a folder.
        If IsNothing(LANLAREL_Folder) Then
            If Action = CheckInAction.OfflineQueue Then
                Functions.ShowAlert(oFile.Name & " can not be Checked In at this time because no Folder was specified.", "GarraRio", "OK", "", "", 1, 0, False)
                Return oDocument
            Else
                oLANLAREL_Folder = Remote.SelectLANLARELFolder("", "", "DFM_AUTOCAD", False, Nothing, m_ProjectCache, "", m_iPortalStatusFilter, m_iProjectStatusFilter, m_iFolderStatusFilter, m_iItemStatusFilter, m_bObserveReleaseExpire, True)
            End If
            ' A Nothing result or an empty ID from the picker is treated as a cancel.
            If IsNothing(oLANLAREL_Folder) Then
                Return oDocument
            ElseIf oLANLAREL_Folder.ID = "" Then
                Return oDocument
            Else
                sFolderID = oLANLAREL_Folder.ID
            End If
        Else
            oLANLAREL_Folder = LANLAREL_Folder
            sFolderID = LANLAREL_Folder.ID
        End If

        ' The parent info comes from the chosen folder, and the type fields come from
        ' DocumentType. SubmitQueue keeps the values already stored in its manifest.
        If Action = CheckInAction.OnlineNormal OrElse Action = CheckInAction.OfflineQueue Then
            oManifest.ParentInfo = oLANLAREL_Folder.ParentInfo
            oManifest.ParentInfo.Type_ID = DocumentType.ID
            oManifest.ParentInfo.Type_DisplayName = DocumentType.DisplayName
        End If

        ' Permission checks, the previous-version search and the under-change checks run only for
        ' actions that talk to the server. OfflineQueue skips all of them.
        If Action = CheckInAction.OnlineNormal OrElse Action = CheckInAction.SubmitQueue Then

            Remote.GetFolderPermissions(sFolderID, False, bAllowCreate, bAllowEdit)

            ' When the permissions call reports bAllowEdit, the folder is refused with the
            ' version-control message. This test runs before the create-permission test.
            If bAllowEdit Then
                Functions.ShowAlert("Documents can not be added to this folder.  This folder has version control turned on and is no longer draft.", "GarraRio", "OK", "", "", 1, 0, False)
                Return oDocument
            End If

            If Not bAllowCreate Then
                Functions.ShowAlert("You do not have permission to add documents to this folder." & vbCrLf & "Please contact your LANLAREL administrator to set up your user account.", "GarraRio", "OK", "", "", 1, 0, False)
                Return oDocument
            End If

            ' Records the path and action locally, for example "C:\a\plan.dwg
            ' [CheckIn-OnlineNormal]".
            LogLocal(FullPath & " [CheckIn-" & Action.ToString & "]")

            RaiseDFMmessage("Checking for previous version.")

            'get folder contents to check for duplicates
            If oManifest.Previous_Version_ID.Trim = "" Then
                ' Runs only when no previous version is known yet. Uses the newest listing call
                ' the server offers; older collection types are converted to
                ' DORVODOR_LANLAREL_FolderItemCollection3 so one loop handles all three. Any server error
                ' here ends the check-in.
                Try
                    ' The newer listing calls are tried first, and results from older calls are
                    ' converted into the newest collection type.
                    If Remote.FunctionalityExists("GetFolderContents3") Then
                        oFolderContents = Remote.GetFolderContents3(oLANLAREL_Folder)
                    ElseIf Remote.FunctionalityExists("GetFolderContents2") Then
                        oFolderContents = New DORVODOR_LANLAREL_FolderItemCollection3
                        Dim collection2 As DORVODOR_LANLAREL_FolderItemCollection2 = Remote.GetFolderContents2(oLANLAREL_Folder)
                        Remote.TransformFolderItemCollection2(collection2, oFolderContents)
                    Else
                        oFolderContents = New DORVODOR_LANLAREL_FolderItemCollection3
                        Dim collection1 As DORVODOR_LANLAREL_FolderItemCollection = Remote.GetFolderContents(oLANLAREL_Folder)
                        Remote.TransformFolderItemCollection1(collection1, oFolderContents)
                    End If
                Catch ex As Exception
                    ' The error title names the folder or the file, depending on what was checked
                    ' in.
                    If oDirectory.Exists Then
                        Functions.ShowMessage("Server Error", "Cannot Process Folder " & oDirectory.Name, DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                    Else
                        Functions.ShowMessage("Server Error", "Cannot Process File " & oFile.Name, DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                    End If
                    Return oDocument
                End Try

                ' Looks for an existing item whose display name matches the folder name, ignoring
                ' case. Every version of a match is walked. The version with an empty
                ' NextVersionId is the latest one; it becomes Previous_Version_ID and sets
                ' bNextVersion. The version loop still runs to the end, so the under-change check
                ' covers every version.
                For Each oItem As DORVODOR_LANLAREL_FolderItem3 In oFolderContents
                    If oDirectory.Exists Then
                        If Not bNextVersion Then
                            If oItem.DisplayName.ToUpper = oDirectory.Name.ToUpper Then
                                'get all versions of the item
                                For Each itmVersion As DORVODOR_LANLAREL_ItemInfo In Remote.GetAllItemVersions(oItem.ID)
                                    If itmVersion.NextVersionId = "" Then
                                        oManifest.Source_Item_ID = oItem.SourceItemId
                                        oManifest.Previous_Version_ID = itmVersion.ID
                                        bNextVersion = True
                                    End If
                                    'If item is under change then show a warning before allowing user to check in document.
                                    'if item is under change by the same user then if the check in is not triggered by
                                    '"Submit Edit" log comment, then let the user know that he can not check in this version
                                    'since there is another version of the document under change started by him.
                                    If itmVersion.UnderChangeStatus <> "NotUnderChange" Then
                                        Dim strEntityName As String = ""
                                        Dim strEntityID As String = ""
                                        Remote.GetLANLARELCreationInfo(strEntityName, Nothing, strEntityID)
                                        If itmVersion.UnderChangeEntityId <> strEntityID Then
                                            Dim itmDetails As DORVODOR_LANLAREL_Item_Heavy = Remote.GetItemDetails(itmVersion.ID)
                                            If Remote.UserIsAdmin = False Then
                                                Functions.ShowAlert(strEntityName & " can not Check In this document because it is " & _
                                                    itmDetails.UnderChangeStatusDisplayName & " by " & itmDetails.UnderChangeEntityName & "." & vbCrLf & _
                                                    "Ask " & itmDetails.UnderChangeEntityName & " (or a LANLAREL Administrator) to Check it back in then try again." & vbCrLf & vbCrLf & _
                                                    "Reason: " & itmDetails.UnderChangeComment, "Can not Check In " & oItem.DisplayName, "OK", "", "", 1, 0, False)
                                                Return oDocument
                                            Else
                                                Dim strReturn As String = Functions.ShowAlert("This document is " & itmDetails.UnderChangeStatusDisplayName & " by " & itmDetails.UnderChangeEntityName & "." & vbCrLf & _
                                                    "You (" & strEntityName & ") are an Administrator so you are allowed to check in documents that other people are changing.  Would you like to continue Check In of this document?", "Check In " & itmDetails.DisplayName & "?", "Continue", "Cancel", "", 1, 0, False)
                                                If strReturn = "Cancel" Then
                                                    Return oDocument
                                                End If
                                            End If
                                        Else
                                            ' Tables.Design is global. It is loaded here only to
                                            ' read EditGUID for this version, and it is cleared
                                            ' again before the new design is built further down.
                                            Tables.Design.ClearAll()
                                            Tables.Design.Design_ID = itmVersion.ID
                                            If File.Exists(Tables.Design.DesignPath & "\Design.xml") Then
                                                FileOps.LoadDesignXML(itmVersion.ID)
                                            End If
                                            ' An open edit (EditGUID set) blocks the check-in
                                            ' unless this check-in is itself the "Submit Edit" of
                                            ' that edit.
                                            If Tables.Design.EditGUID <> "" AndAlso oManifest.LogComment <> "Submit Edit" Then
                                                Functions.ShowAlert("You already have an edit started on " & oItem.DisplayName & " (Revision " & itmVersion.Revision & ")." & vbCrLf & "Either 'Submit Changes' or 'Undo Check Out' on that document then try again.", "GarraRio", "OK", "", "", 1, 0, False)
                                                Return oDocument
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Else
                        ' Same search and checks as the folder branch, but matched on the file
                        ' name. For example, "plan.DWG" matches an item named "Plan.dwg".
                        If Not bNextVersion Then
                            If oItem.DisplayName.ToUpper = oFile.Name.ToUpper Then
                                'get all versions of the item
                                For Each itmVersion As DORVODOR_LANLAREL_ItemInfo In Remote.GetAllItemVersions(oItem.ID)
                                    If itmVersion.NextVersionId = "" Then
                                        oManifest.Source_Item_ID = oItem.SourceItemId
                                        oManifest.Previous_Version_ID = itmVersion.ID
                                        bNextVersion = True
                                    End If
                                    'If item is under change then show a warning before allowing user to check in document.
                                    'if item is under change by the same user then if the check in is not triggered by
                                    '"Submit Edit" log comment, then let the user know that he can not check in this version
                                    'since there is another version of the document under change started by him.
                                    If itmVersion.UnderChangeStatus <> "NotUnderChange" Then
                                        Dim strEntityName As String = ""
                                        Dim strEntityID As String = ""
                                        Remote.GetLANLARELCreationInfo(strEntityName, Nothing, strEntityID)
                                        If itmVersion.UnderChangeEntityId <> strEntityID Then
                                            Dim itmDetails As DORVODOR_LANLAREL_Item_Heavy = Remote.GetItemDetails(itmVersion.ID)
                                            If Remote.UserIsAdmin = False Then
                                                Functions.ShowAlert(strEntityName & " can not Check In this document because it is " & _
                                                    itmDetails.UnderChangeStatusDisplayName & " by " & itmDetails.UnderChangeEntityName & "." & vbCrLf & _
                                                    "Ask " & itmDetails.UnderChangeEntityName & " (or a LANLAREL Administrator) to Check it back in then try again." & vbCrLf & vbCrLf & _
                                                    "Reason: " & itmDetails.UnderChangeComment, "Can not Check In " & oItem.DisplayName, "OK", "", "", 1, 0, False)
                                                Return oDocument
                                            Else
                                                Dim strReturn As String = Functions.ShowAlert("This document is " & itmDetails.UnderChangeStatusDisplayName & " by " & itmDetails.UnderChangeEntityName & "." & vbCrLf & _
                                                    "You (" & strEntityName & ") are an Administrator so you are allowed to check in documents that other people are changing.  Would you like to continue Check In of this document?", "Check In " & itmDetails.DisplayName & "?", "Continue", "Cancel", "", 1, 0, False)
                                                If strReturn = "Cancel" Then
                                                    Return oDocument
                                                End If
                                            End If
                                        Else
                                            Tables.Design.ClearAll()
                                            Tables.Design.Design_ID = itmVersion.ID
                                            If File.Exists(Tables.Design.DesignPath & "\Design.xml") Then
                                                FileOps.LoadDesignXML(itmVersion.ID)
                                            End If
                                            If Tables.Design.EditGUID <> "" AndAlso oManifest.LogComment <> "Submit Edit" Then
                                                Functions.ShowAlert("You already have an edit started on " & oItem.DisplayName & " (Revision " & itmVersion.Revision & ")." & vbCrLf & "Either 'Submit Changes' or 'Undo Check Out' on that document then try again.", "GarraRio", "OK", "", "", 1, 0, False)
                                                Return oDocument
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If

                    ' Once a match has produced a latest version, no further items are examined.
                    If bNextVersion Then
                        Exit For
                    End If
                Next
            Else
                ' When the previous version is already known, for example from a supplied
                ' manifest, its details are fetched directly and its SourceItemId is reused.
                ' bNextVersion stays False here, but the filled Previous_Version_ID still keeps
                ' Source_Item_ID from being overwritten further down.
                Dim itmDetails As DORVODOR_LANLAREL_Item_Heavy = Remote.GetItemDetails(oManifest.Previous_Version_ID)
                oManifest.Source_Item_ID = itmDetails.SourceItemId
                'If item is under change then show a warning before allowing user to check in document.
                'if item is under change by the same user then if the check in is not triggered by
                '"Submit Edit" log comment, then let the user know that he can not check in this version
                'since there is another version of the document under change started by him.
                If itmDetails.UnderChangeStatus <> "NotUnderChange" Then
                    Dim strEntityName As String = ""
                    Dim strEntityID As String = ""
                    Remote.GetLANLARELCreationInfo(strEntityName, Nothing, strEntityID)
                    If itmDetails.UnderChangeEntityId <> strEntityID Then
                        If Remote.UserIsAdmin = False Then
                            Functions.ShowAlert(strEntityName & " can not Check In this document because it is " & _
                                itmDetails.UnderChangeStatusDisplayName & " by " & itmDetails.UnderChangeEntityName & "." & vbCrLf & _
                                "Ask " & itmDetails.UnderChangeEntityName & " (or a LANLAREL Administrator) to Check it back in then try again." & vbCrLf & vbCrLf & _
                                "Reason: " & itmDetails.UnderChangeComment, "Can not Check In " & itmDetails.DisplayName, "OK", "", "", 1, 0, False)
                            Return oDocument
                        Else
                            Dim strReturn As String = Functions.ShowAlert("This document is " & itmDetails.UnderChangeStatusDisplayName & " by " & itmDetails.UnderChangeEntityName & "." & vbCrLf & _
                                "You (" & strEntityName & ") are an Administrator so you are allowed to check in documents that other people are changing.  Would you like to continue Check In of this document?", "Check In " & itmDetails.DisplayName & "?", "Continue", "Cancel", "", 1, 0, False)
                            If strReturn = "Cancel" Then
                                Return oDocument
                            End If
                        End If
                    Else
                        Tables.Design.ClearAll()
                        Tables.Design.Design_ID = itmDetails.ID
                        If File.Exists(Tables.Design.DesignPath & "\Design.xml") Then
                            FileOps.LoadDesignXML(itmDetails.ID)
                        End If
                        If Tables.Design.EditGUID <> "" AndAlso oManifest.LogComment <> "Submit Edit" Then
                            Functions.ShowAlert("You already have an edit started on " & itmDetails.DisplayName & " (Revision " & itmDetails.Revision & ")." & vbCrLf & "Either 'Submit Changes' or 'Undo Check Out' on that document then try again.", "GarraRio", "OK", "", "", 1, 0, False)
                            Return oDocument
                        End If
                    End If
                End If
                itmDetails = Nothing
            End If
        End If

        ' Name, description and attributes are derived only when a new package is built.
        ' SubmitQueue uses the manifest exactly as it was queued.
        If Action = CheckInAction.OnlineNormal OrElse Action = CheckInAction.OfflineQueue Then

            'if manifest items were NOT populated, pop an attributes dialog
            'generate new title/number/revision for the document
            'overwrite any existing information for these attributes
            If oDirectory.Exists Then

                ' A folder is sent as one zip archive named after the folder, for example "Specs"
                ' becomes "Specs.zip". This name is also the default item name.
                oManifest.Original_FileName = oDirectory.Name & ".zip"

                If oManifest.Item_Name.Trim = "" Then
                    oManifest.Item_Name = oManifest.Original_FileName
                End If

                oManifest.Design_Source = "Share Folder"
            Else

                oManifest.Original_FileName = oFile.Name

                If oManifest.Item_Name.Trim = "" Then
                    oManifest.Item_Name = oManifest.Original_FileName
                End If

                oManifest.Design_Source = "Share File"

                ' A content hash is recorded only for single files. Folders are zipped later, so
                ' they have no hash at this point.
                oManifest.Original_FileNameHash = Functions.GetFileHash(oFile.FullName)

            End If

            ' With a viewable file, the electronic file name is the viewable's name. The default
            ' description names both extensions, for example plan.dwg with plan.pdf gives "plan
            ' (.dwg & .pdf)".
            If Not oZipFile Is Nothing AndAlso oZipFile.Exists Then
                oManifest.Electronic_FileName = oZipFile.Name
                If oManifest.Item_Description.Trim = "" Then
                    oManifest.Item_Description = Path.GetFileNameWithoutExtension(oFile.Name) _
                        & " (" & oFile.Extension & " & " & oZipFile.Extension & ")"
                End If
            Else
                oManifest.Electronic_FileName = oManifest.Original_FileName
                If oManifest.Item_Description.Trim = "" Then
                    oManifest.Item_Description = oManifest.Original_FileName
                End If
            End If

            'UPDATE DOES NOT ALLOW A DOCUMENT TYPE CHANGE, REMOVE ANY EXISTING ATTRIBUTES NOT IN THE NEW DOCUMENT TYPE
            If oManifest.Attributes.Count > 0 Then
                ' The loop runs over a copy, so removing rows does not disturb it. A row is
                ' dropped when the document type returns an attribute with an empty ID for that
                ' row's ID. When attributes are already present, no dialog is shown and only the
                ' status is set.
                For Each oRow As DORVODOR_Manifest_Attributes_Row In New ArrayList(oManifest.Attributes)
                    If DocumentType.Attributes.Item(oRow.ID).ID = "" Then
                        oManifest.Attributes.Remove(oRow)
                    End If
                Next
                oManifest.Default_Status = Status
            Else
                ' Online check-ins use the remote attribute dialog. OfflineQueue uses this class's
                ' own PopulateManifestAttributes. Both return "OK", "CANCEL" or "NOPROMPT".
                If Action <> CheckInAction.OfflineQueue Then
                    Select Case Remote.PopulateManifestAttributes("DFM_FILESHARING", Status, ForceStatus, DocumentType, ComboList, oManifest)        'get values from user
                        Case "OK"
                            ' If the user renamed the item in the dialog, a listed item with the
                            ' new name becomes the previous version instead. Only the check for
                            ' another user's change runs here. oFolderContents is Nothing when a
                            ' previous version was already known, so this search is skipped in
                            ' that case.
                            If oFile.Exists AndAlso Not oFolderContents Is Nothing AndAlso _
                                oManifest.Item_Name.ToUpper <> oFile.Name.ToUpper Then
                                For Each oItem As DORVODOR_LANLAREL_FolderItem3 In oFolderContents
                                    If oItem.DisplayName.ToUpper = oManifest.Item_Name.ToUpper Then
                                        If oItem.UnderChangeStatus <> "NotUnderChange" Then
                                            Dim strEntityName As String = ""
                                            Dim strEntityID As String = ""
                                            Remote.GetLANLARELCreationInfo(strEntityName, Nothing, strEntityID)
                                            If oItem.UnderChangeEntityId <> strEntityID Then
                                                Dim itmDetails As DORVODOR_LANLAREL_Item_Heavy = Remote.GetItemDetails(oItem.ID)
                                                If Remote.UserIsAdmin = False Then
                                                    Functions.ShowAlert(strEntityName & " can not Check In this document because it is " & _
                                                        itmDetails.UnderChangeStatusDisplayName & " by " & itmDetails.UnderChangeEntityName & "." & vbCrLf & _
                                                        "Ask " & itmDetails.UnderChangeEntityName & " (or a LANLAREL Administrator) to Check it back in then try again." & vbCrLf & vbCrLf & _
                                                        "Reason: " & itmDetails.UnderChangeComment, "Can not Check In " & oItem.DisplayName, "OK", "", "", 1, 0, False)
                                                    Return oDocument
                                                Else
                                                    Dim strReturn As String = Functions.ShowAlert("This document is " & itmDetails.UnderChangeStatusDisplayName & " by " & itmDetails.UnderChangeEntityName & "." & vbCrLf & _
                                                        "You (" & strEntityName & ") are an Administrator so you are allowed to check in documents that other people are changing.  Would you like to continue Check In of this document?", "Check In " & itmDetails.DisplayName & "?", "Continue", "Cancel", "", 1, 0, False)
                                                    If strReturn = "Cancel" Then
                                                        Return oDocument
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' The matched item's own ID is used as the previous
                                        ' version here; its version list is not walked as in the
                                        ' earlier search.
                                        oManifest.Source_Item_ID = oItem.SourceItemId
                                        oManifest.Previous_Version_ID = oItem.ID
                                        Exit For
                                    End If
                                Next
                            End If
                        Case "CANCEL"
                            Return oDocument
                        Case "NOPROMPT"
                            ' With no dialog shown, any blank number falls back to the file name
                            ' and any blank version falls back to a time-based string.
                            If oManifest.Item_Number.Trim = "" Then
                                oManifest.Item_Number = oManifest.Original_FileName
                            End If
                            If oManifest.Item_Version.Trim = "" Then
                                oManifest.Item_Version = Functions.FormatTimeForVersion
                            End If
                    End Select
                Else
                    Select Case PopulateManifestAttributes(Status, ForceStatus, DocumentType, ComboList, oManifest)        'get values from user
                        Case "OK"
                        Case "CANCEL"
                            Return oDocument
                        Case "NOPROMPT"
                            If oManifest.Item_Number.Trim = "" Then
                                oManifest.Item_Number = oManifest.Original_FileName
                            End If
                            If oManifest.Item_Version.Trim = "" Then
                                oManifest.Item_Version = Functions.FormatTimeForVersion
                            End If
                    End Select
                End If
            End If

        End If

        ' A manifest that already has a Design_ID keeps it, for example one saved by an
        ' OfflineQueue run. Otherwise a new GUID identifies this version.
        If oManifest.Design_ID = "" Then
            oManifest.Design_ID = Functions.GetGUID
        End If

        ' A document with no known earlier version is its own source item.
        If Not bNextVersion AndAlso oManifest.Previous_Version_ID.Trim = "" Then
            oManifest.Source_Item_ID = oManifest.Design_ID
        End If

        'Clear the global Design object
        Tables.Design.ClearAll()
        ' From here on, Tables.Design describes the new version, and its DesignPath is the working
        ' folder for the package.
        Tables.Design.Design_ID = oManifest.Design_ID

        'create the DesignID Directory if it does not already exist
        If Not Directory.Exists(Tables.Design.DesignPath) Then
            Directory.CreateDirectory(Tables.Design.DesignPath)
        End If

        'create the UploadRoot Directory
        Dim sConsolidateDir As String = Tables.Design.DesignPath & "\UploadRoot"

        ' Application, type and version stamps are written for every action, including a queued
        ' submit.
        oManifest.Design_Application = "GarviTo.dll " & Version
        oManifest.Design_Type = "File Sharing"

        ' Header fields are filled from the server only when online. Queued packages keep what was
        ' stored when they were queued.
        If Action = CheckInAction.OnlineNormal OrElse Action = CheckInAction.SubmitQueue Then
            Remote.PopulateManifestHeaderBasicOnly(oManifest)
        End If

        oManifest.Revised_By = Functions.ParseUserName(Settings.Core.UserName)
        oManifest.Revised_Date = Now.ToString
        oManifest.Estimated_Completion_Date = Now
        oManifest.Design_Version = Version

        'populate this first so we can check for duplicate keys before the file write
        Dim sZipName As String = oManifest.Design_ID & "_" & Now.ToOADate & ".zip"
        ' The package name joins the design ID with the current OLE Automation date. For example,
        ' ID "abc" at OADate 45000.25 gives "abc_45000.25.zip".
        oManifest.Design_FileName = sZipName

        If Action = CheckInAction.OnlineNormal OrElse Action = CheckInAction.OfflineQueue Then
            ' Properties are mapped into attributes before the duplicate test, because
            ' DuplicateExists compares the attribute set.
            Remote.PopulateManifestPropertiesToAttributes(DocumentType, oManifest)
        End If

        If Action = CheckInAction.OnlineNormal OrElse Action = CheckInAction.SubmitQueue Then
            ' A duplicate key for this owner and document type stops the check-in before any file
            ' is written.
            If Remote.DuplicateExists(oManifest.ParentInfo.Owner_ID, oManifest.ParentInfo.Type_ID, oManifest.Attributes) Then
                Functions.ShowAlert(oManifest.Original_FileName & " can not be checked in because it would create a duplicate key violation for document type " _
                    & oManifest.ParentInfo.Type_DisplayName & ".", "Can not Check In " & oManifest.Original_FileName, "OK", "", "", 1, 0, False)
                Return oDocument
            End If
        End If

        'add the viewable/printable file definitions to the manifest
        If Not oZipFile Is Nothing AndAlso oZipFile.Exists Then
            ' The viewable is listed in the manifest with an empty sheet number. Its name and hash
            ' go onto the freshly cleared Tables.Design so they are kept in the Design.xml saved
            ' after upload.
            Dim oRow As New DORVODOR_Manifest_FileLists_Row
            oRow.FileName = oZipFile.Name
            oRow.Sheet_Number = ""
            oManifest.ViewableFiles.Add(oRow)
            oRow = Nothing
            Tables.Design.ViewableFormat = oZipFile.Name
            Tables.Design.ViewableFormatHASH = Functions.GetFileHash(oZipFile.FullName)
        End If

        If Action = CheckInAction.OnlineNormal OrElse Action = CheckInAction.OfflineQueue Then
            ' A CheckIn folder left over from an earlier attempt is removed before a new package
            ' is built. SubmitQueue keeps it, because the queued content lives there.
            If Directory.Exists(sConsolidateDir & "\CheckIn") Then
                Functions.DeleteDirectory(sConsolidateDir & "\CheckIn", True)
            End If
        End If

        'create the Manifest.xml file
        oManifest.SaveManifestXML(sConsolidateDir & "\CheckIn")
        ' One manifest copy goes inside CheckIn, so it ends up in the inner design zip. The other
        ' sits at the UploadRoot root, where a later SubmitQueue reads it back.
        oManifest.SaveManifestXML(sConsolidateDir)
        RaiseDFMmessage("Manifest created and saved to " & sConsolidateDir)

        'create a DesignID.DesignID file for indexing purposes
        Dim sw As StreamWriter
        ' The "<Design_ID>.DesignID" marker file holds only the ID. Any existing one is removed
        ' with DeleteROFile first.
        sLogFile = sConsolidateDir & "\CheckIn\" & oManifest.Design_ID & ".DesignID"
        If File.Exists(sLogFile) Then
            DeleteROFile(sLogFile)
        End If
        sw = New StreamWriter(sLogFile)
        sw.Write(oManifest.Design_ID)
        sw.Close()

        If Action = CheckInAction.OnlineNormal OrElse Action = CheckInAction.OfflineQueue Then
            'copy file to CheckIn directory
            If oDirectory.Exists Then
                ' A folder is zipped straight into CheckIn, while a file is copied there. oFile is
                ' then re-pointed at the copy, so later moves act on the copy and never on the
                ' user's original.
                ZipDirectoryWithoutTemp(sConsolidateDir & "\CheckIn\" & oDirectory.Name & ".zip", oDirectory.FullName, True, "", False)
            Else
                oFile.CopyTo(sConsolidateDir & "\CheckIn\" & oFile.Name)
                oFile = New FileInfo(sConsolidateDir & "\CheckIn\" & oFile.Name)
                'make the file writeable
                oFile.Attributes = oFile.Attributes And Not FileAttributes.ReadOnly

                'copy the viewable/printable file to the root of the package
                If Not oZipFile Is Nothing AndAlso oZipFile.Exists Then
                    ' The viewable goes to the UploadRoot root, not into CheckIn. It therefore
                    ' travels in the outer bundle but not in the inner design zip.
                    oZipFile.CopyTo(sConsolidateDir & "\" & oZipFile.Name)
                    oZipFile = New FileInfo(sConsolidateDir & "\" & oZipFile.Name)
                    'make the file writeable
                    oZipFile.Attributes = oZipFile.Attributes And Not FileAttributes.ReadOnly
                End If
            End If
        End If

        If Action = CheckInAction.OnlineNormal OrElse Action = CheckInAction.SubmitQueue Then
            'zip the uploadroot directory
            RaiseDFMmessage("Compressing Design Documents")
            ' The inner zip of CheckIn is written first, and the outer Bundle_ zip of the whole
            ' UploadRoot is written after it. The short pause sits between the two zip steps.
            ZipDirectoryWithoutTemp(sConsolidateDir & "\" & sZipName, sConsolidateDir & "\CheckIn", False, "", False)
            Thread.Sleep(500)

            'zip the UploadRoot + .dsg package to a new zip file
            RaiseDFMmessage("Compressing Viewable & Printable Files")
            ZipDirectoryWithoutTemp(sConsolidateDir & "\Bundle_" & sZipName, sConsolidateDir, False, "", True)

            If oDirectory.Exists Then
                sDocName = "Directory " & oDirectory.Name
            Else
                ' The text after the last backslash of FullPath is used. For
                ' "C:\a\plan.pdf|C:\a\plan.dwg" this gives "plan.dwg".
                sDocName = FullPath.Substring(FullPath.LastIndexOf("\") + 1)
            End If
            RaiseDFMmessage("Sending " & sDocName & " to the Design Server")
            ' Only a True result from FileUpload leads to the pending item and the cache update
            ' below.
            bIsNew = Remote.FileUpload(sConsolidateDir & "\Bundle_" & sZipName, "Checking in Document", sDocName, False, False, False)

            System.Threading.Thread.Sleep(100)

            ' From here, paths are built from the design folder root, for example
            ' DesignPath\UploadRoot\CheckIn\Specs.zip for a checked-in folder.
            sConsolidateDir = Tables.Design.DesignPath
        End If

        If bIsNew Then

            'Create the folder and version objects (not stored on desktop)
            RaiseDFMmessage("Creating pending folder item.")
            ' The pending item is built locally from the manifest, and its ID is the new
            ' Design_ID.
            oDocument.DisplayName = oManifest.Item_Name()
            oDocument.Description = oManifest.Item_Description()
            oDocument.Status = "Pending"
            oDocument.StatusDisplayName = "Pending"
            oDocument.Version = oManifest.Item_Version()
            oDocument.Revision = oManifest.Item_Revision()
            oDocument.ParentInfo = oManifest.ParentInfo
            oDocument.CreateDate = Now.ToString
            oDocument.ID = oManifest.Design_ID
            oDocument.OwnerId = oManifest.ParentInfo.Owner_ID
            oDocument.VersionControlType = "None"
            oDocument.SourceApplication = "File Sharing"
            oDocument.SourceType = "Share File"
            oDocument.IsCurrentVersion = True
            ' SourceItemId is set in both branches. PreviousVersionId is set only when an earlier
            ' version was found.
            If oManifest.Previous_Version_ID <> "" Then
                oDocument.PreviousVersionId = oManifest.Previous_Version_ID
                oDocument.SourceItemId = oManifest.Source_Item_ID
            Else
                oDocument.SourceItemId = oManifest.Source_Item_ID
            End If

            If oManifest.Links.Count > 0 Then
                oDocument.HasLinks = True
            End If
            oDocument.HasMarkup = False
            oDocument.HasDiscussions = False

            'copy files to cache 
            'consolidate the root directory of the designID folder back to one zip file
            'designID.zip
            RaiseDFMmessage("Storing content in offline cache.")

            'update the global Design table
            Tables.Design.Design_Name = oManifest.Item_Name
            ' These values are saved into Design.xml by SaveDesignXML below.
            Tables.Design.Design_Status = oManifest.Default_Status
            Tables.Design.Design_Version = oManifest.Item_Version
            Tables.Design.Design_Revision = oManifest.Item_Revision
            Tables.Design.Design_Source = oManifest.Design_Source
            Tables.Design.Design_Type = oManifest.Design_Type
            Tables.Design.ParentInfo = oManifest.ParentInfo
            Tables.Design.UnderChangeStatus = "NotUnderChange"
            Tables.Design.Previous_Version_ID = oManifest.Previous_Version_ID

            If oDirectory.Exists Then
                ' The zipped folder is moved from UploadRoot\CheckIn up into the design folder,
                ' and its path and hash are recorded.
                oFile = New FileInfo(Functions.CombinePath(sConsolidateDir, "UploadRoot", "CheckIn", oDirectory.Name & ".zip", "", "", "", ""))
                If oFile.Exists Then
                    oFile.MoveTo(Functions.CombinePath(sConsolidateDir, oDirectory.Name & ".zip", "", "", "", "", "", ""))
                    Tables.Design.DesignFormatFullPath = Functions.CombinePath(sConsolidateDir, oDirectory.Name & ".zip", "", "", "", "", "", "")
                    Tables.Design.DesignFormatFullPathHASH = Functions.GetFileHash(Functions.CombinePath(sConsolidateDir, oDirectory.Name & ".zip", "", "", "", "", "", ""))
                End If
            Else
                ' oFile still points at the CheckIn copy. It is moved up unless a file of that
                ' name is already in the design folder. Whichever file ends up there is hashed and
                ' marked read-only.
                If Not File.Exists(Functions.CombinePath(sConsolidateDir, oFile.Name, "", "", "", "", "", "")) Then
                    oFile.MoveTo(Functions.CombinePath(sConsolidateDir, oFile.Name, "", "", "", "", "", ""))
                End If
                oFile = New FileInfo(Functions.CombinePath(sConsolidateDir, oFile.Name, "", "", "", "", "", ""))
                If oFile.Exists Then
                    Tables.Design.DesignFormatFullPath = oFile.FullName
                    Tables.Design.DesignFormatFullPathHASH = Functions.GetFileHash(oFile.FullName)
                    oFile.Attributes = oFile.Attributes Or FileAttributes.ReadOnly
                End If
            End If

            'add the .zip file as the .dsg file
            oFile = New FileInfo(Functions.CombinePath(sConsolidateDir, sZipName, "", "", "", "", "", ""))
            ' The design zip is recorded only if a file named sZipName sits directly in the design
            ' folder.
            If oFile.Exists Then
                Tables.Design.DesignFormatZip = oFile.Name
                Tables.Design.DesignFormatZipHASH = Functions.GetFileHash(oFile.FullName)
            End If

            'save the Design.xml file back to the designs folder
            FileOps.SaveDesignXML()

            ' CheckIn, any Bundle_ zips and any Manifest.xml at the design folder root are
            ' removed. DeleteROFile is used because these files can be read-only.
            Functions.DeleteDirectory(Functions.CombinePath(Tables.Design.DesignPath, "CheckIn", "", "", "", "", "", ""), True)

            Dim di As New DirectoryInfo(Tables.Design.DesignPath)
            Dim aryFi() As FileInfo = di.GetFiles("Bundle_*.zip")
            For Each fi As FileInfo In aryFi
                DeleteROFile(fi.FullName)
            Next
            aryFi = Nothing
            If File.Exists(Functions.CombinePath(sConsolidateDir, "Manifest.xml", "", "", "", "", "", "")) Then
                DeleteROFile(Functions.CombinePath(sConsolidateDir, "Manifest.xml", "", "", "", "", "", ""))
            End If

            Dim strError As String
            ' When LoadDesignIndexHelper returns "Delete", it is called a second time.
            strError = LoadDesignIndexHelper()
            If strError = "Delete" Then
                strError = LoadDesignIndexHelper()
            End If


            ' Any existing entry with this ID is replaced rather than added twice.
            If Tables.DesignIndex.Documents.Contains(Tables.Design.Design_ID) Then
                Tables.DesignIndex.Documents.Remove(Tables.Design.Design_ID)
            End If
            Tables.DesignIndex.Documents.Add(Tables.Design)

            'order the designID.zip & designID.zdsg files
            If oManifest.Previous_Version_ID <> "" Then
                ' The previous version's index row is pointed forward to this version, if that row
                ' is in the local index.
                Dim sOld_Design_ID As String = oManifest.Previous_Version_ID
                If Tables.DesignIndex.Documents.Contains(sOld_Design_ID) Then
                    Tables.DesignIndex.Documents.Item(sOld_Design_ID).Next_Version_ID = oManifest.Design_ID
                End If
            End If

            ' One folder-membership row per design, folder and product combination.
            If Not Tables.DesignIndex.FolderContents.Contains(Tables.Design.Design_ID, Tables.Design.ParentInfo.Folder_ID, Tables.Design.ParentInfo.Product_ID) Then
                Dim oFC2 As New DFM_TablesFolderContentsRow
                oFC2.FolderID = Tables.Design.ParentInfo.Folder_ID
                oFC2.ItemID = Tables.Design.Design_ID
                oFC2.ProductID = Tables.Design.ParentInfo.Product_ID
                Tables.DesignIndex.FolderContents.Add(oFC2)
            End If

            FileOps.SaveDesignIndexXML()

            RaiseDFMmessage("Deleting temporary files")
            ' UploadRoot is removed only after the index is saved, so a queued package survives
            ' until a successful submit.
            Functions.DeleteDirectory(Tables.Design.DesignPath & "\UploadRoot", True)

            ' The audit entry uses the newest call the server offers. The extended calls also send
            ' the calling assembly's product name and file version. A log comment is appended in
            ' parentheses, for example "plan.dwg Checked In (Submit Edit)".
            If Remote.FunctionalityExists("CreateAuditLogEntryExtended2") Then
                Dim sCompId As String = ""
                Remote.GetLANLARELCreationInfo(Nothing, Nothing, sCompId)
                Dim Info As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly.Location)

                If oManifest.LogComment.Trim = "" Then
                    Remote.CreateAuditLogEntryExtended2(oManifest.Item_Name & " Checked In", oManifest.Item_Name, "DFM Check In", ApplicationName, oManifest.Design_ID, "Item", sCompId, "", "", Info.ProductName, Info.FileVersion)
                Else
                    Remote.CreateAuditLogEntryExtended2(oManifest.Item_Name & " Checked In (" & oManifest.LogComment & ")", oManifest.Item_Name, "DFM Check In", ApplicationName, oManifest.Design_ID, "Item", sCompId, "", "", Info.ProductName, Info.FileVersion)
                End If
            ElseIf Remote.FunctionalityExists("CreateAuditLogEntryExtended") Then
                Dim sCompId As String = ""
                Remote.GetLANLARELCreationInfo(Nothing, Nothing, sCompId)
                Dim Info As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly.Location)

                If oManifest.LogComment.Trim = "" Then
                    Remote.CreateAuditLogEntryExtended(oManifest.Item_Name & " Checked In", oManifest.Item_Name, "DFM Check In", ApplicationName, oManifest.Design_ID, "Item", sCompId, "", "", Info.ProductName, Info.FileVersion)
                Else
                    Remote.CreateAuditLogEntryExtended(oManifest.Item_Name & " Checked In (" & oManifest.LogComment & ")", oManifest.Item_Name, "DFM Check In", ApplicationName, oManifest.Design_ID, "Item", sCompId, "", "", Info.ProductName, Info.FileVersion)
                End If
            ElseIf Remote.FunctionalityExists("CreateAuditLogEntry") Then
                Dim sCompId As String = ""
                Remote.GetLANLARELCreationInfo(Nothing, Nothing, sCompId)
                If oManifest.LogComment.Trim = "" Then
                    Remote.CreateAuditLogEntry(oManifest.Item_Name & " Checked In", oManifest.Item_Name, "DFM Check In", "GarraRio", oManifest.Design_ID, "Item", sCompId, "", "")
                Else
                    Remote.CreateAuditLogEntry(oManifest.Item_Name & " Checked In (" & oManifest.LogComment & ")", oManifest.Item_Name, "DFM Check In", "GarraRio", oManifest.Design_ID, "Item", sCompId, "", "")
                End If
            End If
        Else
            If Action = CheckInAction.OfflineQueue Then

                ' A queued check-in is indexed with Design_Status "CheckIn" and its UploadRoot is
                ' left in place for SubmitQueue. Nothing is uploaded, and the returned item stays
                ' unfilled.
                Dim itmDocRow As New DFM_TablesDocumentsRow
                itmDocRow.Design_ID = oManifest.Design_ID
                itmDocRow.Design_Name = oManifest.Item_Name
                itmDocRow.Design_Number = oManifest.Item_Number
                itmDocRow.Design_Revision = oManifest.Item_Revision
                itmDocRow.Design_Source = oManifest.Design_Source
                itmDocRow.Design_Status = "CheckIn"
                itmDocRow.Design_Type = oManifest.Design_Type
                itmDocRow.Design_Version = oManifest.Item_Version
                itmDocRow.LANLAREL_ID = oManifest.ParentInfo.LANLAREL_ID
                itmDocRow.Parent_Product_ID = oManifest.ParentInfo.Product_ID
                itmDocRow.Parent_Product_Name = oManifest.ParentInfo.Product_DisplayName
                itmDocRow.UnderChangeStatus = "NotUnderChange"

                Dim strError As String
                strError = LoadDesignIndexHelper()
                If strError = "Delete" Then
                    strError = LoadDesignIndexHelper()
                End If


                ' As in the online branch, an existing row with this ID is replaced, the previous
                ' version is linked forward, and folder membership is added once.
                If Tables.DesignIndex.Documents.Contains(itmDocRow.Design_ID) Then
                    Tables.DesignIndex.Documents.Remove(itmDocRow.Design_ID)
                End If
                Tables.DesignIndex.Documents.AddAsDocumentRow(itmDocRow)

                'order the designID.zip & designID.zdsg files
                If oManifest.Previous_Version_ID <> "" Then
                    Dim sOld_Design_ID As String = oManifest.Previous_Version_ID
                    If Tables.DesignIndex.Documents.Contains(sOld_Design_ID) Then
                        Tables.DesignIndex.Documents.Item(sOld_Design_ID).Next_Version_ID = oManifest.Design_ID
                    End If
                End If

                If Not Tables.DesignIndex.FolderContents.Contains(oManifest.Design_ID, oManifest.ParentInfo.Folder_ID, oManifest.ParentInfo.Product_ID) Then
                    Dim oFC2 As New DFM_TablesFolderContentsRow
                    oFC2.FolderID = oManifest.ParentInfo.Folder_ID
                    oFC2.ItemID = oManifest.Design_ID
                    oFC2.ProductID = oManifest.ParentInfo.Product_ID
                    Tables.DesignIndex.FolderContents.Add(oFC2)
                End If

                FileOps.SaveDesignIndexXML()
            Else
                ' The upload returned False, so the returned item keeps an empty ID.
                oDocument.ID = ""
            End If
        End If

        ' The status text is cleared and the saved cursor is restored on this final path.
        RaiseDFMmessage("")
        Cursor.Current = oCursor

        Return oDocument
    End Function

#End Region

End Class
