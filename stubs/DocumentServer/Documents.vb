' Stands in for the document server (the DORVODOR/LANLAREL server that the client reaches over .NET Remoting).
' Documents: versions, under-change state, the check-in and add-format bundles the client uploads, and the
' download queue that prepares stored files for DownloadChunk.
' In place of the server's renderer, in its plainest form: a document checked in (new or new version) whose
' design file is an image (tif, tiff, png, bmp, gif, jpg) gets that same file as its default printable format.
Imports System.IO.Compression

Friend Module Documents

	Friend ReadOnly Property QueuePath() As String
		Get
			Return Path.Combine(DataPath, "Queue")
		End Get
	End Property

#Region "Reading"

	Friend Function ItemHeavy(ByVal oRow As DataRow) As DORVODOR_LANLAREL_Item_Heavy
		Dim oItem As New DORVODOR_LANLAREL_Item_Heavy
		RemoteCalls.FillItemBase(oItem, oRow)
		oItem.Description = CStr(oRow("Description"))
		oItem.TypeID = CStr(oRow("TypeID"))
		Dim oType As DataRow = FirstRow("ItemTypes", "ID", oItem.TypeID)
		If oType IsNot Nothing Then oItem.ItemTypeName = CStr(oType("DisplayName"))
		oItem.DefaultDesignFormatId = CStr(oRow("DefaultDesignFormatID"))
		oItem.DefaultViewableFormatId = CStr(oRow("DefaultViewableFormatID"))
		oItem.DefaultPrintableFormatId = CStr(oRow("DefaultPrintableFormatID"))
		oItem.DefaultElectronicFormatId = CStr(oRow("DefaultElectronicFormatID"))
		oItem.DefaultMarkupFormatId = CStr(oRow("DefaultMarkupFormatID"))
		oItem.UnderChangeComment = CStr(oRow("UnderChangeComment"))
		Dim oEntity As DataRow = FirstRow("Users", "EntityID", CStr(oRow("UnderChangeEntityID")))
		If oEntity IsNot Nothing Then oItem.UnderChangeEntityName = CStr(oEntity("DisplayName"))
		oItem.EnterDateTime = CStr(oRow("CreateDate"))
		oItem.LastEditDateTime = CStr(oRow("LastEditDate"))
		oItem.HasLinks = Rows("Links", "ChildID", oItem.ID).Count + Rows("Links", "ParentID", oItem.ID).Count > 0
		oItem.HasMarkup = oItem.DefaultMarkupFormatId <> ""
		For Each oAttributeRow As DataRow In Rows("ItemAttributes", "ItemID", oItem.ID)
			Dim oAttribute As New DORVODOR_LANLAREL_Attribute
			oAttribute.ID = CStr(oAttributeRow("AttributeID"))
			oAttribute.Value = CStr(oAttributeRow("Value"))
			Dim oDef As DataRow = FirstRow("AttributeDefs", "ItemTypeID", oItem.TypeID, "ID", oAttribute.ID)
			If oDef IsNot Nothing Then
				oAttribute.DisplayName = CStr(oDef("DisplayName"))
				oAttribute.Type = CStr(oDef("Type"))
				oAttribute.MaxLength = CInt(Val(oDef("MaxLength")))
			End If
			oItem.Attributes.Add(oAttribute)
		Next
		For Each oFormatRow As DataRow In Rows("Formats", "ItemID", oItem.ID)
			Dim oFormat As New DORVODOR_LANLAREL_Format
			oFormat.ID = CStr(oFormatRow("ID"))
			oFormat.DisplayName = CStr(oFormatRow("DisplayName"))
			oFormat.FormatTypeID = CStr(oFormatRow("FormatTypeID"))
			oFormat.FormatTypeName = oFormat.FormatTypeID
			oFormat.Status = "Active"
			oFormat.StatusDisplayName = "Active"
			For Each oAttributeRow As DataRow In Rows("FormatAttributes", "FormatID", oFormat.ID)
				oFormat.Attributes.Add(NewAttribute(CStr(oAttributeRow("AttributeID")), CStr(oAttributeRow("Value"))))
			Next
			For Each oComponentRow As DataRow In Rows("Components", "FormatID", oFormat.ID)
				Dim oFile As DataRow = RowByID("Files", CStr(oComponentRow("FileID")))
				Dim oComponent As New DORVODOR_LANLAREL_Component
				oComponent.ID = CStr(oComponentRow("ID"))
				oComponent.DisplayName = CStr(oComponentRow("DisplayName"))
				oComponent.ComponentTypeName = "File"
				oComponent.Attributes.Add(NewAttribute("DFM_ATTR001", CStr(oFile("OriginalName"))))
				oComponent.Attributes.Add(NewAttribute("DFM_ATTR002", CStr(oFile("Hash"))))
				oComponent.Attributes.Add(NewAttribute("DFM_ATTR003", CStr(oFile("Size"))))
				oComponent.Attributes.Add(NewAttribute("SYS_ATTR112", oFormat.ID))
				oComponent.Attributes.Add(NewAttribute("SYS_ATTR113", oItem.ID))
				oFormat.Components.Add(oComponent)
			Next
			oItem.Formats.Add(oFormat)
		Next
		Return oItem
	End Function

	Private Function NewAttribute(ByVal sID As String, ByVal sValue As String) As DORVODOR_LANLAREL_Attribute
		Dim oAttribute As New DORVODOR_LANLAREL_Attribute
		oAttribute.ID = sID
		oAttribute.Value = sValue
		' the name the client's constants give the code (Format_Attrib_DesignFileName: "Design File Name")
		Dim oConstant As Reflection.FieldInfo = GetType(DORVODOR_Proxy_Constants).GetFields.FirstOrDefault(Function(f) f.Name.Contains("_Attrib_") AndAlso CStr(f.GetValue(Nothing)) = sID)
		oAttribute.DisplayName = If(oConstant Is Nothing, sID, Text.RegularExpressions.Regex.Replace(oConstant.Name.Substring(oConstant.Name.IndexOf("_Attrib_") + 8).Replace("_", " "), "(?<=[a-z])(?=[A-Z])|(?<=[A-Z])(?=[A-Z][a-z])", " "))
		Return oAttribute
	End Function

	''' <summary>Every version of an item, oldest first.</summary>
	Friend Function VersionChain(ByVal oRow As DataRow) As List(Of DataRow)
		Dim oFirst As DataRow = oRow
		Do While CStr(oFirst("PreviousVersionID")) <> ""
			Dim oPrevious As DataRow = FirstRow("Items", "ID", CStr(oFirst("PreviousVersionID")))
			If oPrevious Is Nothing Then Exit Do
			oFirst = oPrevious
		Loop
		Dim oChain As New List(Of DataRow)
		Do Until oFirst Is Nothing OrElse oChain.Contains(oFirst)
			oChain.Add(oFirst)
			oFirst = If(CStr(oFirst("NextVersionID")) = "", Nothing, FirstRow("Items", "ID", CStr(oFirst("NextVersionID"))))
		Loop
		Return oChain
	End Function

	''' <summary>A current item of this owner and type whose key attributes (class "Key" in its type) all
	''' carry the same values.</summary>
	Friend Function DuplicateExists(ByVal sOwnerID As String, ByVal sItemTypeID As String, ByVal oAttributes As DORVODOR_Manifest_Attributes) As Boolean
		Dim oKeys As List(Of DataRow) = Rows("AttributeDefs", "ItemTypeID", sItemTypeID, "Class", "Key")
		If oKeys.Count = 0 OrElse oAttributes Is Nothing Then Return False
		For Each oItem As DataRow In Rows("Items", "OwnerID", sOwnerID, "TypeID", sItemTypeID, "IsCurrent", "True")
			Dim bSame As Boolean = True
			For Each oKey As DataRow In oKeys
				Dim sID As String = CStr(oKey("ID"))
				Dim oStored As DataRow = FirstRow("ItemAttributes", "ItemID", CStr(oItem("ID")), "AttributeID", sID)
				Dim sNew As String = If(oAttributes.Contains(sID), oAttributes.Item(sID).Value, "")
				If oStored Is Nothing OrElse CStr(oStored("Value")) <> sNew Then bSame = False
			Next
			If bSame Then Return True
		Next
		Return False
	End Function

#End Region

#Region "Changing"

	''' <summary>An audit row under the object; a folder's row is written under its project too.</summary>
	Friend Sub Audit(ByVal oUserRow As DataRow, ByVal sObjectID As String, ByVal sAction As String, ByVal sMessage As String, ByVal sComment As String, Optional ByVal sObjectType As String = "Item")
		AddRow("AuditLog", "ID", NewID, "AuditDateTime", NowText, "Message", sMessage, "Comment", sComment, "Action", sAction, "Application", "DocumentServer", _
			"ObjectID", sObjectID, "ObjectType", sObjectType, "EntityID", CStr(oUserRow("EntityID")), "UserName", CStr(oUserRow("UserName")))
		If sObjectType = "Folder" Then Audit(oUserRow, CStr(RowByID("Folders", sObjectID)("ProductID")), sAction, sMessage, sComment, "Project")
	End Sub

	''' <summary>Check out (bUnderChange) or undo it. Answers the design format to download on a check out.</summary>
	Friend Function UnderChange(ByVal oRow As DataRow, ByVal bUnderChange As Boolean, ByVal bAvailable As Boolean, ByVal sComment As String, ByVal oUserRow As DataRow, ByVal sLogComment As String) As String
		Dim sHolder As String = CStr(oRow("UnderChangeEntityID"))
		Dim bHeldByOther As Boolean = CStr(oRow("UnderChangeStatus")) <> "" AndAlso CStr(oRow("UnderChangeStatus")) <> "NotUnderChange" AndAlso sHolder <> CStr(oUserRow("EntityID"))
		If bHeldByOther AndAlso (bUnderChange OrElse Not IsYes(CStr(oUserRow("IsAdmin")))) Then
			Dim oHolder As DataRow = FirstRow("Users", "EntityID", sHolder)
			Throw New ApplicationException("DORVODOR_021, " & CStr(oRow("DisplayName")) & " is under change by " & If(oHolder Is Nothing, sHolder, CStr(oHolder("DisplayName"))) & ": " & CStr(oRow("UnderChangeComment")))
		End If
		If bUnderChange Then
			If Not IsYes(CStr(oRow("IsCurrent"))) Then Throw New ApplicationException("DORVODOR_022, Only the current version of " & CStr(oRow("DisplayName")) & " can be changed.")
			oRow("UnderChangeStatus") = If(bAvailable, "UnderChangeAvailable", "UnderChangeUnavailable")
			oRow("UnderChangeEntityID") = CStr(oUserRow("EntityID"))
			oRow("UnderChangeComment") = sComment
		Else
			oRow("UnderChangeStatus") = "NotUnderChange"
			oRow("UnderChangeEntityID") = ""
			oRow("UnderChangeComment") = ""
		End If
		Audit(oUserRow, CStr(oRow("ID")), If(bUnderChange, "Under Change", "Not Under Change"), sLogComment, sComment)
		Save()
		Return If(bUnderChange, CStr(oRow("DefaultDesignFormatID")), "")
	End Function

	''' <summary>Stores a file in the vault and answers its Files row.</summary>
	Private Function StoreFile(ByVal sFullPath As String, ByVal sOriginalName As String) As DataRow
		Dim sID As String = NewID()
		File.Copy(sFullPath, Path.Combine(VaultPath, sID), True)
		Return AddRow("Files", "ID", sID, "VaultName", sID, "OriginalName", sOriginalName, "Hash", FileHash(sFullPath), "Size", New FileInfo(sFullPath).Length.ToString)
	End Function

	Private Function AddFormat(ByVal sItemID As String, ByVal sFormatType As String, ByVal sDisplayName As String, ByVal oFiles As IEnumerable(Of String), ByVal sFolder As String) As String
		Dim sFormatID As String = NewID()
		AddRow("Formats", "ID", sFormatID, "ItemID", sItemID, "FormatTypeID", sFormatType, "DisplayName", sDisplayName)
		For Each sName As String In oFiles
			Dim sFullPath As String = Path.Combine(sFolder, sName)
			If Not File.Exists(sFullPath) Then Throw New ApplicationException("The bundle lacks " & sName & ".")
			Dim oFile As DataRow = StoreFile(sFullPath, sName)
			AddRow("Components", "ID", NewID, "FormatID", sFormatID, "FileID", CStr(oFile("ID")), "DisplayName", sName)
		Next
		Return sFormatID
	End Function

	''' <summary>Processes an uploaded bundle: a check-in (new item or new version) or an added format.</summary>
	Friend Sub ProcessBundle(ByVal sBundle As String, ByVal oUserRow As DataRow)
		Dim sWork As String = Path.Combine(UploadPath, NewID)
		Directory.CreateDirectory(sWork)
		Try
			ZipFile.ExtractToDirectory(sBundle, sWork)
			If Not File.Exists(Path.Combine(sWork, "Manifest.xml")) Then Throw New ApplicationException("The upload holds no Manifest.xml.")
			Dim oManifest As New DORVODOR_Manifest
			oManifest.LoadManifestXML(sWork)
			If oManifest.AddFormat.FileName <> "" Then
				AddFormatFromManifest(oManifest, sWork, oUserRow)
			Else
				CheckIn(oManifest, sWork, oUserRow)
			End If
			Save()
		Catch
			Data.RejectChanges()
			Throw
		Finally
			Directory.Delete(sWork, True)
		End Try
	End Sub

	Private Sub AddFormatFromManifest(ByVal oManifest As DORVODOR_Manifest, ByVal sWork As String, ByVal oUserRow As DataRow)
		Dim oItem As DataRow = RowByID("Items", oManifest.Design_ID)
		CheckNotHeldByOther(oItem, oUserRow)
		With oManifest.AddFormat
			Dim sFormatID As String = AddFormat(CStr(oItem("ID")), If(.FormatType = "", "Electronic", .FormatType), If(.DisplayName = "", .FileName, .DisplayName), New String() {.FileName}, sWork)
			For i As Integer = 1 To .Attributes.Count
				AddRow("FormatAttributes", "FormatID", sFormatID, "AttributeID", .Attributes.Row(i).ID, "Value", .Attributes.Row(i).Value)
			Next
			If .SetDefaultViewable Then oItem("DefaultViewableFormatID") = sFormatID
			If .SetDefaultPrintable Then oItem("DefaultPrintableFormatID") = sFormatID
			If .SetDefaultElectronic Then oItem("DefaultElectronicFormatID") = sFormatID
			If .SetDefaultMarkUp Then oItem("DefaultMarkupFormatID") = sFormatID
			If .ClearDesignID Then oItem("DefaultDesignFormatID") = ""
			For i As Integer = 1 To oManifest.Attributes.Count
				Dim oAttribute As DataRow = FirstRow("ItemAttributes", "ItemID", CStr(oItem("ID")), "AttributeID", oManifest.Attributes.Row(i).ID)
				If oAttribute Is Nothing Then oAttribute = AddRow("ItemAttributes", "ItemID", CStr(oItem("ID")), "AttributeID", oManifest.Attributes.Row(i).ID)
				oAttribute("Value") = If(oManifest.Attributes.Row(i).Value, "")
			Next
			oItem("LastEditDate") = NowText()
			Audit(oUserRow, CStr(oItem("ID")), "Add Format", .DisplayName & " added", .FileName)
		End With
	End Sub

	Private Sub CheckNotHeldByOther(ByVal oItem As DataRow, ByVal oUserRow As DataRow)
		If CStr(oItem("UnderChangeStatus")) <> "" AndAlso CStr(oItem("UnderChangeStatus")) <> "NotUnderChange" AndAlso CStr(oItem("UnderChangeEntityID")) <> CStr(oUserRow("EntityID")) Then
			Throw New ApplicationException("DORVODOR_021, " & CStr(oItem("DisplayName")) & " is under change by another user.")
		End If
	End Sub

	Private Sub CheckIn(ByVal oManifest As DORVODOR_Manifest, ByVal sWork As String, ByVal oUserRow As DataRow)
		Dim sItemID As String = oManifest.Design_ID
		If sItemID = "" OrElse FirstRow("Items", "ID", sItemID) IsNot Nothing Then Throw New ApplicationException("The check-in needs a new document ID (" & sItemID & ").")
		Dim oFolder As DataRow = RowByID("Folders", oManifest.ParentInfo.Folder_ID)
		Dim oProduct As DataRow = RowByID("Products", CStr(oFolder("ProductID")))
		Dim sInnerZip As String = Path.Combine(sWork, oManifest.Design_FileName)
		If oManifest.Design_FileName = "" OrElse Not File.Exists(sInnerZip) Then Throw New ApplicationException("The upload lacks the design archive " & oManifest.Design_FileName & ".")

		Dim oPrevious As DataRow = Nothing
		Dim iVersion As Integer = 1
		If oManifest.Previous_Version_ID <> "" Then
			oPrevious = RowByID("Items", oManifest.Previous_Version_ID)
			If Not IsYes(CStr(oPrevious("IsCurrent"))) Then Throw New ApplicationException("DORVODOR_022, " & CStr(oPrevious("DisplayName")) & " already has a newer version.")
			CheckNotHeldByOther(oPrevious, oUserRow)
			iVersion = CInt(Val(oPrevious("Version"))) + 1
		End If

		Dim sOriginal As String = oManifest.Original_FileName
		Dim oItem As DataRow = AddRow("Items", "ID", sItemID, "DisplayName", If(oManifest.Item_Name = "", sOriginal, oManifest.Item_Name), "Description", oManifest.Item_Description, _
			"TypeID", oManifest.ParentInfo.Type_ID, "OwnerID", If(oManifest.ParentInfo.Owner_ID = "", CStr(oProduct("OwnerID")), oManifest.ParentInfo.Owner_ID), "ProductID", CStr(oProduct("ID")), _
			"Status", If(oManifest.Default_Status = "", "Active", oManifest.Default_Status), "Version", iVersion.ToString, "Revision", oManifest.Item_Revision, "IsCurrent", "True", _
			"PreviousVersionID", oManifest.Previous_Version_ID, "SourceItemID", oManifest.Source_Item_ID, "SourceApplication", oManifest.Design_Type, "SourceType", oManifest.Design_Source, _
			"UnderChangeStatus", "NotUnderChange", "CreateDate", NowText, "LastEditDate", NowText, "Name", sOriginal, "Number", oManifest.Item_Number)

		' the design format: the inner archive as the client packed it, with the design file's name and hash
		Dim sDesignFormat As String = AddFormat(sItemID, "Design", "Design Format", New String() {oManifest.Design_FileName}, sWork)
		oItem("DefaultDesignFormatID") = sDesignFormat
		Dim sDesignHash As String = ""
		Dim sEntryFolder As String = Path.Combine(sWork, NewID)
		Using oArchive As ZipArchive = ZipFile.OpenRead(sInnerZip)
			Dim oEntry As ZipArchiveEntry = oArchive.Entries.FirstOrDefault(Function(e) e.FullName.Replace("\", "/").TrimStart("/"c) = sOriginal)
			If oEntry IsNot Nothing Then
				Directory.CreateDirectory(sEntryFolder)
				oEntry.ExtractToFile(Path.Combine(sEntryFolder, sOriginal))
				sDesignHash = FileHash(Path.Combine(sEntryFolder, sOriginal))
			End If
		End Using
		Dim aFormatAttributes() As String = { _
			"SYS_ATTR100", oManifest.Transaction_User, "SYS_ATTR101", oManifest.Transaction_Date.ToString, "SYS_ATTR102", oManifest.DORVODOR_Server, _
			"SYS_ATTR103", oManifest.Design_Contact, "SYS_ATTR104", oManifest.Estimated_Completion_Date.ToString, "SYS_ATTR105", oManifest.Revised_By, _
			"SYS_ATTR106", oManifest.Revised_Date.ToString, "SYS_ATTR107", oManifest.Approved_By, "SYS_ATTR108", oManifest.Approved_Date.ToString, _
			"SYS_ATTR109", oManifest.Design_Application, "SYS_ATTR110", oManifest.Design_Comments, "SYS_ATTR111", oManifest.Application_Comments, _
			"SYS_ATTR120", oManifest.Design_Version, "SYS_ATTR121", oManifest.Design_Source, "SYS_ATTR122", oManifest.Design_Type, _
			"SYS_ATTR172", sOriginal, "SYS_ATTR202", sDesignHash}
		For i As Integer = 0 To aFormatAttributes.Length - 2 Step 2
			AddRow("FormatAttributes", "FormatID", sDesignFormat, "AttributeID", aFormatAttributes(i), "Value", aFormatAttributes(i + 1))
		Next

		Dim oViewable As New List(Of String)
		For i As Integer = 1 To oManifest.ViewableFiles.Count
			oViewable.Add(oManifest.ViewableFiles.Row(i).FileName)
		Next
		If oViewable.Count > 0 Then oItem("DefaultViewableFormatID") = AddFormat(sItemID, "Viewable", "Viewable Format", oViewable, sWork)
		Dim oPrintable As New List(Of String)
		For i As Integer = 1 To oManifest.PrintableFiles.Count
			oPrintable.Add(oManifest.PrintableFiles.Row(i).FileName)
		Next
		If oPrintable.Count > 0 Then oItem("DefaultPrintableFormatID") = AddFormat(sItemID, "Printable", "Printable Format", oPrintable, sWork)
		If oPrintable.Count = 0 AndAlso sDesignHash <> "" AndAlso {".tif", ".tiff", ".png", ".bmp", ".gif", ".jpg"}.Contains(Path.GetExtension(sOriginal).ToLower) Then
			oItem("DefaultPrintableFormatID") = AddFormat(sItemID, "Printable", "Printable Format", New String() {sOriginal}, sEntryFolder)
		End If

		For i As Integer = 1 To oManifest.Attributes.Count
			AddRow("ItemAttributes", "ItemID", sItemID, "AttributeID", oManifest.Attributes.Row(i).ID, "Value", oManifest.Attributes.Row(i).Value)
		Next
		If FirstRow("ItemAttributes", "ItemID", sItemID, "AttributeID", "SYS_ATTR8") Is Nothing Then AddRow("ItemAttributes", "ItemID", sItemID, "AttributeID", "SYS_ATTR8", "Value", oManifest.Item_Number)

		For Each oLink As DORVODOR_LANLAREL_LinkInfo In oManifest.Links
			If oLink.RelationShip = "Parent" Then
				AddRow("Links", "ID", NewID, "ChildID", sItemID, "ChildType", "Item", "LinkType", oLink.LinkType, "ParentID", oLink.ObjectId, "ParentType", oLink.ObjectType)
			Else
				AddRow("Links", "ID", NewID, "ChildID", oLink.ObjectId, "ChildType", oLink.ObjectType, "LinkType", oLink.LinkType, "ParentID", sItemID, "ParentType", "Item")
			End If
		Next

		' the new version takes the previous one's places in folders
		If oPrevious IsNot Nothing Then
			oPrevious("IsCurrent") = "False"
			oPrevious("NextVersionID") = sItemID
			oPrevious("UnderChangeStatus") = "NotUnderChange"
			oPrevious("UnderChangeEntityID") = ""
			oPrevious("UnderChangeComment") = ""
			For Each oPlace As DataRow In Rows("FolderItems", "ItemID", CStr(oPrevious("ID")))
				oPlace("ItemID") = sItemID
			Next
		End If
		If FirstRow("FolderItems", "FolderID", CStr(oFolder("ID")), "ItemID", sItemID) Is Nothing Then
			AddRow("FolderItems", "FolderID", CStr(oFolder("ID")), "ItemID", sItemID, "Sequence", (Rows("FolderItems", "FolderID", CStr(oFolder("ID"))).Count + 1).ToString)
		End If
		Audit(oUserRow, sItemID, "Check In", CStr(oItem("DisplayName")) & " version " & iVersion.ToString & " checked in", oManifest.LogComment)
		Audit(oUserRow, CStr(oFolder("ID")), "Check In", CStr(oItem("DisplayName")) & " version " & iVersion.ToString & " checked in", oManifest.LogComment, "Folder")
	End Sub

#End Region

#Region "Download queue"

	''' <summary>Copies a stored file to the queue under the name the client will ask DownloadChunk for.</summary>
	Private Function Enqueue(ByVal oFile As DataRow, ByVal sQueueName As String) As String
		Directory.CreateDirectory(QueuePath)
		File.Copy(Path.Combine(VaultPath, CStr(oFile("VaultName"))), Path.Combine(QueuePath, sQueueName), True)
		Return sQueueName
	End Function

	Friend Function QueueFile(ByVal sFileID As String, ByVal bUseOriginalFileName As Boolean) As String
		Dim oFile As DataRow = RowByID("Files", sFileID)
		Return Enqueue(oFile, If(bUseOriginalFileName, CStr(oFile("OriginalName")), CStr(oFile("ID")) & Path.GetExtension(CStr(oFile("OriginalName")))))
	End Function

	Private Function FormatFiles(ByVal sFormatID As String) As List(Of DataRow)
		RowByID("Formats", sFormatID)
		Dim oFiles As New List(Of DataRow)
		For Each oComponent As DataRow In Rows("Components", "FormatID", sFormatID)
			oFiles.Add(RowByID("Files", CStr(oComponent("FileID"))))
		Next
		Return oFiles
	End Function

	''' <summary>The format's files under their own names, joined with "|" (a design format is its archive).</summary>
	Friend Function QueueFormat(ByVal sFormatID As String) As String
		Return String.Join("|", FormatFiles(sFormatID).Select(Function(f) Enqueue(f, CStr(f("OriginalName")))).ToArray)
	End Function

	Friend Function QueueFormatFiles(ByVal sFormatID As String) As DORVODOR_LANLAREL_QueueFileCollection
		Dim oQueue As New DORVODOR_LANLAREL_QueueFileCollection
		For Each oFile As DataRow In FormatFiles(sFormatID)
			oQueue.Add(CStr(oFile("Hash")), CLng(oFile("Size")), CStr(oFile("OriginalName")), Enqueue(oFile, CStr(oFile("ID")) & "_" & CStr(oFile("OriginalName"))))
		Next
		Return oQueue
	End Function

#End Region

End Module
