Imports DFMcore.DFM_Core.Functions
Imports PelnoRa

Partial Public Class DFM_Remote

#Region "COM+ Properties"

Private moParentSettingsCore As DFM_CoreSettings
Friend Property ParentSettingsCore() As DFM_CoreSettings
	Get
		Return moParentSettingsCore
	End Get
	Set(ByVal Value As DFM_CoreSettings)
		moParentSettingsCore = Value
	End Set
End Property 'ParentSettingsCore

Private DFMex As New DFM_Exception

#End Region

#Region "Not Cached And Not Exposed in COM+"

'This hashtable will hold the cache for functionality in DFM_Remote
Private moFunctionalityCache As New System.Collections.Hashtable

'Module Level Variables
Friend msKey As String = ""

Friend Property Key() As String
	Get
		Return msKey
	End Get
	Set(ByVal Value As String)
		msKey = Value
	End Set
End Property

#End Region

#Region "COM+ Methods"

Public Function CheckOut(Optional ByVal oFolderItem As DORVODOR_LANLAREL_FolderItem3 = Nothing, Optional ByVal bDownloadDesignFormatZIP As Boolean = True, Optional ByRef oCurrentFolderTree As DORVODOR_LANLAREL_FolderTree = Nothing) As DFM_CheckOutResult
	'PROPOSED COM+ INTERFACE TO DFM:
	'	CheckOut(oSelectedFolderItem) As DORVODOR_ReturnCode.  This function replaces GetFile
	'Get a file from the LANLAREL server.  This is THE function that demonstrates how to check out a file.
	'Parameters:
	'oFolderItem -> If specified will be the folder item to check out and NO USER INTERACTION will take
	'   place to select the item.  Also in this case the caller MUST specify bDownloadDesignFormatZIP 
	'   as False to retrieve the actual file from the DORVODOR server.  If this value is passed as True then
	'   the routine will assume you want a design format file for design format zip file and it will use
	'   the ZipFileName property for the details.
	'   Default = Nothing which means show the user a selection dialog so they can choose a folder item.
	'bDownloadDesignFormatZIP -> If False means that this routine will download the actual file for the 
	'   passed or selected folder item.  If True means that the routine will assume a ZIP file should be
	'   downloaded based on the ZipFileName property.
	'   Default = True

	Dim oGetFile As New frmCheckOut
	Dim enuReturn As DFM_CheckOutResult

	'GetFile the folder item passed to this function in the oFolderItemParameter.
	oGetFile.FolderItem = Me.TransformDerivedFolderItemIntoBaseFolderItem(oFolderItem)

	oGetFile.ParentClass = Me
	oGetFile.ParentSettingsCore = Me.ParentSettingsCore
	oGetFile.DownloadDesignFormatZIP = bDownloadDesignFormatZIP
	' The caption is the only visible difference between the check-out and edit modes of the same
	' form.
	If bDownloadDesignFormatZIP Then
		oGetFile.Text = "Check Out Document"
	Else
		oGetFile.Text = "Edit Document"
	End If
	oGetFile.ShowDialog()

	' These results must be read before Dispose below. oCurrentFolderTree is ByRef, so the caller
	' receives the tree the dialog used.
	oCurrentFolderTree = oGetFile.CurrentFolderTree
	enuReturn = oGetFile.CheckOutResult

	If Not IsNothing(oGetFile) Then oGetFile.Dispose()

	Return enuReturn

End Function 'Checkout

Public Function FileDownload(ByVal sFullPath As String, ByVal sTitle As String, ByVal sPrompt As String, Optional ByVal bAllowCancel As Boolean = False, Optional ByVal bDisableResume As Boolean = False, Optional ByVal bSilentOperation As Boolean = False, Optional ByVal sVaultFileName As String = "") As Boolean

	Dim oFileDownload As New frmRemoteDownload
	oFileDownload.CoreSettings = Me.ParentSettingsCore
	oFileDownload.FullPath = sFullPath
	oFileDownload.VaultFileName = sVaultFileName
	oFileDownload.Text = sTitle
	oFileDownload.lblPrompt.Text = sPrompt
	' The Cancel button is hidden unless bAllowCancel is True, which leaves the user no way to
	' stop the transfer from the dialog.
	oFileDownload.btnCancel.Visible = bAllowCancel
	oFileDownload.DisableResume = bDisableResume
	oFileDownload.SilentOperation = bSilentOperation
	oFileDownload.ShowDialog()
	' Returns True unless the form flagged itself as cancelled, so a silent or non-cancellable
	' transfer reports success whenever the form does not set that flag.
	FileDownload = Not oFileDownload.FormCancelled

	If Not IsNothing(oFileDownload) Then oFileDownload.Dispose()

