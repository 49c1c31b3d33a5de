' Stands in for the document server (the DORVODOR/LANLAREL server that the client reaches over .NET Remoting).
' RemoteCalls serves PelnoRa.IDFS and PelnoRa.ISSA at DORVODOR/DORVODORRemoteCalls.rem, answering from the
' store (Store.vb). Members the client never calls are named NotCalled_*, throw, and FunctionalityExists
' answers False for them.

Friend Class RemoteCalls
	Inherits MarshalByRefObject
	Implements IDFS, ISSA

	Public Overrides Function InitializeLifetimeService() As Object
		' Returning Nothing gives this remoted object a lease that never expires, unlike
		' MarshalByRefObject's default, which returns a time-limited lease; once such a lease runs
		' out without renewal, Remoting disconnects the object and the client's proxy calls fail.
		Return Nothing
	End Function

#Region "Building the answer objects"

	Private Shared Function ProductOfFolder(ByVal oFolderRow As DataRow) As DataRow
		Return RowByID("Products", CStr(oFolderRow("ProductID")))
	End Function

	Private Shared Function MakeParentInfo(ByVal oProduct As DataRow, Optional ByVal oFolderRow As DataRow = Nothing) As DORVODOR_ParentInfo
		Dim oSite As DataRow = Data.Tables("Site").Rows(0)
		Dim oInfo As New DORVODOR_ParentInfo
		oInfo.LANLAREL_ID = CStr(oSite("ID"))
		oInfo.LANLAREL_DisplayName = CStr(oSite("DisplayName"))
		oInfo.Library_ID = CStr(oSite("LibraryID"))
		If oProduct IsNot Nothing Then
			oInfo.Product_ID = CStr(oProduct("ID"))
			oInfo.Product_DisplayName = CStr(oProduct("DisplayName"))
			Dim oOwner As DataRow = FirstRow("Owners", "ID", CStr(oProduct("OwnerID")))
			If oOwner IsNot Nothing Then
				oInfo.Owner_ID = CStr(oOwner("ID"))
				oInfo.Owner_DisplayName = CStr(oOwner("DisplayName"))
				Dim oCompany As DataRow = FirstRow("Companies", "ID", CStr(oOwner("CompanyID")))
				If oCompany IsNot Nothing Then
					oInfo.Company_ID = CStr(oCompany("ID"))
					oInfo.Company_DisplayName = CStr(oCompany("DisplayName"))
				End If
			End If
		End If
		If oFolderRow IsNot Nothing Then
			oInfo.Folder_ID = CStr(oFolderRow("ID"))
			oInfo.Folder_DisplayName = CStr(oFolderRow("DisplayName"))
		End If
		Return oInfo
	End Function

	''' <summary>A folder type's name as the client's constants give it.</summary>
	Private Shared Function FolderTypeName(ByVal iType As Integer) As String
		Select Case iType
			Case DORVODOR_Proxy_Constants.FolderType_RootFolder : Return DORVODOR_Proxy_Constants.FolderType_RootFolderDisplayName
			Case DORVODOR_Proxy_Constants.FolderType_BidPackages : Return DORVODOR_Proxy_Constants.FolderType_BidPackagesDisplayName
			Case DORVODOR_Proxy_Constants.FolderType_BidPackage : Return DORVODOR_Proxy_Constants.FolderType_BidPackageDisplayName
		End Select
		Return DORVODOR_Proxy_Constants.FolderType_DocumentDisplayName
	End Function

	Private Shared Function MakeFolder(ByVal oRow As DataRow) As DORVODOR_LANLAREL_Folder
		Dim oFolder As New DORVODOR_LANLAREL_Folder
		oFolder.ID = CStr(oRow("ID"))
		oFolder.DisplayName = CStr(oRow("DisplayName"))
		oFolder.ParentFolderId = CStr(oRow("ParentFolderID"))
		oFolder.Type = CInt(Val(oRow("Type")))
		oFolder.TypeDisplayName = FolderTypeName(oFolder.Type)
		oFolder.Status = CStr(oRow("Status"))
		oFolder.StatusDisplayName = oFolder.Status
		oFolder.ContentChangeStyle = CStr(oRow("ContentChangeStyle"))
		oFolder.VersionControlType = CStr(oRow("VersionControlType"))
		oFolder.CreateDate = CStr(oRow("CreateDate"))
		oFolder.ReleaseDate = CStr(oRow("ReleaseDate"))
		oFolder.ExpireDate = CStr(oRow("ExpireDate"))
		Dim oProduct As DataRow = ProductOfFolder(oRow)
		oFolder.OwnerId = CStr(oProduct("OwnerID"))
		oFolder.ParentInfo = MakeParentInfo(oProduct, oRow)
		' the breadcrumb: this folder first, then up to the root
		Dim oChild As DataRow = Nothing
		Dim oCurrent As DataRow = oRow
		Do Until oCurrent Is Nothing
			Dim oCrumb As New DORVODOR_FolderStructure_Row
			oCrumb.FolderID = CStr(oCurrent("ID"))
			oCrumb.FolderDisplayName = CStr(oCurrent("DisplayName"))
			If oChild IsNot Nothing Then
				oCrumb.ChildFolderID = CStr(oChild("ID"))
				oCrumb.ChildFolderDisplayName = CStr(oChild("DisplayName"))
			End If
			Dim oParent As DataRow = FirstRow("Folders", "ID", CStr(oCurrent("ParentFolderID")))
			If oParent IsNot Nothing AndAlso CStr(oCurrent("ParentFolderID")) <> "" Then
				oCrumb.ParentFolderId = CStr(oParent("ID"))
				oCrumb.ParentFolderDisplayName = CStr(oParent("DisplayName"))
			Else
				oParent = Nothing
			End If
			oFolder.ParentFolders.Add(oCrumb)
			oChild = oCurrent
			oCurrent = oParent
		Loop
		Return oFolder
	End Function

	Private Shared Function MakeProductInfo(ByVal oRow As DataRow) As DORVODOR_LANLAREL_ProductInfo
		Dim oInfo As New DORVODOR_LANLAREL_ProductInfo
		oInfo.Id = CStr(oRow("ID"))
		oInfo.DisplayName = CStr(oRow("DisplayName"))
		oInfo.FolderId = CStr(oRow("FolderID"))
		oInfo.OwnerId = CStr(oRow("OwnerID"))
		oInfo.Status = CStr(oRow("Status"))
		oInfo.StatusDisplayName = oInfo.Status
		oInfo.ProductTypeId = CStr(oRow("ProductTypeID"))
		oInfo.ProductTypeName = CStr(oRow("ProductTypeName"))
		oInfo.CreateDate = CStr(oRow("CreateDate"))
		oInfo.ReleaseDate = CStr(oRow("ReleaseDate"))
		oInfo.ExpireDate = CStr(oRow("ExpireDate"))
		oInfo.IsCurrentVersion = True
		oInfo.Version = "1"
		oInfo.ParentInfo = MakeParentInfo(oRow, FirstRow("Folders", "ID", oInfo.FolderId))
		Return oInfo
	End Function

	''' <summary>Fills the Item_Base part of any item object from an Items row.</summary>
	Friend Shared Sub FillItemBase(ByVal oItem As DORVODOR_LANLAREL_Item_Base, ByVal oRow As DataRow)
		oItem.ID = CStr(oRow("ID"))
		oItem.DisplayName = CStr(oRow("DisplayName"))
		oItem.Status = CStr(oRow("Status"))
		oItem.StatusDisplayName = oItem.Status
		oItem.Version = CStr(oRow("Version"))
		oItem.Revision = CStr(oRow("Revision"))
		oItem.IsCurrentVersion = IsYes(CStr(oRow("IsCurrent")))
		oItem.PreviousVersionId = CStr(oRow("PreviousVersionID"))
		oItem.NextVersionId = CStr(oRow("NextVersionID"))
		oItem.SourceItemId = CStr(oRow("SourceItemID"))
		oItem.SourceApplication = CStr(oRow("SourceApplication"))
		oItem.SourceType = CStr(oRow("SourceType"))
		oItem.OwnerId = CStr(oRow("OwnerID"))
		oItem.CreateDate = CStr(oRow("CreateDate"))
		oItem.VersionControlType = "None"
		oItem.UnderChangeStatus = If(CStr(oRow("UnderChangeStatus")) = "", "NotUnderChange", CStr(oRow("UnderChangeStatus")))
		oItem.UnderChangeStatusDisplayName = oItem.UnderChangeStatus
		oItem.UnderChangeEntityId = CStr(oRow("UnderChangeEntityID"))
		oItem.IsSet = True
	End Sub

	Private Shared Function MakeFolderItem3(ByVal oRow As DataRow, ByVal oFolderItemRow As DataRow) As DORVODOR_LANLAREL_FolderItem3
		Dim oItem As New DORVODOR_LANLAREL_FolderItem3
		FillItemBase(oItem, oRow)
		oItem.Description = CStr(oRow("Description"))
		Dim oFolderRow As DataRow = Nothing
		If oFolderItemRow IsNot Nothing Then
			oItem.Sequence = CInt(Val(oFolderItemRow("Sequence")))
			oFolderRow = FirstRow("Folders", "ID", CStr(oFolderItemRow("FolderID")))
		End If
		oItem.ParentInfo = MakeParentInfo(FirstRow("Products", "ID", CStr(oRow("ProductID"))), oFolderRow)
		oItem.ParentInfo.Type_ID = CStr(oRow("TypeID"))
		Dim oType As DataRow = FirstRow("ItemTypes", "ID", CStr(oRow("TypeID")))
		If oType IsNot Nothing Then oItem.ParentInfo.Type_DisplayName = CStr(oType("DisplayName"))
		oItem.DefaultDesignFormatID = CStr(oRow("DefaultDesignFormatID"))
		oItem.DefaultViewableFormatID = CStr(oRow("DefaultViewableFormatID"))
		oItem.DefaultPrintableFormatID = CStr(oRow("DefaultPrintableFormatID"))
		oItem.DefaultElectronicFormatID = CStr(oRow("DefaultElectronicFormatID"))
		oItem.DefaultMarkupFormatID = CStr(oRow("DefaultMarkupFormatID"))
		oItem.Name = CStr(oRow("Name"))
		oItem.Number = CStr(oRow("Number"))
		oItem.HasLinks = Rows("Links", "ChildID", oItem.ID).Count + Rows("Links", "ParentID", oItem.ID).Count > 0
		oItem.HasMarkup = CStr(oRow("DefaultMarkupFormatID")) <> ""
		oItem.HasDiscussions = False
		oItem.DfmObjectVersion = "3"
		Return oItem
	End Function

	''' <summary>The items of a folder, in sequence order, with their FolderItems rows.</summary>
	Private Shared Function FolderContents(ByVal oFolder As DORVODOR_LANLAREL_Folder) As List(Of DORVODOR_LANLAREL_FolderItem3)
		RowByID("Folders", oFolder.ID)
		Dim oLinks As List(Of DataRow) = Rows("FolderItems", "FolderID", oFolder.ID)
		oLinks.Sort(Function(a, b) Val(a("Sequence")).CompareTo(Val(b("Sequence"))))
		Dim oResult As New List(Of DORVODOR_LANLAREL_FolderItem3)
		For Each oLink As DataRow In oLinks
			Dim oItem As DataRow = FirstRow("Items", "ID", CStr(oLink("ItemID")))
			If oItem IsNot Nothing Then oResult.Add(MakeFolderItem3(oItem, oLink))
		Next
		Return oResult
	End Function

	''' <summary>Folder IDs of a product, each parent before its children (siblings in sequence order).</summary>
	Private Shared Function FolderTreeRows(ByVal sTopFolderID As String) As List(Of DataRow)
		Dim oResult As New List(Of DataRow)
		oResult.Add(RowByID("Folders", sTopFolderID))
		Dim i As Integer = 0
		Do While i < oResult.Count
			Dim oChildren As List(Of DataRow) = Rows("Folders", "ParentFolderID", CStr(oResult(i)("ID")))
			oChildren.Sort(Function(a, b) Val(a("Sequence")).CompareTo(Val(b("Sequence"))))
			oResult.AddRange(oChildren)
			i += 1
		Loop
		Return oResult
	End Function

	Private Shared Function StatusBit(ByVal sStatus As String) As Integer
		Select Case sStatus.ToUpper
			Case "DRAFT" : Return 1
			Case "ACTIVE" : Return 2
			Case "INACTIVE" : Return 4
			Case "DELETED" : Return 8
		End Select
		Return 0
	End Function

	Private Shared Function LogSet(ByVal sTable As String, ByVal oRows As List(Of DataRow), ByVal iStart As Integer, ByVal iMax As Integer, ByRef iTotal As Integer) As DataSet
		iTotal = oRows.Count
		If iStart > 0 Then oRows = oRows.Skip(iStart).ToList
		If iMax > 0 Then oRows = oRows.Take(iMax).ToList
		Return TableAsDataSet(oRows, sTable)
	End Function

	Private Shared Function DatedRows(ByVal sTable As String, ByVal sDateColumn As String, ByVal dAfter As Date, ByVal dBefore As Date, ByVal iBottom As Integer) As List(Of DataRow)
		Dim oRows As New List(Of DataRow)
		For Each oRow As DataRow In Data.Tables(sTable).Rows
			Dim dWhen As Date = CDate(oRow(sDateColumn))
			If (dAfter = Date.MinValue OrElse dWhen >= dAfter) AndAlso (dBefore = Date.MinValue OrElse dWhen <= dBefore) Then oRows.Add(oRow)
		Next
		If iBottom > 0 AndAlso oRows.Count > iBottom Then oRows = oRows.Skip(oRows.Count - iBottom).ToList
		Return oRows
	End Function

