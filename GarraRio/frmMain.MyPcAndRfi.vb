' Shows a lazily loaded file-browser tree and several RFI menu commands on the main form.
' InitializeDrivesMyPc adds root nodes marked with Tag = True. tvwMyPc_BeforeExpand fills a marked
' node through InitializeFoldersMyPc, which adds folders and then files, and then clears the mark.
' A double-click on a file node hands its path to the shell. Menu helpers hide stray separators,
' map scope names to levels and fold checked status menus into a bit mask, while the RFI handlers
' read the node held in oHitInfoItem and open a GarviTo dialog in the matching mode.
#Region " Imports "

Imports GarraRio.Logging

Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports GarviTo.RequestForInformation

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Enumerations "

#End Region

#Region " Member Variables "

#End Region

#Region " Methods "

#Region " Local DFM cache do not use "

    ''' <summary>
    ''' Builds the tree's roots: one "Local DFM Cache" node followed by one node per logical drive.
    ''' Each root is given HasChildren = True so the expand button shows, and Tag = True so
    ''' BeforeExpand loads it on first expansion.
    ''' </summary>
    Private Sub InitializeDrivesMyPc()
        tvwMyPc.BeginUnboundLoad()

        Dim ndeDrive As TreeListNode = Nothing
        Dim astrDrives() As String
        Dim strDrive As String

        ' The value array follows the tree's column order; the handlers below read the path back
        ' through the FullName column, the kind ("File", "Folder", …) through Type and the state
        ' through Check. This root's path text is the literal "Local DFM Cache", and BeforeExpand
        ' passes that text as the path like any drive's.
        ndeDrive = tvwMyPc.AppendNode(New Object() {"Local DFM Cache", "Local DFM Cache", "DFM Object", Nothing, Nothing, CheckState.Unchecked}, -1)
        ndeDrive.HasChildren = True
        ndeDrive.Tag = True


        'Create one root node for each drive on our path
        Try
            ' If GetLogicalDrives throws, no drive root is added, but the cache node added above
            ' stays.
            astrDrives = System.IO.Directory.GetLogicalDrives()
            For Each strDrive In astrDrives
                ndeDrive = tvwMyPc.AppendNode(New Object() {strDrive, strDrive, "Logical Driver", Nothing, Nothing, CheckState.Unchecked}, -1)
                ndeDrive.HasChildren = True
                ndeDrive.Tag = True
            Next
        Catch ex As Exception
            'No floppy in the drive or some other exception
        End Try


        ' Closes the BeginUnboundLoad batch, so the tree redraws once for all roots.
        tvwMyPc.EndUnboundLoad()
    End Sub
    ''' <summary>
    ''' Appends one leaf node per file in Path under ParentNode, carrying the file's length,
    ''' attributes and the parent's check state. It must be called after the folders are added, as
    ''' the existing comment notes, so that files list below subfolders.
    ''' </summary>
    Private Sub InitializeFilesMyPc(ByVal Path As String, ByVal ParentNode As TreeListNode, ByVal Check As CheckState)
        Dim psFiles() As String
        Dim File As IO.FileInfo
        Dim ndeFile As TreeListNode
        Dim strFile As String

        'Add files to the node first, otherwise they are added before subdirectories
        Try
            psFiles = System.IO.Directory.GetFiles(Path)
            For Each strFile In psFiles
                File = New IO.FileInfo(strFile)
                ' An exception ends the loop silently; nodes already appended for earlier files
                ' remain.
                ndeFile = tvwMyPc.AppendNode(New Object() {strFile, File.Name, "File", File.Length, File.Attributes, Check}, ParentNode)
                ndeFile.HasChildren = False
            Next
        Catch ex As Exception
            'Exception could result by borrowing a Floppy or inserting a CD
        End Try

    End Sub
    ''' <summary>
    ''' Appends subfolder nodes under ParentNode and then its files, all inside one unbound-load
    ''' batch. A folder gets Tag = True only when HasFiles reports children, so only those folders
    ''' are loaded when expanded; the others show no expand button.
    ''' </summary>
    Private Sub InitializeFoldersMyPc(ByVal Path As String, ByVal ParentNode As TreeListNode, ByVal Check As CheckState)
        tvwMyPc.BeginUnboundLoad()
        Dim Folder As IO.DirectoryInfo
        Dim psDirectory() As String
        Dim ndeFolder As TreeListNode
        Dim strDirectory As String

        'Add subdirectories to the node
        Try
            ' If listing subfolders fails, the Catch skips only the folders; the file listing
            ' below still runs because it sits outside this Try.
            psDirectory = System.IO.Directory.GetDirectories(Path)
            For Each strDirectory In psDirectory
                Folder = New IO.DirectoryInfo(strDirectory)
                ndeFolder = tvwMyPc.AppendNode(New Object() {strDirectory, Folder.Name, "Folder", Nothing, Folder.Attributes, Check}, ParentNode)

                ndeFolder.HasChildren = HasFiles(strDirectory)

                If ndeFolder.HasChildren Then
                    ndeFolder.Tag = True
                End If
            Next
        Catch ex As Exception
            'Exception could result by borrowing a Floppy or inserting a CD
        End Try

        ' Called inside this method's Begin/EndUnboundLoad pair, so InitializeFilesMyPc needs no
        ' batch of its own here.
        InitializeFilesMyPc(Path, ParentNode, Check)
        tvwMyPc.EndUnboundLoad()
    End Sub

    ''' <summary>
    ''' Tag acts as a "not yet loaded" flag. A node is filled from disk only on its first expansion,
    ''' and new children inherit the node's current Check value, so checking a folder before opening
    ''' it checks everything that appears inside.
    ''' </summary>
    Private Sub tvwMyPc_BeforeExpand(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.BeforeExpandEventArgs) Handles tvwMyPc.BeforeExpand
        If e.Node.Tag IsNot Nothing Then
            ' Display a wait cursor while the TreeNodes are being created
            Dim oCursor As Cursor = Cursor.Current
            ' The previous cursor is saved so it can be put back after loading; an exception in
            ' between would leave the wait cursor showing.
            Cursor.Current = Cursors.WaitCursor
            ' Populate the TreeView with subdirectories
            InitializeFoldersMyPc(e.Node.GetDisplayText("FullName"), e.Node, CType(e.Node.GetValue("Check"), CheckState))
            ' Clear the Tag property of this TreeNode
            ' so that it does not get repopulated with subdirectories
            e.Node.Tag = Nothing
            ' Set the cursor back to its default
            Cursor.Current = oCursor
        End If
    End Sub
    ''' <summary>
    ''' Only nodes whose Type text is "File" react; folders and roots fall through without doing
    ''' anything.
    ''' </summary>
    Private Sub tvwMyPc_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwMyPc.DoubleClick
        Dim oProcess As Process = Nothing

        If tvwMyPc.FocusedNode.GetDisplayText("Type") = "File" Then
            Try
                oProcess = New Process()
                oProcess.StartInfo.FileName = tvwMyPc.FocusedNode.GetDisplayText("FullName")
                ' Verbs lists the shell actions registered for the file's extension. When there
                ' are none, ErrorDialog lets the shell show its own error box if the launch fails,
                ' and launch failures reaching the Catch are discarded.
                If oProcess.StartInfo.Verbs.Length = 0 Then
                    oProcess.StartInfo.ErrorDialog = True
                End If
                oProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                oProcess.Start()
            Catch ex As Exception
                'Not a valid document to run (Notepad would not run a .doc file)
            Finally
                ' Disposing the Process object only releases this handle; the started program
                ' keeps running.
                If oProcess IsNot Nothing Then
                    oProcess.Dispose()
                End If
            End Try
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Hides separators ("-") that would show at the start, at the end or next to one another among
    ''' the currently visible items. Example with visible items [-, A, -, -, B, -]: the first loop
    ''' hides items 0 and 5, the second loop hides item 2, and A, -, B remain.
    ''' </summary>
    Private Sub HideSeperators(ByVal MenuItems As Menu.MenuItemCollection)
        Dim miMenu As MenuItem
        'We are unable to use a marker, since the colleciton is marked readonly.
        Dim alstVisible As New ArrayList
        Dim i As Integer

        'Collect all visible items
        For Each miMenu In MenuItems
            ' Only items that are visible on entry are considered; hidden items never affect which
            ' separators are kept.
            If miMenu.Visible Then
                alstVisible.Add(miMenu)
            End If
        Next

        'first and last position should always be hidden
        For i = 0 To alstVisible.Count - 1
            ' The check on the previous item reads its Visible state as updated in this same loop,
            ' so a run of leading separators hides in turn: for [-, -, A] item 0 hides and then
            ' item 1 hides too.
            miMenu = CType(alstVisible.Item(i), MenuItem)
            If i = 0 OrElse Not CType(alstVisible.Item(i - 1), MenuItem).Visible Then
                If miMenu.Text = "-" Then
                    miMenu.Visible = False
                End If
            End If
            ' With a single visible item, both the first and last tests apply to it.
            If i = alstVisible.Count - 1 Then
                If miMenu.Text = "-" Then
                    miMenu.Visible = False
                End If
            End If
        Next

        '2 separators in aftereachother should result in one hidden separator
        For i = 1 To alstVisible.Count - 2
            ' This pass compares Text only, not Visible, so a pair that includes an already hidden
            ' separator still hides the first of the two. For [A, -, -], the first loop hides item
            ' 2 and this loop hides item 1, leaving A. With fewer than three items the loop does
            ' not run.
            If CType(alstVisible.Item(i), MenuItem).Text = "-" And CType(alstVisible.Item(i + 1), MenuItem).Text = "-" Then
                CType(alstVisible.Item(i), MenuItem).Visible = False
            End If
        Next


    End Sub

    ''' <summary>
    ''' Maps a scope name to its rank, from Library = 1 up to Folder = 5, so that scopes can be
    ''' compared numerically. Any other string, including Nothing, returns -1, which sorts below
    ''' every real scope.
    ''' </summary>
    Private Function ScopeLevel(ByVal sScopeResult As String) As Integer
        Select Case sScopeResult
            Case "Library"
                Return 1
            Case "Company"
                Return 2
            Case "Owner"
                Return 3
            Case "Project"
                Return 4
            Case "Folder"
                Return 5
            Case Else
                Return -1
        End Select
    End Function