End Function
Public Function FileUpload(ByVal sFullPath As String, ByVal sTitle As String, ByVal sPrompt As String, Optional ByVal bAllowCancel As Boolean = False, Optional ByVal bDisableResume As Boolean = False, Optional ByVal bSilentOperation As Boolean = False) As Boolean

	Dim oFileUpload As New frmRemoteUpload
	oFileUpload.CoreSettings = Me.ParentSettingsCore
	oFileUpload.FullPath = sFullPath
	oFileUpload.Text = sTitle
	oFileUpload.lblPrompt.Text = sPrompt
	oFileUpload.btnCancel.Visible = bAllowCancel
	oFileUpload.DisableResume = bDisableResume
	oFileUpload.SilentOperation = bSilentOperation
	oFileUpload.ShowDialog()
	' Returns True unless the form flagged itself as cancelled. The flag is read before the form
	' is disposed.
	FileUpload = Not oFileUpload.FormCancelled

	If Not IsNothing(oFileUpload) Then oFileUpload.Dispose()

End Function

Public Function PromptLogin(ByVal bPromptUser As Boolean, ByVal bPromptPassword As Boolean, Optional ByRef sUserName As String = "", Optional ByRef sUserPassword As String = "", Optional ByVal sCopyright As String = "", Optional ByVal sApplication As String = "") As Boolean

	Dim dlgGetLoginCredentials As New DFMcore.dlgLogin
	Dim fviAppInfo As FileVersionInfo = Nothing

	PromptLogin = False

	' When neither value needs prompting, no dialog is shown, the function returns False and the
	' ByRef user name and password are left untouched.
	If Not bPromptUser And Not bPromptPassword Then
		'No need to change anything, just cleanup and exit!
		dlgGetLoginCredentials.Dispose()
	Else

		'Set the parent remote property
		dlgGetLoginCredentials.ParentRemote = Me
		dlgGetLoginCredentials.ParentSettingsCore = Me.ParentSettingsCore

		'If using the defaults set the copyright and application strings, so the memory is freed immediately.
		If sCopyright = "" Then
			fviAppInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
			dlgGetLoginCredentials.lblCopyright.Text = fviAppInfo.LegalCopyright
		Else
			dlgGetLoginCredentials.lblCopyright.Text = sCopyright
		End If
		If sApplication = "" Then
			fviAppInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
			dlgGetLoginCredentials.lblApplication.Text = fviAppInfo.ProductName
		Else
			dlgGetLoginCredentials.lblApplication.Text = sApplication
		End If

		'Set the textbox values and enable/disable them based on whether they should be modified
		If bPromptUser Then
			dlgGetLoginCredentials.txtUserName.Text = ""
			dlgGetLoginCredentials.txtUserName.ReadOnly = False
		Else
			' A field that is not prompted for is filled from ParentSettingsCore and locked, so
			' the returned value echoes the stored one. ParentSettingsCore must be set whenever
			' either flag is False.
			dlgGetLoginCredentials.txtUserName.Text = Me.ParentSettingsCore.UserName
			dlgGetLoginCredentials.txtUserName.ReadOnly = True
		End If
		If bPromptPassword Then
			dlgGetLoginCredentials.txtPassword.Text = ""
			dlgGetLoginCredentials.txtPassword.ReadOnly = False
		Else
			dlgGetLoginCredentials.txtPassword.Text = Me.ParentSettingsCore.UserPassword
			dlgGetLoginCredentials.txtPassword.ReadOnly = True
		End If

		dlgGetLoginCredentials.TopMost = True

		' On Cancel both ByRef values are cleared to empty strings, not kept.
		If (dlgGetLoginCredentials.ShowDialog() = Windows.Forms.DialogResult.Cancel) Then
			sUserName = ""
			sUserPassword = ""
			PromptLogin = False
		Else
			sUserName = dlgGetLoginCredentials.txtUserName.Text
			sUserPassword = dlgGetLoginCredentials.txtPassword.Text
			PromptLogin = True
		End If

		dlgGetLoginCredentials.Dispose()
		fviAppInfo = Nothing

	End If

End Function 'PromptLogin

