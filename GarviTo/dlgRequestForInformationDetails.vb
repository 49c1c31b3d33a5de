' Runs the dialog that writes, saves and submits a request for information (RFI), keeping all of
' its data in one RequestForInformation object, m_RFI, that every handler reads or fills. The
' caller sets RFIMode first and, for Modify or Close, calls LoadFromAttributes before the form
' shows. Load then fills the pick lists from the server's RFI item type, and the first Activated
' copies m_RFI into the controls. Open and Save move the fields between the controls and a draft
' XML file in the storage path's RFI folder. Submit copies the controls back into m_RFI and
' renders it to a TIFF. It then checks in a new item (Create), adds the TIFF as a format of the
' existing item (Modify), or also merges the checked linked drawings' printable formats with it
' into a newly checked-in document (Close).
Imports PelnoRa
Imports DFMcore

Public Class dlgRequestForInformationDetails

#Region "Declarations"

    Private DORVODORConst As New PelnoRa.DORVODOR_Proxy_Constants
    ''' <summary>
    ''' RFI item type list with its lookup lists, fetched in Load; btnSubmit reads the RFI item type
    ''' and the lookup lists from it when checking in a new RFI, so Load must run before Submit.
    ''' </summary>
    Private m_DocTypeList As DORVODOR_LANLAREL_ItemTypeList
    ''' <summary>
    ''' Single store for every RFI field, its links and its parent info; controls are copied into it
    ''' on Save and Submit, and out of it on Open and first activation.
    ''' </summary>
    Private m_RFI As New RequestForInformation

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' Each alias has the same value as its base member, so the mode checks written against Create,
    ''' Modify and Close match the aliases too.
    ''' </summary>
    Public Enum FormMode
        Create
        Modify
        Close
        ' frmMain's names; File > Submit RFI creates a new RFI.
        SubmitRFI = Create
        ModifyRFI = Modify
        CloseRFI = Close
    End Enum