#Region " Status Work "

    ''' <summary>
    ''' Selects which group of status menu items StatusInteger reads.
    ''' </summary>
    Private Enum StatusMenu
        Items
        Folders
        Projects
        Portals
    End Enum

    ''' <summary>
    ''' Builds a bit mask from the checked status menus in a group: Draft 1, Active 2, Inactive 4,
    ''' Deleted 8, and for folders and projects also the two under-change states, 16 and 32. For
    ''' example, Active and Deleted checked gives 2 + 8 = 10. Items and Portals reach at most 15,
    ''' Folders and Projects at most 63.
    ''' </summary>
    Private Function StatusInteger(ByVal StatusGroup As StatusMenu) As Integer
        ' Starting from 0 means no checked menu yields 0, and so does a StatusGroup value outside
        ' the enum, which reaches the empty Case Else.
        StatusInteger = 0
        Select Case StatusGroup

            Case StatusMenu.Items
                If mnuDraft.Checked = True Then StatusInteger += 1
                If mnuActive.Checked = True Then StatusInteger += 2
                If mnuDeleted.Checked = True Then StatusInteger += 8
                If mnuInactive.Checked = True Then StatusInteger += 4
            Case StatusMenu.Folders
                If mnuDraftFolder.Checked = True Then StatusInteger += 1
                If mnuActiveFolder.Checked = True Then StatusInteger += 2
                If mnuDeletedFolder.Checked = True Then StatusInteger += 8
                If mnuInactiveFolder.Checked = True Then StatusInteger += 4
                If mnuUnderChangeAvailableFolder.Checked = True Then StatusInteger += 16
                If mnuUnderChangeUnAvailableFolder.Checked = True Then StatusInteger += 32
            Case StatusMenu.Projects
                If mnuDraftProject.Checked = True Then StatusInteger += 1
                If mnuActiveProject.Checked = True Then StatusInteger += 2
                If mnuDeletedProject.Checked = True Then StatusInteger += 8
                If mnuInactiveProject.Checked = True Then StatusInteger += 4
                If mnuUnderChangeAvailableProject.Checked = True Then StatusInteger += 16
                If mnuUnderChangeUnAvailableProject.Checked = True Then StatusInteger += 32
            Case StatusMenu.Portals
                If mnuDraftPortal.Checked = True Then StatusInteger += 1
                If mnuActivePortal.Checked = True Then StatusInteger += 2
                If mnuDeletedPortal.Checked = True Then StatusInteger += 8
                If mnuInactivePortal.Checked = True Then StatusInteger += 4
            Case Else


        End Select
    End Function

#End Region

#Region " RFI Work "

    ''' <summary>
    ''' Only works online and only for server items (DORVODOR_LANLAREL_FolderItem3). Any other item type does
    ''' nothing and shows no message.
    ''' </summary>
    Private Sub cmnuCloseRFI_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles cmnuCloseRFI.Click

        ' Offline use shows a message; online use with a node that is not a server item does
        ' nothing at all.
        If oDFM.Online Then
            If TypeOf (oHitInfoItem.Node.GetValue("Item_Object")) Is PelnoRa.DORVODOR_LANLAREL_FolderItem3 Then
                'Get the item details of the current RFI to be closed
                Dim oCurrentItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = CType(oHitInfoItem.Node.GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3)
                ' This remote call runs before the Try, so its exceptions are not logged by the
                ' handler's Catch below.
                Dim oItemHeavy As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = oDFM.Remote.GetItemDetails(oCurrentItem.ID)

                If oItemHeavy.TypeID = "SYS_ITEMTYPE_RFI" Then 'hmmm.. this is pretty shakey
                    'Ensure the RFI is not closed yet
                    If oItemHeavy.Attributes.Item("SYS_ATTR182").Value = "-1" Then
                        '182 Is "Is Closed" 
                        '183 Is "Closed Date"
                        DFMcore.DFM_Core.Functions.ShowAlert("This RFI is already closed.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        ' Returning here happens before the dialog is created, so there is nothing
                        ' to dispose.
                        Return
                    End If

                    Dim oRFI_Dialog As GarviTo.dlgRequestForInformationDetails = New GarviTo.dlgRequestForInformationDetails(oDFM)
                    Try
                        'Form code
                        oRFI_Dialog.Icon = Me.Icon
                        oRFI_Dialog.RFIMode = GarviTo.dlgRequestForInformationDetails.FormMode.CloseRFI
                        staStatus.Text = "Show Close RFI Dialog"
                        ' The RFI's child links of type "RFI" are fetched so the dialog shows the
                        ' items the RFI points to, together with its attributes, parent and ID.
                        Dim listRFI_LinkList As PelnoRa.DORVODOR_LANLAREL_LinkList = oDFM.Remote.GetAllChildLinks(oItemHeavy.ID, "RFI", True)
                        oRFI_Dialog.LoadFromAttributes(oItemHeavy.Attributes, listRFI_LinkList, oCurrentItem.ParentInfo, oCurrentItem.ID)
                        If oRFI_Dialog.ShowDialog = DialogResult.OK Then
                            DFMcore.DFM_Core.Functions.ShowAlert("The RFI has been submitted to be closed in the LANLAREL document system.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        End If
                    Catch ex As Exception
                        Try
                            ' Failures are logged on the server rather than shown to the user; the
                            ' nested empty Catch keeps a failed log call from escaping the
                            ' handler.
                            oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, "Unhandled exception in cmnuCloseRFI_Click", Application.ProductName, Application.ProductVersion, "", "")
                        Catch
                        End Try
                    Finally
                        ' Runs on every path once the dialog exists, clearing the status text set
                        ' above and releasing the dialog.
                        staStatus.Text = ""
                        If oRFI_Dialog IsNot Nothing Then
                            oRFI_Dialog.Dispose()
                            oRFI_Dialog = Nothing
                        End If
                    End Try
                Else
                    DFMcore.DFM_Core.Functions.ShowAlert("This is not an RFI document.  This document is of type '" & oItemHeavy.ItemTypeName & "'.", "Can not close RFI", "OK", "", "", 1, 0, False)
                End If
            End If
        Else
            DFMcore.DFM_Core.Functions.ShowAlert("You are currently working Offline.  RFI's can only be closed when you are connected to the network." & vbNewLine & vbNewLine & _
                "Please try again when you are Online.", "Can not close RFI", "OK", "", "", 1, 0, False)
        End If

    End Sub

    ''' <summary>
    ''' Opens a new RFI dialog and attaches one link describing the item the menu was opened on,
    ''' built from a local design row when mnuLocal is checked or from a server item when mnuRemote
    ''' is checked. This handler does not check oDFM.Online.
    ''' </summary>
    Private Sub cmnuCreateRFI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuCreateRFI.Click
        'Find out if we need to create the RFI from a local item or a remote item
        Dim oCurrentItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3

        '1. Show the RFI Form
        Dim oRFI_Dialog As GarviTo.dlgRequestForInformation
        oRFI_Dialog = New GarviTo.dlgRequestForInformation(oDFM)
        Try
            '2. Create a link to the L/R item?

            Dim oLANLARELLinkRFI As GarviTo.RequestForInformation.LANLAREL_LinkInfoRFI

            ' The link is a child "RFI" link whose loading side is the new RFI's ItemGUID. The
            ' target ID, folder and snapshot are filled in by the branch below.
            oLANLARELLinkRFI = New GarviTo.RequestForInformation.LANLAREL_LinkInfoRFI
            oLANLARELLinkRFI.RelationShip = "Child"
            oLANLARELLinkRFI.ObjectType = "Item"
            oLANLARELLinkRFI.LoadingObjectID = oRFI_Dialog.RFI.ItemGUID
            oLANLARELLinkRFI.LinkType = "RFI"

            ' If neither mnuLocal nor mnuRemote is checked, the link is still added, but without
            ' an ObjectId, a FolderID or a snapshot.
            If mnuLocal.Checked Then
                Dim oCurrentLocalItem As DFMcore.DFM_TablesDocumentsRow = CType(oHitInfoItem.Node.GetValue("Item_Object"), DFMcore.DFM_TablesDocumentsRow)
                oRFI_Dialog.Text = "Create RFI for " & oCurrentLocalItem.Design_Name
                oLANLARELLinkRFI.ObjectId = oCurrentLocalItem.Design_ID
                oLANLARELLinkRFI.ExtendedInformation = oCurrentLocalItem.Design_Name
                ' The snapshot matches the remote layout of seven "||"-separated slots, but here
                ' the second (description) slot holds a single space: "Name||
                ' ||Status||Name||Number||Version||Revision".
                oLANLARELLinkRFI.ExtendedInformation &= "|| "
                oLANLARELLinkRFI.ExtendedInformation &= "||" & oCurrentLocalItem.Design_Status
                oLANLARELLinkRFI.ExtendedInformation &= "||" & oCurrentLocalItem.Design_Name
                oLANLARELLinkRFI.ExtendedInformation &= "||" & oCurrentLocalItem.Design_Number
                oLANLARELLinkRFI.ExtendedInformation &= "||" & oCurrentLocalItem.Design_Version
                oLANLARELLinkRFI.ExtendedInformation &= "||" & oCurrentLocalItem.Design_Revision

                '4. Get the base images

                'Load the design and get the xml
                oDFM.FileOps.LoadDesignXML(oCurrentLocalItem.Design_ID)
                ' ParentInfo is read from oDFM.Tables.Design straight after LoadDesignXML, so the
                ' load has to come first for the parent and folder taken here to belong to this
                ' design.
                oRFI_Dialog.RFI.ParentInfo = oDFM.Tables.Design.ParentInfo
                oLANLARELLinkRFI.FolderID = oDFM.Tables.Design.ParentInfo.Folder_ID
                oLANLARELLinkRFI.BaseImage = True
            ElseIf mnuRemote.Checked Then
                oCurrentItem = CType(oHitInfoItem.Node.GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3)
                oRFI_Dialog.Text = "Create RFI for " & oCurrentItem.DisplayName

                '3. Store the link information ID
                oLANLARELLinkRFI.ObjectId = oCurrentItem.ID

                '4. Store a snapshot of the item data!!
                oLANLARELLinkRFI.ExtendedInformation = oCurrentItem.DisplayName
                ' Example: DisplayName "Pump", Description "Main", Status "Active", Name "P1",
                ' Number "100", Version "2", Revision "B" gives
                ' "Pump||Main||Active||P1||100||2||B".
                oLANLARELLinkRFI.ExtendedInformation &= "||" & oCurrentItem.Description
                oLANLARELLinkRFI.ExtendedInformation &= "||" & oCurrentItem.Status
                oLANLARELLinkRFI.ExtendedInformation &= "||" & oCurrentItem.Name
                oLANLARELLinkRFI.ExtendedInformation &= "||" & oCurrentItem.Number
                oLANLARELLinkRFI.ExtendedInformation &= "||" & oCurrentItem.Version
                oLANLARELLinkRFI.ExtendedInformation &= "||" & oCurrentItem.Revision

                '5. Make the parentinfo available to our rfi object when saving
                oRFI_Dialog.RFI.ParentInfo = oCurrentItem.ParentInfo
                oLANLARELLinkRFI.FolderID = oCurrentItem.ParentInfo.Folder_ID
                oLANLARELLinkRFI.BaseImage = True
            End If


            ' Setting the local variable to Nothing afterwards only drops this reference; the link
            ' stays in RFI.Links.
            oRFI_Dialog.RFI.Links.Add(oLANLARELLinkRFI)
            oLANLARELLinkRFI = Nothing


            oRFI_Dialog.Icon = Me.Icon
            ' The creation date is today's date in the current culture's short format.
            oRFI_Dialog.txtDateCreated.Text = Date.Today.ToShortDateString

            If oRFI_Dialog.ShowDialog(Me) = DialogResult.OK Then
                DFMcore.DFM_Core.Functions.ShowAlert("The RFI has been saved locally.", "RFI Saved", "OK", "", "", 1, 0, False)
            End If
        Catch ex As Exception
            ' Unlike the other RFI handlers, errors here are shown to the user through oDFM.DFMex
            ' rather than logged on the server.
            oDFM.DFMex.ShowException(ex.Message, ex.ToString)
        Finally
            ' The dialog is created before the Try, so it is never Nothing here and is disposed
            ' without a check.
            oRFI_Dialog.Dispose()
            oRFI_Dialog = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same steps as cmnuCloseRFI_Click: online check, server-item check, RFI type
    ''' check and closed check, then the details dialog. The only differences are ModifyRFI mode and
    ''' the messages.
    ''' </summary>
    Private Sub cmnuModifyRFI_Click(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles cmnuModifyRFI.Click

        If oDFM.Online Then
            If TypeOf (oHitInfoItem.Node.GetValue("Item_Object")) Is PelnoRa.DORVODOR_LANLAREL_FolderItem3 Then
                'Get the item details of the current RFI to be modified
                Dim oCurrentItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = CType(oHitInfoItem.Node.GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3)
                ' As in the close handler, this remote call sits outside the Try, so its
                ' exceptions are not logged by the Catch below.
                Dim oItemHeavy As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = oDFM.Remote.GetItemDetails(oCurrentItem.ID)

                If oItemHeavy.TypeID = "SYS_ITEMTYPE_RFI" Then 'hmmm.. this is pretty shakey
                    'Ensure the RFI is not closed yet
                    If oItemHeavy.Attributes.Item("SYS_ATTR182").Value = "-1" Then
                        '182 Is "Is Closed" 
                        '183 Is "Closed Date"
                        DFMcore.DFM_Core.Functions.ShowAlert("This RFI is already closed.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        Return
                    End If

                    Dim oRFI_Dialog As GarviTo.dlgRequestForInformationDetails = New GarviTo.dlgRequestForInformationDetails(oDFM)
                    Try
                        'Form code
                        oRFI_Dialog.Icon = Me.Icon
                        oRFI_Dialog.RFIMode = GarviTo.dlgRequestForInformationDetails.FormMode.ModifyRFI
                        staStatus.Text = "Show Modify RFI Dialog"
                        Dim listRFI_LinkList As PelnoRa.DORVODOR_LANLAREL_LinkList = oDFM.Remote.GetAllChildLinks(oItemHeavy.ID, "RFI", True)
                        oRFI_Dialog.LoadFromAttributes(oItemHeavy.Attributes, listRFI_LinkList, oCurrentItem.ParentInfo, oCurrentItem.ID)
                        If oRFI_Dialog.ShowDialog = DialogResult.OK Then
                            DFMcore.DFM_Core.Functions.ShowAlert("The modified RFI has been submitted to the LANLAREL document system.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                        End If
                    Catch ex As Exception
                        Try
                            oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, "Unhandled exception in cmnuModifyRFI_Click", Application.ProductName, Application.ProductVersion, "", "")
                        Catch
                        End Try
                    Finally
                        staStatus.Text = ""
                        If oRFI_Dialog IsNot Nothing Then
                            oRFI_Dialog.Dispose()
                            oRFI_Dialog = Nothing
                        End If
                    End Try
                Else
                    DFMcore.DFM_Core.Functions.ShowAlert("This is not an RFI document.  This document is of type '" & oItemHeavy.ItemTypeName & "'.", "Can not modify RFI", "OK", "", "", 1, 0, False)
                End If
            End If
        Else
            DFMcore.DFM_Core.Functions.ShowAlert("You are currently working Offline.  RFI's can only be modified when you are connected to the network." & vbNewLine & vbNewLine & _
                "Please try again when you are Online.", "Can not modify RFI", "OK", "", "", 1, 0, False)
        End If


    End Sub

    ''' <summary>
    ''' Opens the details dialog in SubmitRFI mode with no item, attributes or links loaded
    ''' beforehand, so it does not depend on the tree node under oHitInfoItem.
    ''' </summary>
    Private Sub mnuSubmitRFI_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles mnuSubmitRFI.Click
        Dim lngFolderID As Integer = 0

        If oDFM.Online Then
            Dim oRFI_Dialog As GarviTo.dlgRequestForInformationDetails
            oRFI_Dialog = New GarviTo.dlgRequestForInformationDetails(oDFM)
            Try
                oRFI_Dialog.Icon = Me.Icon
                oRFI_Dialog.RFIMode = GarviTo.dlgRequestForInformationDetails.FormMode.SubmitRFI
                staStatus.Text = "Show Submit RFI Dialog"

                ' The confirmation appears only when the dialog returns OK; cancelling shows
                ' nothing.
                If oRFI_Dialog.ShowDialog = DialogResult.OK Then
                    DFMcore.DFM_Core.Functions.ShowAlert("The RFI has been submitted to the LANLAREL document system.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                End If
            Catch ex As Exception
                Try
                    ' Logging failures are swallowed by the inner Catch, as in the close and
                    ' modify handlers.
                    oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, "Unhandled exception in mnuSubmitRFI_Click", Application.ProductName, Application.ProductVersion, "", "")
                Catch
                End Try
            Finally
                staStatus.Text = ""
                If oRFI_Dialog IsNot Nothing Then
                    oRFI_Dialog.Dispose()
                    oRFI_Dialog = Nothing
                End If
            End Try
        Else
            DFMcore.DFM_Core.Functions.ShowAlert("You are currently working Offline.  RFI's can only be submitted when you are connected to the network." & vbNewLine & vbNewLine & _
                "Please try again when you are Online.", "Can not submit RFI", "OK", "", "", 1, 0, False)
        End If
    End Sub
#End Region

#End Region

#Region " Component Designer defined "
#Region " Windows Form Designer generated code "

#End Region
#End Region

End Class