Public Function SelectLANLARELFolder(Optional ByVal sProductID As String = "", Optional ByVal sFolderID As String = "", Optional ByVal sDefaultApplication As String = "DFM_AUTOCAD", Optional ByVal bLimitToProduct As Boolean = False, Optional ByRef oCurrentFolderTree As DORVODOR_LANLAREL_FolderTree = Nothing, Optional ByVal oCurrentProductList As DORVODOR_LANLAREL_ProductList = Nothing, Optional ByVal sPortalID As String = "", Optional ByVal iPortalStatus As Integer = 3, Optional ByVal iProductStatus As Integer = 19, Optional ByVal iFolderStatus As Integer = 19, Optional ByVal iItemStatus As Integer = 3, Optional ByVal bObserveReleaseAndExpireDates As Boolean = True, Optional ByVal bPromptForProductPassword As Boolean = True) As DORVODOR_LANLAREL_Folder
	'PROPOSED COM+ INTERFACE TO DFM:
	'	SelectFolder(oSelectedFolder) As DORVODOR_LANLAREL_Folder
	'Present the user with a selection dialog to select a LANLAREL folder.  It returns a reference to the DORVODOR_LANLAREL_Folder object
	'Parameters:
	'sProductID -> Product ID if passed the dialog will be limited to show that product.
	'   Default = "" so use all products and start at the top-level of the tree.
	'sFolderID -> Folder ID that gives the starting point of the tree.
	'   Default = "" so use all products and start at the top-level of the tree.
	'sDefaultApplication -> Name of the application that uses this DLL.
	'   If you pass it, it will filter out all folders that are linked to other applications.
	'   Default = "DFM_AUTOCAD"
	'bLimitToProduct -> If this is passed as True then the user will only be allowed to select folders from this product, 
	'   in the selection dialog box otherwise they will filter down to the requested folder level within the product only.
	'   Default = False = Will cause folder tree to go down to the requested folder level in which ever product contains that region.
	'oCurrentFolderTree -> Returns the folder tree that was used by the selection dialog.

	Dim dlgSelectcLANLARELFolder As New frmRemoteSelectByType
	' The same form serves folder and document selection. SelectType decides which one it does.
	dlgSelectcLANLARELFolder.SelectType = "Folder"
	dlgSelectcLANLARELFolder.ParentClass = Me
	dlgSelectcLANLARELFolder.ParentSettingsCore = Me.ParentSettingsCore
	'oCurrentFolderTree will be passed and returned as ByRef

	dlgSelectcLANLARELFolder.ProductID = sProductID.Trim
	dlgSelectcLANLARELFolder.FolderID = sFolderID.Trim
	dlgSelectcLANLARELFolder.LimitToProduct = bLimitToProduct
	dlgSelectcLANLARELFolder.DefaultApplication = sDefaultApplication

	dlgSelectcLANLARELFolder.Text = "Select LANLAREL Folder"
	dlgSelectcLANLARELFolder.CurrentProductList = oCurrentProductList
	dlgSelectcLANLARELFolder.PortalID = sPortalID
	dlgSelectcLANLARELFolder.PortalStatus = iPortalStatus
	dlgSelectcLANLARELFolder.ProductStatus = iProductStatus
	dlgSelectcLANLARELFolder.FolderStatus = iFolderStatus
	dlgSelectcLANLARELFolder.ItemStatus = iItemStatus
	dlgSelectcLANLARELFolder.ObserveReleaseAndExpireDates = bObserveReleaseAndExpireDates
	dlgSelectcLANLARELFolder.PromptForProductPassword = bPromptForProductPassword

	dlgSelectcLANLARELFolder.ShowDialog()

	' oCurrentFolderTree is ByRef and is replaced by the dialog's tree. SelectedFolder is read
	' before Dispose.
	oCurrentFolderTree = dlgSelectcLANLARELFolder.CurrentFolderTree
	SelectLANLARELFolder = dlgSelectcLANLARELFolder.SelectedFolder
	If Not IsNothing(dlgSelectcLANLARELFolder) Then dlgSelectcLANLARELFolder.Dispose()

End Function 'SelectLANLARELFolder

