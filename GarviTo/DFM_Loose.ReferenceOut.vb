' Fetches one remote item into the local design folder, choosing which of its formats to get from
' the flag bits in Action, and reports the outcome through a DFM_ReferenceOutResult. It works on
' the shared Tables.Design record in a fixed order. First it clears the record, then reloads any
' local Design.xml, then lays remote metadata over it, then checks the cached design ZIP against
' its stored hash. After that it downloads and unpacks the requested formats, and only then saves
' the design XML and design index and writes audit and access log entries. CachedPath carries the
' result: the literal "CANCEL", a folder, a file, or a "|"-joined list of files.
Imports System.IO

Imports System.Security
Imports System.Security.Cryptography

Imports System.Reflection
Imports System.Diagnostics

Imports DevExpress.XtraEditors

Imports Microsoft.Win32


Partial Public NotInheritable Class DFM_Loose
    Inherits DFMcore.DFM_Core



#Region "Reference"


    ''' <summary>
    ''' Returns Nothing when the item has no ID or the user declines a non-design format. Otherwise
    ''' it returns a result whose ItemHeavy is always filled and whose CachedPath says what was
    ''' fetched. BatchMode suppresses alerts and turns unzip and thumbnail failures into
    ''' ApplicationExceptions.
    ''' </summary>
    Public Function ReferenceOut(ByVal LANLAREL_Item As PelnoRa.DORVODOR_LANLAREL_FolderItem3, ByVal Action As DFM_Loose.GetAction, ByVal BatchMode As Boolean, Optional ByVal HeavyItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = Nothing) As DFM_ReferenceOutResult

        Dim ReturnValue As New DFM_ReferenceOutResult
        ' Starts as an empty array and is later filled by splitting "|"-separated file lists.
        Dim LastGrabbed(-1) As String
        Dim LastGrabbedThumbnail As String = ""
        Dim LastGrabbedFile As String = ""
        Dim StartTick As Integer = Environment.TickCount
        ' Running byte total. The thumbnail's size is added here, the total is also handed to
        ' every DownloadFormat call, and it is reported in the access log entry at the end.
        Dim BytesBeforeAction As Long = 0

        ' This return happens before the wait cursor is set, so there is no cursor to restore on
        ' this path.
        If LANLAREL_Item.ID = "" Then Return Nothing

        Dim tmpOldCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

		Dim IHeavy As PelnoRa.DORVODOR_LANLAREL_Item_Heavy
		' A caller-supplied heavy item is reused only when its ID matches the requested item,
		' which saves a remote details call. A mismatched or missing one is refetched.
		If (Not HeavyItem Is Nothing) AndAlso (HeavyItem.ID = LANLAREL_Item.ID) Then
			IHeavy = HeavyItem
		Else
			IHeavy = Remote.GetItemDetails(LANLAREL_Item.ID)
		End If