#End Region

    Public Sub New(ByVal DFM As DFM_Loose)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Every file, server and storage-path call in the form goes through m_RFI.DFM, so it is
        ' set here before Load or any handler can run.
        m_RFI.DFM = DFM

    End Sub

    ''' <summary>
    ''' Defaults to Create; it must be set before the form loads, because Load reads it to choose
    ''' checkboxes, button text and whether to show the Open dialog.
    ''' </summary>
    Private m_Mode As FormMode = FormMode.Create
    Public Property RFIMode() As FormMode
        Get
            Return m_Mode
        End Get
        Set(ByVal Value As FormMode)
            m_Mode = Value
        End Set
    End Property

    Public Sub LoadFromAttributes(ByVal oAttributes As DORVODOR_LANLAREL_AttributeList, ByVal oLinks As DORVODOR_LANLAREL_LinkList, ByVal oParentInfo As DORVODOR_ParentInfo, ByVal sItemID As String)
        ' Prepares an existing RFI for Modify or Close: the attributes fill m_RFI's fields, and
        ' each server link is rebuilt as the RFI's own link type so it can be stored in
        ' m_RFI.Links.
        m_RFI.AttributesToRFI(oAttributes)
        Dim tLinks As New RequestForInformation.LANLAREL_LinkListRFI
        For Each tLink As DORVODOR_LANLAREL_LinkInfo In oLinks
            Dim oLink As New RequestForInformation.LANLAREL_LinkInfoRFI
            oLink.ExtendedInformation = tLink.ExtendedInformation
            oLink.ID = tLink.ID
            oLink.LinkType = tLink.LinkType
            oLink.LoadingObjectID = tLink.LoadingObjectID
            oLink.ObjectId = tLink.ObjectId
            oLink.ObjectType = tLink.ObjectType
            oLink.RelationShip = tLink.RelationShip
            tLinks.Add(oLink)
            oLink = Nothing
        Next
        m_RFI.Links = tLinks
        m_RFI.ParentInfo = oParentInfo
        ' The item ID is kept so the Modify and Close submits can address the existing item
        ' through the manifest's Design_ID.
        m_RFI._ItemGUID = sItemID
        ' Refreshes the drawing list now; the text controls are filled later by the first
        ' Activated event.
        DisplayLinks()
    End Sub

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        Dim dlgOpen As New OpenFileDialog()
        ' The RFI subfolder is created on demand so the Open dialog can start there even before
        ' any draft has been saved.
        If Not System.IO.Directory.Exists(m_RFI.DFM.DFMStoragePath() & "\RFI") Then
            System.IO.Directory.CreateDirectory(m_RFI.DFM.DFMStoragePath() & "\RFI")
        End If

        dlgOpen.InitialDirectory = m_RFI.DFM.DFMStoragePath() & "\RFI"
        dlgOpen.Title = "Open unreleased RFI"
        ' Matches the names Save writes, which always begin with "RFI " and end in ".xml".
        dlgOpen.Filter = "Request For Information|RFI*.xml"
        dlgOpen.FilterIndex = 1
        dlgOpen.RestoreDirectory = False
        dlgOpen.Multiselect = False
        dlgOpen.CheckFileExists = True
        dlgOpen.DereferenceLinks = True
        ' Cancelling the dialog leaves both the form and m_RFI unchanged.
        If dlgOpen.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        m_RFI.LoadRFIXML(dlgOpen.FileName)
        txtRFINumber.Text = m_RFI.Number
        txtSubject.Text = m_RFI.Subject
        cmbImportance.Text = m_RFI.Importance
        chkOfficial.Checked = m_RFI.IsOfficial
        chkClosed.Checked = m_RFI.IsClosed
        ' Setting Date Created fires txtDateCreated_TextChanged, which overwrites Date Required
        ' with seven days later; the next line then puts back the stored value, so this order must
        ' stay.
        txtDateCreated.Text = m_RFI.DateCreated
        txtDateRequired.Text = m_RFI.DateRequired
        ' A draft with no required date gets one seven days after the creation date, the same rule
        ' as typing a creation date.
        If m_RFI.DateRequired.Trim = "" AndAlso IsDate(txtDateCreated.Text) Then
            Dim tempDate As Date = txtDateCreated.Text
            tempDate = tempDate.AddDays(7)
            txtDateRequired.Text = tempDate.ToShortDateString()
        End If
        txtDateAnswered.Text = m_RFI.DateResponded
        cmbDiscipline.Text = m_RFI.Discipline
        cmbCategory.Text = m_RFI.Category
        cmbAuthorCompany.Text = m_RFI.AuthorCompany
        cmbAuthoredBy.Text = m_RFI.AuthorDisplayName
        txtAuthorRFINumber.Text = m_RFI.AuthorRFINumber
        ' Once a draft carries an author number, the box is locked, because that number names the
        ' draft file and a change would save to a different file.
        If m_RFI.AuthorRFINumber.Trim <> "" Then
            txtAuthorRFINumber.ReadOnly = True
            txtAuthorRFINumber.TabStop = False
            txtAuthorRFINumber.BackColor = System.Drawing.Color.WhiteSmoke
            txtAuthorRFINumber.BorderStyle = BorderStyle.FixedSingle
        End If
        cmbAnswerCompany.Text = m_RFI.AnswerCompany
        cmbAnsweredBy.Text = m_RFI.AnswerDisplayName
        txtCoRespondent.Text = m_RFI.CoRespondent
        txtQuestion.Text = m_RFI.Question
        txtAnswer.Text = m_RFI.Answer
        txtSuggestion.Text = m_RFI.Suggestion
        txtComments.Text = m_RFI.Comments
        ' Rebuilds the drawing list from the links loaded with the draft.
        DisplayLinks()
    End Sub

    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        ' Copies every control into m_RFI so SaveRFIXML writes what is on screen.
        m_RFI.Number = txtRFINumber.Text
        m_RFI.Subject = txtSubject.Text
        m_RFI.Importance = cmbImportance.Text
        m_RFI.IsOfficial = chkOfficial.Checked
        m_RFI.IsClosed = chkClosed.Checked
        m_RFI.DateCreated = txtDateCreated.Text
        m_RFI.DateRequired = txtDateRequired.Text
        m_RFI.DateResponded = txtDateAnswered.Text
        m_RFI.Discipline = cmbDiscipline.Text
        m_RFI.Category = cmbCategory.Text
        m_RFI.AuthorCompany = cmbAuthorCompany.Text
        m_RFI.AuthorDisplayName = cmbAuthoredBy.Text
        m_RFI.AuthorRFINumber = txtAuthorRFINumber.Text
        m_RFI.AnswerCompany = cmbAnswerCompany.Text
        m_RFI.AnswerDisplayName = cmbAnsweredBy.Text
        m_RFI.CoRespondent = txtCoRespondent.Text
        m_RFI.Question = txtQuestion.Text
        m_RFI.Answer = txtAnswer.Text
        m_RFI.Suggestion = txtSuggestion.Text
        m_RFI.Comments = txtComments.Text
        ' The author number, less the characters a file name cannot hold, doubles as the draft
        ' file name, and the "RFI " prefix makes every draft match the "RFI*.xml" filter of Open.
        ' A blank box gets a name from the clock, where 14:05 ends in "1405". The box itself is not
        ' updated, so later saves with it still blank make new files.
        If m_RFI.AuthorRFINumber = "" Then
            m_RFI.AuthorRFINumber = "RFI " & Now.ToString("M-d-yyyy Hmm")
        ElseIf Not m_RFI.AuthorRFINumber.StartsWith("RFI ") Then
            m_RFI.AuthorRFINumber = "RFI " & m_RFI.AuthorRFINumber
        End If
        ' Create the RFI folder first, since SaveRFIXML writes into it and the folder may not
        ' exist on a first save.
        If Not System.IO.Directory.Exists(m_RFI.DFM.DFMStoragePath() & "\RFI") Then
            System.IO.Directory.CreateDirectory(m_RFI.DFM.DFMStoragePath() & "\RFI")
        End If
        ' DraftFilePath builds the name from the prefixed author number set just above, so the
        ' file always has the form RFI <number>.xml.
        m_RFI.SaveRFIXML(DraftFilePath())
    End Sub

    Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Dim oProduct As DORVODOR_LANLAREL_Product
        Dim oRFIDocType As DORVODOR_LANLAREL_ItemType = Nothing
        Dim oManifestAttributes As New DORVODOR_Manifest_Attributes
        Dim oProductInfo As New DORVODOR_LANLAREL_ProductInfo
        Dim oFolder As DORVODOR_LANLAREL_Folder = Nothing
        Dim sRFINumberAID As String = ""
        Dim dConnectionDialog As New dlgConnecting(True)
        Dim sCloseTotal As String = ""
        Dim sProgressFolderName As String = ""
        Dim sFolderDisplayName As String = ""
        Dim sFolderShareString As String = ""
        ' Date Created is the only field checked before any server call; on failure the first tab
        ' is brought forward so the box can take focus, and the form stays open because
        ' DialogResult is not set.
        If txtDateCreated.Text.Trim = "" Then
            Call DFM_Core.Functions.ShowAlert("Required fields must contain values.  Please enter a value.", "Invalid Input")
            If Not tabRFI.SelectedIndex = 0 Then
                tabRFI.SelectedIndex = 0
            End If
            txtDateCreated.Focus()
            Exit Sub
        End If

        ' The Finally block hides and disposes the progress dialog and restores the cursor on
        ' every way out, including each Exit Sub inside this Try.
        Try
            Me.Cursor = Cursors.WaitCursor
            If m_Mode = FormMode.Close Then
                ' Close runs twelve progress steps and the others eight; Modify skips steps 2 to
                ' 6, which only Create performs.
                sCloseTotal = "12"
            Else
                sCloseTotal = "8"
            End If
            dConnectionDialog.Text = "GarraRio"
            dConnectionDialog.lblConnecting.Text = "Submit Request For Information"
            Select Case m_Mode
                Case FormMode.Create
                    dConnectionDialog.lblDesginServer.Text = "Create New RFI"
                Case FormMode.Modify
                    dConnectionDialog.lblDesginServer.Text = "Modify Existing RFI"
                Case FormMode.Close
                    dConnectionDialog.lblDesginServer.Text = "Close Existing RFI"
            End Select
            dConnectionDialog.lblStatus.Text = "1 of " & sCloseTotal & ": Get Project Information"
            dConnectionDialog.StartPosition = FormStartPosition.CenterParent
            dConnectionDialog.Show(Me)
            dConnectionDialog.Refresh()
            ' Submit takes the control values directly, without the "RFI " prefixing that Save
            ' applies to the author number.
            m_RFI.Number = Me.txtRFINumber.Text
            m_RFI.Subject = Me.txtSubject.Text
            m_RFI.Importance = Me.cmbImportance.Text
            m_RFI.IsOfficial = Me.chkOfficial.Checked
            m_RFI.IsClosed = Me.chkClosed.Checked
            m_RFI.DateCreated = Me.txtDateCreated.Text
            m_RFI.DateRequired = Me.txtDateRequired.Text
            m_RFI.DateResponded = Me.txtDateAnswered.Text
            m_RFI.Discipline = Me.cmbDiscipline.Text
            m_RFI.Category = Me.cmbCategory.Text
            m_RFI.AuthorCompany = Me.cmbAuthorCompany.Text
            m_RFI.AuthorDisplayName = Me.cmbAuthoredBy.Text
            m_RFI.AuthorRFINumber = Me.txtAuthorRFINumber.Text
            m_RFI.AnswerCompany = Me.cmbAnswerCompany.Text
            m_RFI.AnswerDisplayName = Me.cmbAnsweredBy.Text
            m_RFI.CoRespondent = Me.txtCoRespondent.Text
            m_RFI.Question = Me.txtQuestion.Text
            m_RFI.Answer = Me.txtAnswer.Text
            m_RFI.Suggestion = Me.txtSuggestion.Text
            m_RFI.Comments = Me.txtComments.Text

            Try
                'get the current default project and the ID of the root folder
                oProduct = m_RFI.DFM.Remote.GetProductDetails(m_RFI.ParentInfo.Product_ID)
            Catch ex As Exception
                Call DFM_Core.Functions.ShowMessage("Server Error", "Error getting Product Details", m_RFI.DFM.DFMex.FormatMessage(ex.Message), Now.ToString() & vbCrLf & ex.ToString, True)
                DialogResult = Windows.Forms.DialogResult.Cancel
                Exit Sub
            End Try

            dConnectionDialog.lblStatus.Text = "2 of " & sCloseTotal & ": Get Next RFI #"
            dConnectionDialog.Refresh()

            'At this point, if we are creating a new RFI, we should get the RFI number
            If m_Mode = FormMode.Create Then
                ' The counter attribute is found by display name, ignoring spaces and case, so
                ' "Last RFI Number Used" becomes "lastrfinumberused" and matches.
                For Each oAttribute As DORVODOR_LANLAREL_Attribute_2 In oProduct.Attributes
                    Dim sAttribName As String = oAttribute.DisplayName.Replace(" ", "")
                    If sAttribName.ToLower = "lastrfinumberused" Then
                        sRFINumberAID = oAttribute.ID
                        Exit For
                    End If
                Next
                If sRFINumberAID <> "" Then
                    ' The server increments the attribute and returns the new value, so the
                    ' counter advances even if the user then keeps a typed number.
                    Dim nRFI_Number As Int64 = m_RFI.DFM.Remote.IncrementProductAttribute(oProduct.Id, sRFINumberAID)
                    ' A result of -1 with no typed number stops Submit without setting
                    ' DialogResult, so the form stays open for a manual number.
                    If nRFI_Number = -1 AndAlso m_RFI.Number.Trim = "" Then
                        Call DFM_Core.Functions.ShowAlert("There was no RFI Attribute found for this Project.  Please create an attribute called 'Last RFI Number Used' and set the seed value.", "RFI Number can not be empty")
                        Exit Sub
                    End If

                    If m_RFI.Number.Trim = "" Then
                        ' A returned 7 is stored as "007"; values of four or more digits keep all
                        ' their digits.
                        m_RFI.Number = Format(nRFI_Number, "000")
                    Else
                        ' ShowAlert offers the counter value and the typed number as its two
                        ' choices; only the typed number's return keeps it, and any other return
                        ' takes the counter formatted to three digits.
                        Select Case DFM_Core.Functions.ShowAlert("RFI Number was entered as " & m_RFI.Number & vbCrLf & "The next available RFI number is " & nRFI_Number & vbCrLf & vbCrLf & "Which would you like to use for RFI Number?", "RFI Number was not blank.", nRFI_Number.ToString(), m_RFI.Number)
                            Case m_RFI.Number
                                'leave RFI number as-is
                            Case Else
                                m_RFI.Number = Format(nRFI_Number, "000")
                        End Select
                    End If
                Else
                    ' With no counter attribute a typed number is used as entered, and a blank one
                    ' stops Submit with the form left open.
                    If m_RFI.Number.Trim = "" Then
                        Call DFM_Core.Functions.ShowAlert("The RFI number could not be automatically incremented because there was no RFI Attribute found for this Project.  Please manually enter a RFI number." & vbCrLf & vbCrLf & "If you want numbers to increment automatically, please create a project attribute called 'Last RFI Number Used' and set the seed value.", "RFI Number can not be empty")
                        Exit Sub
                    End If
                End If
                dConnectionDialog.lblStatus.Text = "3 of " & sCloseTotal & ": Get RFI Document Type"
                dConnectionDialog.Refresh()

                ' Uses the item type list that Load fetched; the RFI is checked in with this type
                ' and its lookup lists.
                oRFIDocType = m_DocTypeList.Item("SYS_ITEMTYPE_RFI")
                oProductInfo.ParentInfo = m_RFI.ParentInfo
                oProductInfo.FolderId = oProduct.FolderId
                Dim oFolders As DORVODOR_LANLAREL_FolderTree
                dConnectionDialog.lblStatus.Text = "4 of " & sCloseTotal & ": Get Project Folder Tree"
                dConnectionDialog.Refresh()
                Try
                    ' The project's full folder tree is read so the RFI folder can be found by ID
                    ' or by name below.
                    oFolders = m_RFI.DFM.Remote.GetProductFolderTree(oProductInfo)
                Catch ex As Exception
                    Call DFM_Core.Functions.ShowMessage("Server Error", "Error getting Project Folders", m_RFI.DFM.DFMex.FormatMessage(ex.Message), Now.ToString() & vbCrLf & ex.ToString, True)
                    DialogResult = Windows.Forms.DialogResult.Cancel
                    Exit Sub
                End Try

                dConnectionDialog.lblStatus.Text = "5 of " & sCloseTotal & ": Get Name of RFI Folder"
                dConnectionDialog.Refresh()
                Try
                    ' The project's configured default for the RFI folder may be a folder ID, a
                    ' folder name or "PROMPT"; a failed read closes the form with Cancel.
                    sProgressFolderName = m_RFI.DFM.GetFileShareDefaultString("RFIFOLDERNAME", sFolderShareString, m_RFI.ParentInfo)
                Catch ex As Exception
                    Call DFM_Core.Functions.ShowMessage("Server Error", "Error getting Default Values", m_RFI.DFM.DFMex.FormatMessage(ex.Message), Now.ToString() & vbCrLf & ex.ToString, True)
                    DialogResult = Windows.Forms.DialogResult.Cancel
                    Exit Sub
                End Try

                ' A blank setting falls back to the folder name "Request For Information".
                If sProgressFolderName.Trim = "" AndAlso sProgressFolderName.ToUpper <> "PROMPT" Then
                    sProgressFolderName = "Request For Information"
                End If

                ' A 36-character value with exactly four hyphens has the shape of a GUID and is
                ' matched against folder IDs; "Request For Information" has 23 characters, so it
                ' skips to the name match.
                If sProgressFolderName.Length = 36 AndAlso sProgressFolderName.Length - sProgressFolderName.Replace("-", String.Empty).Length = 4 Then
                    For Each oTmpFolder As DORVODOR_LANLAREL_Folder In oFolders
                        If oTmpFolder.ID = sProgressFolderName Then
                            oFolder = oTmpFolder
                            Exit For
                        End If
                    Next
                End If

                If IsNothing(oFolder) Then
                    ' The name match only considers folders directly under the project's root
                    ' folder, so a same-named folder deeper in the tree is not used.
                    For Each oTmpFolder As DORVODOR_LANLAREL_Folder In oFolders
                        If oTmpFolder.ParentFolderId = oProduct.FolderId Then
                            If oTmpFolder.DisplayName = sProgressFolderName Then
                                oFolder = oTmpFolder
                                Exit For
                            End If
                        End If
                    Next
                End If

                ' If no folder was found it is created under the project root; a "PROMPT" setting
                ' skips creation and leaves oFolder as Nothing for CheckIn.
                If IsNothing(oFolder) AndAlso sProgressFolderName.ToUpper <> "PROMPT" Then
                    dConnectionDialog.lblStatus.Text = "6 of " & sCloseTotal & ": Create the RFI Folder"
                    dConnectionDialog.Refresh()
                    ' Describes the project's root folder by its ID, with type 1 and display name
                    ' "Root", as the parent for CreateSubFolder.
                    Dim oParentFolder As New DORVODOR_LANLAREL_Folder
                    oParentFolder.ParentInfo = m_RFI.ParentInfo
                    oParentFolder.ID = oProduct.FolderId
                    oParentFolder.Type = 1
                    oParentFolder.TypeDisplayName = "Root"
                    Try
                        oFolder = m_RFI.DFM.Remote.CreateSubFolder(oParentFolder, sProgressFolderName)
                        ' A new folder returned without an owner takes the RFI's owner so later
                        ' calls that read the folder's owner get a value.
                        If oFolder.ParentInfo.Owner_ID.Trim = "" Then oFolder.ParentInfo.Owner_ID = m_RFI.ParentInfo.Owner_ID
                    Catch ex As Exception
                        Call DFM_Core.Functions.ShowMessage("Server Error", "Error Making Folder", m_RFI.DFM.DFMex.FormatMessage(ex.Message), Now.ToString() & vbCrLf & ex.ToString, True)
                        DialogResult = Windows.Forms.DialogResult.Cancel
                        Exit Sub
                    End Try
                End If
            End If
            ' The document name is the trimmed RFI number less illegal file name characters;
            ' number "007" gives the TIFF "RFI 007.tif" in the storage path and the item name "RFI
            ' 007: <subject>".
            Dim sRFI_Document_Name As String = m_RFI.Number.Trim
            Call DFM_Core.Functions.RemoveIllegalCharacters(sRFI_Document_Name)
            dConnectionDialog.lblStatus.Text = "7 of " & sCloseTotal & ": Save RFI Tiff"
            dConnectionDialog.Refresh()
            ' Renders the RFI as a TIFF that every mode submits; the product is passed in for the
            ' rendering.
            m_RFI.SaveRFITiff(m_RFI.DFM.DFMStoragePath & "\" & "RFI " & sRFI_Document_Name & ".tif", oProduct)
            ' Copies the RFI fields into the manifest attributes that travel with the TIFF to the
            ' server.
            m_RFI.RFItoAttributes(oManifestAttributes)

            Dim oManifest As New DORVODOR_Manifest
            ' Design_ID carries the existing item's ID, which Modify and Close use to attach the
            ' new format.
            oManifest.Design_ID = m_RFI.ItemGUID
            oManifest.Attributes = oManifestAttributes
            oManifest.Links = m_RFI.Links
            oManifest.Item_Name = "RFI " & sRFI_Document_Name & ": " & m_RFI.Subject
            ' Modify keeps the same item and adds the new TIFF as its default electronic,
            ' printable and viewable format rather than checking in a new item.
            If m_Mode = FormMode.Modify Then
                oManifest.ParentInfo = m_RFI.ParentInfo
                Dim oFormatTIFF As New DORVODOR_Manifest_AddFormat
                oFormatTIFF.FormatType = "Electronic"
                oFormatTIFF.SetDefaultElectronic = True
                oFormatTIFF.SetDefaultMarkUp = False
                oFormatTIFF.SetDefaultPrintable = True
                oFormatTIFF.SetDefaultViewable = True
                oManifest.AddFormat = oFormatTIFF
                dConnectionDialog.lblStatus.Text = "8 of " & sCloseTotal & ": Submit the Revised RFI"
                dConnectionDialog.Refresh()
                m_RFI.DFM.AddFormat(m_RFI.DFM.DFMStoragePath & "\" & "RFI " & sRFI_Document_Name & ".tif", oManifest)
                ' OK is set once AddFormat returns; nothing here checks its outcome.
                DialogResult = Windows.Forms.DialogResult.OK
                Exit Sub
            ElseIf m_Mode = FormMode.Create Then
                dConnectionDialog.lblStatus.Text = "8 of " & sCloseTotal & ": Submit the RFI"
                dConnectionDialog.Refresh()

                ' Checks in the TIFF as a new Active item of the RFI type into the folder found or
                ' created above; a blank returned ID means no item was made and the form closes
                ' with Cancel.
                Dim oItemBase As DORVODOR_LANLAREL_Item_Base = m_RFI.DFM.CheckIn(m_RFI.DFM.DFMStoragePath & "\" & "RFI " & sRFI_Document_Name & ".tif", _
                        "Active", True, oRFIDocType, m_DocTypeList.LookupLists, DFM_Loose.CheckInAction.OnlineNormal, oFolder, oManifest)
                If oItemBase.ID = "" Then
                    DialogResult = Windows.Forms.DialogResult.Cancel
                    Exit Sub
                Else
                    DialogResult = Windows.Forms.DialogResult.OK
                End If

                'Done with the XML file and the Tiff, delete them
                If System.IO.File.Exists(m_RFI.DFM.DFMStoragePath & "\" & "RFI " & sRFI_Document_Name & ".tif") Then
                    m_RFI.DFM.DeleteROFile(m_RFI.DFM.DFMStoragePath & "\" & "RFI " & sRFI_Document_Name & ".tif")
                End If

                ' Drafts are saved under AuthorRFINumber with the "RFI " prefix added by Save. The
                ' draft path comes from the same function Save uses, so it matches the file it came
                ' from.
                Dim sDraftFile As String = DraftFilePath()
                If System.IO.File.Exists(sDraftFile) Then
                    m_RFI.DFM.DeleteROFile(sDraftFile)
                End If

            ElseIf m_Mode = FormMode.Close Then
                ' Close first updates the RFI item exactly as Modify does, then builds a second,
                ' combined document from the checked drawings.
                oManifest.ParentInfo = m_RFI.ParentInfo
                Dim oFormatTIFF As New DORVODOR_Manifest_AddFormat
                oFormatTIFF.FormatType = "Electronic"
                oFormatTIFF.SetDefaultElectronic = True
                oFormatTIFF.SetDefaultMarkUp = False
                oFormatTIFF.SetDefaultPrintable = True
                oFormatTIFF.SetDefaultViewable = True
                oManifest.AddFormat = oFormatTIFF
                dConnectionDialog.lblStatus.Text = "8 of " & sCloseTotal & ": Submit the Closed RFI"
                dConnectionDialog.Refresh()
                m_RFI.DFM.AddFormat(m_RFI.DFM.DFMStoragePath & "\" & "RFI " & sRFI_Document_Name & ".tif", oManifest)

                ' A fresh manifest is needed because the combined document is a separate item with
                ' its own name, links and type.
                oManifest = Nothing
                oManifest = New DORVODOR_Manifest
                Dim sCombinedTIFF As String = ""
                ' VB sizes the array with upper bound equal to the checked count, giving one more
                ' slot than checked rows; with two checked drawings, slots 0 and 1 take their
                ' printables and slot 2 takes the RFI TIFF.
                Dim saTIFFs(lvwDrawingValues.CheckedItems.Count) As String
                Dim sTopItemPath As String = ""
                Dim sProjectFolderGUID As String = ""
                Dim oDocType As New DORVODOR_LANLAREL_ItemType

                'Set the name based on the first link
                Dim i As Integer = 0
                dConnectionDialog.lblStatus.Text = "9 of " & sCloseTotal & ": Download Printable Formats"
                dConnectionDialog.Refresh()
                For Each oItem As ListViewItem In lvwDrawingValues.CheckedItems
                    ' Clears the shared design table before each link so values from the previous
                    ' drawing cannot carry over into this one's paths.
                    m_RFI.DFM.Tables.Design.ClearAll()

                    ' The hidden LinkIndex column holds the 1-based link position written by
                    ' DisplayLinks, which ties each row back to m_RFI.Links.
                    Dim nIndex As Integer = oItem.SubItems(3).Text
                    m_RFI.DFM.Tables.Design.Design_ID = m_RFI.Links(nIndex).ObjectId
                    ' The link marked BaseImage supplies the folder that later receives the
                    ' combined document.
                    If m_RFI.Links(nIndex).BaseImage Then sProjectFolderGUID = m_RFI.Links(nIndex).FolderID

                    ' A locally stored Design.xml is loaded so DesignPath and PrintableFormat
                    ' describe this drawing.
                    If System.IO.File.Exists(m_RFI.DFM.Tables.Design.DesignPath & "\Design.xml") Then
                        Call m_RFI.DFM.FileOps.LoadDesignXML(m_RFI.Links(nIndex).ObjectId)
                    End If

                    'get the path of the printable format
                    Dim sPrintablePath As String = DFM_Core.Functions.CombinePath(m_RFI.DFM.Tables.Design.DesignPath, m_RFI.DFM.Tables.Design.PrintableFormat)
                    ' The first link names the combined file, placed in the temp DFM Storage
                    ' folder under that drawing's printable file name, and the new item's display
                    ' name "<design name> (RFI)".
                    If nIndex = 1 Then
                        sTopItemPath = DFM_Core.Functions.CombinePath(IO.Path.Combine(IO.Path.GetTempPath(), "DFM Storage", "Temp"), m_RFI.DFM.Tables.Design.PrintableFormat)
                        sFolderDisplayName = m_RFI.DFM.Tables.Design.Design_Name & " (RFI)"
                    End If
                    If System.IO.File.Exists(sPrintablePath) Then
                        saTIFFs.SetValue(sPrintablePath, i)
                    Else
                        'If no Printable is found, get it
                        Call m_RFI.DFM.ReferenceOut(m_RFI.Links(nIndex).ObjectId, DFM_Loose.GetAction.Printable)
                        sPrintablePath = DFM_Core.Functions.CombinePath(m_RFI.DFM.Tables.Design.DesignPath, m_RFI.DFM.Tables.Design.PrintableFormat)
                        If System.IO.File.Exists(sPrintablePath) Then
                            saTIFFs.SetValue(sPrintablePath, i)
                            If nIndex = 1 Then
                                sTopItemPath = DFM_Core.Functions.CombinePath(IO.Path.Combine(IO.Path.GetTempPath(), "DFM Storage", "Temp"), m_RFI.DFM.Tables.Design.PrintableFormat)
                                sFolderDisplayName = m_RFI.DFM.Tables.Design.Design_Name & " (RFI)"
                            End If
                        Else
                            Call DFM_Core.Functions.ShowAlert(m_RFI.DFM.Tables.Design.Design_Name & " Does not have a printable format", "GarraRio")
                            DialogResult = Windows.Forms.DialogResult.Cancel
                            Exit Sub
                        End If
                    End If
                    ' The slot counter advances only for checked rows, so printables fill
                    ' consecutive slots from 0 whatever their link positions.
                    i += 1
                Next
                'Set the last checkedin item as the new RFI Formatted item
                saTIFFs.SetValue(m_RFI.DFM.DFMStoragePath & "\" & "RFI " & sRFI_Document_Name & ".tif", lvwDrawingValues.CheckedItems.Count)
                ' Combine the tiffs into one file
                dConnectionDialog.lblStatus.Text = "10 of " & sCloseTotal & ": Combine selected documents"
                dConnectionDialog.Refresh()
                ' Merges all slots into one multi-page TIFF at the top item's path; on failure any
                ' partial output is deleted and the form closes with Cancel.
                If Not m_RFI.DFM.CreateMultiPageTIF(sTopItemPath, saTIFFs) Then
                    If System.IO.File.Exists(sTopItemPath) Then
                        Call m_RFI.DFM.DeleteROFile(sTopItemPath)
                    End If
                    DialogResult = Windows.Forms.DialogResult.Cancel
                    Exit Sub
                End If
                dConnectionDialog.lblStatus.Text = "11 of " & sCloseTotal & ": Get the Document Type"
                dConnectionDialog.Refresh()

                Dim oItemTypes As DORVODOR_LANLAREL_ItemTypeList
                ' Fetches the owner's item types for the combined document; when
                ' Best_Functionality is on, the list is also saved to disk for the library.
                oItemTypes = m_RFI.DFM.Remote.GetItemTypes(m_RFI.ParentInfo.Owner_ID, 4, 2, "")
                If m_RFI.DFM.Best_Functionality Then
                    'store the list to disk
                    Call m_RFI.DFM.FileOps.SaveItemTypeList(m_RFI.ParentInfo.Library_ID, oItemTypes)
                End If
                ' The user picks the document type; a blank ID stops with Cancel.
                oDocType = m_RFI.DFM.Remote.SelectDocumentType("DFM_FILESHARING", m_RFI.ParentInfo, oItemTypes)
                If oDocType.ID = "" Then
                    DialogResult = Windows.Forms.DialogResult.Cancel
                    Exit Sub
                End If

                ' The combined document gets no design ID, no folder in its parent info, no
                ' attributes, and all of the RFI's links.
                oManifest.Design_ID = ""
                oManifest.ParentInfo = m_RFI.ParentInfo
                oManifest.ParentInfo.Folder_ID = ""
                oManifest.ParentInfo.Folder_DisplayName = ""
                oManifest.Attributes.ClearAll()
                oManifest.Links = m_RFI.Links
                oManifest.Item_Name = sFolderDisplayName
                ' The previous version is the object of the first list row, which ItemCheck keeps
                ' checked, so the combined document follows that drawing.
                oManifest.Previous_Version_ID = m_RFI.Links(CType(lvwDrawingValues.Items.Item(0).SubItems(3).Text, Integer)).ObjectId
                Dim oFolderItem As New DORVODOR_LANLAREL_Folder
                oFolderItem.ParentInfo = m_RFI.ParentInfo
                ' With a BaseImage link, its folder receives the document; otherwise the user
                ' picks a folder, and Nothing or a blank ID stops with Cancel.
                If sProjectFolderGUID <> "" Then
                    oFolderItem.ID = sProjectFolderGUID
                    oFolderItem.DisplayName = "Folder where RFI Originated"
                    oFolderItem.ParentInfo.Folder_ID = sProjectFolderGUID
                    oFolderItem.ParentInfo.Folder_DisplayName = "Folder where RFI Originated"
                Else
                    oFolderItem = m_RFI.DFM.Remote.SelectLANLARELFolder(oProduct.Id, "", "DFM_FILESHARING", True, Nothing, Nothing, "", 3, 19, 19, 3, True, True)
                    If IsNothing(oFolderItem) Then
                        DialogResult = Windows.Forms.DialogResult.Cancel
                        Exit Sub
                    End If
                    If oFolderItem.ID = "" Then
                        DialogResult = Windows.Forms.DialogResult.Cancel
                        Exit Sub
                    End If
                End If

                dConnectionDialog.lblStatus.Text = "12 of " & sCloseTotal & ": Submit the new combined document"
                dConnectionDialog.Refresh()
                ' Checks in the combined TIFF; a blank returned ID sets Cancel, otherwise OK.
                Dim oItemBase As DORVODOR_LANLAREL_Item_Base = m_RFI.DFM.CheckIn(sTopItemPath, "Active", False, oDocType, oItemTypes.LookupLists, DFM_Loose.CheckInAction.OnlineNormal, oFolderItem, oManifest)
                If oItemBase.ID = "" Then
                    DialogResult = Windows.Forms.DialogResult.Cancel
                Else
                    DialogResult = Windows.Forms.DialogResult.OK
                End If
            End If 'm_Mode = FormMode.Close
        Catch ex As Exception
            ' Any unexpected failure is logged to the server with the calling assembly's product
            ' name and file version; a failure while logging is ignored so Cancel is still set.
            Try
                Dim oAssemblyVersion As System.Diagnostics.FileVersionInfo
                oAssemblyVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly.Location)

                m_RFI.DFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex), ex.ToString, "Unhandled exception in btnSubmit_Click", oAssemblyVersion.ProductName, oAssemblyVersion.FileVersion)
            Catch exLogError As Exception
            End Try
            DialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        Finally
            dConnectionDialog.Hide()
            dConnectionDialog.Dispose()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub dlgRequestForInformationDetails_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Ctrl+D with no other modifier writes today's short date into whichever of the three date
        ' boxes has focus; Ctrl+Shift+D does nothing.
        If e.KeyCode = Keys.D AndAlso e.Modifiers = Keys.Control Then
            If txtDateCreated.Focused Then
                txtDateCreated.Text = Now.ToShortDateString()
            End If
            If txtDateAnswered.Focused Then
                txtDateAnswered.Text = Now.ToShortDateString()
            End If
            If txtDateRequired.Focused Then
                txtDateRequired.Text = Now.ToShortDateString()
            End If
        End If
    End Sub

    Private Sub dlgRequestForInformationDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nTic As Integer = 0

        Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
        lvwDrawingValues.SmallImageList = DFM_Core.Functions.UI.ItemImages
        lvwDrawingValues.LargeImageList = DFM_Core.Functions.UI.ItemImages
        lvwDrawingValues.View = View.Details
        ' The fourth column has zero width so users cannot see it; it stores each row's link
        ' position for btnSubmit.
        lvwDrawingValues.Columns.Add("Document", 235, HorizontalAlignment.Left)
        lvwDrawingValues.Columns.Add("Number", 225, HorizontalAlignment.Left)
        lvwDrawingValues.Columns.Add("Revision", 225, HorizontalAlignment.Left)
        lvwDrawingValues.Columns.Add("LinkIndex", 0, HorizontalAlignment.Left)
        ' Only Close shows checkboxes for choosing drawings, and hides the add button, giving its
        ' height to the list.
        If m_Mode = FormMode.Close Then
            lvwDrawingValues.CheckBoxes = True
            btnAddAdditionalItem.Visible = False
            lvwDrawingValues.Height += btnAddAdditionalItem.Height
        Else
            lvwDrawingValues.CheckBoxes = False
            btnAddAdditionalItem.Visible = True
        End If

        DisplayLinks()

        'Add validation for dates
        AddHandler txtDateCreated.Validating, AddressOf ValidateDate
        AddHandler txtDateAnswered.Validating, AddressOf ValidateDate
        AddHandler txtDateRequired.Validating, AddressOf ValidateDate

        nTic = System.Environment.TickCount
        ' The RFI item type and its lookup lists are fetched once here; the timing values taken
        ' around the call are not used afterwards.
        m_DocTypeList = m_RFI.DFM.Remote.GetItemTypes("SYSTEM", 32, 2, "SYS_ITEMTYPE_RFI")
        nTic = System.Environment.TickCount
        Dim oDocType As DORVODOR_LANLAREL_ItemType = m_DocTypeList.Item("SYS_ITEMTYPE_RFI")
        Dim oAttributeDef As DORVODOR_LANLAREL_AttributeDef
        oAttributeDef = oDocType.Attributes.Item("SYS_ATTR187")
        ' An attribute of type "Combo" lets the user type a value not in the list; any other type
        ' limits the box to list entries. The same rule is applied to Category and Discipline
        ' below.
        If oAttributeDef.Type = "Combo" Then
            cmbImportance.DropDownStyle = ComboBoxStyle.DropDown
        Else
            cmbImportance.DropDownStyle = ComboBoxStyle.DropDownList
        End If
        For Each oListItem As DORVODOR_LANLAREL_ListItem In m_DocTypeList.LookupLists.Item("SYS_LISTS_RFI_IMPORTANCE")
            cmbImportance.Items.Add(oListItem)
            ' The list item flagged as default becomes the initial selection; if several are
            ' flagged, the last one wins.
            If oListItem.DefaultItem Then cmbImportance.SelectedItem = oListItem
        Next
        oAttributeDef = Nothing

        oAttributeDef = oDocType.Attributes.Item("SYS_ATTR189")
        If oAttributeDef.Type = "Combo" Then
            cmbCategory.DropDownStyle = ComboBoxStyle.DropDown
        Else
            cmbCategory.DropDownStyle = ComboBoxStyle.DropDownList
        End If
        For Each oListItem As DORVODOR_LANLAREL_ListItem In m_DocTypeList.LookupLists.Item("SYS_LISTS_RFI_CATEGORY")
            cmbCategory.Items.Add(oListItem)
            If oListItem.DefaultItem Then cmbCategory.SelectedItem = oListItem
        Next
        oAttributeDef = Nothing

        oAttributeDef = oDocType.Attributes.Item("SYS_ATTR190")
        If oAttributeDef.Type = "Combo" Then
            cmbDiscipline.DropDownStyle = ComboBoxStyle.DropDown
        Else
            cmbDiscipline.DropDownStyle = ComboBoxStyle.DropDownList
        End If
        For Each oListItem As DORVODOR_LANLAREL_ListItem In m_DocTypeList.LookupLists.Item("SYS_LISTS_RFI_DISCIPLINE")
            cmbDiscipline.Items.Add(oListItem)
            If oListItem.DefaultItem Then cmbDiscipline.SelectedItem = oListItem
        Next
        oAttributeDef = Nothing
        If m_Mode = FormMode.Modify Then
            btnSubmit.Text = "Modify"
        ElseIf m_Mode = FormMode.Close Then
            btnSubmit.Text = "Close RFI"
            lblDrawing.Text = "Check Drawings to include in the new revision"
        ElseIf m_Mode = FormMode.Create Then
            ' Create mode offers to open a saved draft as soon as the form loads; cancelling
            ' leaves a blank form for a new RFI.
            mnuOpen_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txtDateCreated_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDateCreated.TextChanged
        Dim txtBox As TextBox = sender
        ' Each change to a valid creation date sets Date Required to seven days later, replacing
        ' any value typed there before.
        If IsDate(txtBox.Text) Then
            Dim tempDate As Date = txtBox.Text
            tempDate = tempDate.AddDays(7)
            txtDateRequired.Text = tempDate.ToShortDateString()
        End If
    End Sub

    Private Sub btnAddAdditionalItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddAdditionalItem.Click
        Dim oLink As New RequestForInformation.LANLAREL_LinkInfoRFI
        oLink.RelationShip = "Child"
        oLink.ObjectType = "Item"
        ' The new link points from the RFI item to the chosen item as a Child of type RFI.
        oLink.LoadingObjectID = m_RFI.ItemGUID
        oLink.LinkType = "RFI"
        Dim sLastProjectGUID As String = ""
        ' The last used project is read from the user's VB settings store and starts the picker
        ' when the RFI has no project yet.
        sLastProjectGUID = GetSetting("Garvador DFM", "DFM_LooseFileClient", "LastProjectGUID", "")

        Dim oItem As DORVODOR_LANLAREL_FolderItem
        If m_RFI.DFM.Online Then
            If m_RFI.ParentInfo.Product_ID = "" Then
                oItem = m_RFI.DFM.Remote.SelectLANLARELItem(sLastProjectGUID, "", "DFM_FILESHARING", False, Nothing, "", m_RFI.DFM.ProjectCache, "", m_RFI.DFM.StatusFilterPortal, m_RFI.DFM.StatusFilterProject, m_RFI.DFM.StatusFilterFolder, m_RFI.DFM.StatusFilterItem, m_RFI.DFM.ObserveReleaseExpire, True)
            Else
                oItem = m_RFI.DFM.Remote.SelectLANLARELItem(m_RFI.ParentInfo.Product_ID, "", "DFM_FILESHARING", True, Nothing, "", m_RFI.DFM.ProjectCache, "", m_RFI.DFM.StatusFilterPortal, m_RFI.DFM.StatusFilterProject, m_RFI.DFM.StatusFilterFolder, m_RFI.DFM.StatusFilterItem, m_RFI.DFM.ObserveReleaseExpire, False)
            End If
            ' A blank ID from the picker adds nothing.
            If oItem.ID = "" Then Exit Sub
            oLink.ObjectId = oItem.ID
            oLink.FolderID = oItem.ParentInfo.Folder_ID
            ' ExtendedInformation is packed as "||"-separated fields: name, description, status,
            ' two empty fields, version and revision.
            oLink.ExtendedInformation = oItem.DisplayName
            oLink.ExtendedInformation &= "||" & oItem.Description
            oLink.ExtendedInformation &= "||" & oItem.Status
            oLink.ExtendedInformation &= "||"
            oLink.ExtendedInformation &= "||"
            oLink.ExtendedInformation &= "||" & oItem.Version
            oLink.ExtendedInformation &= "||" & oItem.Revision
            ' The first item picked for an RFI with no project gives the RFI its parent info and
            ' is marked BaseImage, whose folder later receives the combined Close document.
            If m_RFI.ParentInfo.Product_ID = "" Then
                m_RFI.ParentInfo = oItem.ParentInfo
                oLink.BaseImage = True
            Else
                oLink.BaseImage = False
            End If
        Else
            ' Offline mode has no item picker and adds no link.
            MsgBox("ToDo: Offline item picker")
            Exit Sub
        End If
        m_RFI.Links.Add(oLink)
        oLink = Nothing
        DisplayLinks()
    End Sub

    ''' <summary>
    ''' The draft file of the RFI number in the RFI folder: the number less the characters a file
    ''' name cannot hold, with the "RFI " prefix.
    ''' </summary>
    Private Function DraftFilePath() As String
        Dim sDraftName As String = m_RFI.AuthorRFINumber
        Call DFM_Core.Functions.RemoveIllegalCharacters(sDraftName)
        ' Save already adds the prefix, so this check keeps names such as "RFI 042" from becoming
        ' "RFI RFI 042"; a bare "042" becomes "RFI 042.xml".
        If Not sDraftName.StartsWith("RFI ") Then sDraftName = "RFI " & sDraftName
        Return m_RFI.DFM.DFMStoragePath & "\RFI\" & sDraftName & ".xml"
    End Function

    Private Sub DisplayLinks()
        lblDrawingValues.Text = ""
        lvwDrawingValues.Items.Clear()
        ' The list is always cleared first, so repeated calls rebuild it from m_RFI.Links without
        ' duplicating rows.
        If Not IsNothing(m_RFI) Then
            If m_RFI.Links.Count > 0 Then
                Dim i As Integer = 1
                For i = 1 To m_RFI.Links.Count
                    Dim oItem As ListViewItem
                    ' Links are read by 1-based position; each ExtendedInformation must hold at
                    ' least six "||"-separated fields, since fields 0, 4 and 5 fill the Document,
                    ' Number and Revision columns.
                    Dim sTmpArray() As String = Split(m_RFI.Links.Row(i).ExtendedInformation, "||")
                    oItem = lvwDrawingValues.Items.Add(sTmpArray(0), 0)
                    'set the first link to Checked
                    If oItem.Index = 0 Then
                        oItem.Checked = True
                    End If
                    oItem.SubItems.Add(sTmpArray(4))
                    oItem.SubItems.Add(sTmpArray(5))
                    ' The link position i goes in the hidden column so btnSubmit can find the link
                    ' for each checked row.
                    oItem.SubItems.Add(i.ToString())
                Next
            End If
        End If
    End Sub

    Private Sub ValidateDate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim txtBox As TextBox = sender
        ' An empty box is accepted, so optional dates may stay blank; anything else must parse as
        ' a date or the box is highlighted and focus stays in it.
        If txtBox.Text = "" Or IsDate(txtBox.Text) Then
            txtBox.BackColor = Color.FromKnownColor(KnownColor.Window)
        Else
            txtBox.SelectAll()
            txtBox.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
            e.Cancel = True
        End If
        txtBox = Nothing
    End Sub

    Private Sub dlgRequestForInformationDetails_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The Tag marker makes the copy run only on the first activation, so switching away and
        ' back does not overwrite the user's edits.
        If CStr(Me.Tag) <> "Done" Then
            If m_Mode = FormMode.Modify OrElse m_Mode = FormMode.Close Then
                txtRFINumber.Text = m_RFI.Number
                txtRFINumber.ReadOnly = True
                txtRFINumber.TabStop = False
                txtRFINumber.BackColor = System.Drawing.Color.WhiteSmoke
                txtRFINumber.BorderStyle = BorderStyle.FixedSingle
                txtSubject.Text = m_RFI.Subject
                cmbImportance.Text = m_RFI.Importance
                chkOfficial.Checked = m_RFI.IsOfficial
                If m_Mode = FormMode.Close Then
                    ' Close mode always shows the RFI as closed, whatever the stored flag says.
                    chkClosed.Checked = True
                Else
                    chkClosed.Checked = m_RFI.IsClosed
                End If
                ' As in Open, setting Date Created triggers the seven-day default before the
                ' stored required date is put back.
                txtDateCreated.Text = m_RFI.DateCreated
                txtDateRequired.Text = m_RFI.DateRequired
                If m_RFI.DateRequired.Trim = "" AndAlso IsDate(txtDateCreated.Text) Then
                    Dim tempDate As Date = txtDateCreated.Text
                    tempDate = tempDate.AddDays(7)
                    txtDateRequired.Text = tempDate.ToShortDateString()
                End If
                txtDateAnswered.Text = m_RFI.DateResponded
                cmbDiscipline.Text = m_RFI.Discipline
                cmbCategory.Text = m_RFI.Category
                cmbAuthorCompany.Text = m_RFI.AuthorCompany
                cmbAuthoredBy.Text = m_RFI.AuthorDisplayName
                txtAuthorRFINumber.Text = m_RFI.AuthorRFINumber
                If m_RFI.AuthorRFINumber.Trim <> "" Then
                    txtAuthorRFINumber.ReadOnly = True
                    txtAuthorRFINumber.TabStop = False
                    txtAuthorRFINumber.BackColor = System.Drawing.Color.WhiteSmoke
                    txtAuthorRFINumber.BorderStyle = BorderStyle.FixedSingle
                End If
                cmbAnswerCompany.Text = m_RFI.AnswerCompany
                cmbAnsweredBy.Text = m_RFI.AnswerDisplayName
                txtCoRespondent.Text = m_RFI.CoRespondent
                txtQuestion.Text = m_RFI.Question
                txtAnswer.Text = m_RFI.Answer
                txtSuggestion.Text = m_RFI.Suggestion
                txtComments.Text = m_RFI.Comments
                Me.Tag = "Done"
            End If
        End If
    End Sub

    Private Sub lvwDrawingValues_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvwDrawingValues.ItemCheck
        ' The first row cannot be unchecked, which keeps link 1 among the Close drawings so the
        ' combined file's path and name are always set.
        If e.Index = 0 Then
            e.NewValue = System.Windows.Forms.CheckState.Checked
        End If
    End Sub
End Class