Public Function SelectLANLARELItem(Optional ByVal sProductID As String = "", Optional ByVal sFolderID As String = "", Optional ByVal sDefaultApplication As String = "DFM_AUTOCAD", Optional ByVal bLimitToProduct As Boolean = False, Optional ByRef oCurrentFolderTree As DORVODOR_LANLAREL_FolderTree = Nothing, Optional ByRef sSequenceNumber As String = "", Optional ByVal oCurrentProductList As DORVODOR_LANLAREL_ProductList = Nothing, Optional ByVal sPortalID As String = "", Optional ByVal iPortalStatus As Integer = 3, Optional ByVal iProductStatus As Integer = 19, Optional ByVal iFolderStatus As Integer = 19, Optional ByVal iItemStatus As Integer = 3, Optional ByVal bObserveReleaseAndExpireDates As Boolean = True, Optional ByVal bPromptForProductPassword As Boolean = True) As DORVODOR_LANLAREL_FolderItem3
	'PROPOSED COM+ INTERFACE TO DFM:
	'	SelectItem(oSelectedFolderItem) As DORVODOR_LANLAREL_FolderItem
	'Present the user with a selection dialog to select a LANLAREL document.  It returns a reference to the DORVODOR_LANLAREL_FolderItem3 object
	'Parameters:
	'sProductID -> Product ID if passed the dialog will be limited to show that product.
	'   Default = "" so use all products and start at the top-level of the tree.
	'sFolderID -> Folder ID that gives the starting point of the tree.
	'   Default = "" so use all products and start at the top-level of the tree.
	'sDefaultApplication -> Name of the application that uses this DLL.
	'   If you pass it, it will filter out all folders that are linked to other applications.
	'   Default = "DFM_AUTOCAD"
	'bLimitToProduct -> If this is passed as True then the user will only be allowed to select folders from this product, 
	'   in the selection dialog box otherwise they will filter down to the requested folder level within the product only.
	'   Default = False = Will cause folder tree to go down to the requested folder level in which ever product contains that region.
	'oCurrentFolderTree -> Returns the folder tree that was used by the selection dialog.
	'sSequenceNumber -> Returns the sequence number of the selected document.

	Dim dlgSelectcLANLARELItem As New frmRemoteSelectByType
	dlgSelectcLANLARELItem.SelectType = "Item"
	dlgSelectcLANLARELItem.ParentClass = Me
	dlgSelectcLANLARELItem.ParentSettingsCore = Me.ParentSettingsCore
	'oCurrentFolderTree will be passed and returned as ByRef

	dlgSelectcLANLARELItem.ProductID = sProductID.Trim
	dlgSelectcLANLARELItem.FolderID = sFolderID.Trim
	dlgSelectcLANLARELItem.LimitToProduct = bLimitToProduct
	dlgSelectcLANLARELItem.DefaultApplication = sDefaultApplication

	dlgSelectcLANLARELItem.Text = "Select LANLAREL Document"
	dlgSelectcLANLARELItem.CurrentProductList = oCurrentProductList
	dlgSelectcLANLARELItem.PortalID = sPortalID
	dlgSelectcLANLARELItem.PortalStatus = iPortalStatus
	dlgSelectcLANLARELItem.ProductStatus = iProductStatus
	dlgSelectcLANLARELItem.FolderStatus = iFolderStatus
	dlgSelectcLANLARELItem.ItemStatus = iItemStatus
	dlgSelectcLANLARELItem.ObserveReleaseAndExpireDates = bObserveReleaseAndExpireDates
	dlgSelectcLANLARELItem.PromptForProductPassword = bPromptForProductPassword

	dlgSelectcLANLARELItem.ShowDialog()

	' All three outputs must be read before the dialog is disposed. sSequenceNumber and
	' oCurrentFolderTree are ByRef outputs.
	oCurrentFolderTree = dlgSelectcLANLARELItem.CurrentFolderTree
	sSequenceNumber = dlgSelectcLANLARELItem.SequenceNumber
	SelectLANLARELItem = dlgSelectcLANLARELItem.SelectedItem
	If Not IsNothing(dlgSelectcLANLARELItem) Then dlgSelectcLANLARELItem.Dispose()

End Function

