Imports DFMcore
Imports PelnoRa

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'State Variables

    'Command Line Parameters

#Region " Windows Form Designer generated code "

#End Region

#Region " Dataset Methods "

    '-------------------------------------------------------------------------------------
    ' cboProjects_SelectedIndexChanged
    '-------------------------------------------------------------------------------------
    Private Sub cboProjects_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProjects.SelectedIndexChanged

        ' Both flags are passed to GetFolderPermissions for each company and owner folder and read
        ' right after; the same two variables are reused for every call, and only bReadAccess
        ' decides whether a folder node is added.
        Dim bReadAccess As Boolean
        Dim bWriteAccess As Boolean
        ' Despite its name, this table records the IDs of folders that were not loaded, each
        ' mapped to True. A child whose parent ID is in it is skipped and added too, so the
        ' exclusion cascades down the tree. A missing key yields Nothing, which CType turns into
        ' False. Hashtable.Add throws on a duplicate key, and the outer Catch would report that.
        Dim oFoldersLoaded As New Collections.Hashtable
        ' Starts at 1 so the first progress message reads "Processing Folder 1 of N". It is
        ' increased for every folder, loaded or not.
        Dim iFoldersLoaded As Integer = 1
        Dim bFolderOKtoLoad As Boolean
        ' True only between BeginUnboundLoad and EndUnboundLoad in the remote branch. The Finally
        ' block uses it to close an unbound load that an exception left open.
        Dim bUnboundLoading As Boolean = False

        Try

            ' Every exit path, including the Exit Sub calls below, goes through the Finally block,
            ' which restores the default cursor.
            Me.Cursor = Cursors.WaitCursor

            ' Remote mode builds the tree from the server's folder tree plus entity, company and
            ' owner nodes. Local mode builds it from the local design index. If neither menu item
            ' is checked, only the cursor changes.
            If mnuRemote.Checked = True Then

                Dim remoteProduct As PelnoRa.DORVODOR_LANLAREL_Product
                Dim remoteFolders As PelnoRa.DORVODOR_LANLAREL_FolderTree = Nothing
                Dim remoteFolder As PelnoRa.DORVODOR_LANLAREL_Folder
                Dim RootFolder As PelnoRa.DORVODOR_LANLAREL_Folder
                Dim tvwParentFolder As DevExpress.XtraTreeList.Nodes.TreeListNode
                Dim tvwNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                Dim iParentFolderID As Integer

                Dim remoteCompany As PelnoRa.DORVODOR_LANLAREL_CompanyInfo
                Dim remoteOwner As PelnoRa.DORVODOR_LANLAREL_OwnerInfo


                'Load the Project list in a Remote or Standard way
                'since there may be more than one root node

                'Clean the Tree before uploading a new Projects' Folders
                tvwFolders.ClearNodes()
                ' Both trees are emptied first, so nodes from the previously selected project
                ' never mix with the new one. If a later step exits early, the trees stay empty.
                tvwItems.ClearNodes()

                Me.Cursor = Cursors.WaitCursor

                'Turn Off Canvassing of Control Values
                If Not (sender Is Nothing) Then
                    ' A Nothing sender means the handler was called directly rather than raised by
                    ' the combo box, so the combo-box event helper is skipped.
                    Call DFM_Core.Functions.UI.HandleImageComboBoxEvent_SelectedIndexChanged(CType(sender, DevExpress.XtraEditors.ImageComboBoxEdit))
                End If

                If bLookLikeContractor Then
                    ' In remote mode the combo's EditValue is a DORVODOR_LANLAREL_ProductInfo, and
                    ' its DisplayName goes into the window title.
                    Me.Text = "Project: " & CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo).DisplayName & " - [File Management]"
                End If

                ' Holds the button caption returned by ShowAlert; only "No" ends the password
                ' prompt.
                Dim answer As String = ""
                ' Administrators skip the password check entirely.
                If bAdministrator = False Then

                    Try

                        ' Status goes to the connecting form while it exists, otherwise to the
                        ' status bar. Refresh repaints at once, because this handler keeps the UI
                        ' thread busy until it finishes.
                        If Not (m_frmConnecting Is Nothing) Then
                            m_frmConnecting.lblStatus.Text = "Checking Project for Password"
                            m_frmConnecting.Refresh()
                        Else
                            staStatus.Text = "Checking Project for Password"
                            staStatus.Refresh()
                        End If


                        ' The password check runs only when the server reports this functionality.
                        ' Without it, or when no product details come back, the project opens
                        ' without a prompt.
                        If oDFM.Remote.FunctionalityExists("GetProductDetailsWithPassword") Then
                            remoteProduct = oDFM.Remote.GetProductDetails(CType(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).Id)

                            If Not (remoteProduct Is Nothing) Then
                                If remoteProduct.PasswordProtect = True Then

                                    Dim rValue As String
                                    Dim rboolValue As Boolean
                                    rValue = ""
                                    rboolValue = False
                                    ' The loop repeats until the entered password matches. The
                                    ' only other way out is answering "No", which leaves the
                                    ' handler with the trees already cleared.
                                    While rboolValue = False
                                        rValue = (DFM_Core.Functions.ShowInputBox("Project " & remoteProduct.DisplayName & " is Password Protected.  Please enter the Project Password.", "Enter Project Password", "", False, True))
                                        ' The input is uppercased before hashing and then compared
                                        ' with the stored uppercase form, so passwords match
                                        ' regardless of letter case.
                                        If DFM_Core.Functions.CalculateAssemblyHash(rValue.ToUpper) = remoteProduct.PasswordToUpper Then
                                            rboolValue = True
                                        Else
                                            ' Any reply other than "No" loops back to the password
                                            ' prompt.
                                            answer = (DFM_Core.Functions.ShowAlert("The password you have entered is incorrect." & vbCrLf & "Do you wish to try again?", "Incorrect Project Password", "Yes", "No", "", 1, 0, False))
                                            If answer = "No" Then
                                                Exit Sub
                                            End If
                                        End If


                                    End While


                                End If
                            End If

                        End If
                    Catch ex As Exception

                        ' Any failure while fetching details or checking the password stops the
                        ' load, so a protected project is never shown without a passing check.
                        DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve Product Details", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                        Exit Sub

                    End Try

                End If

                ' Retrieving the tree and recording the project are in one Try. If
                ' GetProductFolderTree throws, neither sCommandProjectID nor the saved
                ' LastProjectGUID changes.
                Try
                    If Not (m_frmConnecting Is Nothing) Then
                        m_frmConnecting.lblStatus.Text = "Retrieving Folder Tree"
                        m_frmConnecting.Refresh()
                    Else
                        staStatus.Text = "Retrieving Folder Tree"
                        staStatus.Refresh()
                    End If

                    'Load the Project's Folder Tree 
                    '(each folder is encapsulated in a DORVODOR_LANLAREL_Folder object)
                    remoteFolders = oDFM.Remote.GetProductFolderTree(CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo))

                    'Get the Project ID for Command Processing and Save it as LastProjectGUID
                    sCommandProjectID = (CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo)).Id
                    ' The ID is stored in the per-user registry through SaveSetting, where the
                    ' next start can read it. Here it is saved only after the tree was retrieved;
                    ' local mode saves it before loading.
                    SaveSetting("Garvador DFM", "DFM_LooseFileClient", "LastProjectGUID", sCommandProjectID)

                Catch ex As Exception

                    ' The folder tree stays empty after this message, because the trees were
                    ' cleared above.
                    DFM_Core.Functions.ShowMessage("Server Error", "Cannot Retrieve Folders", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                    Exit Sub

                End Try

                'Since Folder Caching is nearly irrelevent for normal file centric
                'operations, this code will be simplied to perform rather crude folder
                'create/update/delete operations against the local cache

                If oDFM.Best_Functionality Then

                    ' With Best_Functionality, the fetched tree is merged into the local design
                    ' index and saved, before any nodes are added to the view.
                    If Not (m_frmConnecting Is Nothing) Then
                        m_frmConnecting.lblStatus.Text = "Saving Folder Tree"
                        m_frmConnecting.Refresh()
                    Else
                        staStatus.Text = "Saving Folder Tree"
                        staStatus.Refresh()
                    End If

                    'Save the Design Index to the Runtime Client User Folder
                    'If we guess that the Design Index is not on the local system, then
                    'reset all settings to the values on the LANLAREL Server

                    Me.Cursor = Cursors.WaitCursor

                    ' The helper's result is compared with two control words. "Cancel" ends the
                    ' whole application through End. "Delete" makes the helper run a second time,
                    ' and that second result is not checked.
                    Dim sMyFileName As String = oDFM.LoadDesignIndexHelper()
                    If sMyFileName = "Cancel" Then
                        End 'Shutdown the client no matter what state it is in
                    ElseIf sMyFileName = "Delete" Then
                        oDFM.LoadDesignIndexHelper()
                    End If

                    'Sync the design index with the freshest folder tree
                    oDFM.Tables.DesignIndex.SyncProductFolderTree(remoteFolders)

                    'Save the updated design index file to disk
                    oDFM.FileOps.SaveDesignIndexXML()

                End If

                'Add the Nodes To The Treeview Control

                tvwFolders.BeginUnboundLoad()
                ' Set right after BeginUnboundLoad, so any exception from here until the matching
                ' EndUnboundLoad is balanced in Finally.
                bUnboundLoading = True

                ' A folder is attached only when its parent's node is already in the tree. A
                ' parent must therefore come before its children in remoteFolders, or the child is
                ' recorded as skipped. Root folders are appended at top level as soon as they are
                ' met.
                For Each remoteFolder In remoteFolders

                    ' Reset for each folder. Root folders never set it, so after being appended
                    ' they take the "walk away" branch below and get no image formatting.
                    bFolderOKtoLoad = False

                    If Not (m_frmConnecting Is Nothing) Then
                        m_frmConnecting.lblStatus.Text = "Processing Folder " & iFoldersLoaded.ToString & " of " & remoteFolders.Count.ToString
                        m_frmConnecting.Refresh()
                    Else
                        staStatus.Text = "Processing Folder " & iFoldersLoaded.ToString & " of " & remoteFolders.Count.ToString
                        staStatus.Refresh()
                    End If

                    ' An empty ParentFolderId marks a root. Roots are appended with parent -1,
                    ' meaning top level, and skip the status, parent and date checks.
                    If remoteFolder.ParentFolderId = "" Then
                        'this must be a root folder node
                        tvwParentFolder = tvwFolders.AppendNode(New Object() {remoteFolder, remoteFolder.ID, remoteFolder.DisplayName}, -1)
                    ElseIf mnuStatus.Visible Then

                        ' With the status menu visible, each status is shown only when its menu
                        ' item is checked. A status not listed here leaves the flag False, so the
                        ' folder is skipped.
                        Select Case remoteFolder.Status

                            Case "Active"
                                If mnuActiveFolder.Checked = True Then
                                    bFolderOKtoLoad = True
                                End If
                            Case "InActive"
                                If mnuInactiveFolder.Checked = True Then
                                    bFolderOKtoLoad = True
                                End If
                            Case "Draft"
                                If mnuDraftFolder.Checked = True Then
                                    bFolderOKtoLoad = True
                                End If
                            Case "Deleted"
                                If mnuDeletedFolder.Checked = True Then
                                    bFolderOKtoLoad = True
                                End If
                            Case "UnderChange_Available"
                                If mnuUnderChangeAvailableFolder.Checked = True Then
                                    bFolderOKtoLoad = True
                                End If
                            Case "UnderChange_Unavailable"
                                If mnuUnderChangeUnAvailableFolder.Checked = True Then
                                    bFolderOKtoLoad = True
                                End If

                        End Select
                    Else
                        ' Without the status menu, the set is fixed. For example, a folder in
                        ' "InActive", "Deleted" or "UnderChange_Unavailable" state is skipped,
                        ' along with all its descendants.
                        Select Case remoteFolder.Status
                            Case "Active", "Draft", "UnderChange_Available"
                                bFolderOKtoLoad = True

                        End Select
                    End If

                    ' A skipped parent overrides any status result. For example, if Draft folders
                    ' are hidden, an Active child of a Draft folder is skipped as well.
                    If CType(oFoldersLoaded(remoteFolder.ParentFolderId), Boolean) = True Then
                        bFolderOKtoLoad = False
                    End If

                    If bFolderOKtoLoad = True Then


                        Dim iReleaseDateOK As Integer
                        Dim iExpireDateOK As Integer

                        ' Check Release Date
                        If Not (remoteFolder.ReleaseDate = "") Then
                            ' The date strings are converted with CType, so a string that can't be
                            ' parsed throws and ends up in the outer Catch. Until the release
                            ' moment, Now <= release and the flag is 0.
                            If Now() <= CType(remoteFolder.ReleaseDate, Date) Then
                                iReleaseDateOK = 0
                            Else
                                iReleaseDateOK = 1 ' release date has passed
                            End If
                        Else
                            iReleaseDateOK = 1 ' no release date
                        End If


                        If Not (remoteFolder.ExpireDate = "") Then
                            ' The expiry is reached when Now >= expire. The two 0/1 flags are then
                            ' combined with a bitwise And. For example, release in the past (1)
                            ' and expiry tomorrow (1) give 1, so the folder loads. A release
                            ' tomorrow (0) gives 0, and the folder loads only if the status menu
                            ' is visible and "observe release/expire date" is unchecked.
                            If Now() >= CType(remoteFolder.ExpireDate, Date) Then
                                iExpireDateOK = 0
                            Else
                                iExpireDateOK = 1 ' expire date has not passed
                            End If
                        Else
                            iExpireDateOK = 1 ' no expire date
                        End If

                        'only load folder if date is not expired and if release date has passed,
                        'unless the status menu lets the user see everything
                        If (iReleaseDateOK And iExpireDateOK) <> 0 OrElse (mnuStatus.Visible AndAlso (Not mnuObserveReleaseExpireDate.Checked)) Then

                            'Add the Remote Folder to the Management TreeView Control
                            'but make sure Parent Folder Exists

                            If Not (tvwFolders.FindNodeByKeyID(remoteFolder.ParentFolderId) Is Nothing) Then

                                ' The parent node's tree Id, not the folder ID, is the parent
                                ' argument that AppendNode expects. A folder whose parent node
                                ' isn't found is recorded as skipped instead of being added.
                                iParentFolderID = tvwFolders.FindNodeByKeyID(remoteFolder.ParentFolderId).Id

                                tvwNode = tvwFolders.AppendNode(New Object() {remoteFolder, remoteFolder.ID, remoteFolder.DisplayName}, iParentFolderID)

                                ' Only non-root product folders get the remote-folder image
                                ' formatting here. Roots and the synthetic nodes below set their
                                ' ImageIndex directly.
                                Call DFM_Core.Functions.UI.FormatTreeListNodeImage_Remote_Folder(tvwNode)

                                ' A folder ID given on the command line is trimmed and compared. A
                                ' match gets focus and becomes the only selected node. A later
                                ' match elsewhere in this handler clears and replaces it.
                                If sCommandFolderID <> "" AndAlso sCommandFolderID.Trim = remoteFolder.ID Then
                                    tvwFolders.SetFocusedNode(tvwNode)
                                    tvwFolders.Selection.Clear()
                                    tvwFolders.Selection.Add(tvwNode)
                                End If

                            Else
                                ' this must be a subfolder
                                oFoldersLoaded.Add(remoteFolder.ID, True)

                            End If

                        Else

                            ' folder does not meet date criteria
                            If remoteFolder.ParentFolderId = "" Then
                                ' do nothing this is a root
                            Else
                                'do not load this one
                                oFoldersLoaded.Add(remoteFolder.ID, True)

                            End If

                        End If

                    Else
                        ' Roots are already in the tree, so a failed check leaves them there. For
                        ' other folders, the failure is recorded so their descendants are skipped
                        ' too.
                        If remoteFolder.ParentFolderId = "" Then
                            ' this is a root folder so walk away

                        Else
                            ' this subfolder should not be loaded
                            oFoldersLoaded.Add(remoteFolder.ID, True)

                        End If


                    End If

                    ' Increased for skipped folders as well, so the count reaches
                    ' remoteFolders.Count.
                    iFoldersLoaded = iFoldersLoaded + 1
                Next


                ' With Medium_Functionality, workspace roots are added after the product folders:
                ' the entity's "My Folders", then companies, then owners. Owners need their
                ' company node, so companies must come first.
                If oDFM.Medium_Functionality Then

                    'Create a Workspace Root Node
                    Dim strProductID As String = ""
                    ' Both strings, and strEntityFolderID below, are passed to GetEntityFolderID
                    ' and read afterwards. An empty product ID after the call means the entity has
                    ' no folder, and nothing is added.
                    Dim strProductDisplay As String = ""


                    ' Add "My Folders" folder if the entity has one
                    If oDFM.Remote.FunctionalityExists("GetEntityFolderID") Then
                        Dim strEntityFolderID As String = ""
                        oDFM.Remote.GetEntityFolderID(strProductID, strProductDisplay, strEntityFolderID)
                        If Not (strProductID = "") Then
                            ' The top-level entity node carries Nothing as its data object, is
                            ' keyed by the entity folder ID, and uses image 11. The "My Folders"
                            ' child under it is keyed by strProductID.
                            tvwParentFolder = tvwFolders.AppendNode(New Object() {Nothing, strEntityFolderID, strProductDisplay}, -1)
                            tvwParentFolder.ImageIndex = 11
                            tvwParentFolder.SelectImageIndex = tvwParentFolder.ImageIndex
                            ' The root folder object is built on the client, with Type 1 "Root".
                            ' It copies LANLAREL and library IDs from the selected product, so
                            ' operations on the node can locate its library.
                            RootFolder = New DORVODOR_LANLAREL_Folder
                            RootFolder.ID = strProductID
                            RootFolder.DisplayName = "My Folders"
                            RootFolder.Type = 1
                            RootFolder.TypeDisplayName = "Root"
                            RootFolder.ParentInfo.LANLAREL_ID = CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo).ParentInfo.LANLAREL_ID
                            RootFolder.ParentInfo.Library_ID = CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo).ParentInfo.Library_ID

                            tvwNode = tvwFolders.AppendNode(New Object() {RootFolder, RootFolder.ID, RootFolder.DisplayName}, tvwParentFolder.Id)
                            tvwNode.ImageIndex = 0
                            tvwNode.SelectImageIndex = tvwNode.ImageIndex
                            ' if command line contains Entity then select it. (Entity= "Me");
                            If sCommandEntityID <> "" AndAlso (sCommandCompanyID = "" And sCommandOwnerID = "") Then
                                tvwFolders.SetFocusedNode(tvwNode)
                                tvwFolders.Selection.Clear()
                                tvwFolders.Selection.Add(tvwNode)
                            End If

                        End If

                    End If


                    ' Only Draft and Active companies are added, and only when no node with the
                    ' same ID already exists. The company node, with image 9, appears even when it
                    ' gets no readable folder.
                    If Not (oDFM.CompanyCache Is Nothing) Then
                        'Process company folder caches
                        For Each remoteCompany In oDFM.CompanyCache
                            If (remoteCompany.Status = "Draft" OrElse remoteCompany.Status = "Active") Then

                                'Get corresponding tvwParentFolder and add nodes to it
                                If IsNothing(tvwFolders.FindNodeByKeyID(remoteCompany.ID)) Then

                                    'Parent
                                    tvwParentFolder = tvwFolders.AppendNode(New Object() {remoteCompany, remoteCompany.ID, remoteCompany.DisplayName}, -1)

                                    tvwParentFolder.ImageIndex = 9
                                    tvwParentFolder.SelectImageIndex = tvwParentFolder.ImageIndex

                                    If Not (remoteCompany.FolderID.Trim = "") Then
                                        ' A "Company Folders" child is added only when the company
                                        ' has a non-blank folder ID and read access is reported
                                        ' for it. Write access is ignored here.
                                        oDFM.Remote.GetFolderPermissions(remoteCompany.FolderID, bReadAccess, bWriteAccess, False)
                                        If bReadAccess Then

                                            RootFolder = New DORVODOR_LANLAREL_Folder
                                            RootFolder.ID = remoteCompany.FolderID
                                            RootFolder.DisplayName = "Company Folders"
                                            RootFolder.Type = 1
                                            RootFolder.TypeDisplayName = "Root"
                                            RootFolder.ParentInfo.LANLAREL_ID = CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo).ParentInfo.LANLAREL_ID
                                            RootFolder.ParentInfo.Library_ID = CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo).ParentInfo.Library_ID
                                            ' Besides the product's LANLAREL and library IDs, the
                                            ' company ID and name are recorded, so later code can
                                            ' tell which company owns this root.
                                            RootFolder.ParentInfo.Company_ID = remoteCompany.ID
                                            RootFolder.ParentInfo.Company_DisplayName = remoteCompany.DisplayName

                                            tvwNode = tvwFolders.AppendNode(New Object() {RootFolder, remoteCompany.FolderID, "Company Folders"}, tvwParentFolder.Id)
                                            tvwNode.ImageIndex = 0
                                            tvwNode.SelectImageIndex = tvwNode.ImageIndex
                                            ' A command-line company ID that matches this company
                                            ' selects its folder node. This replaces any earlier
                                            ' selection.
                                            If sCommandCompanyID <> "" AndAlso sCommandCompanyID.Trim = RootFolder.ParentInfo.Company_ID Then
                                                tvwFolders.SetFocusedNode(tvwNode)
                                                tvwFolders.Selection.Clear()
                                                tvwFolders.Selection.Add(tvwNode)
                                            End If

                                        End If


                                    End If

                                End If

                            End If
                        Next


                    End If

                    ' Owners hang under their company's node. An owner whose company node was not
                    ' added, for example because the company is not Draft or Active, is skipped.
                    If Not (oDFM.OwnerCache Is Nothing) Then
                        'Process Owner folder caches
                        For Each remoteOwner In oDFM.OwnerCache


                            If (remoteOwner.Status = "Draft" OrElse remoteOwner.Status = "Active") Then

                                'Get corresponding tvwParentFolder and add nodes to it
                                If Not IsNothing(tvwFolders.FindNodeByKeyID(remoteOwner.CompanyID)) Then

                                    'Parent
                                    iParentFolderID = tvwFolders.FindNodeByKeyID(remoteOwner.CompanyID).Id

                                    tvwParentFolder = tvwFolders.AppendNode(New Object() {remoteOwner, remoteOwner.ID, remoteOwner.DisplayName}, iParentFolderID)

                                    ' Owner nodes use image 10. Like company nodes, they are added
                                    ' even when no readable "Owner Folders" child follows.
                                    tvwParentFolder.ImageIndex = 10
                                    tvwParentFolder.SelectImageIndex = tvwParentFolder.ImageIndex

                                    If Not (remoteOwner.FolderID.Trim = "") Then
                                        oDFM.Remote.GetFolderPermissions(remoteOwner.FolderID, bReadAccess, bWriteAccess, False)

                                        If bReadAccess Then

                                            RootFolder = New DORVODOR_LANLAREL_Folder
                                            RootFolder.ID = remoteOwner.FolderID
                                            RootFolder.DisplayName = "Owner Folders"
                                            RootFolder.Type = 1
                                            RootFolder.TypeDisplayName = "Root"
                                            RootFolder.ParentInfo.LANLAREL_ID = CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo).ParentInfo.LANLAREL_ID
                                            RootFolder.ParentInfo.Library_ID = CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo).ParentInfo.Library_ID
                                            ' The owner root records both owner and company
                                            ' identity, so it can be traced back through its
                                            ' company to the product's library.
                                            RootFolder.ParentInfo.Owner_ID = remoteOwner.ID
                                            RootFolder.ParentInfo.Owner_DisplayName = remoteOwner.DisplayName
                                            RootFolder.ParentInfo.Company_ID = remoteOwner.CompanyID
                                            RootFolder.ParentInfo.Company_DisplayName = remoteOwner.CompanyDisplayName

                                            tvwNode = tvwFolders.AppendNode(New Object() {RootFolder, remoteOwner.FolderID, "Owner Folders"}, tvwParentFolder.Id)
                                            tvwNode.ImageIndex = 0
                                            tvwNode.SelectImageIndex = tvwNode.ImageIndex
                                            ' if command line contains Owner then select it. oWnerID= "" or "me"
                                            If sCommandOwnerID <> "" AndAlso sCommandOwnerID.Trim = RootFolder.ParentInfo.Owner_ID Then
                                                tvwFolders.SetFocusedNode(tvwNode)
                                                tvwFolders.Selection.Clear()
                                                tvwFolders.Selection.Add(tvwNode)
                                            End If

                                        End If

                                    End If

                                End If

                            End If
                        Next

                    End If


                End If

                ' Cleared before EndUnboundLoad, so the Finally block does not end the unbound
                ' load a second time.
                bUnboundLoading = False
                tvwFolders.EndUnboundLoad()

                'Enable Auto Expand Option in SetTreeNodeExpandBehaviour()
                If GarviTo.DFM_Settings.AutoExpandFolders = True Then
                    ' When auto-expand is off, only the first top-level node is expanded, and only
                    ' when no entity ID came from the command line.
                    tvwFolders.ExpandAll()
                Else
                    If sCommandEntityID = "" AndAlso tvwFolders.Nodes.Count > 0 Then

                        tvwFolders.Nodes(0).Expanded = True

                    End If
                End If

                ' A hit-info object is created only when none exists yet and the first top-level
                ' node is selected. It is computed at the fixed point (60, 10) of the tree control
                ' rather than from a mouse position.
                If oHitInfoFolder Is Nothing AndAlso tvwFolders.Nodes.Count > 0 Then
                    If tvwFolders.Selection.Contains(tvwFolders.Nodes(0)) Then
                        oHitInfoFolder = tvwFolders.CalcHitInfo(New System.Drawing.Point(60, 10))
                    End If
                End If

                tvwFolders.Focus()


            ElseIf mnuLocal.Checked = True Then

                ' Local mode reads folders from the local design index rather than the server. It
                ' applies no password, date, status-menu or workspace-node logic.
                Dim oListItem As DFM_ListItem
                Dim oProductFolders As DFM_TablesFolderTree
                Dim oProductFolder As DFM_TablesFolderTreeRow
                Dim iParentTVWFolder As Integer
                Dim tvwNode As DevExpress.XtraTreeList.Nodes.TreeListNode


                ' In local mode the combo holds ImageComboBoxItems whose Value is a DFM_ListItem,
                ' unlike remote mode, which reads a ProductInfo from EditValue.
                oListItem = CType(CType(cboProjects.SelectedItem, DevExpress.XtraEditors.Controls.ImageComboBoxItem).Value, DFM_ListItem)

                oProductFolders = oDFM.Tables.DesignIndex.FolderTree.GetProductFolderTree(oListItem.ID)

                tvwFolders.ClearNodes()
                tvwItems.ClearNodes()

                Me.Cursor = Cursors.WaitCursor

                ' The project is remembered before any folder is added. A failure while loading
                ' still leaves it as the last project.
                SaveSetting("Garvador DFM", "DFM_LooseFileClient", "LastProjectGUID", oListItem.ID)
                sCommandProjectID = oListItem.ID

                tvwFolders.BeginUnboundLoad()

                Dim rowcount As Integer = 1

                ' Rows are read with 1-based indexes from 1 to Count. An empty tree runs no
                ' iterations and leaves the view empty.
                For rowcount = 1 To oProductFolders.Count

                    oProductFolder = oProductFolders.Row(rowcount)

                    ' Roots are appended at top level with no status check, and their row object
                    ' is kept as the node's data.
                    If oProductFolder.ParentFolderID = "" Then
                        'this must be a root node
                        tvwFolders.AppendNode(New Object() {oProductFolders.Row(rowcount), oProductFolder.ChildFolderID, oProductFolder.ChildFolderDisplayName}, -1)

                    Else
                        ' The status filter is fixed to Active, Draft and UnderChange_Available.
                        ' Any other status goes to Case Else and is recorded as skipped.
                        Select Case oProductFolder.ChildFolderStatus
                            Case "Active", "Draft", "UnderChange_Available"
                                'if this subfolder's parent was not loaded, then do not load it either
                                If CType(oFoldersLoaded(oProductFolder.ParentFolderID), Boolean) = True Then
                                    oFoldersLoaded.Add(oProductFolder.ChildFolderID, True)
                                Else

                                    'Add the Remote Folder to the Management TreeView Control
                                    'but make sure Parent Folder Exists

                                    If Not (tvwFolders.FindNodeByKeyID(oProductFolder.ParentFolderID) Is Nothing) Then

                                        ' If the parent node can't be found, the row is neither
                                        ' added nor recorded. Its own children then also find no
                                        ' parent node and are dropped.
                                        iParentTVWFolder = tvwFolders.FindNodeByKeyID(oProductFolder.ParentFolderID).Id

                                        tvwNode = tvwFolders.AppendNode(New Object() {oProductFolders.Row(rowcount), oProductFolder.ChildFolderID, oProductFolder.ChildFolderDisplayName}, iParentTVWFolder)

                                        ' The command-line folder ID is compared here without
                                        ' trimming, unlike the remote branch.
                                        If sCommandFolderID <> "" AndAlso sCommandFolderID = oProductFolder.ChildFolderID Then
                                            tvwFolders.SetFocusedNode(tvwNode)
                                            tvwFolders.Selection.Clear()
                                            tvwFolders.Selection.Add(tvwNode)
                                        End If


                                    End If


                                End If


                            Case Else
                                oFoldersLoaded.Add(oProductFolder.ChildFolderID, True)

                        End Select

                    End If

                Next

                tvwFolders.EndUnboundLoad()

                'Enable Auto Expand Option in SetTreeNodeExpandBehaviour()
                If GarviTo.DFM_Settings.AutoExpandFolders = True Then
                    ' Otherwise only the first top-level node is expanded. This happens whether or
                    ' not an entity ID was given.
                    tvwFolders.ExpandAll()
                Else
                    'Make Sure That Root Nodes Are Expanded and Have a "-" Expander Icon
                    If tvwFolders.Nodes.Count > 0 Then
                        tvwFolders.Nodes(0).Expanded = True
                    End If

                End If

            End If

        Catch ex As Exception

            ' Failures while writing the server log entry are swallowed, so the user still sees
            ' the error message below.
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cboProjects_SelectedIndexChanged", Application.ProductName, Application.ProductVersion, "", "")
            Catch ex2 As Exception
            End Try

            DFM_Core.Functions.ShowMessage("Error", "Cannot Load Folders", oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)

        Finally

            ' This closes an unbound load left open by an exception in the remote branch. The flag
            ' is False once the normal EndUnboundLoad has run.
            If bUnboundLoading Then
                tvwFolders.EndUnboundLoad()
            End If

            ' Reached on normal completion, on every Exit Sub and after errors, so the wait cursor
            ' never stays on.
            Me.Cursor = Cursors.Default

        End Try

    End Sub


#End Region


End Class