' Indents Debug output for the duration of the method; it is set back to 0 just before the normal
' return.
Debug.IndentLevel = 1


		ReturnValue.ItemHeavy = IHeavy

		' Clears whatever the previous item left in the shared record, so any field not reloaded
		' from Design.xml or overwritten below starts empty.
		Tables.Design.ClearAll()
        Tables.Design.Design_ID = ReturnValue.ItemHeavy.ID

		' Loading the saved Design.xml first keeps locally cached values, such as the ZIP list,
		' hashes and extracted file path. The descriptive fields below then overwrite what was
		' loaded with current remote metadata.
		If File.Exists(String.Concat(Tables.Design.DesignPath, "\Design.xml")) Then
			FileOps.LoadDesignXML(ReturnValue.ItemHeavy.ID)
		End If

		With Tables.Design
			.ParentInfo = LANLAREL_Item.ParentInfo
			.Design_Name = ReturnValue.ItemHeavy.DisplayName
			' Each field is copied from the remote record as it stands; only the attribute keys
			' shown here are read.
			.Design_Number = ReturnValue.ItemHeavy.Attributes.Item("SYS_ATTR8").Value
			.Design_Revision = ReturnValue.ItemHeavy.Revision
			.Design_Source = ReturnValue.ItemHeavy.SourceType
			.Design_Status = ReturnValue.ItemHeavy.Status
			.Design_Type = ReturnValue.ItemHeavy.SourceApplication
			.Design_Version = ReturnValue.ItemHeavy.Version

			.Previous_Version_ID = ReturnValue.ItemHeavy.PreviousVersionId
			.Next_Version_ID = ReturnValue.ItemHeavy.NextVersionId

			.Source_Item_ID = ReturnValue.ItemHeavy.SourceItemId

			.UnderChangeStatus = ReturnValue.ItemHeavy.UnderChangeStatus


			' These per-format attributes come from the default design format and are read only
			' when the item names one. Otherwise these fields keep whatever Design.xml supplied,
			' or stay empty after ClearAll.
			If LANLAREL_Item.DefaultDesignFormatID <> "" Then
				.Application_Comments = ReturnValue.ItemHeavy.Formats.Item(LANLAREL_Item.DefaultDesignFormatID).Attributes.Item("SYS_ATTR111").Value
				.Approved_By = ReturnValue.ItemHeavy.Formats.Item(LANLAREL_Item.DefaultDesignFormatID).Attributes.Item("SYS_ATTR107").Value
				.Approved_Date = StringToDate(ReturnValue.ItemHeavy.Formats.Item(LANLAREL_Item.DefaultDesignFormatID).Attributes.Item("SYS_ATTR108").Value)
				.Design_Comments = ReturnValue.ItemHeavy.Formats.Item(LANLAREL_Item.DefaultDesignFormatID).Attributes.Item("SYS_ATTR110").Value
				.Design_Contact = ReturnValue.ItemHeavy.Formats.Item(LANLAREL_Item.DefaultDesignFormatID).Attributes.Item("SYS_ATTR103").Value
				.Estimated_Completion_Date = StringToDate(ReturnValue.ItemHeavy.Formats.Item(LANLAREL_Item.DefaultDesignFormatID).Attributes.Item("SYS_ATTR104").Value)
				.Revised_By = ReturnValue.ItemHeavy.Formats.Item(LANLAREL_Item.DefaultDesignFormatID).Attributes.Item("SYS_ATTR105").Value
				.Revised_Date = StringToDate(ReturnValue.ItemHeavy.Formats.Item(LANLAREL_Item.DefaultDesignFormatID).Attributes.Item("SYS_ATTR106").Value)
			End If

			' DesignFormatZip and DesignFormatZipHASH are parallel "|"-separated lists, and only
			' the first entry is checked. For example, with "a.zip|b.txt" and "h1|h2", the file
			' DesignPath\a.zip must hash to h1. Clearing both fields on a mismatch or a missing
			' file makes DownloadFormat fetch again instead of trusting a stale cache.
			If .DesignFormatZip <> "" Then
				'check for file revisions, if cached ZIP doesn't match format revision then do not want to use cached ZIP
				LastGrabbed = Split(.DesignFormatZip, "|")
				Dim sCachedZip As String = String.Concat(Tables.Design.DesignPath, "\", LastGrabbed(0).Trim)
				If File.Exists(sCachedZip) Then
					Dim tmpHash() As String = Split(.DesignFormatZipHASH, "|")
					If DFMcore.DFM_Core.Functions.GetFileHash(sCachedZip) = tmpHash(0) Then
					Else
						.DesignFormatZip = ""
						.DesignFormatZipHASH = ""
					End If
				Else
					'can't find ZIP, set to nothing so that next time thru we will attempt to go back to source & re-download (rather than get stuck forever)
					.DesignFormatZip = ""
					.DesignFormatZipHASH = ""
				End If
			End If

        End With

        ' Downloads, unzipping and backups below all write into this folder, so it must exist
        ' first.
        Dim FI_Temp As New DirectoryInfo(Tables.Design.DesignPath)
        If FI_Temp.Exists = False Then FI_Temp.Create()

        'STEP 1: Download the Design Source
        If ((Action And GetAction.Design) = GetAction.Design) Then
            ' The item has formats but no default design format, so the Design request can only be
            ' satisfied by switching to a viewable or printable format. The user must allow that
            ' or the method returns Nothing.
            If IHeavy.DefaultDesignFormatId = "" AndAlso IHeavy.Formats.Count > 0 Then
                'No Design Format AND have at least one Format
                'Query User to Select a Format
                If Me.AllowGetNonDesignFormat(LANLAREL_Item.ParentInfo) = False Then
                    Return Nothing
                End If


                ' The chooser is shown only when there are several formats and the caller has not
                ' already asked for Printable or Viewable. It lists only the formats that are the
                ' item's default viewable or default printable format, so a format that is both
                ' appears twice.
                If IHeavy.Formats.Count > 1 AndAlso ((Action And GetAction.Printable) <> GetAction.Printable AndAlso (Action And GetAction.Viewable) <> GetAction.Viewable) Then
                    ' The dialog is disposed on both exits: on cancel just before returning, and
                    ' after the whole block otherwise.
                    Dim FormatChoice As New DFMcore.dlgListChooser()

                    With FormatChoice
                        .Text = "Formats for " & IHeavy.DisplayName
                        .lblListTitle.Text = "Select a Format to Get"
                        For Each tmpFormat As PelnoRa.DORVODOR_LANLAREL_Format In IHeavy.Formats
                            If IHeavy.DefaultViewableFormatId = tmpFormat.ID Then .lstList.Items.Add(tmpFormat)
                            If IHeavy.DefaultPrintableFormatId = tmpFormat.ID Then .lstList.Items.Add(tmpFormat)
                        Next

                    End With
                    ' An empty list means none of the formats is a default viewable or printable
                    ' format. Nothing can be offered, so the result is marked "CANCEL", with an
                    ' alert only when not in batch mode.
                    If FormatChoice.lstList.Items.Count > 0 Then
                        If FormatChoice.ShowDialog() <> DialogResult.OK Then
                            FormatChoice.Dispose()
                            Return Nothing
                        Else
                            ' These two checks are independent, so a chosen format that is both
                            ' the viewable and the printable default sets both flags. The Design
                            ' bit is cleared so later steps fetch the chosen format instead.
                            If CType(FormatChoice.lstList.SelectedItem, PelnoRa.DORVODOR_LANLAREL_Format).ID = IHeavy.DefaultViewableFormatId Then
                                Action = (Action And Not GetAction.Design)
                                Action = Action Or GetAction.Viewable
                            End If
                            If CType(FormatChoice.lstList.SelectedItem, PelnoRa.DORVODOR_LANLAREL_Format).ID = IHeavy.DefaultPrintableFormatId Then
                                Action = (Action And Not GetAction.Design)
                                Action = Action Or GetAction.Printable
                            End If
                        End If
                    Else
                        If BatchMode = False Then DFMcore.DFM_Core.Functions.ShowAlert("This document, " & IHeavy.DisplayName & ", does not have a Design, Printable, or Viewable format.", "GarraRio", "OK", "", "", 1, 0, False)
                        ReturnValue.CachedPath = "CANCEL"
                    End If
                    FormatChoice.Dispose()

                ElseIf IHeavy.Formats.Count = 1 AndAlso (IHeavy.Formats.Row(1).ID = IHeavy.DefaultViewableFormatId Or IHeavy.Formats.Row(1).ID = IHeavy.DefaultPrintableFormatId) Then
                    If IHeavy.Formats.Row(1).ID = IHeavy.DefaultViewableFormatId Then
                        Action = (Action And Not GetAction.Design)
                        Action = Action Or GetAction.Viewable
                    ElseIf IHeavy.Formats.Row(1).ID = IHeavy.DefaultPrintableFormatId Then
                        Action = (Action And Not GetAction.Design)
                        Action = Action Or GetAction.Printable
                    End If
                ElseIf IHeavy.Formats.Count = 1 Then
                    'IHeavy.Formats.Count=1 and its NOT the Viewable or Printable Format either)
                    If BatchMode = False Then DFMcore.DFM_Core.Functions.ShowAlert("This document, " & IHeavy.DisplayName & ", does not have a Design, Printable, or Viewable format.", "GarraRio", "OK", "", "", 1, 0, False)
                    ReturnValue.CachedPath = "CANCEL"
                End If
            End If
            ' In the branch above DefaultDesignFormatId is empty, so this block runs only for
            ' items that do have a design format.
            If IHeavy.DefaultDesignFormatId <> "" Then
                ' On success DownloadFormat leaves DesignFormatZip holding the "|"-separated names
                ' of the fetched files, which are split next. CachedPath is first set to the
                ' folder and is narrowed to the extracted file if a ZIP is unpacked.
                If Me.DownloadFormat(IHeavy.DefaultDesignFormatId, IHeavy, "Download Design Format for " & IHeavy.DisplayName, Tables.Design.DesignFormatZip, Tables.Design.DesignFormatZipHASH, LastGrabbedFile, BytesBeforeAction, BatchMode) = True Then
                    ReturnValue.CachedPath = Tables.Design.DesignPath
                    LastGrabbed = Split(Tables.Design.DesignFormatZip, "|")
                    ' Only entries ending in .ZIP, compared case-insensitively, are unpacked;
                    ' other files stay as downloaded.
                    For I As Integer = 0 To UBound(LastGrabbed)
                        Dim FI_Temp2 As New FileInfo(String.Concat(Tables.Design.DesignPath, "\", LastGrabbed(I).Trim))
                        If FI_Temp2.Extension.ToUpper() = ".ZIP" Then
                            Try
                                Dim SingleFileName As String = ""
                                'Wrapped in Try/Catch because this next line failed sometime around 5.2.4.0 for some hard to repro reason
                                'and I didn't want to risk overall design failure based on inability to uncompress for single files
                                'Therefore we  will just assume SingleFileName = IHeavy.DisplayName then
                                SingleFileName = ReturnValue.ItemHeavy.Formats.Item(ReturnValue.ItemHeavy.DefaultDesignFormatId).Attributes.Item("SYS_ATTR172").Value.Trim()
                                ' An empty file-name attribute falls back to the item's display
                                ' name as the expected extracted file name.
                                If SingleFileName = "" Then SingleFileName = ReturnValue.ItemHeavy.DisplayName   ' For Backwards Compatibility.
                                Dim FI_SingleFile As New FileInfo(Path.Combine(Tables.Design.DesignPath, SingleFileName))
                                If FI_SingleFile.Exists Then
                                    ' A stored hash equal to the hash on disk means the extracted
                                    ' copy is still the one recorded last time, so unzipping is
                                    ' skipped. A different hash means the local copy has changed
                                    ' and is backed up before being replaced.
                                    If Tables.Design.DesignFormatFullPathHASH = DFMcore.DFM_Core.Functions.GetFileHash(FI_SingleFile.FullName) Then
                                        'Zipped File Revision equals Copy of UnZipped File (on disk) - No need to UnZip or Copy Current Version
                                    Else
                                        'AKA: RELEASE to allow readwrite, overwriteable.
                                        FI_SingleFile.Attributes = FI_SingleFile.Attributes And Not FileAttributes.ReadOnly

										' The backup folder is created on demand inside the design
										' folder.
										If Not Directory.Exists(DFMcore.DFM_Core.Functions.CombinePath(Tables.Design.DesignPath, "HASH Backups", "", "", "", "", "", "")) Then
											Directory.CreateDirectory(DFMcore.DFM_Core.Functions.CombinePath(Tables.Design.DesignPath, "HASH Backups", "", "", "", "", "", ""))
										End If
                                        ' The backup name puts Now.ToOADate() between the base
                                        ' name and the extension, so repeated backups do not
                                        ' collide. For example, Plan.txt at OA date 45000.5
                                        ' becomes Plan45000.5.txt.
                                        FI_SingleFile.CopyTo(DFMcore.DFM_Core.Functions.CombinePath(Tables.Design.DesignPath, "HASH Backups", String.Concat(FI_SingleFile.Name.Substring(0, FI_SingleFile.Name.LastIndexOf(".")), CType(Now.ToOADate(), String), FI_SingleFile.Extension), "", "", "", "", ""))
                                        LogLocal(String.Concat(FI_SingleFile.Name, " copied to 'HASH Backups' to avoid overwrite. [Backup-UnZip]"))
                                        ' The read-only flag is cleared again right before Delete,
                                        ' because deleting a read-only file fails.
                                        FI_SingleFile.Attributes = FI_SingleFile.Attributes And Not FileAttributes.ReadOnly
                                        FI_SingleFile.Delete()

                                        'OVERWRITE!! AKA change the attribute too
										DFMcore.DFM_Core.Functions.UnZip(FI_Temp2.FullName, Tables.Design.DesignPath, "")
                                        ' A fresh FileInfo is needed because the old one describes
                                        ' the deleted file.
                                        FI_SingleFile = New FileInfo(Path.Combine(Tables.Design.DesignPath, SingleFileName))
                                    End If
                                    If FI_SingleFile.Exists Then
                                        ' The extracted file is marked read-only and its hash
                                        ' recorded, so the next run can tell at the hash check
                                        ' above whether it was changed locally.
                                        FI_SingleFile.Attributes = FI_SingleFile.Attributes Or FileAttributes.ReadOnly
                                        Tables.Design.DesignFormatFullPath = FI_SingleFile.FullName
                                        Tables.Design.DesignFormatFullPathHASH = DFMcore.DFM_Core.Functions.GetFileHash(FI_SingleFile.FullName)
                                    End If
                                Else
                                    ' No extracted copy exists yet, so the archive is unpacked
                                    ' directly with no backup.
                                    DFMcore.DFM_Core.Functions.UnZip(FI_Temp2.FullName, Tables.Design.DesignPath, "")
                                    FI_SingleFile = New FileInfo(Path.Combine(Tables.Design.DesignPath, SingleFileName))
                                    If FI_SingleFile.Exists Then
                                        FI_SingleFile.Attributes = FI_SingleFile.Attributes Or FileAttributes.ReadOnly
                                        Tables.Design.DesignFormatFullPath = FI_SingleFile.FullName
                                        Tables.Design.DesignFormatFullPathHASH = DFMcore.DFM_Core.Functions.GetFileHash(FI_SingleFile.FullName)
                                    End If
                                End If
                                FI_SingleFile = Nothing
                                ' If the expected file was not found after unzipping,
                                ' DesignFormatFullPath keeps its earlier value, either from
                                ' Design.xml or empty.
                                ReturnValue.CachedPath = Tables.Design.DesignFormatFullPath
                            Catch ex As Exception
                                ' In batch mode the failure aborts the whole call. Interactively
                                ' the error is shown and the loop continues, leaving CachedPath as
                                ' the folder.
                                If BatchMode = True Then
                                    Throw New ApplicationException(String.Concat("Cannot Uncompress Document ", IHeavy.DisplayName, vbCrLf, DFMex.FormatMessage(ex.Message)), ex)
                                Else
                                    DFMcore.DFM_Core.Functions.ShowMessage("Reference Out Error", "Cannot Uncompress Document " & IHeavy.DisplayName, DFMex.FormatMessage(ex.Message), Now.ToString() & vbCrLf & ex.ToString, True, 0, True)
                                End If
                            End Try
                        End If
                    Next
                Else
                    ' A failed design download marks the whole result cancelled.
                    ReturnValue.CachedPath = "CANCEL"
                End If
            End If
        End If


        'STEP 1.05 Download the THUMBNAIL (Can be multiple but Set for Now)
        If ((Action And GetAction.Thumbnail) = GetAction.Thumbnail) AndAlso LANLAREL_Item.DefaultThumbnailFileID.Trim() <> "" AndAlso Remote.FunctionalityExists("AddLANLARELFileToDownloadQueue") Then

            ' The remote call returns the thumbnail's file name, or an empty string, which skips
            ' the download below.
            Try
                LastGrabbedThumbnail = Remote.AddLANLARELFileToDownloadQueue(LANLAREL_Item.DefaultThumbnailFileID.Trim())
            Catch ex As Exception
                If BatchMode = True Then
                    Throw New ApplicationException(String.Concat("Cannot Download Thumbnail for Document ", LANLAREL_Item.DisplayName, vbCrLf, DFMex.FormatMessage(String.Concat(ex.Message, vbCrLf & vbCrLf & "ThumbnailFileID=", LANLAREL_Item.DefaultThumbnailFileID.Trim()))), ex)
                Else
                    DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Download Thumbnail for Document " & LANLAREL_Item.DisplayName, DFMex.FormatMessage(String.Concat(ex.Message, vbCrLf & vbCrLf & "ThumbnailFileID=", LANLAREL_Item.DefaultThumbnailFileID.Trim())), Now.ToString() & vbCrLf & ex.ToString, True, 0, True)
                End If
                ' A thumbnail failure cancels the result, but execution continues into the later
                ' steps.
                ReturnValue.CachedPath = "CANCEL"
            End Try
            If LastGrabbedThumbnail <> "" Then
                ' An existing local thumbnail is reused when its hash matches the remote hash;
                ' only a missing or different file is downloaded.
                If File.Exists(Tables.Design.DesignPath & "\" & LastGrabbedThumbnail.Trim()) AndAlso Remote.GetRemoteFileHash(LastGrabbedThumbnail) = DFMcore.DFM_Core.Functions.GetFileHash(Tables.Design.DesignPath & "\" & LastGrabbedThumbnail.Trim()) Then
                    Tables.Design.Thumbnail_FileName = LastGrabbedThumbnail.Trim()
                Else
                    Dim FileDownloadResult As Boolean
                    FileDownloadResult = Remote.FileDownload(Tables.Design.DesignPath & "\" & LastGrabbedThumbnail.Trim(), "Remote Download", "Download Thumbnail for " & IHeavy.DisplayName, False, False, True, "")
                    If FileDownloadResult = True Then
                        Tables.Design.Thumbnail_FileName = LastGrabbedThumbnail.Trim()
                        Dim FI_Temp2 As New FileInfo(Tables.Design.DesignPath & "\" & LastGrabbedThumbnail.Trim())
                        ' Only freshly downloaded thumbnails add to the byte total; reused ones do
                        ' not.
                        BytesBeforeAction += FI_Temp2.Length
                        FI_Temp2 = Nothing
                    End If
                End If
            End If

            End If


        'STEP 1.1: Download the Printable
        If ((Action And GetAction.Printable) = GetAction.Printable Or (Action And GetAction.PrintableSmall) = GetAction.PrintableSmall) AndAlso ReturnValue.ItemHeavy.DefaultPrintableFormatId.Trim() <> "" Then
            ' Either printable flag triggers the download. The path is appended only when Design
            ' was not requested, because then CachedPath must keep pointing at the design.
            If Me.DownloadFormat(IHeavy.DefaultPrintableFormatId, IHeavy, "Download Printable for " & IHeavy.DisplayName, Tables.Design.PrintableFormat, Tables.Design.PrintableFormatHASH, LastGrabbedFile, BytesBeforeAction, BatchMode = True) = True Then
                If ((Action And GetAction.Design) <> GetAction.Design) AndAlso ReturnValue.CachedPath <> "CANCEL" Then
                    ' Adds a "|" separator before appending, unless CachedPath is empty or already
                    ' ends with one. For example, "" becomes "p.pdf", and then a viewable "v.xps"
                    ' makes it "p.pdf|v.xps".
                    If ReturnValue.CachedPath <> "" AndAlso ReturnValue.CachedPath.EndsWith("|") = False Then
                        ReturnValue.CachedPath &= "|"
                    End If
                    ReturnValue.CachedPath &= LastGrabbedFile
                End If
            Else
                ' A failure replaces anything gathered so far with "CANCEL". Later steps then stop
                ' appending because they check for "CANCEL" first.
                ReturnValue.CachedPath = "CANCEL"
            End If
        End If


        'STEP 1.2: Download the Viewable (in the same manner, with the same restrictions, as the Printable format above - i.e. ignore the 'Status' check & 'Contractor Hidden' check for now)
        If ((Action And GetAction.Viewable) = GetAction.Viewable) AndAlso IHeavy.DefaultViewableFormatId <> "" Then
            ' Follows the same append-or-cancel rules as the printable step.
            If Me.DownloadFormat(IHeavy.DefaultViewableFormatId, IHeavy, "Download Viewable for " & IHeavy.DisplayName, Tables.Design.ViewableFormat, Tables.Design.ViewableFormatHASH, LastGrabbedFile, BytesBeforeAction, BatchMode) = True Then
                If ((Action And GetAction.Design) <> GetAction.Design) AndAlso ReturnValue.CachedPath <> "CANCEL" Then
                    If ReturnValue.CachedPath <> "" AndAlso ReturnValue.CachedPath.EndsWith("|") = False Then
                        ReturnValue.CachedPath &= "|"
                    End If
                    ReturnValue.CachedPath &= LastGrabbedFile
                End If
            Else
                ReturnValue.CachedPath = "CANCEL"
            End If
        End If


        'STEP 1.4: Download the Markup format for editing by the calling application.
        If (Action And GetAction.Markup) = GetAction.Markup AndAlso LANLAREL_Item.DefaultMarkupFormatID <> "" Then
            ' The markup format ID comes from the folder item rather than the heavy item; the
            ' append and cancel rules match the steps above.
            If Me.DownloadFormat(LANLAREL_Item.DefaultMarkupFormatID, IHeavy, "Download Markup for " & IHeavy.DisplayName, Tables.Design.MarkupFormat, Tables.Design.MarkupFormatHASH, LastGrabbedFile, BytesBeforeAction, BatchMode = True) = True Then
                If ((Action And GetAction.Design) <> GetAction.Design) AndAlso ReturnValue.CachedPath <> "CANCEL" Then
                    If ReturnValue.CachedPath <> "" AndAlso ReturnValue.CachedPath.EndsWith("|") = False Then
                        ReturnValue.CachedPath &= "|"
                    End If
                    ReturnValue.CachedPath &= LastGrabbedFile
                End If
            Else
                ReturnValue.CachedPath = "CANCEL"
            End If

        End If


        ' The design XML and index are saved and log entries written only when no step cancelled.
        If ReturnValue.CachedPath <> "CANCEL" Then

            ' Saving the design XML and index is skipped for one specific SourceApplication value.
            If LANLAREL_Item.SourceApplication <> "AutoCAD" Then
                FileOps.SaveDesignXML()

                ' A return of "Delete" causes the index to be loaded a second time; no other
                ' return value is acted on.
                If LoadDesignIndexHelper() = "Delete" Then LoadDesignIndexHelper()
                ' Removing before adding replaces the document entry, so an item that is fetched
                ' again never appears twice in the index.
                If Tables.DesignIndex.Documents.Contains(Tables.Design.Design_ID) Then
                    Tables.DesignIndex.Documents.Remove(Tables.Design.Design_ID)
                End If
                Tables.DesignIndex.Documents.Add(Tables.Design)

                ' When the server supports the where-used query, every folder link for this design
                ' is dropped and rebuilt from the server's list, so stale links disappear.
                ' Otherwise only the parent folder link is added if missing, and other links are
                ' kept.
                If Remote.FunctionalityExists("GetItemWhereUsed2") Then
                    Tables.DesignIndex.FolderContents.Remove(Tables.Design.Design_ID, "")
                    Dim tmpWhereUsed As PelnoRa.DORVODOR_LANLAREL_FolderList = Remote.GetItemWhereUsed2(Tables.Design.Design_ID)
                    For Each f As PelnoRa.DORVODOR_LANLAREL_FolderList_Row In tmpWhereUsed
                        Dim aFContents As New DFMcore.DFM_TablesFolderContentsRow
                        aFContents.ItemID = f.Item_ID
                        aFContents.FolderID = f.ID
                        aFContents.ProductID = f.Product_ID
                        aFContents.DisplayOrder = f.Display_Order
                        Tables.DesignIndex.FolderContents.Add(aFContents)
                        aFContents = Nothing
                    Next
                Else

                    ' A link row needs both a folder and a product ID; without both, nothing is
                    ' added.
                    If Tables.Design.ParentInfo.Folder_ID <> "" AndAlso Tables.Design.ParentInfo.Product_ID <> "" Then
                        If Tables.DesignIndex.FolderContents.Contains(Tables.Design.Design_ID, Tables.Design.ParentInfo.Folder_ID, Tables.Design.ParentInfo.Product_ID) = False Then
                            'Assume that the FolderContents row did not exist OR did not match, so go ahead and add one
                            Dim aFContents As New DFMcore.DFM_TablesFolderContentsRow
                            aFContents.DisplayOrder = LANLAREL_Item.Sequence.ToString()
                            aFContents.FolderID = Tables.Design.ParentInfo.Folder_ID
                            aFContents.ItemID = Tables.Design.Design_ID
                            aFContents.ProductID = Tables.Design.ParentInfo.Product_ID
                            Tables.DesignIndex.FolderContents.Add(aFContents)
                        End If
                    End If
                End If

                ' Saved after the document and folder-link changes so the index file reflects
                ' both.
                FileOps.SaveDesignIndexXML()

            End If

            ' The richest audit-log call the server supports is used. The two extended calls also
            ' record the calling assembly's product name and file version, while the basic call
            ' does not.
            If Remote.FunctionalityExists("CreateAuditLogEntryExtended2") Then
                Dim tmpProjectKey As String = ""
                ' Only the third argument is used here; it receives the project key for the audit
                ' entry.
                Remote.GetLANLARELCreationInfo(Nothing, Nothing, tmpProjectKey)

                ' GetCallingAssembly resolves to the assembly that called ReferenceOut, so the
                ' logged version is the caller's version, not this library's.
                Dim myFVI As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly().Location)
                Remote.CreateAuditLogEntryExtended2(ReturnValue.ItemHeavy.DisplayName & " Referenced Out", ReturnValue.ItemHeavy.DisplayName, "Get", Me.ApplicationName, ReturnValue.ItemHeavy.ID, "Item", tmpProjectKey, "", "", myFVI.ProductName, myFVI.FileVersion)
            ElseIf Remote.FunctionalityExists("CreateAuditLogEntryExtended") Then
                Dim tmpProjectKey As String = ""
                Remote.GetLANLARELCreationInfo(Nothing, Nothing, tmpProjectKey)

                Dim myFVI As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly().Location)
                Remote.CreateAuditLogEntryExtended(ReturnValue.ItemHeavy.DisplayName & " Referenced Out", ReturnValue.ItemHeavy.DisplayName, "Get", Me.ApplicationName, ReturnValue.ItemHeavy.ID, "Item", tmpProjectKey, "", "", myFVI.ProductName, myFVI.FileVersion)
            ElseIf Remote.FunctionalityExists("CreateAuditLogEntry") Then
                Dim tmpProjectKey As String = ""
                Remote.GetLANLARELCreationInfo(Nothing, Nothing, tmpProjectKey)
                Remote.CreateAuditLogEntry(ReturnValue.ItemHeavy.DisplayName & " Referenced Out", ReturnValue.ItemHeavy.DisplayName, "Get", "GarraRio", ReturnValue.ItemHeavy.ID, "Item", tmpProjectKey, "", "")
            End If

            ' The access entry records the action flags as text and the accumulated byte total.
            If Remote.FunctionalityExists("CreateAccessLogEntry") Then Remote.CreateAccessLogEntry(ReturnValue.ItemHeavy.ID, LANLAREL_Item.ParentInfo.Product_ID, 128L, "GarraRio", "DFM Download: " & GetActionToString(Action), BytesBeforeAction)

        End If

        FI_Temp = Nothing

        ' Restores the cursor saved at the start.
        Cursor.Current = tmpOldCursor
Debug.IndentLevel = 0
        Return ReturnValue

    End Function


#End Region


End Class