Public Function SelectLANLARELProjects(Optional ByVal sProductID As String = "", Optional ByVal sDefaultApplication As String = "DFM_AUTOCAD", Optional ByVal sCaption As String = "Select Project(s)", Optional ByVal sTitle As String = "Select Project(s)", Optional ByVal sButton As String = "Select", Optional ByVal bAllowMultiSelect As Boolean = True, Optional ByVal oCurrentProductList As DORVODOR_LANLAREL_ProductList = Nothing, Optional ByVal sPortalID As String = "", Optional ByVal iProductStatus As Integer = 19, Optional ByVal bObserveReleaseAndExpireDates As Boolean = True) As DORVODOR_LANLAREL_ProductList

	Dim dlgSelectLANLARELProjects As New frmRemoteSelectProjects

	dlgSelectLANLARELProjects.ParentClass = Me
	' Empty strings keep the form's own defaults rather than blanking its caption, title, button
	' text or application.
	If Not sProductID = "" Then dlgSelectLANLARELProjects.ProductID = sProductID
	If Not sDefaultApplication = "" Then dlgSelectLANLARELProjects.DefaultApplication = sDefaultApplication
	If Not sCaption = "" Then dlgSelectLANLARELProjects.Text = sCaption
	If Not sTitle = "" Then dlgSelectLANLARELProjects.lblTitle.Text = sTitle
	If Not sButton = "" Then dlgSelectLANLARELProjects.btnSelect.Text = sButton
	dlgSelectLANLARELProjects.AllowMultiSelect = bAllowMultiSelect
	dlgSelectLANLARELProjects.CurrentProductList = oCurrentProductList
	dlgSelectLANLARELProjects.PortalID = sPortalID
	dlgSelectLANLARELProjects.ProductStatus = iProductStatus
	dlgSelectLANLARELProjects.ObserveReleaseAndExpireDates = bObserveReleaseAndExpireDates

	dlgSelectLANLARELProjects.ShowDialog()

	' The selection is read before the dialog is disposed.
	SelectLANLARELProjects = dlgSelectLANLARELProjects.SelectedProjects
	If Not IsNothing(dlgSelectLANLARELProjects) Then dlgSelectLANLARELProjects.Dispose()

End Function