#End Region

#Region "ISSA"

	Private Function SSA_TestConnection() As String Implements ISSA.TestConnection
		SyncLock Lock
			Return "DORVODOR " & CStr(Data.Tables("Site").Rows(0)("CoreVersion")) & " at " & Environment.MachineName & ", " & CStr(Data.Tables("Site").Rows(0)("DisplayName"))
		End SyncLock
	End Function

	Private Function DORVODORCoreVersion() As String Implements ISSA.DORVODORCoreVersion
		SyncLock Lock
			Return CStr(Data.Tables("Site").Rows(0)("CoreVersion"))
		End SyncLock
	End Function

	''' <summary>True for the members this server implements (the NotCalled_ ones are not).</summary>
	Private Function FunctionalityExists(ByVal sKey As String) As Boolean Implements ISSA.FunctionalityExists
		' not a member: the client asks it before reading a project's password from GetProductDetails
		If sKey = "GetProductDetailsWithPassword" Then sKey = "GetProductDetails"
		Dim aFlags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.IgnoreCase
		Return GetType(RemoteCalls).GetMethod(sKey, aFlags) IsNot Nothing OrElse GetType(FileTransfer).GetMethod(sKey, aFlags) IsNot Nothing
	End Function

	Private Function GetLANLARELServersForUser(ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Servers Implements ISSA.GetLANLARELServersForUser
		Dim oServers As New DORVODOR_LANLAREL_Servers
		SyncLock Lock
			For Each oSite As DataRow In Data.Tables("Site").Rows
				Dim oRow As New DORVODOR_LANLAREL_Servers_Row
				oRow.LANLAREL_ID = CStr(oSite("ID"))
				oRow.Display_Name = CStr(oSite("DisplayName"))
				oRow.LANLAREL_Viewer_URL = CStr(oSite("ViewerURL"))
				oRow.Map_ID = CStr(oSite("ID"))
				oServers.Add(oRow)
			Next
		End SyncLock
		Return oServers
	End Function

	Private Sub GetPromptSettings(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByRef bUserNamePrompting As Boolean, ByRef bUserPasswordPrompting As Boolean) Implements ISSA.GetPromptSettings
		SyncLock Lock
			bUserNamePrompting = IsYes(CStr(Data.Tables("Site").Rows(0)("PromptUserName")))
			bUserPasswordPrompting = IsYes(CStr(Data.Tables("Site").Rows(0)("PromptPassword")))
		End SyncLock
	End Sub

	Private Function GetMinimumFileSharingVersionForLANLAREL(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As String Implements ISSA.GetMinimumFileSharingVersionForLANLAREL
		SyncLock Lock
			Return CStr(Data.Tables("Site").Rows(0)("MinimumClientVersion"))
		End SyncLock
	End Function

	Private Sub GetLANLARELCreationInfo(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByRef sCreation_UserName As String, ByRef sCreation_UserPassword As String, ByRef sCreation_EntityID As String) Implements ISSA.GetLANLARELCreationInfo
		SyncLock Lock
			Dim oRow As DataRow = CheckUser(oUser)
			sCreation_UserName = CStr(oRow("UserName"))
			sCreation_UserPassword = CStr(oRow("Password"))
			sCreation_EntityID = CStr(oRow("EntityID"))
		End SyncLock
	End Sub

	Private Sub CreateAuditLogEntry(ByVal sMessage As String, ByVal sComment As String, ByVal sAction As String, ByVal sApplication As String, ByVal sObjectID As String, ByVal sObjectType As String, ByVal sEntityID As String, ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "") Implements ISSA.CreateAuditLogEntry
		CreateAuditLogEntryExtended2(sMessage, sComment, sAction, sApplication, sObjectID, sObjectType, sEntityID, sLANLAREL_ID, oUser, sLANLAREL_LoginName, sMapRowId)
	End Sub

	Private Sub CreateAuditLogEntryExtended(ByVal sMessage As String, ByVal sComment As String, ByVal sAction As String, ByVal sApplication As String, ByVal sObjectID As String, ByVal sObjectType As String, ByVal sEntityID As String, ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "", Optional ByVal sAssembly_Name As String = "", Optional ByVal sAssembly_Version As String = "") Implements ISSA.CreateAuditLogEntryExtended
		CreateAuditLogEntryExtended2(sMessage, sComment, sAction, sApplication, sObjectID, sObjectType, sEntityID, sLANLAREL_ID, oUser, sLANLAREL_LoginName, sMapRowId, sAssembly_Name, sAssembly_Version)
	End Sub

	Private Sub CreateAuditLogEntryExtended2(ByVal sMessage As String, ByVal sComment As String, ByVal sAction As String, ByVal sApplication As String, ByVal sObjectID As String, ByVal sObjectType As String, ByVal sEntityID As String, ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "", Optional ByVal sAssembly_Name As String = "", Optional ByVal sAssembly_Version As String = "", Optional ByVal sIpAddress As String = "") Implements ISSA.CreateAuditLogEntryExtended2
		SyncLock Lock
			Dim oUserRow As DataRow = CheckUser(oUser)
			If sEntityID = "" Then sEntityID = CStr(oUserRow("EntityID"))
			AddRow("AuditLog", "ID", NewID, "AuditDateTime", NowText, "Message", sMessage, "Comment", sComment, "Action", sAction, "Application", sApplication, _
				"ObjectID", sObjectID, "ObjectType", sObjectType, "EntityID", sEntityID, "UserName", CStr(oUserRow("UserName")), "LoginName", sLANLAREL_LoginName, _
				"MapRowID", sMapRowId, "AssemblyName", sAssembly_Name, "AssemblyVersion", sAssembly_Version, "IPAddress", sIpAddress)
			Save()
		End SyncLock
	End Sub

	Private Sub CreateExceptionLogEntry(ByVal sMessage As String, ByVal sStackTrace As String, ByVal sComment As String, ByVal sAssemblyName As String, ByVal sAssemblyVersion As String, ByVal sComputerName As String, ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "") Implements ISSA.CreateExceptionLogEntry
		SyncLock Lock
			AddRow("ExceptionLog", "ID", NewID, "LogDateTime", NowText, "Message", sMessage, "StackTrace", sStackTrace, "Comment", sComment, "AssemblyName", sAssemblyName, _
				"AssemblyVersion", sAssemblyVersion, "ComputerName", sComputerName, "UserName", If(oUser Is Nothing, "", oUser.UserName), "LoginName", sLANLAREL_LoginName, "MapRowID", sMapRowId)
			Save()
		End SyncLock
	End Sub

	Private Function GetDORVODORAuditLogEntries(Optional ByVal dAfterDate As Date = Nothing, Optional ByVal dBeforeDate As Date = Nothing, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByVal iBottomRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1) As DataSet Implements ISSA.GetDORVODORAuditLogEntries
		SyncLock Lock
			Return LogSet("AuditLog", DatedRows("AuditLog", "AuditDateTime", dAfterDate, dBeforeDate, iBottomRecords), iStartRecord, iMaxRecords, iTotalRecords)
		End SyncLock
	End Function

	Private Function GetDORVODORAuditLogEntriesExtended(Optional ByVal dAfterDate As Date = Nothing, Optional ByVal dBeforeDate As Date = Nothing, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByVal iBottomRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1, Optional ByVal bShowAdminFields As Boolean = False) As DataSet Implements ISSA.GetDORVODORAuditLogEntriesExtended
		Dim oSet As DataSet = GetDORVODORAuditLogEntries(dAfterDate, dBeforeDate, iStartRecord, iMaxRecords, iBottomRecords, iTotalRecords)
		If Not bShowAdminFields Then
			oSet.Tables(0).Columns.Remove("MapRowID")
			oSet.Tables(0).Columns.Remove("LoginName")
		End If
		Return oSet
	End Function

	Private Function GetDORVODORExceptionLogEntries(Optional ByVal dAfterDate As Date = Nothing, Optional ByVal dBeforeDate As Date = Nothing, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByVal iBottomRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1) As DataSet Implements ISSA.GetDORVODORExceptionLogEntries
		SyncLock Lock
			Return LogSet("ExceptionLog", DatedRows("ExceptionLog", "LogDateTime", dAfterDate, dBeforeDate, iBottomRecords), iStartRecord, iMaxRecords, iTotalRecords)
		End SyncLock
	End Function

	Private Function NotCalled_GetDORVODORReportEntries(ByVal sReportName As String, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1) As DataSet Implements ISSA.GetDORVODORReportEntries
		Throw New NotSupportedException("GetDORVODORReportEntries")
	End Function

	Private Function NotCalled_ProcessExists(ByVal strProcessName As String, Optional ByVal strMachineName As String = "") As Boolean Implements ISSA.ProcessExists
		Throw New NotSupportedException("ProcessExists")
	End Function

	Private Function AddLANLARELFileToDownloadQueue(ByVal sLANLAREL_ID As String, ByVal sFileID As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal bUseOriginalFileName As Boolean = False) As String Implements ISSA.AddLANLARELFileToDownloadQueue
		SyncLock Lock
			CheckUser(oUser)
			Return Documents.QueueFile(sFileID, bUseOriginalFileName)
		End SyncLock
	End Function

	Private Function AddLANLARELFilesToDownloadQueue(ByVal sLANLAREL_ID As String, ByVal sFormatID As String, ByVal oUser As DORVODOR_UserInfo) As String Implements ISSA.AddLANLARELFilesToDownloadQueue
		SyncLock Lock
			CheckUser(oUser)
			Return Documents.QueueFormat(sFormatID)
		End SyncLock
	End Function

	Private Function AddLANLARELFilesToDownloadQueue2(ByVal sLANLAREL_ID As String, ByVal sFormatID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_QueueFileCollection Implements ISSA.AddLANLARELFilesToDownloadQueue2
		SyncLock Lock
			CheckUser(oUser)
			Return Documents.QueueFormatFiles(sFormatID)
		End SyncLock
	End Function

#End Region

#Region "IDFS: connect, library, lists"

	Private Function TestConnection(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As String Implements IDFS.TestConnection
		SyncLock Lock
			CheckUser(oUser)
			Dim oSite As DataRow = RowByID("Site", sLANLAREL_ID)
			Return "Connected to " & CStr(oSite("DisplayName")) & " as " & oUser.UserName
		End SyncLock
	End Function

	Private Function UserIsAdmin(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As Boolean Implements IDFS.UserIsAdmin
		SyncLock Lock
			Return IsYes(CStr(CheckUser(oUser)("IsAdmin")))
		End SyncLock
	End Function

	''' <summary>The licence stays in force: this stand-in grants no licence of any kind.</summary>
	Private Sub CheckClientAndServerPermissions(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByRef bValidLicense_DFM As Boolean, ByRef bValidLicense_PDM_Ent_Client As Boolean, ByRef bValidLicense_PDM_Ent_Server As Boolean, ByRef bValidLicense_PDM_Pro_Client As Boolean, ByRef bValidLicense_PDM_Pro_Server As Boolean, Optional ByVal sClientEntityID As String = "") Implements IDFS.CheckClientAndServerPermissions
		bValidLicense_DFM = False
		bValidLicense_PDM_Ent_Client = False
		bValidLicense_PDM_Ent_Server = False
		bValidLicense_PDM_Pro_Client = False
		bValidLicense_PDM_Pro_Server = False
	End Sub

	Private Function NotCalled_CheckClientPermission(ByVal sLANLAREL_ID As String, ByVal sModule As String, ByVal oUser As DORVODOR_UserInfo, Optional ByRef sEntityID As String = "") As Boolean Implements IDFS.CheckClientPermission
		Throw New NotSupportedException("CheckClientPermission")
	End Function

	Private Function NotCalled_CheckPermission(ByVal sLANLAREL_ID As String, ByVal sModule As String, ByVal oUser As DORVODOR_UserInfo) As Boolean Implements IDFS.CheckPermission
		Throw New NotSupportedException("CheckPermission")
	End Function

	Private Function NotCalled_CheckServerLicenseType(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As String Implements IDFS.CheckServerLicenseType
		Throw New NotSupportedException("CheckServerLicenseType")
	End Function

	Private Function GetLibraryID(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As String Implements IDFS.GetLibraryID
		SyncLock Lock
			CheckUser(oUser)
			Return CStr(RowByID("Site", sLANLAREL_ID)("LibraryID"))
		End SyncLock
	End Function

	Private Sub GetLibraryIDAndWebAppPath(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByRef sLibraryID As String, ByRef sWebAppPath As String) Implements IDFS.GetLibraryIDAndWebAppPath
		SyncLock Lock
			CheckUser(oUser)
			Dim oSite As DataRow = RowByID("Site", sLANLAREL_ID)
			sLibraryID = CStr(oSite("LibraryID"))
			sWebAppPath = CStr(oSite("WebAppPath"))
		End SyncLock
	End Sub

	Private Function GetLANLARELDatabaseVersion(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As String Implements IDFS.GetLANLARELDatabaseVersion
		SyncLock Lock
			CheckUser(oUser)
			Return CStr(RowByID("Site", sLANLAREL_ID)("DatabaseVersion"))
		End SyncLock
	End Function

	Private Function GetPortalList(ByVal sLANLAREL_ID As String, ByVal sOwnerID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_PortalList Implements IDFS.GetPortalList
		Dim oList As New DORVODOR_LANLAREL_PortalList
		SyncLock Lock
			CheckUser(oUser)
			For Each oRow As DataRow In Data.Tables("Portals").Rows
				If sOwnerID <> "" AndAlso CStr(oRow("OwnerID")) <> sOwnerID Then Continue For
				Dim oPortal As New DORVODOR_LANLAREL_PortalInfo
				oPortal.ID = CStr(oRow("ID"))
				oPortal.DisplayName = CStr(oRow("DisplayName"))
				oPortal.OwnerID = CStr(oRow("OwnerID"))
				oPortal.FolderID = CStr(oRow("FolderID"))
				oPortal.Status = CStr(oRow("Status"))
				oPortal.StatusDisplayName = oPortal.Status
				oList.Add(oPortal)
			Next
		End SyncLock
		Return oList
	End Function

	Private Function NotCalled_GetPortalDetails(ByVal sLANLAREL_ID As String, ByVal sPortalID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Portal Implements IDFS.GetPortalDetails
		Throw New NotSupportedException("GetPortalDetails")
	End Function

	Private Function GetProductList(ByVal sLANLAREL_ID As String, ByVal sOwnerID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_ProductList Implements IDFS.GetProductList
		Dim oList As New DORVODOR_LANLAREL_ProductList
		SyncLock Lock
			CheckUser(oUser)
			For Each oRow As DataRow In Data.Tables("Products").Rows
				If sOwnerID = "" OrElse CStr(oRow("OwnerID")) = sOwnerID Then oList.Add(MakeProductInfo(oRow))
			Next
		End SyncLock
		Return oList
	End Function

	Private Function GetProductListForPortal(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sPortalID As String, Optional ByVal bObserveReleaseAndExpireDates As Boolean = False, Optional ByVal bIncludeArchivedProducts As Boolean = False) As DORVODOR_LANLAREL_NameIdCollection Implements IDFS.GetProductListForPortal
		Dim oList As New DORVODOR_LANLAREL_NameIdCollection
		SyncLock Lock
			CheckUser(oUser)
			For Each oRow As DataRow In Rows("Products", "PortalID", sPortalID)
				If Not bIncludeArchivedProducts AndAlso CStr(oRow("Status")) = "Archived" Then Continue For
				If bObserveReleaseAndExpireDates Then
					If CStr(oRow("ReleaseDate")) <> "" AndAlso CDate(oRow("ReleaseDate")) > Now Then Continue For
					If CStr(oRow("ExpireDate")) <> "" AndAlso CDate(oRow("ExpireDate")) < Now Then Continue For
				End If
				oList.Add(CStr(oRow("DisplayName")), CStr(oRow("ID")))
			Next
		End SyncLock
		Return oList
	End Function

	Private Function GetProductDetails(ByVal sLANLAREL_ID As String, ByVal sProductID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Product Implements IDFS.GetProductDetails
		SyncLock Lock
			CheckUser(oUser)
			Dim oRow As DataRow = RowByID("Products", sProductID)
			Dim oProduct As New DORVODOR_LANLAREL_Product
			oProduct.Id = CStr(oRow("ID"))
			oProduct.DisplayName = CStr(oRow("DisplayName"))
			oProduct.Description = CStr(oRow("Description"))
			oProduct.FolderId = CStr(oRow("FolderID"))
			oProduct.OwnerId = CStr(oRow("OwnerID"))
			oProduct.Status = CStr(oRow("Status"))
			oProduct.StatusDisplayName = oProduct.Status
			oProduct.ProductTypeId = CStr(oRow("ProductTypeID"))
			oProduct.ProductTypeName = CStr(oRow("ProductTypeName"))
			oProduct.CreateDate = CStr(oRow("CreateDate"))
			oProduct.ReleaseDate = CStr(oRow("ReleaseDate"))
			oProduct.ExpireDate = CStr(oRow("ExpireDate"))
			oProduct.IsCurrentVersion = True
			oProduct.FolderNavigation = True
			' the stored password is already in the client's encrypted form
			oProduct.PasswordProtect = CStr(oRow("Password")) <> ""
			oProduct.PasswordToUpper = CStr(oRow("Password"))
			For Each oAttributeRow As DataRow In Rows("ProductAttributes", "ProductID", sProductID)
				Dim oAttribute As New DORVODOR_LANLAREL_Attribute_2
				oAttribute.ID = CStr(oAttributeRow("AttributeID"))
				oAttribute.DisplayName = CStr(oAttributeRow("DisplayName"))
				oAttribute.Value = CStr(oAttributeRow("Value"))
				oProduct.Attributes.Add(oAttribute)
			Next
			Return oProduct
		End SyncLock
	End Function

	Private Function IncrementProductAttribute(ByVal sLANLAREL_ID As String, ByVal sProductID As String, ByVal sAttributeID As String, ByVal oUser As DORVODOR_UserInfo) As Long Implements IDFS.IncrementProductAttribute
		SyncLock Lock
			CheckUser(oUser)
			RowByID("Products", sProductID)
			Dim oRow As DataRow = FirstRow("ProductAttributes", "ProductID", sProductID, "AttributeID", sAttributeID)
			If oRow Is Nothing Then oRow = AddRow("ProductAttributes", "ProductID", sProductID, "AttributeID", sAttributeID, "Value", "0")
			Dim lValue As Long = CLng(Val(oRow("Value"))) + 1
			oRow("Value") = lValue.ToString
			Save()
			Return lValue
		End SyncLock
	End Function

	Private Function GetCompanyList(ByVal sLANLAREL_ID As String, ByVal sLibraryID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_CompanyList Implements IDFS.GetCompanyList
		Dim oList As New DORVODOR_LANLAREL_CompanyList
		SyncLock Lock
			CheckUser(oUser)
			For Each oRow As DataRow In Data.Tables("Companies").Rows
				If sLibraryID <> "" AndAlso CStr(oRow("LibraryID")) <> sLibraryID Then Continue For
				Dim oCompany As New DORVODOR_LANLAREL_CompanyInfo
				oCompany.ID = CStr(oRow("ID"))
				oCompany.DisplayName = CStr(oRow("DisplayName"))
				oCompany.LibraryID = CStr(oRow("LibraryID"))
				oCompany.FolderID = CStr(oRow("FolderID"))
				oCompany.Status = CStr(oRow("Status"))
				oCompany.StatusDisplayName = oCompany.Status
				oList.Add(oCompany)
			Next
		End SyncLock
		Return oList
	End Function

	Private Sub NotCalled_GetCompanyPermissions(ByVal sLANLAREL_ID As String, ByVal sCompany_ID As String, ByRef bAccessPermission As Boolean, ByRef bEditPermission As Boolean, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.GetCompanyPermissions
		Throw New NotSupportedException("GetCompanyPermissions")
	End Sub

	Private Function GetOwnerList(ByVal sLANLAREL_ID As String, ByVal sCompanyID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_OwnerList Implements IDFS.GetOwnerList
		Dim oList As New DORVODOR_LANLAREL_OwnerList
		SyncLock Lock
			CheckUser(oUser)
			For Each oRow As DataRow In Data.Tables("Owners").Rows
				If sCompanyID <> "" AndAlso CStr(oRow("CompanyID")) <> sCompanyID Then Continue For
				Dim oOwner As New DORVODOR_LANLAREL_OwnerInfo
				oOwner.ID = CStr(oRow("ID"))
				oOwner.DisplayName = CStr(oRow("DisplayName"))
				oOwner.FirstName = CStr(oRow("FirstName"))
				oOwner.LastName = CStr(oRow("LastName"))
				oOwner.CompanyID = CStr(oRow("CompanyID"))
				Dim oCompany As DataRow = FirstRow("Companies", "ID", oOwner.CompanyID)
				If oCompany IsNot Nothing Then
					oOwner.CompanyName = CStr(oCompany("DisplayName"))
					oOwner.CompanyDisplayName = oOwner.CompanyName
				End If
				oOwner.FolderID = CStr(oRow("FolderID"))
				oOwner.Status = CStr(oRow("Status"))
				oOwner.StatusDisplayName = oOwner.Status
				oList.Add(oOwner)
			Next
		End SyncLock
		Return oList
	End Function

	Private Sub NotCalled_GetOwnerPermissions(ByVal sLANLAREL_ID As String, ByVal sOwner_ID As String, ByRef bAccessPermission As Boolean, ByRef bEditPermission As Boolean, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.GetOwnerPermissions
		Throw New NotSupportedException("GetOwnerPermissions")
	End Sub

	Private Function GetEntity(ByVal sLANLAREL_ID As String, ByVal sEntityID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Entity Implements IDFS.GetEntity
		SyncLock Lock
			CheckUser(oUser)
			Dim oRow As DataRow = RowByID("Users", sEntityID, "EntityID")
			Dim oEntity As New DORVODOR_LANLAREL_Entity
			oEntity.ID = CStr(oRow("EntityID"))
			oEntity.DisplayName = CStr(oRow("DisplayName"))
			oEntity.FirstName = CStr(oRow("FirstName"))
			oEntity.LastName = CStr(oRow("LastName"))
			oEntity.EmailAddress = CStr(oRow("Email"))
			oEntity.LoginName = CStr(oRow("UserName"))
			oEntity.FolderID = CStr(oRow("FolderID"))
			oEntity.LibraryId = CStr(Data.Tables("Site").Rows(0)("LibraryID"))
			oEntity.EntityType = "User"
			oEntity.EntityTypeDisplayName = "User"
			oEntity.Status = "Active"
			Dim oCompany As DataRow = FirstRow("Companies", "ID", CStr(oRow("CompanyID")))
			If oCompany IsNot Nothing Then
				oEntity.Company = CStr(oCompany("DisplayName"))
				oEntity.ParentEntityId = CStr(oCompany("ID"))
			End If
			Return oEntity
		End SyncLock
	End Function

	Private Function NotCalled_GetEntitiesLite(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_EntityLiteCollection Implements IDFS.GetEntitiesLite
		Throw New NotSupportedException("GetEntitiesLite")
	End Function

	Private Sub GetEntityFolderID(ByVal sLANLAREL_ID As String, ByRef sFolderID As String, ByRef sEntityDisplayName As String, ByVal oUser As DORVODOR_UserInfo, Optional ByRef sEntityID As String = "") Implements IDFS.GetEntityFolderID
		SyncLock Lock
			Dim oRow As DataRow = CheckUser(oUser)
			sFolderID = CStr(oRow("FolderID"))
			sEntityDisplayName = CStr(oRow("DisplayName"))
			sEntityID = CStr(oRow("EntityID"))
		End SyncLock
	End Sub

	Private Function GetRolesForUser(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_EntityRoleCollection Implements IDFS.GetRolesForUser
		Dim oList As New DORVODOR_LANLAREL_EntityRoleCollection
		SyncLock Lock
			Dim oUserRow As DataRow = CheckUser(oUser)
			For Each oRow As DataRow In Rows("Roles", "EntityID", CStr(oUserRow("EntityID")))
				Dim oRole As New DORVODOR_LANLAREL_EntityRole
				oRole.EntityRoleId = CStr(oRow("ID"))
				oRole.DisplayName = CStr(oRow("DisplayName"))
				oRole.CompanyID = CStr(oRow("CompanyID"))
				Dim oCompany As DataRow = FirstRow("Companies", "ID", oRole.CompanyID)
				If oCompany IsNot Nothing Then oRole.CompanyName = CStr(oCompany("DisplayName"))
				oList.Add(oRole)
			Next
		End SyncLock
		Return oList
	End Function

	Private Function GetItemTypes(ByVal sLANLAREL_ID As String, ByVal sLoadingObjectID As String, ByVal iLoadingObjectScope As Integer, ByVal iStatus As Integer, ByVal oUser As DORVODOR_UserInfo, Optional ByVal sItemTypeID As String = "") As DORVODOR_LANLAREL_ItemTypeList Implements IDFS.GetItemTypes
		Dim oList As New DORVODOR_LANLAREL_ItemTypeList
		SyncLock Lock
			CheckUser(oUser)
			For Each oRow As DataRow In Data.Tables("ItemTypes").Rows
				If sItemTypeID <> "" AndAlso CStr(oRow("ID")) <> sItemTypeID Then Continue For
				If iStatus > 0 AndAlso (StatusBit(CStr(oRow("Status"))) And iStatus) = 0 Then Continue For
				Dim oType As New DORVODOR_LANLAREL_ItemType
				oType.ID = CStr(oRow("ID"))
				oType.DisplayName = CStr(oRow("DisplayName"))
				oType.Description = CStr(oRow("Description"))
				oType.Status = CStr(oRow("Status"))
				oType.StatusDisplayName = oType.Status
				oType.ObjectID = CStr(oRow("ObjectID"))
				oType.Scope = CStr(oRow("Scope"))
				For Each oDefRow As DataRow In Rows("AttributeDefs", "ItemTypeID", oType.ID)
					Dim oDef As New DORVODOR_LANLAREL_AttributeDef
					oDef.ID = CStr(oDefRow("ID"))
					oDef.DisplayName = CStr(oDefRow("DisplayName"))
					oDef.Description = CStr(oDefRow("Description"))
					oDef.Type = CStr(oDefRow("Type"))
					oDef.TypeDisplayName = oDef.Type
					oDef.MaxLength = CInt(Val(oDefRow("MaxLength")))
					oDef.Required = IsYes(CStr(oDefRow("Required")))
					oDef.[Class] = CStr(oDefRow("Class"))
					oDef.ListID = CStr(oDefRow("ListID"))
					oDef.ObjectID = oType.ObjectID
					oDef.Scope = oType.Scope
					oType.Attributes.Add(oDef)
					If oDef.Required Then oType.HasRequiredAttributes = True
				Next
				oList.Add(oType)
			Next
		End SyncLock
		Return oList
	End Function

#End Region

#Region "IDFS: defaults"

	Private Function GetDefaults(ByVal sLANLAREL_ID As String, ByVal sObjectID As String, ByVal sScope As String, ByVal sApplication As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Defaults Implements IDFS.GetDefaults
		Dim oDefaults As New DORVODOR_LANLAREL_Defaults
		SyncLock Lock
			CheckUser(oUser)
			oDefaults.Application = sApplication
			oDefaults.ObjectID = sObjectID
			For Each oRow As DataRow In Rows("Defaults", "Application", sApplication, "ObjectID", sObjectID)
				oDefaults.NameValues.Add(CStr(oRow("Name")), CStr(oRow("Value")))
			Next
		End SyncLock
		Return oDefaults
	End Function

	''' <summary>The objects a default can be set on, most specific first: the folder and its parents,
	''' then the project, owner, company and library.</summary>
	Private Shared Function DefaultScopes(ByVal sLibraryID As String, ByVal sCompanyID As String, ByVal sOwnerID As String, ByVal sProductID As String, ByVal sFolderID As String) As List(Of KeyValuePair(Of String, String))
		Dim oScopes As New List(Of KeyValuePair(Of String, String))
		Dim oFolder As DataRow = FirstRow("Folders", "ID", sFolderID)
		Do While oFolder IsNot Nothing AndAlso sFolderID <> ""
			oScopes.Add(New KeyValuePair(Of String, String)("Folder", CStr(oFolder("ID"))))
			If CStr(oFolder("ParentFolderID")) = "" Then Exit Do
			oFolder = FirstRow("Folders", "ID", CStr(oFolder("ParentFolderID")))
		Loop
		oScopes.Add(New KeyValuePair(Of String, String)("Product", sProductID))
		oScopes.Add(New KeyValuePair(Of String, String)("Owner", sOwnerID))
		oScopes.Add(New KeyValuePair(Of String, String)("Company", sCompanyID))
		oScopes.Add(New KeyValuePair(Of String, String)("Library", If(sLibraryID = "", CStr(Data.Tables("Site").Rows(0)("LibraryID")), sLibraryID)))
		Return oScopes
	End Function

	Private Function GetDefaultValue(ByVal sLANLAREL_ID As String, ByVal sApplication As String, ByVal sDefaultName As String, ByVal oUser As DORVODOR_UserInfo, ByRef sScope As String, Optional ByVal sLibraryID As String = "", Optional ByVal sCompanyID As String = "", Optional ByVal sOwnerID As String = "", Optional ByVal sProductID As String = "", Optional ByVal sFolderID As String = "") As String Implements IDFS.GetDefaultValue
		SyncLock Lock
			CheckUser(oUser)
			For Each oScope As KeyValuePair(Of String, String) In DefaultScopes(sLibraryID, sCompanyID, sOwnerID, sProductID, sFolderID)
				If oScope.Value = "" Then Continue For
				Dim oRow As DataRow = FirstRow("Defaults", "Application", sApplication, "ObjectID", oScope.Value, "Name", sDefaultName)
				If oRow IsNot Nothing Then
					sScope = oScope.Key
					Return CStr(oRow("Value"))
				End If
			Next
			sScope = ""
			Return ""
		End SyncLock
	End Function

	Private Function GetDefaultValueList(ByVal sLANLAREL_ID As String, ByVal sApplication As String, ByVal sDefaultNamePrefix As String, ByVal oUser As DORVODOR_UserInfo, ByRef sScope As String, Optional ByVal sLibraryID As String = "", Optional ByVal sCompanyID As String = "", Optional ByVal sOwnerID As String = "", Optional ByVal sProductID As String = "", Optional ByVal sFolderID As String = "") As DORVODOR_LANLAREL_NameValueCollection Implements IDFS.GetDefaultValueList
		Dim oList As New DORVODOR_LANLAREL_NameValueCollection
		SyncLock Lock
			CheckUser(oUser)
			sScope = ""
			For Each oScope As KeyValuePair(Of String, String) In DefaultScopes(sLibraryID, sCompanyID, sOwnerID, sProductID, sFolderID)
				If oScope.Value = "" Then Continue For
				For Each oRow As DataRow In Rows("Defaults", "Application", sApplication, "ObjectID", oScope.Value)
					If CStr(oRow("Name")).StartsWith(sDefaultNamePrefix, StringComparison.OrdinalIgnoreCase) Then oList.Add(CStr(oRow("Name")), CStr(oRow("Value")))
				Next
				If oList.Count > 0 Then
					sScope = oScope.Key
					Exit For
				End If
			Next
		End SyncLock
		Return oList
	End Function

#End Region

#Region "IDFS: folders"

	Private Function GetProductFolderTree(ByVal oProduct As DORVODOR_LANLAREL_ProductInfo, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderTree Implements IDFS.GetProductFolderTree
		Dim oTree As New DORVODOR_LANLAREL_FolderTree
		SyncLock Lock
			CheckUser(oUser)
			Dim sTopFolder As String = oProduct.FolderId
			If sTopFolder = "" Then sTopFolder = CStr(RowByID("Products", oProduct.Id)("FolderID"))
			For Each oRow As DataRow In FolderTreeRows(sTopFolder)
				oTree.Add(MakeFolder(oRow))
			Next
		End SyncLock
		Return oTree
	End Function

	Private Function GetChildFolders(ByVal sLANLAREL_ID As String, ByVal sParentFolderDisplayName As String, ByVal sParentFolderID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_ChildFolderCollection Implements IDFS.GetChildFolders
		Dim oList As New DORVODOR_LANLAREL_ChildFolderCollection
		SyncLock Lock
			CheckUser(oUser)
			Dim oParent As DataRow = RowByID("Folders", sParentFolderID)
			oList.ParentFolderID = sParentFolderID
			oList.ParentFolderDisplayName = CStr(oParent("DisplayName"))
			Dim oChildren As List(Of DataRow) = Rows("Folders", "ParentFolderID", sParentFolderID)
			oChildren.Sort(Function(a, b) Val(a("Sequence")).CompareTo(Val(b("Sequence"))))
			For Each oRow As DataRow In oChildren
				Dim oChild As New DORVODOR_LANLAREL_ChildFolder
				oChild.ID = CStr(oRow("ID"))
				oChild.DisplayName = CStr(oRow("DisplayName"))
				oChild.Status = CStr(oRow("Status"))
				oChild.StatusDisplayName = oChild.Status
				oChild.Type = CInt(Val(oRow("Type")))
				oChild.TypeDisplayName = FolderTypeName(oChild.Type)
				oChild.Sequence = CInt(Val(oRow("Sequence")))
				oChild.Sequence_New = oChild.Sequence
				oList.Add(oChild)
			Next
		End SyncLock
		Return oList
	End Function

	Private Sub ReSequenceFolders(ByVal sLANLAREL_ID As String, ByVal oFolders As DORVODOR_LANLAREL_ChildFolderCollection, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.ReSequenceFolders
		SyncLock Lock
			Dim oUserRow As DataRow = CheckEdit(oUser)
			Dim oRow As DataRow = Nothing
			For Each oChild As DORVODOR_LANLAREL_ChildFolder In oFolders
				oRow = RowByID("Folders", oChild.ID)
				oRow("Sequence") = oChild.Sequence_New.ToString
			Next
			If oRow IsNot Nothing Then Documents.Audit(oUserRow, CStr(oRow("ParentFolderID")), "Resequence", "Subfolders resequenced", "", "Folder")
			Save()
		End SyncLock
	End Sub

	Private Sub ReSequenceFolderItems(ByVal oFolderItems As DORVODOR_LANLAREL_FolderItemCollection, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.ReSequenceFolderItems
		SyncLock Lock
			Dim oUserRow As DataRow = CheckEdit(oUser)
			Dim oRow As DataRow = Nothing
			For Each oItem As DORVODOR_LANLAREL_FolderItem In oFolderItems
				oRow = FirstRow("FolderItems", "FolderID", oItem.ParentInfo.Folder_ID, "ItemID", oItem.ID)
				If oRow Is Nothing Then Throw New ApplicationException("Document " & oItem.DisplayName & " is not in folder " & oItem.ParentInfo.Folder_DisplayName & ".")
				oRow("Sequence") = oItem.Sequence_New.ToString
			Next
			If oRow IsNot Nothing Then Documents.Audit(oUserRow, CStr(oRow("FolderID")), "Resequence", "Documents resequenced", "", "Folder")
			Save()
		End SyncLock
	End Sub

	''' <summary>A folder under version control that is no longer draft is locked.</summary>
	Private Shared Function FolderLocked(ByVal oRow As DataRow) As Boolean
		Dim sControl As String = CStr(oRow("VersionControlType"))
		Return sControl <> "" AndAlso sControl.ToUpper <> "NONE" AndAlso CStr(oRow("Status")) <> "Draft"
	End Function

	''' <summary>The user, who must have edit permission ("DORVODOR_009, Permission denied" otherwise).</summary>
	Friend Shared Function CheckEdit(ByVal oUser As DORVODOR_UserInfo) As DataRow
		Dim oUserRow As DataRow = CheckUser(oUser)
		If Not IsYes(CStr(oUserRow("CanEdit"))) AndAlso Not IsYes(CStr(oUserRow("IsAdmin"))) Then Throw New ApplicationException("DORVODOR_009, Permission denied for user " & CStr(oUserRow("UserName")) & ".")
		Return oUserRow
	End Function

	Private Sub GetFolderPermissions(ByVal sLANLAREL_ID As String, ByVal sFolder_ID As String, ByRef bAccessPermission As Boolean, ByRef bEditPermission As Boolean, ByRef bLocked As Boolean, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.GetFolderPermissions
		SyncLock Lock
			Dim oUserRow As DataRow = CheckUser(oUser)
			Dim oFolder As DataRow = FirstRow("Folders", "ID", sFolder_ID)
			bAccessPermission = oFolder IsNot Nothing AndAlso (CStr(oFolder("Status")) <> "Deleted" OrElse IsYes(CStr(oUserRow("IsAdmin"))))
			bEditPermission = bAccessPermission AndAlso (IsYes(CStr(oUserRow("CanEdit"))) OrElse IsYes(CStr(oUserRow("IsAdmin"))))
			bLocked = oFolder IsNot Nothing AndAlso FolderLocked(oFolder)
		End SyncLock
	End Sub

	Private Function SubFolderExists(ByVal oParentFolder As DORVODOR_LANLAREL_Folder, ByVal sSubFolderName As String, ByVal oUser As DORVODOR_UserInfo) As Boolean Implements IDFS.SubFolderExists
		SyncLock Lock
			CheckUser(oUser)
			Return FirstRow("Folders", "ParentFolderID", oParentFolder.ID, "DisplayName", sSubFolderName.Trim) IsNot Nothing
		End SyncLock
	End Function

	Private Function CreateSubFolder(ByVal oParentFolder As DORVODOR_LANLAREL_Folder, ByVal sNewSubFolderName As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Folder Implements IDFS.CreateSubFolder
		SyncLock Lock
			Dim oUserRow As DataRow = CheckEdit(oUser)
			Dim oParent As DataRow = RowByID("Folders", oParentFolder.ID)
			If FolderLocked(oParent) Then Throw New ApplicationException("Folder " & CStr(oParent("DisplayName")) & " is locked.")
			If sNewSubFolderName.Trim = "" Then Throw New ApplicationException("A folder needs a name.")
			If FirstRow("Folders", "ParentFolderID", oParentFolder.ID, "DisplayName", sNewSubFolderName.Trim) IsNot Nothing Then
				Throw New ApplicationException("A folder named '" & sNewSubFolderName.Trim & "' already exists in folder " & CStr(oParent("DisplayName")) & ".")
			End If
			Dim iSequence As Integer = Rows("Folders", "ParentFolderID", oParentFolder.ID).Count + 1
			Dim oRow As DataRow = AddRow("Folders", "ID", NewID, "DisplayName", sNewSubFolderName.Trim, "ParentFolderID", oParentFolder.ID, "ProductID", CStr(oParent("ProductID")), _
				"Type", "0", "Status", "Active", "Sequence", iSequence.ToString, "ContentChangeStyle", CStr(oParent("ContentChangeStyle")), _
				"VersionControlType", CStr(oParent("VersionControlType")), "CreateDate", NowText)
			Documents.Audit(oUserRow, CStr(oRow("ID")), "Create Folder", "Folder " & CStr(oRow("DisplayName")) & " created in " & CStr(oParent("DisplayName")), "", "Folder")
			Save()
			Return MakeFolder(oRow)
		End SyncLock
	End Function

	Private Sub RenameFolder(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal sNewFolderName As String, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.RenameFolder
		SyncLock Lock
			Dim oUserRow As DataRow = CheckEdit(oUser)
			Dim oRow As DataRow = RowByID("Folders", oFolder.ID)
			If sNewFolderName.Trim = "" Then Throw New ApplicationException("A folder needs a name.")
			Dim oSame As DataRow = FirstRow("Folders", "ParentFolderID", CStr(oRow("ParentFolderID")), "DisplayName", sNewFolderName.Trim)
			If oSame IsNot Nothing AndAlso oSame IsNot oRow Then Throw New ApplicationException("A folder named '" & sNewFolderName.Trim & "' already exists there.")
			Documents.Audit(oUserRow, oFolder.ID, "Rename Folder", "Folder " & CStr(oRow("DisplayName")) & " renamed to " & sNewFolderName.Trim, "", "Folder")
			oRow("DisplayName") = sNewFolderName.Trim
			Save()
		End SyncLock
	End Sub

	Private Sub DeleteFolder(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.DeleteFolder
		SyncLock Lock
			Dim oUserRow As DataRow = CheckEdit(oUser)
			Dim oRow As DataRow = RowByID("Folders", oFolder.ID)
			If CStr(oRow("ParentFolderID")) = "" Then Throw New ApplicationException("The root folder of a project can not be deleted.")
			Documents.Audit(oUserRow, oFolder.ID, "Delete Folder", "Folder " & CStr(oRow("DisplayName")) & " deleted", "", "Folder")
			' the folder goes with its subfolders; the documents stay in their other folders
			For Each oGone As DataRow In FolderTreeRows(oFolder.ID)
				For Each oLink As DataRow In Rows("FolderItems", "FolderID", CStr(oGone("ID")))
					oLink.Delete()
				Next
				oGone.Delete()
			Next
			Data.AcceptChanges()
			Save()
		End SyncLock
	End Sub

	Private Sub UpdateFolderStatus(ByVal sLANLAREL_ID As String, ByVal sFolderID As String, ByVal sStatus As String, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.UpdateFolderStatus
		SyncLock Lock
			Dim oUserRow As DataRow = CheckEdit(oUser)
			RowByID("Folders", sFolderID)("Status") = sStatus
			Documents.Audit(oUserRow, sFolderID, "Status", "Folder status changed to " & sStatus, "", "Folder")
			Save()
		End SyncLock
	End Sub

	Private Sub UpdateFolderContentChangeStyle(ByVal sLANLAREL_ID As String, ByVal sFolderID As String, ByVal sContentChangeStyle As String, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.UpdateFolderContentChangeStyle
		SyncLock Lock
			Dim oUserRow As DataRow = CheckEdit(oUser)
			RowByID("Folders", sFolderID)("ContentChangeStyle") = sContentChangeStyle
			Documents.Audit(oUserRow, sFolderID, "Content Change Style", "Folder content change style changed to " & sContentChangeStyle, "", "Folder")
			Save()
		End SyncLock
	End Sub

	Private Sub NotCalled_UpdateFolderVersionControlType(ByVal sLANLAREL_ID As String, ByVal sFolderID As String, ByVal sVersionControlType As String, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.UpdateFolderVersionControlType
		Throw New NotSupportedException("UpdateFolderVersionControlType")
	End Sub

	Private Function NumberOfItemsInFolder(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal oUser As DORVODOR_UserInfo) As Integer Implements IDFS.NumberOfItemsInFolder
		SyncLock Lock
			CheckUser(oUser)
			RowByID("Folders", oFolder.ID)
			Return Rows("FolderItems", "FolderID", oFolder.ID).Count
		End SyncLock
	End Function

	Private Function GetFolderContents(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderItemCollection Implements IDFS.GetFolderContents
		Dim oList As New DORVODOR_LANLAREL_FolderItemCollection
		SyncLock Lock
			CheckUser(oUser)
			For Each oItem As DORVODOR_LANLAREL_FolderItem In FolderContents(oFolder)
				oList.Add(oItem)
			Next
		End SyncLock
		Return oList
	End Function

	Private Function GetFolderContents2(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderItemCollection2 Implements IDFS.GetFolderContents2
		Dim oList As New DORVODOR_LANLAREL_FolderItemCollection2
		SyncLock Lock
			CheckUser(oUser)
			For Each oItem As DORVODOR_LANLAREL_FolderItem2 In FolderContents(oFolder)
				oList.Add(oItem)
			Next
		End SyncLock
		Return oList
	End Function

	Private Function GetFolderContents3(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderItemCollection3 Implements IDFS.GetFolderContents3
		Dim oList As New DORVODOR_LANLAREL_FolderItemCollection3
		SyncLock Lock
			CheckUser(oUser)
			For Each oItem As DORVODOR_LANLAREL_FolderItem3 In FolderContents(oFolder)
				oList.Add(oItem)
			Next
		End SyncLock
		Return oList
	End Function

#End Region

#Region "IDFS: items"

	Private Function GetFolderItem3Shell(ByVal sLANLAREL_ID As String, ByVal sItemID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderItem3 Implements IDFS.GetFolderItem3Shell
		SyncLock Lock
			CheckUser(oUser)
			Return MakeFolderItem3(RowByID("Items", sItemID), FirstRow("FolderItems", "ItemID", sItemID))
		End SyncLock
	End Function

	Private Function GetItemDetails(ByVal sLANLAREL_ID As String, ByVal sItem_ID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Item_Heavy Implements IDFS.GetItemDetails
		SyncLock Lock
			CheckUser(oUser)
			Return Documents.ItemHeavy(RowByID("Items", sItem_ID))
		End SyncLock
	End Function

	Private Function GetAllItemVersions(ByVal sLANLAREL_ID As String, ByVal sItem_ID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_ItemList Implements IDFS.GetAllItemVersions
		Dim oList As New DORVODOR_LANLAREL_ItemList
		SyncLock Lock
			CheckUser(oUser)
			For Each oRow As DataRow In Documents.VersionChain(RowByID("Items", sItem_ID))
				Dim oInfo As New DORVODOR_LANLAREL_ItemInfo
				FillItemBase(oInfo, oRow)
				oInfo.TypeID = CStr(oRow("TypeID"))
				oList.Add(oInfo)
			Next
		End SyncLock
		Return oList
	End Function

	Private Function GetItemWhereUsed2(ByVal sLANLAREL_ID As String, ByVal sItem_ID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderList Implements IDFS.GetItemWhereUsed2
		Dim oList As New DORVODOR_LANLAREL_FolderList
		SyncLock Lock
			CheckUser(oUser)
			RowByID("Items", sItem_ID)
			For Each oLink As DataRow In Rows("FolderItems", "ItemID", sItem_ID)
				Dim oFolder As DataRow = RowByID("Folders", CStr(oLink("FolderID")))
				Dim oRow As New DORVODOR_LANLAREL_FolderList_Row
				oRow.ID = CStr(oFolder("ID"))
				oRow.Display_Name = CStr(oFolder("DisplayName"))
				oRow.Status = CStr(oFolder("Status"))
				oRow.Create_Date = CStr(oFolder("CreateDate"))
				oRow.Release_Date = CStr(oFolder("ReleaseDate"))
				oRow.Expire_Date = CStr(oFolder("ExpireDate"))
				oRow.Version_Control_Type = CStr(oFolder("VersionControlType"))
				oRow.Content_Change_Style = CStr(oFolder("ContentChangeStyle"))
				oRow.Product_ID = CStr(oFolder("ProductID"))
				oRow.Display_Order = CStr(oLink("Sequence"))
				oRow.Item_ID = sItem_ID
				oList.Add(oRow)
			Next
		End SyncLock
		Return oList
	End Function

	Private Sub AddItemToFolder(ByVal oItem As DORVODOR_LANLAREL_FolderItem, ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal bRemoveItemFromSourceFolder As Boolean, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.AddItemToFolder
		SyncLock Lock
			Dim oUserRow As DataRow = CheckEdit(oUser)
			RowByID("Items", oItem.ID)
			RowByID("Folders", oFolder.ID)
			If bRemoveItemFromSourceFolder Then
				Dim oSource As DataRow = FirstRow("FolderItems", "FolderID", oItem.ParentInfo.Folder_ID, "ItemID", oItem.ID)
				If oSource IsNot Nothing Then
					oSource.Delete()
					Documents.Audit(oUserRow, oItem.ParentInfo.Folder_ID, "Remove From Folder", oItem.DisplayName & " moved to folder " & oFolder.DisplayName, "", "Folder")
				End If
			End If
			If FirstRow("FolderItems", "FolderID", oFolder.ID, "ItemID", oItem.ID) Is Nothing Then
				AddRow("FolderItems", "FolderID", oFolder.ID, "ItemID", oItem.ID, "Sequence", (Rows("FolderItems", "FolderID", oFolder.ID).Count + 1).ToString)
			End If
			Documents.Audit(oUserRow, oFolder.ID, "Add To Folder", oItem.DisplayName & " added to the folder", "", "Folder")
			Data.AcceptChanges()
			Save()
		End SyncLock
	End Sub

	Private Sub RemoveItemFromFolder(ByVal oItem As DORVODOR_LANLAREL_FolderItem, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.RemoveItemFromFolder
		SyncLock Lock
			Dim oUserRow As DataRow = CheckEdit(oUser)
			Dim oRow As DataRow = FirstRow("FolderItems", "FolderID", oItem.ParentInfo.Folder_ID, "ItemID", oItem.ID)
			If oRow Is Nothing Then Throw New ApplicationException("Document " & oItem.DisplayName & " is not in folder " & oItem.ParentInfo.Folder_DisplayName & ".")
			Documents.Audit(oUserRow, oItem.ParentInfo.Folder_ID, "Remove From Folder", oItem.DisplayName & " removed from the folder", "", "Folder")
			oRow.Delete()
			Data.AcceptChanges()
			Save()
		End SyncLock
	End Sub

	Private Sub UpdateItemStatus(ByVal sLANLAREL_ID As String, ByVal sItemID As String, ByVal sStatus As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal bEnforceSecurity As Boolean = False, Optional ByVal sLogComment As String = "") Implements IDFS.UpdateItemStatus
		SyncLock Lock
			Dim oUserRow As DataRow = CheckEdit(oUser)
			Dim oRow As DataRow = RowByID("Items", sItemID)
			oRow("Status") = sStatus
			AddRow("AuditLog", "ID", NewID, "AuditDateTime", NowText, "Message", "Status changed to " & sStatus, "Comment", sLogComment, "Action", "Status", _
				"ObjectID", sItemID, "ObjectType", "Item", "EntityID", CStr(oUserRow("EntityID")), "UserName", CStr(oUserRow("UserName")))
			Save()
		End SyncLock
	End Sub

	Private Function UpdateItemUnderChange(ByVal sLANLAREL_ID As String, ByVal sItemID As String, ByVal bUnderChange As Boolean, ByVal bAvailable As Boolean, ByVal sUnderChangeComment As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal bEnforceSecurity As Boolean = False, Optional ByVal sLogComment As String = "") As String Implements IDFS.UpdateItemUnderChange
		SyncLock Lock
			Return Documents.UnderChange(RowByID("Items", sItemID), bUnderChange, bAvailable, sUnderChangeComment, CheckEdit(oUser), sLogComment)
		End SyncLock
	End Function

	Private Function DuplicateExists(ByVal sLANLAREL_ID As String, ByVal sOwnerID As String, ByVal sItemTypeID As String, ByVal oAttributes As DORVODOR_Manifest_Attributes, ByVal oUser As DORVODOR_UserInfo) As Boolean Implements IDFS.DuplicateExists
		SyncLock Lock
			CheckUser(oUser)
			Return Documents.DuplicateExists(sOwnerID, sItemTypeID, oAttributes)
		End SyncLock
	End Function

	Private Function GetFileIdFromComponentID(ByVal sLANLAREL_ID As String, ByVal sComponentID As String, ByVal oUser As DORVODOR_UserInfo) As String Implements IDFS.GetFileIdFromComponentID
		SyncLock Lock
			CheckUser(oUser)
			Return CStr(RowByID("Components", sComponentID)("FileID"))
		End SyncLock
	End Function

#End Region

#Region "IDFS: links"

	Private Shared Function MakeLink(ByVal oRow As DataRow, ByVal sLoadingObjectID As String, ByVal bExtended As Boolean) As DORVODOR_LANLAREL_LinkInfo
		Dim oLink As New DORVODOR_LANLAREL_LinkInfo
		Dim bChildSide As Boolean = CStr(oRow("ParentID")) = sLoadingObjectID
		oLink.ID = CStr(oRow("ID"))
		oLink.LinkType = CStr(oRow("LinkType"))
		oLink.LoadingObjectID = sLoadingObjectID
		oLink.ObjectId = CStr(oRow(If(bChildSide, "ChildID", "ParentID")))
		oLink.ObjectType = CStr(oRow(If(bChildSide, "ChildType", "ParentType")))
		oLink.RelationShip = If(bChildSide, "Child", "Parent")
		If bExtended Then
			' the linked item in seven "||"-separated fields: DisplayName, Description, Status, Name, Number, Version, Revision
			Dim oItem As DataRow = FirstRow("Items", "ID", oLink.ObjectId)
			Dim aFields() As String = {"DisplayName", "Description", "Status", "Name", "Number", "Version", "Revision"}
			oLink.ExtendedInformation = String.Join("||", aFields.Select(Function(f) If(oItem Is Nothing, "", CStr(oItem(f)))).ToArray)
		End If
		Return oLink
	End Function

	Private Function CreateLink(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sChildObjectID As String, ByVal sChildObjectType As String, ByVal sLinkType As String, ByVal sParentObjectID As String, ByVal sParentObjectType As String) As Boolean Implements IDFS.CreateLink
		SyncLock Lock
			CheckEdit(oUser)
			If FirstRow("Links", "ChildID", sChildObjectID, "ParentID", sParentObjectID, "LinkType", sLinkType) IsNot Nothing Then Return False
			AddRow("Links", "ID", NewID, "ChildID", sChildObjectID, "ChildType", sChildObjectType, "LinkType", sLinkType, "ParentID", sParentObjectID, "ParentType", sParentObjectType)
			Save()
			Return True
		End SyncLock
	End Function

	Private Function GetAllChildLinks(ByVal sLANLAREL_ID As String, ByVal sLoadingObjectID As String, ByVal sLinkType As String, ByVal bIncludeExtendedInformation As Boolean, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_LinkList Implements IDFS.GetAllChildLinks
		Dim oList As New DORVODOR_LANLAREL_LinkList
		SyncLock Lock
			CheckUser(oUser)
			For Each oRow As DataRow In Rows("Links", "ParentID", sLoadingObjectID)
				If sLinkType = "" OrElse CStr(oRow("LinkType")) = sLinkType Then oList.Add(MakeLink(oRow, sLoadingObjectID, bIncludeExtendedInformation))
			Next
		End SyncLock
		Return oList
	End Function

	Private Function GetAllParentLinks(ByVal sLANLAREL_ID As String, ByVal sLoadingObjectID As String, ByVal sLinkType As String, ByVal bIncludeExtendedInformation As Boolean, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_LinkList Implements IDFS.GetAllParentLinks
		Dim oList As New DORVODOR_LANLAREL_LinkList
		SyncLock Lock
			CheckUser(oUser)
			For Each oRow As DataRow In Rows("Links", "ChildID", sLoadingObjectID)
				If sLinkType = "" OrElse CStr(oRow("LinkType")) = sLinkType Then oList.Add(MakeLink(oRow, sLoadingObjectID, bIncludeExtendedInformation))
			Next
		End SyncLock
		Return oList
	End Function

	Private Function GetAllFolderContentLinks(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal sLinkType As String, ByVal bIncludeExtendedInformation As Boolean, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_LinkList Implements IDFS.GetAllFolderContentLinks
		Dim oList As New DORVODOR_LANLAREL_LinkList
		SyncLock Lock
			CheckUser(oUser)
			For Each oContent As DataRow In Rows("FolderItems", "FolderID", oFolder.ID)
				For Each oRow As DataRow In Rows("Links", "ParentID", CStr(oContent("ItemID")))
					If sLinkType = "" OrElse CStr(oRow("LinkType")) = sLinkType Then oList.Add(MakeLink(oRow, CStr(oContent("ItemID")), bIncludeExtendedInformation))
				Next
			Next
		End SyncLock
		Return oList
	End Function

	Private Function NotCalled_DeleteLink(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sLinkID As String) As Boolean Implements IDFS.DeleteLink
		Throw New NotSupportedException("DeleteLink")
	End Function

	Private Function NotCalled_DeleteAllChildLinks(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sParentObjectID As String, ByVal sLinkType As String) As Boolean Implements IDFS.DeleteAllChildLinks
		Throw New NotSupportedException("DeleteAllChildLinks")
	End Function

	Private Function NotCalled_DeleteAllParentLinks(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sChildObjectID As String, ByVal sLinkType As String) As Boolean Implements IDFS.DeleteAllParentLinks
		Throw New NotSupportedException("DeleteAllParentLinks")
	End Function

#End Region

#Region "IDFS: logs"

	Private Sub CreateAccessLogEntry(ByVal sLANLAREL_ID As String, ByVal sItem_ID As String, ByVal sProduct_ID As String, ByVal lAuditLogAction As Long, ByVal sApplication As String, ByVal sMessage As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal lFileSize As Long = 0) Implements IDFS.CreateAccessLogEntry
		SyncLock Lock
			Dim oUserRow As DataRow = CheckUser(oUser)
			AddRow("AccessLog", "ID", NewID, "AccessDateTime", NowText, "ItemID", sItem_ID, "ProductID", sProduct_ID, "Action", lAuditLogAction.ToString, _
				"Application", sApplication, "Message", sMessage, "FileSize", lFileSize.ToString, "UserName", CStr(oUserRow("UserName")))
			Save()
		End SyncLock
	End Sub

	Private Sub NotCalled_CreateLogEntry(ByVal sLANLAREL_ID As String, ByVal sItem_ID As String, ByVal sMessage As String, ByVal oUser As DORVODOR_UserInfo) Implements IDFS.CreateLogEntry
		Throw New NotSupportedException("CreateLogEntry")
	End Sub

	Private Function SearchAuditLog(ByVal sLANLAREL_ID As String, ByVal sObjectID As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal sEntityID As String = "") As DORVODOR_LANLAREL_AuditLogCollection Implements IDFS.SearchAuditLog
		Dim oList As New DORVODOR_LANLAREL_AuditLogCollection
		SyncLock Lock
			CheckUser(oUser)
			For Each oRow As DataRow In Rows("AuditLog", "ObjectID", sObjectID)
				If sEntityID <> "" AndAlso CStr(oRow("EntityID")) <> sEntityID Then Continue For
				Dim oEntry As New DORVODOR_LANLAREL_AuditLogEntry
				oEntry.ID = CStr(oRow("ID"))
				oEntry.ObjectID = CStr(oRow("ObjectID"))
				oEntry.ObjectType_DisplayName = CStr(oRow("ObjectType"))
				oEntry.EntityID = CStr(oRow("EntityID"))
				Dim oEntity As DataRow = FirstRow("Users", "EntityID", oEntry.EntityID)
				oEntry.EntityDisplayName = If(oEntity Is Nothing, CStr(oRow("UserName")), CStr(oEntity("DisplayName")))
				oEntry.AuditDateTime = CDate(oRow("AuditDateTime"))
				oEntry.AuditAction = CInt(Val(oRow("Action")))
				oEntry.AuditAction_DisplayName = CStr(oRow("Action"))
				oEntry.AuditSubAction_DisplayName = CStr(oRow("Application"))
				oEntry.Message = CStr(oRow("Message")) & If(CStr(oRow("Comment")) = "", "", " - " & CStr(oRow("Comment")))
				Dim oItem As DataRow = FirstRow("Items", "ID", oEntry.ObjectID)
				If oItem IsNot Nothing Then oEntry.ObjectDisplayName = CStr(oItem("DisplayName"))
				oList.Add(oEntry)
			Next
		End SyncLock
		Return oList
	End Function

	''' <summary>An empty "Table" in its own DataSet with these columns, for the logs the item properties read by
	''' column name.</summary>
	Private Shared Function ClientTable(ByVal sColumns As String) As DataTable
		Dim oTable As DataTable = New DataSet("DocumentServer").Tables.Add("Table")
		For Each sColumn As String In sColumns.Split(","c)
			oTable.Columns.Add(sColumn)
		Next
		Return oTable
	End Function

	''' <summary>The item properties' Access tab. The filter "None" lets every entry through.</summary>
	Private Function GetLANLARELAccessLogByItem(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sItemID As String, ByVal sFilterName As String) As DataSet Implements IDFS.GetLANLARELAccessLogByItem
		SyncLock Lock
			CheckUser(oUser)
			Dim oTable As DataTable = ClientTable("Entity_Display_Name,Audit_DateTime,Audit_Action,Message,Portal_Display_Name,Product_Display_Name")
			For Each oRow As DataRow In Rows("AccessLog", "ItemID", sItemID).Where(Function(r) sFilterName = "" OrElse sFilterName = "None" OrElse CStr(r("UserName")) = sFilterName OrElse CStr(r("Application")) = sFilterName)
				Dim oUserRow As DataRow = FirstRow("Users", "UserName", CStr(oRow("UserName")))
				Dim oProduct As DataRow = FirstRow("Products", "ID", CStr(oRow("ProductID")))
				Dim oPortal As DataRow = If(oProduct Is Nothing, Nothing, FirstRow("Portals", "ID", CStr(oProduct("PortalID"))))
				oTable.Rows.Add(If(oUserRow Is Nothing, oRow("UserName"), oUserRow("DisplayName")), oRow("AccessDateTime"), oRow("Action"), oRow("Message"), _
					If(oPortal Is Nothing, "", oPortal("DisplayName")), If(oProduct Is Nothing, "", oProduct("DisplayName")))
			Next
			Return oTable.DataSet
		End SyncLock
	End Function

	''' <summary>The item properties' History tab: the log of every version of a document, asked for by its source item
	''' ID. Every action this server logs on a document creates or edits it, so "CreateAndEdits" lets all through.</summary>
	Private Function GetLANLARELEnhancedAuditLog(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sItemID As String, ByVal sFilterName As String) As DataSet Implements IDFS.GetLANLARELEnhancedAuditLog
		SyncLock Lock
			CheckUser(oUser)
			Dim oTable As DataTable = ClientTable("Entity_Name,Audit_DateTime,Document_Name,Status_Text,Version,Revision,Audit_Action_Text,Audit_SubAction_Text,Message,Status,Under_Change_Status")
			For Each oItem As DataRow In Data.Tables("Items").Rows
				If CStr(oItem("ID")) <> sItemID AndAlso CStr(oItem("SourceItemID")) <> sItemID Then Continue For
				For Each oRow As DataRow In Rows("AuditLog", "ObjectID", CStr(oItem("ID"))).Where(Function(r) sFilterName = "" OrElse sFilterName = "CreateAndEdits" OrElse CStr(r("UserName")) = sFilterName OrElse CStr(r("Action")) = sFilterName)
					Dim oUserRow As DataRow = FirstRow("Users", "UserName", CStr(oRow("UserName")))
					oTable.Rows.Add(If(oUserRow Is Nothing, oRow("UserName"), oUserRow("DisplayName")), oRow("AuditDateTime"), oItem("DisplayName"), oItem("Status"), oItem("Version"), oItem("Revision"), _
						oRow("Action"), oRow("Application"), oRow("Message"), StatusBit(CStr(oItem("Status"))), Array.IndexOf(New String() {"UnderChangeAvailable", "UnderChangeUnavailable"}, CStr(oItem("UnderChangeStatus"))) + 1)
				Next
			Next
			Return oTable.DataSet
		End SyncLock
	End Function

	Private Function GetLANLARELExceptionLogEntries(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1) As DataSet Implements IDFS.GetLANLARELExceptionLogEntries
		SyncLock Lock
			CheckUser(oUser)
			Return LogSet("ExceptionLog", Rows("ExceptionLog"), iStartRecord, iMaxRecords, iTotalRecords)
		End SyncLock
	End Function

	Private Function GetLANLARELExceptionLogDetails(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sExceptionID As String) As DataSet Implements IDFS.GetLANLARELExceptionLogDetails
		SyncLock Lock
			CheckUser(oUser)
			Return TableAsDataSet(Rows("ExceptionLog", "ID", sExceptionID), "ExceptionLog")
		End SyncLock
	End Function

#End Region

End Class
