' Handles the item tree's context-menu actions: linking a document into the focused folder,
' changing the status of one or many selected items, opening a document either from the offline
' cache or from the server, and pasting files from the clipboard. The handlers take the item from
' the right-clicked node (oHitInfoItem) or from the tvwItems selection, and the folder from the
' focused node of tvwFolders. Opening shares state through oDFM.Tables.Design: it is cleared, may
' be reloaded from a cached Design.xml, and its path fields then decide which file is launched.
' Paste does not add files itself; it stores the dropped paths in sDragDropList and starts
' tmrNewItems so the add runs on a later timer tick. Each handler catches its exceptions and
' reports them through CreateExceptionLogEntry, and ignores any failure of that logging call.
Imports DFMcore.DFM_Core.Functions
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports PelnoRa
Imports System.Security.Permissions
Imports System.Web.HttpUtility
Imports DFMcore
Imports GarviTo
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Variables"

    ' Variables to handle CTRL-V
#End Region

#Region "Right Click Menu"
    ' tvwItems Menu
    Private Sub cmnuLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuLink.Click
        ' Linking needs the server, so while offline the click does nothing and shows no message.
        If Not oDFM.Online Then Exit Sub
        Try
            Dim oFolder As DORVODOR_LANLAREL_Folder
            Dim oSource As DORVODOR_LANLAREL_FolderItem3
            Dim oTarget As DORVODOR_LANLAREL_FolderItem3

            ' The source is always the right-clicked node, not the multi-selection, so one click
            ' links exactly one document.
            oSource = CType(oHitInfoItem.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)
            ' Pending and Edit documents are refused before any server call is made, each with its
            ' own alert naming the document.
            If (oSource.Status = "Pending") Then
                DFM_Core.Functions.ShowAlert("This document cannot be linked because it is pending." & vbCrLf & _
                                "Pending items are on the design server waiting to be processed into the LANLAREL system.", "Cannot link " & oSource.DisplayName, "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            If (oSource.Status = "Edit") Then
                DFM_Core.Functions.ShowAlert("This document cannot be linked because it is an Edit document." & vbCrLf & _
                                "Edit documents do not exist yet in the LANLAREL system.", "Cannot link " & oSource.DisplayName, "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            ' The target folder is the folder focused in tvwFolders; SelectLANLARELItem is scoped
            ' to the source's product and that folder's ID, and it returns the item the link
            ' points to.
            oFolder = CType(tvwFolders.FocusedNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)
            oTarget = oDFM.Remote.SelectLANLARELItem(oSource.ParentInfo.Product_ID, oFolder.ID, "DFM_FILESHARING", True, Nothing, "", oDFM.ProjectCache, "", oDFM.StatusFilterPortal, oDFM.StatusFilterProject, oDFM.StatusFilterFolder, oDFM.StatusFilterItem, oDFM.ObserveReleaseExpire, False)
            ' An empty ID on the returned item means no target was chosen, so the link is skipped
            ' without any message.
            If (oTarget.ID = "") Then Exit Sub

            ' The wait cursor is set only once the target is known; the Finally block restores the
            ' default cursor on every path, including the early Exit Sub exits and a LinkDocument
            ' exception.
            Me.Cursor = Cursors.WaitCursor
            oDFM.LinkDocument(oSource, oTarget, oFolder)
        Catch ex As Exception
            ' Logging is wrapped in its own Try so that a failure while reporting the error, such
            ' as an unreachable server, cannot raise a second exception out of the event handler.
            Try
                Me.oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cmnuLink_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch EX2 As Exception
            End Try
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Changes status through ModifyItemStatus, once per selected node when more than one node is
    ''' selected, otherwise only for the right-clicked node.
    ''' </summary>
    Private Sub cmnuModifyStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuModifyStatus.Click
        Dim bMulti As Boolean = False
        Dim oFolder As DORVODOR_LANLAREL_Folder
        Dim iCounter As Integer

        Try
            ' With no focused folder there is no folder to pass to ModifyItemStatus, so the
            ' handler exits quietly.
            If Me.tvwFolders.FocusedNode Is Nothing Then Exit Sub
            oFolder = CType(Me.tvwFolders.FocusedNode.GetValue("Folder_Object"), DORVODOR_LANLAREL_Folder)
            ' Only a selection of two or more switches to batch mode; with zero or one node
            ' selected, the right-clicked node is used instead.
            If tvwItems.Selection.Count > 1 Then bMulti = True
            If bMulti Then
                Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                iCounter = 1
                For Each oNode In Me.tvwItems.Selection
                    ' Progress reads like "2 of 5  Modify Status of X"; Refresh repaints the
                    ' status bar at once because the loop runs on the UI thread.
                    Me.staStatus.Text = iCounter.ToString & " of " & Me.tvwItems.Selection.Count.ToString & "  Modify Status of " & CType(oNode.GetValue("Document"), String)
                    Me.staStatus.Refresh()
                    ' A False result from ModifyItemStatus stops the batch, and the remaining
                    ' selected items are left unchanged.
                    If Not ModifyItemStatus(oNode, oFolder, bMulti, False) Then Exit For
                    iCounter += 1
                Next
                ' After the loop, a call with no node, no folder and a final True argument is
                ' made; it runs even when the loop stopped early.
                Me.ModifyItemStatus(Nothing, Nothing, False, True)
            Else
                Me.staStatus.Text = "Modify Status of " & CType(Me.oHitInfoItem.Node.GetValue("Document"), String)
                Me.ModifyItemStatus(Me.oHitInfoItem.Node, oFolder, bMulti, False)
            End If
            ' The status bar reports completion even when the batch was stopped early by a False
            ' result.
            Me.staStatus.Text = "Modify Status Complete"
        Catch ex As Exception
            Try
                Me.oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cmnuModifyStatus_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch EX2 As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Has two separate paths: when mnuLocal is checked, it opens from the offline cache table row;
    ''' otherwise it downloads from the server as needed and launches the file.
    ''' </summary>
    Private Sub cmnuOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuOpen.Click
        Dim bMulti As Boolean = False
        Dim oItem As DORVODOR_LANLAREL_FolderItem3
        Dim sPath As String = ""
        Dim oFileInfo As System.IO.FileInfo
        ' oRefOut starts as an empty result, so the Nothing check before reading CachedPath only
        ' matters once ReferenceOutHelper has replaced it.
        Dim oRefOut As New DFM_ReferenceOutResult
        ' The Process is created up front so that the Dispose in Finally never meets Nothing, even
        ' when no file is launched.
        Dim oProcess As New System.Diagnostics.Process

        Try
            '*********************************************
            ' Local Cache
            '*********************************************
            If Me.mnuLocal.Checked Then
                ' In local mode the node holds a cached table row, not an DORVODOR_LANLAREL_FolderItem3.
                Dim oCache As DFM_TablesDocumentsRow = CType(Me.oHitInfoItem.Node.GetValue("Item_Object"), DFM_TablesDocumentsRow)

                ' Managed AutoCAD documents are refused even offline, because their compressed
                ' form cannot be opened.
                If oCache.Design_Type = "AutoCAD" Then
                    DFM_Core.Functions.ShowAlert("Can not Open " & oCache.Design_Name & " because it is a Managed AutoCAD Document." & vbCrLf & _
                                    "Managed AutoCAD Formats are encrypted and password protected, so opening the Compressed Document is not possible.", Me.oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Exit Sub
                End If

                ' The shared Design table is cleared so that paths left over from a previously
                ' opened document cannot be used when this document has no cached Design.xml.
                oDFM.Tables.Design.ClearAll()

                'Find out if a folder and file have been cached for this entity on this computer.
                If IO.File.Exists(Me.oDFM.FileOps.DesignSpacePath & DFM_Core.Functions.RelativeDesignPath(oCache.Design_ID) & "\Design.xml") Then
                    ' Loading the cached Design.xml fills the Design table; without the file all
                    ' format paths stay empty, and the code falls through to the
                    ' not-available-offline alert.
                    Me.oDFM.FileOps.LoadDesignXML(oCache.Design_ID)
                End If

                ' The design format is preferred; ChooseComponent turns the stored value into the
                ' path to launch.
                If Me.oDFM.Tables.Design.DesignFormatFullPath.Trim <> "" Then
                    sPath = ChooseComponent(Me.oDFM.Tables.Design.DesignFormatFullPath)
                End If

                If sPath.Trim = "" Then
                    ' Only when the design format gave no path but at least one other format is
                    ' recorded is the user asked to choose; the list shows only the formats whose
                    ' fields are non-blank.
                    If Me.oDFM.Tables.Design.PrintableFormat <> "" Or Me.oDFM.Tables.Design.PrintableSmall <> "" Or Me.oDFM.Tables.Design.ViewableFormat <> "" Or Me.oDFM.Tables.Design.DesignFormatFullPath <> "" Then
                        Dim oForm As New dlgListChooser
                        oForm.Text = "Offline Formats for " & Me.oDFM.Tables.Design.Design_Name
                        oForm.lblListTitle.Text = "The Design Format is not available offline.  Would you like to open one of these formats?"

                        If Me.oDFM.Tables.Design.PrintableFormat.Trim <> "" Then oForm.lstList.Items.Add("Printable Format")
                        If Me.oDFM.Tables.Design.PrintableSmall.Trim <> "" Then oForm.lstList.Items.Add("Printable Small")
                        If Me.oDFM.Tables.Design.ViewableFormat.Trim <> "" Then oForm.lstList.Items.Add("Viewable Format")
                        If Me.oDFM.Tables.Design.DesignFormatFullPath.Trim <> "" Then oForm.lstList.Items.Add("Design Format")

                        If oForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            ' The chosen list entry is matched by its literal text, so these Case
                            ' strings must stay identical to the captions added above.
                            Select Case oForm.lstList.SelectedItem.ToString
                                Case "Printable Format"
                                    sPath = ChooseComponent(Me.oDFM.Tables.Design.PrintableFormat)
                                Case "Printable Small"
                                    sPath = ChooseComponent(Me.oDFM.Tables.Design.PrintableSmall)
                                Case "Viewable Format"
                                    sPath = ChooseComponent(Me.oDFM.Tables.Design.ViewableFormat)
                                Case "Design Format"
                                    sPath = ChooseComponent(Me.oDFM.Tables.Design.DesignFormatFullPath)
                            End Select
                        Else
                            ' "CANCEL" marks a user cancel, as opposed to no path at all; it skips
                            ' both the launch and the not-available alert below.
                            sPath = "CANCEL"
                        End If
                        oForm.Dispose()
                    End If
                End If
                If sPath.Trim <> "" AndAlso sPath <> "CANCEL" Then
                    If Not IO.File.Exists(sPath) Then
                        ' When the path is missing, the first 8 characters of the file name (the
                        ' length of "Edit of ") are dropped. For C:\d\Edit of A.dwg this checks
                        ' C:\d\A.dwg, and if that file exists it is renamed back to C:\d\Edit of
                        ' A.dwg.
                        Dim oFI As New System.IO.FileInfo(sPath.Substring(0, sPath.LastIndexOf("\") + 1) & sPath.Substring(sPath.LastIndexOf("\") + 9))

                        If oFI.Exists Then
                            oFI.MoveTo(oFI.DirectoryName & "\Edit of " & oFI.Name)
                            oFI = Nothing
                        Else
                            ' Neither the expected file nor the shorter-named file exists, so the
                            ' user is told the full path and nothing is launched.
                            DFM_Core.Functions.ShowAlert("Error in Open procedure - the file to open was not found." & vbCrLf & _
                                        "Please contact your LANLAREL Administrator." & vbCrLf & vbCrLf & _
                                        "Filename: " & sPath, "File not found", "OK", "", "", 1, 0, False)

                            Exit Sub
                        End If
                    End If

                    Try
                        oProcess = New System.Diagnostics.Process
                        ' The document path is passed as the file name, so Windows opens it with
                        ' the application associated with its extension.
                        oProcess.StartInfo.FileName = sPath

                        ' When the file type has no registered verbs, ErrorDialog lets Windows
                        ' show its own message if the launch fails.
                        If oProcess.StartInfo.Verbs.Length = 0 Then oProcess.StartInfo.ErrorDialog = True
                        oProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                        oProcess.Start()
                    Catch ex As Exception
                        Try
                            ' A launch failure is only logged together with the file name; the
                            ' user gets no alert on this offline path.
                            Me.oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf) & vbCrLf & _
                                oProcess.StartInfo.FileName, ex.ToString, "Exception in cmnuOpen_Click: oProcess.Start #1", Application.ProductName, Application.ProductVersion, "", "")
                        Catch EX2 As Exception
                        End Try
                    End Try
                ElseIf sPath <> "CANCEL" Then
                    ' Reached when no format path could be found offline and the user did not
                    ' cancel.
                    DFM_Core.Functions.ShowAlert("This document is not available offline." & vbCrLf & _
                                vbCrLf & _
                                "Please try again when you are Online.", "Can not Open Document", "OK", "", "", 1, 0, False)
                    Exit Sub
                End If
            Else
                '*********************************************
                ' Online / Connected to the LANLAREL Server
                '*********************************************
                If Not Me.tvwItems.Selection Is Nothing AndAlso Me.tvwItems.Selection.Count > 1 Then bMulti = True
                ' Batch mode only downloads the selected items and never launches them.
                If bMulti Then
                    Dim oNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                    Dim iCounter As Integer
                    Dim oItemList As New System.Collections.ArrayList
                    Dim oItem3 As DORVODOR_LANLAREL_FolderItem3
                    Dim oRefOutResult As DFM_ReferenceOutResult

                    For Each oNode In Me.tvwItems.Selection
                        ' All node objects are collected first; in the loop below, any entry that
                        ' is not a DORVODOR_LANLAREL_FolderItem3 raises a cast error, and the
                        ' outer handler catches it and ends the batch.
                        oItemList.Add(oNode.GetValue("Item_Object"))
                    Next
                    iCounter = 1
                    For Each oItem3 In oItemList
                        Me.staStatus.Text = iCounter.ToString & " of " & oItemList.Count.ToString & "  Download " & oItem3.DisplayName
                        Me.staStatus.Refresh()
                        ' AutoCAD and Pending items are skipped silently in a batch, while a
                        ' single open shows an alert for them.
                        If oItem3.SourceApplication <> "AutoCAD" AndAlso oItem3.Status <> "Pending" Then
                            ' Best_Functionality selects the download action that locks and never
                            ' asks for confirmation; every download in this handler follows the
                            ' same choice.
                            If Me.oDFM.Best_Functionality Then
                                oRefOutResult = ReferenceOutHelper(oItem3, DFM_Loose.GetAction.DownloadCurrentLockNeverConfirm, False, Nothing)
                            Else
                                oRefOutResult = ReferenceOutHelper(oItem3, DFM_Loose.GetAction.DownloadCurrent, False, Nothing)
                            End If
                            ' A CachedPath of "CANCEL" from the helper stops the remaining
                            ' downloads.
                            If Not oRefOutResult Is Nothing AndAlso oRefOutResult.CachedPath = "CANCEL" Then Exit For
                        End If
                        iCounter += 1
                    Next
                    Me.staStatus.Text = "Download Complete"
                Else
                    ' A node that holds any other type gets an alert naming the type it actually
                    ' holds, instead of an invalid cast.
                    If Not Me.oHitInfoItem.Node Is Nothing AndAlso TypeOf (oHitInfoItem.Node.GetValue("Item_Object")) Is DORVODOR_LANLAREL_FolderItem3 Then
                        oItem = CType(Me.oHitInfoItem.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)

                        If oItem.SourceApplication = "AutoCAD" Then
                            DFM_Core.Functions.ShowAlert("Can not Open " & oItem.DisplayName & " because it is a Managed AutoCAD Document." & vbCrLf & _
                                            "Managed AutoCAD Formats are encrypted and password protected, so opening the Compressed Document is not possible.", Me.oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                            Exit Sub
                        ElseIf oItem.Status = "Pending" Then
                            DFM_Core.Functions.ShowAlert("This document cannot be viewed because it is pending." & vbCrLf & _
                                            "Pending items are on the design server waiting to be processed into the LANLAREL system.", "Cannot View " & oItem.DisplayName, "OK", "", "", 1, 0, False)
                            Exit Sub
                        Else
                            Me.staStatus.Text = "Open " & oItem.DisplayName
                            Me.staStatus.Refresh()
                            Dim sHash As String = ""
                            Dim oDetailItem As DORVODOR_LANLAREL_Item_Heavy
                            sPath = ""

                            ' The Design table is reset and given this item's ID, so that the
                            ' cached Design.xml found, and loaded, belongs to this document.
                            oDFM.Tables.Design.ClearAll()
                            oDFM.Tables.Design.Design_ID = oItem.ID
                            ' Try finding out if this has already been checked out.
                            If IO.File.Exists(oDFM.Tables.Design.DesignPath & "\Design.xml") Then
                                Me.oDFM.FileOps.LoadDesignXML(oItem.ID)
                            End If

                            ' A local Edit copy is opened straight from its design path, with no
                            ' under-change check, no hash check and no download.
                            If oDFM.Tables.Design.Design_Status = "Edit" Then
                                sPath = oDFM.Tables.Design.DesignFormatFullPath
                            Else
                                ' The server details drive both the under-change check and the
                                ' hash comparison below.
                                oDetailItem = oDFM.Remote.GetItemDetails(oItem.ID)
                                '.....................................................................
                                ' Only continue on if this item is NOT under Change
                                If oDetailItem.UnderChangeStatus = "UnderChangeUnavailable" Then
                                    Dim sMessage As String
                                    Dim sUserName As String = ""
                                    ' The current user's name is fetched and compared with
                                    ' UnderChangeEntityId, so the user who marked the item
                                    ' unavailable can still open it; everyone else gets the alert
                                    ' and the open stops.
                                    Me.oDFM.Remote.GetLANLARELCreationInfo(Nothing, Nothing, sUserName)
                                    If oDetailItem.UnderChangeEntityId <> sUserName Then
                                        sMessage = "Document '" & oDetailItem.DisplayName & "' is being changed and has been marked unavailable by " & oDetailItem.UnderChangeEntityName & "." & vbCrLf & vbCrLf & "Details:" & vbCrLf & "-----------" & vbCrLf
                                        sMessage = sMessage & "Under Change By: " & oDetailItem.UnderChangeEntityName & vbCrLf
                                        ' Contact details are added only when the entity ID is
                                        ' non-blank and the server supports GetEntity; each phone,
                                        ' fax or email line appears only if that field is
                                        ' non-blank.
                                        If oDetailItem.UnderChangeEntityId.Trim <> "" AndAlso oDFM.Remote.FunctionalityExists("GetEntity") Then
                                            Dim oEntity As DORVODOR_LANLAREL_Entity = oDFM.Remote.GetEntity(oDetailItem.UnderChangeEntityId)
                                            If Not oEntity Is Nothing Then
                                                If oEntity.WorkPhone.Trim <> "" Then sMessage = sMessage & "     Work Phone: " & oEntity.WorkPhone & vbCrLf
                                                If oEntity.CellPhone.Trim <> "" Then sMessage = sMessage & "     Mobile Phone: " & oEntity.CellPhone & vbCrLf
                                                If oEntity.Fax.Trim <> "" Then sMessage = sMessage & "     Fax: " & oEntity.Fax & vbCrLf
                                                If oEntity.EmailAddress.Trim <> "" Then sMessage = sMessage & "     email: " & oEntity.EmailAddress & vbCrLf
                                            End If
                                        End If
                                        sMessage = sMessage & vbCrLf & "Under Change Comment: " & oDetailItem.UnderChangeComment
                                        ShowAlert(sMessage, oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                                        Exit Sub
                                    End If
                                End If
                                '.....................................................................
                                If oDFM.Tables.Design.DesignFormatFullPath = "" Then
                                    If Me.oDFM.Best_Functionality Then
                                        oRefOut = ReferenceOutHelper(oItem, DFM_Loose.GetAction.DownloadCurrentLockNeverConfirm, False, oDetailItem)
                                    Else
                                        oRefOut = ReferenceOutHelper(oItem, DFM_Loose.GetAction.DownloadCurrent, False, oDetailItem)
                                    End If
                                    sPath = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                                Else
                                    ' The SYS_ATTR202 attribute of the default design format is
                                    ' compared with GetFileHash of the cached file. A match opens
                                    ' the cached copy without downloading; a mismatch or a missing
                                    ' file triggers a fresh download.
                                    sHash = oDetailItem.Formats.Item(oDetailItem.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value
                                    oFileInfo = New FileInfo(ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath))
                                    If oFileInfo.Exists Then
                                        If sHash = GetFileHash(oFileInfo.FullName) Then
                                            sPath = oFileInfo.FullName
                                        Else
                                            If Me.oDFM.Best_Functionality Then
                                                oRefOut = ReferenceOutHelper(oItem, DFM_Loose.GetAction.DownloadCurrentLockNeverConfirm, False, oDetailItem)
                                            Else
                                                oRefOut = ReferenceOutHelper(oItem, DFM_Loose.GetAction.DownloadCurrent, False, oDetailItem)
                                            End If
                                            sPath = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                                        End If
                                    Else
                                        If Me.oDFM.Best_Functionality Then
                                            oRefOut = ReferenceOutHelper(oItem, DFM_Loose.GetAction.DownloadCurrentLockNeverConfirm, False, oDetailItem)
                                        Else
                                            oRefOut = ReferenceOutHelper(oItem, DFM_Loose.GetAction.DownloadCurrent, False, oDetailItem)
                                        End If
                                        sPath = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                                    End If
                                End If
                            End If

                            ' When the Design table still gives no path after a download, the
                            ' helper's CachedPath is used instead; a "CANCEL" value from there
                            ' leads to the Download Canceled branch below.
                            If sPath = "" Then
                                If Not oRefOut Is Nothing AndAlso oRefOut.CachedPath <> "" Then
                                    sPath = oRefOut.CachedPath
                                End If
                            End If

                            ' The path must exist on disk before launching; an empty path or a
                            ' missing file falls through to the not-found alert.
                            If sPath <> "" AndAlso IO.File.Exists(sPath) Then
                                Try
                                    oProcess = New System.Diagnostics.Process
                                    oProcess.StartInfo.FileName = sPath

                                    If oProcess.StartInfo.Verbs.Length = 0 Then oProcess.StartInfo.ErrorDialog = True
                                    oProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                                    oProcess.Start()
                                    Me.staStatus.Text = "Open Complete"
                                Catch ex As Exception
                                    Try
                                        Me.oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf) & vbCrLf & _
                                            oProcess.StartInfo.FileName, ex.ToString, "Exception in cmnuOpen_Click: oProcess.Start #2", Application.ProductName, Application.ProductVersion, "", "")
                                    Catch EX2 As Exception
                                    End Try
                                    ' On a launch failure the status bar shows the path that
                                    ' failed, while the full exception goes only to the log.
                                    Me.staStatus.Text = "Open Failed for: '" & sPath & "'"
                                End Try
                            ElseIf sPath = "CANCEL" Then
                                Me.staStatus.Text = "Download Canceled"
                            Else
                                DFM_Core.Functions.ShowAlert("Error in Open procedure - the file to open was not found." & vbCrLf & _
                                    "Please contact your LANLAREL Administrator." & vbCrLf & vbCrLf & _
                                    "Filename: " & sPath, "File not found", "OK", "", "", 1, 0, False)
                                Me.staStatus.Text = "Open Failed"
                            End If
                        End If
                    Else
                        ShowAlert("Error in Open procedure - Tree node was not of type FolderItem3.  Please refresh folder contents and try again." & vbCrLf & _
                            "Node contained a: " & TypeName(oHitInfoItem.Node.GetValue("Item_Object")), oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        Me.staStatus.Text = "Failed to Open document"
                    End If
                End If
            End If
        Catch ex As Exception
            Try
                Me.oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cmnuOpen_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch EX2 As Exception
            End Try
        Finally
            ' Dispose releases only the Process component; it does not close the application that
            ' was started.
            oProcess.Dispose()
        End Try
    End Sub

#End Region

#Region "Handle Pastes"
    ' tvwItems Menu

    Private Sub cmnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuPaste.Click
        Dim oData As IDataObject = Clipboard.GetDataObject
        Dim sParentFolderId As String = ""

        Try
            ' A paste is accepted only while the timer state is Idle or WaitingPendingToActive; in
            ' any other state it is silently ignored.
            If Me.TimerState = ProgramState.Idle Or Me.TimerState = ProgramState.WaitingPendingToActive Then
                ' Only a file-drop list, such as files copied in Windows Explorer, is handled;
                ' other clipboard formats are ignored.
                If oData.GetDataPresent(DataFormats.FileDrop) Then
                    ' Files exist in memory clear the drag drop lists and get ready to fill them up
                    sDragDropList = CType(oData.GetData(DataFormats.FileDrop), String())
                    ' Moving to WaitingForTimer makes a second paste, arriving before the timer
                    ' has run, fail the state check above.
                    Me.TimerState = ProgramState.WaitingForTimer
                    ' The add happens when tmrNewItems ticks 250 ms later, after this handler has
                    ' returned.
                    Me.tmrNewItems.Interval = 250
                    ' Need to Clear Windows Clipboard.  Because if you try to copy the
                    ' Files into the same folder they will be renamed in windows and
                    ' the new item could be adding while the oData into our list
                    ' is being cleared out.  Thereby loosing the file.
                    Clipboard.SetDataObject(New DataObject)

                    ' Start Async Deifined Add
                    Me.tmrNewItems.Start()

                End If
            End If
        Catch ex As Exception
            Try
                ' Logging is guarded the same way as in the other handlers, so a failure to log
                ' cannot escape the click event.
                Me.oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cmnuPaste_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch EX2 As Exception
            End Try
        End Try
    End Sub

#End Region

End Class