''' <summary>
''' Picks the document type for new documents from the stored DOCUMENTTYPE default for this
''' application and parent, and only asks the user when the default does not settle on one type.
''' </summary>
Public Function SelectDocumentType(ByVal sApplication As String, ByVal oParentInfo As DORVODOR_ParentInfo, ByRef oDocTypeList As DORVODOR_LANLAREL_ItemTypeList, Optional ByVal sDefaultDocTypeID As String = "") As DORVODOR_LANLAREL_ItemType

	'This function will select a document type that can be used to create documents.  It uses
	'the defaults for DocumentType and shortcuts through the forms.  
	Dim olDefaultListValues As DORVODOR_LANLAREL_NameValueCollection = Nothing
	Dim idx As Integer
	Dim oItemType As DORVODOR_LANLAREL_ItemType
	Dim dlgListChooser As dlgListChooser = Nothing
	Dim sDefaultKey As String = ""
	Dim sShortcut As String = ""
	Dim bUseListBox As Boolean = False
	Dim sErrTitle As String = ""
	Dim sErrPrompt As String = ""
	Dim sErrMessage As String = ""
	Dim oError As Exception = Nothing
	Dim oRtn As New DORVODOR_LANLAREL_ItemType

	Try
		sDefaultKey = GetDefaultValueString(sApplication, "DOCUMENTTYPE", sShortcut, oParentInfo.Library_ID, oParentInfo.Company_ID, oParentInfo.Owner_ID, oParentInfo.Product_ID, oParentInfo.Folder_ID)

		dlgListChooser = New dlgListChooser
		dlgListChooser.Text = "Document Type for New Documents"
		dlgListChooser.lblListTitle.Text = "Select a Document Type for the New Documents"

		' oDocTypeList is ByRef, so a list fetched here is handed back to the caller and reused on
		' the next call instead of asking the server again. The list is only fetched when the
		' caller passed Nothing or an empty list.
		If oDocTypeList Is Nothing OrElse oDocTypeList.Count = 0 Then
			'Get the list of document types for all document types
			oDocTypeList = GetItemTypes(oParentInfo.Owner_ID, DORVODOR_LANLAREL_Enums.LANLAREL_ListFilterType.FILTER_BY_FOLDER_RESOURCE_TYPE, 2, "")
		End If

		If IsNothing(oDocTypeList) OrElse oDocTypeList.Count < 1 Then
			ShowAlert("There are no document types in the LANLAREL system. Have the LANLAREL administrator create a document type then try again.", "No document type exists", "OK", "", "", 1, 0, False)
			' Exit Try still runs Finally, so the caller gets the blank item. No error message is
			' shown because sErrMessage stays empty.
			Exit Try
		Else
			'Now get a list of defaults that can be used to create documents in this folder
			Select Case sDefaultKey.ToUpper()
				' With no stored default, a single document type is taken without showing the
				' dialog. With two or more types, every type is offered.
				Case ""

					If oDocTypeList.Count = 1 Then
						oRtn = oDocTypeList.Row(1)
					Else
						For Each oItemType In oDocTypeList
							dlgListChooser.lstList.Items.Add(oItemType)
						Next
						bUseListBox = True
					End If
				' This marker means the default holds a list of allowed types at the level named
				' by sShortcut. A shortcut other than the five handled below leaves
				' olDefaultListValues as Nothing, so the code falls through to the single-type or
				' full-list branches.
				Case "USEDOCUMENTTYPELIST"

					Select Case sShortcut
						Case "Library"
							olDefaultListValues = GetDefaultValueList(sApplication, "DOCUMENTTYPE_", sShortcut, oParentInfo.Library_ID, "", "", "", "")
						Case "Company"
							olDefaultListValues = GetDefaultValueList(sApplication, "DOCUMENTTYPE_", sShortcut, "", oParentInfo.Company_ID, "", "", "")
						Case "Owner"
							olDefaultListValues = GetDefaultValueList(sApplication, "DOCUMENTTYPE_", sShortcut, "", "", oParentInfo.Owner_ID, "", "")
						Case "Project"
							olDefaultListValues = GetDefaultValueList(sApplication, "DOCUMENTTYPE_", sShortcut, "", "", "", oParentInfo.Product_ID, "")
						Case "Folder"
							olDefaultListValues = GetDefaultValueList(sApplication, "DOCUMENTTYPE_", sShortcut, "", "", "", "", oParentInfo.Folder_ID)
					End Select

					If Not IsNothing(olDefaultListValues) AndAlso olDefaultListValues.Count > 0 Then
						For Each oNameValue As DORVODOR_LANLAREL_NameValue In olDefaultListValues
							' Row indexes here are 1-based, and a result of 0 or less means no
							' match. Each default value is tried first as a type ID and then as a
							' display name. Values that match neither are skipped without notice.
							idx = oDocTypeList.RowIndexByID(oNameValue.Value)
							If idx > 0 Then
								dlgListChooser.lstList.Items.Add(oDocTypeList.Row(idx))
							Else
								idx = oDocTypeList.RowIndexByDisplayName(oNameValue.Value)
								If idx > 0 Then dlgListChooser.lstList.Items.Add(oDocTypeList.Row(idx))
							End If
						Next
						' The chooser is shown even if none of the default values matched, in
						' which case the list is empty.
						bUseListBox = True
					ElseIf oDocTypeList.Count = 1 Then
						oRtn = oDocTypeList.Row(1)
					Else
						For Each oItemType In oDocTypeList
							dlgListChooser.lstList.Items.Add(oItemType)
						Next
						bUseListBox = True
					End If
				' Any other default is taken as a single type ID or display name. A match is
				' returned directly with no dialog. Without a match, a single existing type is
				' still returned on its own, otherwise all types are offered.
				Case Else
					idx = oDocTypeList.RowIndexByID(sDefaultKey)
					If idx > 0 Then
						oRtn = oDocTypeList.Row(idx)
					Else
						idx = oDocTypeList.RowIndexByDisplayName(sDefaultKey)
						If idx > 0 Then
							oRtn = oDocTypeList.Row(idx)
						ElseIf oDocTypeList.Count = 1 Then
							oRtn = oDocTypeList.Row(1)
						Else
							For Each oItemType In oDocTypeList
								dlgListChooser.lstList.Items.Add(oItemType)
							Next
							bUseListBox = True
						End If
					End If
			End Select
			If bUseListBox Then
				' sDefaultDocTypeID only pre-selects an entry when it is among the offered items.
				' It is compared by ID, not display name. If it is not found, nothing is
				' pre-selected.
				If Not sDefaultDocTypeID = "" Then
					For Each oItemType In dlgListChooser.lstList.Items
						If oItemType.ID = sDefaultDocTypeID Then
							dlgListChooser.lstList.SelectedIndex = dlgListChooser.lstList.Items.IndexOf(oItemType)
							Exit For
						End If
					Next
				End If
				' Only OK replaces the result. Cancel leaves the blank item in place.
				If dlgListChooser.ShowDialog = DialogResult.OK Then oRtn = dlgListChooser.lstList.SelectedItem
			End If
		End If

	Catch exErr As Exception
		' Errors are kept and shown after Finally rather than rethrown, so callers never see an
		' exception from this method. The message box appears after the chooser has been disposed.
		sErrTitle = "Error"
		sErrPrompt = "Error while selecting a document type."
		sErrMessage = exErr.Message
		oError = exErr
	Finally
		' Assigning the result in Finally means every path returns oRtn. That includes the
		' no-types alert, a cancelled dialog and a caught exception, and in those cases oRtn is
		' still the blank DORVODOR_LANLAREL_ItemType created above, not Nothing.
		SelectDocumentType = oRtn
		If Not IsNothing(dlgListChooser) Then dlgListChooser.Dispose()
		oRtn = Nothing
		olDefaultListValues = Nothing
	End Try
	' An exception whose message is empty produces no message box.
	If Not sErrMessage = "" Then
		If IsNothing(oError) Then
			ShowMessage(sErrTitle, sErrPrompt, DFMex.FormatMessage(sErrMessage), "", True, 0, False)
		Else
			ShowMessage(sErrTitle, sErrPrompt, DFMex.FormatMessage(sErrMessage), oError.ToString, True, 0, False)
		End If
	End If

