Option Strict On

Imports System
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms

Imports DFMcore.DFM_ParentSettingsCore
Imports PelnoRa


Partial Public NotInheritable Class DFM_Loose
    Inherits DFMcore.DFM_Core


	''' <summary>
	''' Fills the system attributes of oManifest, then shows the attribute dialog when the document
	''' type has required attributes. oManifest is changed in place. Returns "OK", "CANCEL" or
	''' "NOPROMPT", and throws if any step fails.
	''' </summary>
	Public Function PopulateManifestAttributes(ByVal sStatus As String, _
											   ByVal bForceStatus As Boolean, _
											   ByVal oDocumentType As PelnoRa.DORVODOR_LANLAREL_ItemType, _
											   ByVal oLookupLists As PelnoRa.DORVODOR_LANLAREL_ListList, _
											   ByRef oManifest As PelnoRa.DORVODOR_Manifest) As String


		Dim frmAttr As DFMcore.dlgAttributes = Nothing
		Dim row As PelnoRa.DORVODOR_Manifest_Attributes_Row
		Dim oAttributeDef As PelnoRa.DORVODOR_LANLAREL_AttributeDef = Nothing
		Dim i As Integer
		row = Nothing
		' A Static local keeps its value between calls on the same instance. It holds the text
		' last entered for each attribute ID.
		Static oHashtable As New Hashtable

		Dim oEntity As PelnoRa.DORVODOR_LANLAREL_Entity = Nothing
		Dim oHeavy As PelnoRa.DORVODOR_LANLAREL_Item_Heavy
		Dim c As String
		Dim sMode As String = ""
		Dim sMsg As String = ""
		Dim sFolder As String = ""
		Dim sFileName As String = ""
		Dim bAttributesEmpty As Boolean = False
		Dim bIsCeApplied As Boolean = False
		Dim bIsCeApplied_Parent As Boolean = False
		Dim isFirstLoad As Boolean = False
		Dim bFocusSet As Boolean = False
		Dim sMostActiveNoAttr = ""
		Dim sDefaultControlSettings As String = ""
		Dim sDefaultControlSettingsReason As String = ""
		Dim sError As String = ""
		Dim ex As Exception = Nothing
		Dim retDialog As String = ""
		Dim attrValue As String = ""

		Dim sReturn As String = ""
		Try
			
			If oManifest.Previous_Version_ID <> "" Then
				bIsCeApplied = False
			End If
			Try
				' Every manifest attribute must exist in the document type; a definition with an
				' empty ID counts as absent. Exit Try leaves only the inner Try, so the error is
				' thrown after cleanup.
				For Each manifestRow As PelnoRa.DORVODOR_Manifest_Attributes_Row In oManifest.Attributes
					Dim definitionRow As PelnoRa.DORVODOR_LANLAREL_AttributeDef = oDocumentType.Attributes.Item(manifestRow.ID)
					If definitionRow.ID = "" Then
						sError = "Manifest attribute not contained within Document Type" & vbCrLf
						sError = sError & "Document Type : " & oDocumentType.DisplayName & vbCrLf
						sError = sError & "Manifest Attribute : " & manifestRow.DisplayName
						Exit Try
					End If
				Next
				' System attributes are matched by display name, ignoring case and outer spaces. A
				' value that comes out empty adds no row.
				For Each oAttribute As PelnoRa.DORVODOR_LANLAREL_AttributeDef In oDocumentType.Attributes
					attrValue = ""
					Select Case oAttribute.DisplayName.ToUpper.Trim
						Case "DOCUMENT TYPE NAME"
							attrValue = oManifest.ParentInfo.Type_DisplayName
						Case "FOLDER NAME"
							attrValue = oManifest.ParentInfo.Folder_DisplayName
						Case "PROJECT NAME"
							' Left cuts the name to the attribute's MaxLength, for example
							' MaxLength 6 turns "Harbor Bridge" into "Harbor". A shorter name is
							' kept whole.
							attrValue = Left(oManifest.ParentInfo.Product_DisplayName, oAttribute.MaxLength)
						Case "UPLOADED BY DISPLAY NAME"
							attrValue = ParentSettingsCore.UserName
						Case "UPLOADED BY LOGIN"
							attrValue = ParentSettingsCore.UserName
						Case "UPLOADED FROM MACHINE"
							attrValue = ParentSettingsCore.MachineName
						Case "UPLOADED FROM USER"
							attrValue = ParentSettingsCore.NetworkUserName
						Case "UPLOADED DATE"
							' The "r" pattern gives text like "ddd, dd MMM yyyy HH:mm:ss GMT".
							' Dates typed in the dialog are stored in this same form.
							attrValue = Now.ToString("r")
					End Select
					If attrValue <> "" Then
						row = New DORVODOR_Manifest_Attributes_Row
						row.ID = oAttribute.ID
						row.DisplayName = oAttribute.DisplayName
						row.Value = attrValue
						' These rows must be added before the dialog is set up, because the
						' read-only system fields below take their text from them.
						oManifest.Attributes.Add(row)
						row = Nothing
					End If
				Next

				sMode = "WHENREQUIRED"
				sMode = sMode.ToUpper()

				If sMode = "ALWAYS" OrElse (sMode <> "NEVER" And oDocumentType.HasRequiredAttributes = True) Then
					bAttributesEmpty = False
					' Prompt for Loose Attributes		
					frmAttr = New DFMcore.dlgAttributes()
					frmAttr.AttributeDefinition = oDocumentType.Attributes
					frmAttr.ComboList = oLookupLists
					frmAttr.Text = "Attributes for " & oManifest.Item_Name
					' When the status is forced, the Active/Draft choice is hidden and sStatus is
					' applied after OK.
					If bForceStatus Then frmAttr.ShowActiveDraft = False Else frmAttr.ShowActiveDraft = True
					If sStatus = "Active" Then frmAttr.rdoActive.Checked = True Else frmAttr.rdoDraft.Checked = True
					frmAttr.ConfigureForm()
					' Only controls whose Tag holds an attribute definition are attributes.
					' Untagged controls such as labels are skipped.
					For Each oControl As Windows.Forms.Control In frmAttr.pnlAttributes.Controls
						oAttributeDef = New PelnoRa.DORVODOR_LANLAREL_AttributeDef
						If oControl.Tag IsNot Nothing Then
							oAttributeDef = CType(oControl.Tag, PelnoRa.DORVODOR_LANLAREL_AttributeDef)
							Select Case oAttributeDef.ID.ToUpper.Trim
								Case "SYS_ATTR7"
									oControl.Text = oManifest.Item_Name
								Case "SYS_ATTR8"
									oControl.Text = oManifest.Item_Number
									Select Case oManifest.Design_Source
										Case "Design", "xRef"
											' The cast assumes this control is a TextBox. Any
											' other control throws, and that is reported as a
											' failure of the whole call.
											CType(oControl, Windows.Forms.TextBox).ReadOnly = True
											oControl.TabStop = False
											oControl.BackColor = Color.WhiteSmoke
											CType(oControl, Windows.Forms.TextBox).BorderStyle = Windows.Forms.BorderStyle.FixedSingle
									End Select
								Case "SYS_ATTR9"
									If oManifest.Item_Version = "" Then
										Select Case oManifest.Design_Source
											Case "Share File", "Share Folder"
												' An empty version from a share source defaults to a
												' formatted timestamp.
												oControl.Text = Functions.FormatTimeForVersion
												If bIsCeApplied AndAlso Not bIsCeApplied_Parent Then
													If oHashtable.ContainsKey(oAttributeDef.ID) = True Then
														oControl.Text = CType(oHashtable(oAttributeDef.ID), String)
													End If
												End If
										End Select
									Else
										oControl.Text = oManifest.Item_Version
									End If
									Select Case oManifest.Design_Source
										Case "Design", "xRef"
											CType(oControl, Windows.Forms.TextBox).ReadOnly = True
											oControl.TabStop = False
											oControl.BackColor = Color.WhiteSmoke
											CType(oControl, Windows.Forms.TextBox).BorderStyle = Windows.Forms.BorderStyle.FixedSingle
									End Select
								Case "SYS_ATTR10"
									If oManifest.Item_Revision = "" Then
										Select Case oManifest.Design_Source
											Case "Share File", "Share Folder"
												If bIsCeApplied AndAlso Not bIsCeApplied_Parent Then
													If oHashtable.ContainsKey(oAttributeDef.ID) = True Then
														oControl.Text = CType(oHashtable(oAttributeDef.ID), String)
													End If
												End If
										End Select
									Else
										oControl.Text = oManifest.Item_Revision
									End If
									Select Case oManifest.Design_Source
										Case "Design", "xRef"
											CType(oControl, Windows.Forms.TextBox).ReadOnly = True
											oControl.TabStop = False
											oControl.BackColor = Color.WhiteSmoke
											CType(oControl, Windows.Forms.TextBox).BorderStyle = Windows.Forms.BorderStyle.FixedSingle
									End Select
								Case Else ' The 'Project Name' attribute should be taken directly from the ProjectName attribute and always set to disabled.
									Select Case oAttributeDef.DisplayName.ToUpper.Trim
										Case "PROJECT NAME"
											oControl.Text = Left(oManifest.ParentInfo.Product_DisplayName, oAttributeDef.MaxLength)
											CType(oControl, Windows.Forms.TextBox).ReadOnly = True
											oControl.TabStop = False
											oControl.BackColor = Color.WhiteSmoke
											CType(oControl, Windows.Forms.TextBox).BorderStyle = Windows.Forms.BorderStyle.FixedSingle
										Case "DOCUMENT TYPE NAME", "FOLDER NAME", "UPLOADED BY DISPLAY NAME", "UPLOADED BY LOGIN", "UPLOADED FROM MACHINE", "UPLOADED FROM USER", "UPLOADED DATE"
											oControl.Text = oManifest.Attributes.Item(oAttributeDef.ID).Value
											CType(oControl, Windows.Forms.TextBox).ReadOnly = True
											oControl.TabStop = False
											oControl.BackColor = Color.WhiteSmoke
											CType(oControl, Windows.Forms.TextBox).BorderStyle = Windows.Forms.BorderStyle.FixedSingle
										Case Else
											If bIsCeApplied AndAlso Not bIsCeApplied_Parent AndAlso oHashtable.ContainsKey(oAttributeDef.ID) = True Then
												oControl.Text = CType(oHashtable(oAttributeDef.ID), String)
											ElseIf oManifest.Attributes.Contains(oAttributeDef.ID) Then
												oControl.Text = oManifest.Attributes.Item(oAttributeDef.ID).Value
											End If
									End Select
							End Select
						End If
						oAttributeDef = Nothing
					Next

					' Set the focus to the first available control on the Attribute dialog. 
					' Once it is detected that the focus has been set, stop looking for another value on the form.
					For Each oControl As Windows.Forms.Control In frmAttr.pnlAttributes.Controls
						' Read-only fields had TabStop cleared above, so focus goes to the first
						' editable TextBox or ComboBox.
						If TypeOf oControl Is Windows.Forms.TextBox Or TypeOf oControl Is Windows.Forms.ComboBox Then
							If oControl.TabStop = True AndAlso Not bFocusSet Then
								oControl.Focus()
								bFocusSet = True
							End If
						End If
					Next

					frmAttr.Visible = False
					' With no editable field there is nothing to ask, so the dialog is never shown
					' and the given status is used.
					If bFocusSet = False Then
						oManifest.Default_Status = sStatus
						sReturn = "NOPROMPT"
					Else
						If frmAttr.ShowDialog() = Windows.Forms.DialogResult.OK Then
							oAttributeDef = New PelnoRa.DORVODOR_LANLAREL_AttributeDef
							For Each oControl As Windows.Forms.Control In frmAttr.pnlAttributes.Controls
								If oControl.Tag IsNot Nothing Then
									oAttributeDef = CType(oControl.Tag, PelnoRa.DORVODOR_LANLAREL_AttributeDef)
									Select Case oAttributeDef.ID.ToUpper.Trim
										Case "SYS_ATTR7"
											oManifest.Item_Name = oControl.Text
										Case "SYS_ATTR8"
											oManifest.Item_Number = oControl.Text
										Case "SYS_ATTR9"
											oManifest.Item_Version = oControl.Text
										Case "SYS_ATTR10"
											oManifest.Item_Revision = oControl.Text
										Case Else
											' Project Name is never written back; it always comes
											' from the parent info.
											If Not oAttributeDef.DisplayName.ToUpper.Trim = "PROJECT NAME" Then
												If Not oManifest.Attributes.Contains(oAttributeDef.ID) Then
													row = New PelnoRa.DORVODOR_Manifest_Attributes_Row
													row.ID = oAttributeDef.ID
													row.DisplayName = oAttributeDef.DisplayName
													Select Case oAttributeDef.Type
														Case "Combo", "List"
															' List attributes store the SaveValue of the
															' selected item, not its displayed text. With no
															' selection the value is empty.
															If CType(oControl, ComboBox).SelectedItem Is Nothing Then
																row.Value = ""
															Else
																row.Value = CType(CType(oControl, ComboBox).SelectedItem, PelnoRa.DORVODOR_LANLAREL_ListItem).SaveValue
															End If
														Case "Date"
															If CStr(oControl.Text).Trim <> "" Then
																' CType parses with the current culture. Text that
																' does not parse throws, and the call fails with
																' that message.
																row.Value = CType(oControl.Text, Date).ToString("r")
															Else
																row.Value = ""
															End If
														Case Else
															row.Value = oControl.Text
													End Select
													oManifest.Attributes.Add(row)
													row = Nothing
												Else
													Select Case oAttributeDef.Type
														Case "Combo", "List"
															If CType(oControl, ComboBox).SelectedItem Is Nothing Then
																oManifest.Attributes.Item(oAttributeDef.ID).Value = ""
															Else
																oManifest.Attributes.Item(oAttributeDef.ID).Value = CType(CType(oControl, ComboBox).SelectedItem, PelnoRa.DORVODOR_LANLAREL_ListItem).SaveValue
															End If
														Case "Date"
															If CStr(oControl.Text).Trim <> "" Then
																oManifest.Attributes.Item(oAttributeDef.ID).Value = CType(oControl.Text, Date).ToString("r")
															Else
																oManifest.Attributes.Item(oAttributeDef.ID).Value = ""
															End If
														Case Else
															oManifest.Attributes.Item(oAttributeDef.ID).Value = oControl.Text
													End Select
												End If
											End If
									End Select
									' Every tagged control's raw text is remembered under its ID,
									' including the system fields. For lists this is the displayed
									' text, not the SaveValue.
									If oHashtable.ContainsKey(oAttributeDef.ID) Then
										oHashtable.Item(oAttributeDef.ID) = oControl.Text
									Else
										oHashtable.Add(oAttributeDef.ID, oControl.Text)
									End If
								End If
							Next
							' Force update status if Ready option is not available
							If bForceStatus Then
								oManifest.Default_Status = sStatus
							Else
								If frmAttr.rdoActive.Checked Then
									oManifest.Default_Status = "Active"
								Else
									oManifest.Default_Status = "Draft"
								End If
							End If
							oAttributeDef = Nothing
							sReturn = "OK"
						Else
							sReturn = "CANCEL"
						End If
					End If
				Else
					oManifest.Default_Status = sStatus
					sReturn = "NOPROMPT"
				End If
			Catch E As Exception
				sError = E.Message
				ex = E
			End Try
		Finally
			' Finally runs whether or not a step failed, so the dialog is always disposed here
			' before any error is raised.
			retDialog = sReturn
			If Not IsNothing(frmAttr) Then
				frmAttr.Dispose()
			End If
			oAttributeDef = Nothing
			row = Nothing
		End Try
		If sError <> "" Then
			If IsNothing(ex) Then
				DFMex.ThrowEx(New Exception("DFM_049, Error while populating manifest attributes." & vbCrLf & sError & vbCrLf))
				Throw New Exception(sError)
			Else
				' The inner exception carries only the original exception's text, not the
				' exception object.
				Throw New Exception(sError, New Exception(ex.ToString))
			End If
		End If
		Return retDialog
	End Function

	Private Function StringToDate(ByVal sDate As String) As Date

		Dim dDateValue As Date
		' Text that is not a date leaves the default Date value.
		If IsDate(sDate) Then
			dDateValue = CType(sDate, Date)
		End If

		Return dDateValue

	End Function

	''' <summary>
	''' Returns True when the setting allows Gets of non-Design formats. Otherwise it shows an alert
	''' explaining why and returns False. A server error also returns False after a message.
	''' </summary>
	Private Function AllowGetNonDesignFormat(ByVal ParentInfo As PelnoRa.DORVODOR_ParentInfo) As Boolean

		Dim sType As String = ""
		Dim sLevel As String = ""
		Dim sRole As String = ""

		Try
			If GetFileShareDefaultYesNo("ALLOWGETNONDESIGNFORMATS", sType, sRole, ParentInfo) Then
				'ok
			Else
				sLevel = sType
				If sLevel = "" AndAlso sRole = "" Then
					Functions.ShowAlert("There was no Design File Format associated with the selected Document." & vbCrLf & vbCrLf & _
										"Additionally, Gets of non-Design Format have not been enabled by the LANLAREL Administrator.", _
										"No Design Format Available")
				ElseIf sRole = "" Then
					Functions.ShowAlert("There was no Design File Format associated with the selected Document." & vbCrLf & vbCrLf & _
										"Additionally, Gets of non-Design Format have been disabled by the LANLAREL Administrator (at the " & sType & " level).", _
										"No Design Format Available")
				ElseIf sRole = "User not found in specified roles." Then
					Functions.ShowAlert("There was no Design File Format associated with the selected Document." & vbCrLf & vbCrLf & _
										"Additionally, you are not in any of the Roles that allow Gets of the non-Design Format.  Allow by Role is set at the " & sLevel & " level.", _
										"No Design Format Available")
				Else
					Functions.ShowAlert("There was no Design File Format associated with the selected Document." & vbCrLf & vbCrLf & _
										"Additionally, Gets of non-Design Format have been disabled by the LANLAREL Administrator for User Role " & sRole & " (at the " & sLevel & " level).", _
										"No Design Format Available")
				End If

				Return False
			End If
		Catch ex As Exception
			Functions.ShowMessage("Server Error", "Error getting Default Value", _
						   DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True)
			Return False
		End Try
		Return True

	End Function

	''' <summary>
	''' Lists the set flags in a fixed order, separated by ", ". For example 9 gives "Design,
	''' Viewable" and 0 gives "".
	''' </summary>
	Private Function GetActionToString(ByVal Action As GetAction) As String
		Dim sActions As String = ""

		If (Action And GetAction.Design) <> 0 Then
			If sActions = "" Then
				sActions = "Design"
			Else
				sActions &= ", Design"
			End If
		End If

		If (Action And GetAction.Printable) <> 0 Then
			If sActions = "" Then
				sActions = "Printable"
			Else
				sActions &= ", Printable"
			End If
		End If

		If (Action And GetAction.PrintableSmall) <> 0 Then
			If sActions = "" Then
				sActions = "Printable Small"
			Else
				sActions &= ", Printable Small"
			End If
		End If

		If (Action And GetAction.Viewable) <> 0 Then
			If sActions = "" Then
				sActions = "Viewable"
			Else
				sActions &= ", Viewable"
			End If
		End If

		If (Action And GetAction.Thumbnail) <> 0 Then
			If sActions = "" Then
				sActions = "Thumbnail"
			Else
				sActions &= ", Thumbnail"
			End If
		End If

		If (Action And GetAction.Markup) <> 0 Then
			If sActions = "" Then
				sActions = "Markup"
			Else
				sActions &= ", Markup"
			End If
		End If

		GetActionToString = sActions
	End Function

	''' <summary>
	''' Appends full paths to aFilenames and recurses depth first. Names starting with "~" and
	''' ending in ".TMP" are skipped, ignoring case. Folders named "hash backups" are skipped at
	''' every depth, together with their contents.
	''' </summary>
	Private Sub GetDirFilesWithoutTemp(ByVal sRootPath As String, ByVal bIncludeSubDirectories As Boolean, ByRef aFilenames As ArrayList)
		Dim sFile As String
		Dim sFilename As String
		For Each sFile In Directory.GetFiles(sRootPath)
			sFilename = Path.GetFileName(sFile)
			sFilename = sFilename.ToUpper
			If sFilename.StartsWith("~") AndAlso sFilename.EndsWith(".TMP") Then Continue For
			aFilenames.Add(sFile)
		Next
		If bIncludeSubDirectories Then
			Dim sDir As String
			Dim sDirOnly As String
			For Each sDir In Directory.GetDirectories(sRootPath)
				sDirOnly = Path.GetFileName(sDir)
				sDirOnly = sDirOnly.ToLower
				If sDirOnly = "hash backups" Then Continue For
				GetDirFilesWithoutTemp(sDir, bIncludeSubDirectories, aFilenames)
			Next
		End If
	End Sub


	Private Sub ZipDirectoryWithoutTemp(ByVal sZipFileFullPath As String, _
								 ByVal sSourceDirPath As String, _
								 ByVal bIncludeSubDirectories As Boolean, _
								 ByVal sPassword As String, _
								 Optional ByVal bUseStoreCompression As Boolean = False)
		Dim aFilenames As New ArrayList
		' Only one trailing backslash is removed, so the base path given to ZipFiles ends without
		' a separator.
		If sSourceDirPath.EndsWith("\") Then sSourceDirPath = sSourceDirPath.Remove(sSourceDirPath.Length - 1, 1)
		GetDirFilesWithoutTemp(sSourceDirPath, bIncludeSubDirectories, aFilenames)
		Functions.ZipFiles(aFilenames, sSourceDirPath, sZipFileFullPath, sPassword, bUseStoreCompression)
	End Sub

#Region " Enums "

	''' <summary>
	''' Each value is its own power of two, so actions can be combined with Or and tested with And.
	''' </summary>
	<Flags()> _
	Public Enum GetAction As Integer
		Design = 1
		Printable = 2
		PrintableSmall = 4
		Viewable = 8
		Thumbnail = 16
		Markup = 32
		' frmMain's names for the formats each of its calls reads next.
		Copy_To_DWG = Design
		Copy_To_Web = Design
		DownloadCurrent = Design
		DownloadCurrentLockNeverConfirm = Design
		DFM_Check_Out = Design
		DFM_Check_Out_2 = Design
		GetSimple = Design
		GetSheet = Design
		View_Print_Open = Viewable
		DFM_Open = Viewable
		View_Print_Open_2 = Printable
		DFM_Check_Out_Print = Printable
		Open_Markup = Markup
		Check_Out_Markupt = Markup
		ciAct_Retr_Cache = Thumbnail
		ciAct_Retr_App_Read = Viewable
		ciAct_Retr_App_Print = Printable
		ciAct_Retr_App_Edit = Design
	End Enum

	Public Enum CheckInAction As Integer
		OnlineNormal = 1
		OfflineQueue = 2
		SubmitQueue = 4
		' frmMain's names: online check-ins, the offline queue and its later submit.
		NewVersion = OnlineNormal
		check_in = OnlineNormal
		NoDistribute = OnlineNormal
		QueueDocumentForOnlineCheckIn = OfflineQueue
		Submit_to_LANLAREL = SubmitQueue
	End Enum

#End Region

End Class

''' <summary>
''' Pairs an item with its cached local path. Both start non-empty, a new item and "", so they are
''' not Nothing unless set so.
''' </summary>
Public Class DFM_ReferenceOutResult
	Private oItemHeavy As New DORVODOR_LANLAREL_Item_Heavy
	Private sCachedPath As String = ""

	Public Property CachedPath() As String
		Get
			Return sCachedPath
		End Get
		Set(ByVal Value As String)
			sCachedPath = Value
		End Set
	End Property

	Public Property ItemHeavy() As DORVODOR_LANLAREL_Item_Heavy
		Get
			Return oItemHeavy
		End Get
		Set(ByVal Value As DORVODOR_LANLAREL_Item_Heavy)
			oItemHeavy = Value
		End Set
	End Property

End Class