End Function

Public Sub AddItemToFolder(ByVal oItem As DORVODOR_LANLAREL_FolderItem3, ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal bRemoveItemFromSourceFolder As Boolean)

	Dim sdfsClient As DFM_RemoteDORVODORClient = Nothing
	Try
		' Every remote call in this class opens a new client from ParentSettingsCore and disposes
		' it on both the success and failure paths. None are kept between calls.
		sdfsClient = New DFM_RemoteDORVODORClient(Me.ParentSettingsCore.DORVODOR_URL, Me.ParentSettingsCore.Timeout, Me.ParentSettingsCore.TransportFormat, Me.ParentSettingsCore.ProxySettings)
		' The item is converted to its base folder item type before it is sent to the server.
		sdfsClient.LANLAREL.AddItemToFolder(Me.TransformDerivedFolderItemIntoBaseFolderItem(oItem), oFolder, bRemoveItemFromSourceFolder, Me.ParentSettingsCore.oUser)
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
	Catch ex As Exception
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
		' Failures are wrapped with a DFM code and the server's message, then passed to
		' DFMex.ThrowEx. The original exception is kept as the inner exception.
		DFMex.ThrowEx(New Exception("DFM_007, Error while adding item to folder." & vbNewLine & ex.Message & vbNewLine, ex))
	End Try

End Sub

Public Function GetChildFolders(ByVal sParentFolderDisplayName As String, ByVal sParentFolderID As String) As DORVODOR_LANLAREL_ChildFolderCollection

	Dim sdfsClient As DFM_RemoteDORVODORClient = Nothing
	' oChildFolders starts as an empty collection and is replaced by the server result on success.
	Dim oChildFolders As New DORVODOR_LANLAREL_ChildFolderCollection

	Try
		sdfsClient = New DFM_RemoteDORVODORClient(Me.ParentSettingsCore.DORVODOR_URL, Me.ParentSettingsCore.Timeout, Me.ParentSettingsCore.TransportFormat, Me.ParentSettingsCore.ProxySettings)
		oChildFolders = sdfsClient.LANLAREL.GetChildFolders(Me.ParentSettingsCore.LANLAREL_ID, sParentFolderDisplayName, sParentFolderID, Me.ParentSettingsCore.oUser)
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
	Catch ex As Exception
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
		DFMex.ThrowEx(New Exception("DFM_105, Error while getting child folders." & vbNewLine & ex.Message & vbNewLine, ex))
	End Try
	Return oChildFolders

End Function

Public Sub CheckClientAndServerPermissions(ByRef bLicense_DFM As Boolean, ByRef bLicense_PDM_Ent_Client As Boolean, ByRef bLicense_PDM_Ent_Server As Boolean, ByRef bLicense_PDM_Pro_Client As Boolean, ByRef bLicense_PDM_Pro_Server As Boolean, Optional ByVal sEntityID As String = "")

	Dim sdfsClient As DFM_RemoteDORVODORClient = Nothing

	Try
		sdfsClient = New DFM_RemoteDORVODORClient(Me.ParentSettingsCore.DORVODOR_URL, Me.ParentSettingsCore.Timeout, Me.ParentSettingsCore.TransportFormat, Me.ParentSettingsCore.ProxySettings)
		' The five licence flags are ByRef and are filled in by the server call.
		sdfsClient.LANLAREL.CheckClientAndServerPermissions(Me.ParentSettingsCore.LANLAREL_ID, Me.ParentSettingsCore.oUser, bLicense_DFM, bLicense_PDM_Ent_Client, bLicense_PDM_Ent_Server, bLicense_PDM_Pro_Client, bLicense_PDM_Pro_Server, sEntityID)
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
	Catch ex As Exception
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
		DFMex.ThrowEx(New Exception("DFM_101, Error while checking the client permissions." & vbNewLine & ex.Message & vbNewLine, ex))
	End Try

End Sub
Public Function CheckClientPermission(ByVal sModule As String, Optional ByRef sEntityID As String = "") As Boolean

	Dim sdfsClient As DFM_RemoteDORVODORClient = Nothing
	' Starts as False, so a failed call that does not leave through ThrowEx reports no permission.
	CheckClientPermission = False

	Try
		sdfsClient = New DFM_RemoteDORVODORClient(Me.ParentSettingsCore.DORVODOR_URL, Me.ParentSettingsCore.Timeout, Me.ParentSettingsCore.TransportFormat, Me.ParentSettingsCore.ProxySettings)
		' sEntityID is ByRef and is passed straight to the server call.
		CheckClientPermission = sdfsClient.LANLAREL.CheckClientPermission(Me.ParentSettingsCore.LANLAREL_ID, sModule, Me.ParentSettingsCore.oUser, sEntityID)
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
	Catch ex As Exception
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
		' This uses the same DFM_101 code as CheckClientAndServerPermissions, so the code alone
		' does not tell the two failures apart.
		DFMex.ThrowEx(New Exception("DFM_101, Error while checking the client permissions." & vbNewLine & ex.Message & vbNewLine, ex))
	End Try

End Function
Public Function CheckPermission(ByVal sModule As String) As Boolean

	Dim sdfsClient As DFM_RemoteDORVODORClient = Nothing
	' Starts as False, so a failed call that does not leave through ThrowEx reports no permission.
	CheckPermission = False

	Try
		sdfsClient = New DFM_RemoteDORVODORClient(Me.ParentSettingsCore.DORVODOR_URL, Me.ParentSettingsCore.Timeout, Me.ParentSettingsCore.TransportFormat, Me.ParentSettingsCore.ProxySettings)
		CheckPermission = sdfsClient.LANLAREL.CheckPermission(Me.ParentSettingsCore.LANLAREL_ID, sModule, Me.ParentSettingsCore.oUser)
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
	Catch ex As Exception
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
		DFMex.ThrowEx(New Exception("DFM_102, Error while checking permissions." & vbNewLine & ex.Message & vbNewLine, ex))
	End Try

End Function

Public Function CheckServerLicenseType() As String

	Dim sdfsClient As DFM_RemoteDORVODORClient = Nothing
	' Starts empty, so a failed call that does not leave through ThrowEx returns an empty licence
	' type.
	CheckServerLicenseType = ""

	Try
		sdfsClient = New DFM_RemoteDORVODORClient(Me.ParentSettingsCore.DORVODOR_URL, Me.ParentSettingsCore.Timeout, Me.ParentSettingsCore.TransportFormat, Me.ParentSettingsCore.ProxySettings)
		CheckServerLicenseType = sdfsClient.LANLAREL.CheckServerLicenseType(Me.ParentSettingsCore.LANLAREL_ID, Me.ParentSettingsCore.oUser)
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
	Catch ex As Exception
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
		DFMex.ThrowEx(New Exception("DFM_103, Error while checking server license type." & vbNewLine & ex.Message & vbNewLine, ex))
	End Try

End Function

Public Sub CreateAccessLogEntry(ByVal sItem_ID As String, ByVal sProduct_ID As String, ByVal lAuditLogAction As Long, ByVal sApplication As String, ByVal sMessage As String, Optional ByVal lFileSize As Long = 0)

	Dim sdfsClient As DFM_RemoteDORVODORClient = Nothing

	Try
		sdfsClient = New DFM_RemoteDORVODORClient(Me.ParentSettingsCore.DORVODOR_URL, Me.ParentSettingsCore.Timeout, Me.ParentSettingsCore.TransportFormat, Me.ParentSettingsCore.ProxySettings)
		' lFileSize defaults to 0 when the action has no file size to log.
		sdfsClient.LANLAREL.CreateAccessLogEntry(Me.ParentSettingsCore.LANLAREL_ID, sItem_ID, sProduct_ID, lAuditLogAction, sApplication, sMessage, Me.ParentSettingsCore.oUser, lFileSize)
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
	Catch ex As Exception
		If Not IsNothing(sdfsClient) Then sdfsClient.Dispose()
		DFMex.ThrowEx(New Exception("DFM_074, Error while creating access log entry." & vbNewLine & ex.Message & vbNewLine, ex))
	End Try


End Sub

#End Region
End Class
