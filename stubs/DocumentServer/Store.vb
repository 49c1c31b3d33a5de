' Stands in for the document server (the DORVODOR/LANLAREL server that the client reaches over .NET Remoting).
' The store: one DataSet kept as Store.xml in the data folder, seeded from DocumentServerSeed.xml beside
' the program, and a Vault folder with the stored files.

Friend Module Store

	' Table name, then its columns. Every value is kept as a string.
	Private ReadOnly aTables() As String = { _
		"Site:ID,DisplayName,ViewerURL,LibraryID,WebAppPath,DatabaseVersion,CoreVersion,MinimumClientVersion,PromptUserName,PromptPassword,CreationEntityID", _
		"Users:EntityID,UserName,Password,DisplayName,FirstName,LastName,Email,CompanyID,IsAdmin,CanEdit,FolderID", _
		"Companies:ID,DisplayName,LibraryID,FolderID,Status", _
		"Owners:ID,DisplayName,FirstName,LastName,CompanyID,FolderID,Status", _
		"Roles:ID,EntityID,DisplayName,CompanyID", _
		"Portals:ID,DisplayName,Description,OwnerID,FolderID,Status", _
		"Products:ID,DisplayName,Description,PortalID,OwnerID,FolderID,Status,ProductTypeID,ProductTypeName,Password,CreateDate,ReleaseDate,ExpireDate", _
		"ProductAttributes:ProductID,AttributeID,DisplayName,Value", _
		"Folders:ID,DisplayName,ParentFolderID,ProductID,Type,Status,Sequence,ContentChangeStyle,VersionControlType,CreateDate,ReleaseDate,ExpireDate", _
		"ItemTypes:ID,DisplayName,Description,Status,ObjectID,Scope", _
		"AttributeDefs:ItemTypeID,ID,DisplayName,Description,Type,MaxLength,Required,Class,ListID", _
		"Defaults:Application,ObjectID,Name,Value", _
		"Items:ID,DisplayName,Description,TypeID,OwnerID,ProductID,Status,Version,Revision,IsCurrent,PreviousVersionID,NextVersionID,SourceItemID,SourceApplication,SourceType,UnderChangeStatus,UnderChangeEntityID,UnderChangeComment,CreateDate,LastEditDate,Name,Number,DefaultDesignFormatID,DefaultViewableFormatID,DefaultPrintableFormatID,DefaultElectronicFormatID,DefaultMarkupFormatID", _
		"ItemAttributes:ItemID,AttributeID,Value", _
		"FolderItems:FolderID,ItemID,Sequence", _
		"Formats:ID,ItemID,FormatTypeID,DisplayName", _
		"FormatAttributes:FormatID,AttributeID,Value", _
		"Components:ID,FormatID,FileID,DisplayName", _
		"Files:ID,VaultName,OriginalName,Hash,Size", _
		"Links:ID,ChildID,ChildType,LinkType,ParentID,ParentType", _
		"AuditLog:ID,AuditDateTime,Message,Comment,Action,Application,ObjectID,ObjectType,EntityID,UserName,LoginName,MapRowID,AssemblyName,AssemblyVersion,IPAddress", _
		"ExceptionLog:ID,LogDateTime,Message,StackTrace,Comment,AssemblyName,AssemblyVersion,ComputerName,UserName,LoginName,MapRowID", _
		"AccessLog:ID,AccessDateTime,ItemID,ProductID,Action,Application,Message,FileSize,UserName"}

	Friend Data As DataSet
	Friend DataPath As String
	Friend ReadOnly Lock As New Object

	Friend ReadOnly Property VaultPath() As String
		Get
			Return Path.Combine(DataPath, "Vault")
		End Get
	End Property

	Friend ReadOnly Property UploadPath() As String
		Get
			Return Path.Combine(DataPath, "Uploads")
		End Get
	End Property

	Friend Sub Open(ByVal sDataPath As String, ByVal sSeedFile As String)
		DataPath = Path.GetFullPath(sDataPath)
		Directory.CreateDirectory(VaultPath)
		Directory.CreateDirectory(UploadPath)
		Data = New DataSet("DocumentServer")
		For Each sTable As String In aTables
			Dim oTable As DataTable = Data.Tables.Add(sTable.Split(":"c)(0))
			For Each sColumn As String In sTable.Split(":"c)(1).Split(","c)
				oTable.Columns.Add(sColumn, GetType(String)).DefaultValue = ""
			Next
		Next
		Dim sStoreFile As String = Path.Combine(DataPath, "Store.xml")
		If File.Exists(sStoreFile) Then
			Data.ReadXml(sStoreFile, XmlReadMode.IgnoreSchema)
		Else
			Data.ReadXml(sSeedFile, XmlReadMode.IgnoreSchema)
		End If
		' elements the file leaves out read as DBNull: every value is a string here
		For Each oTable As DataTable In Data.Tables
			For Each oRow As DataRow In oTable.Rows
				For Each oColumn As DataColumn In oTable.Columns
					If IsDBNull(oRow(oColumn)) Then oRow(oColumn) = ""
				Next
			Next
		Next
		Save()
	End Sub

	Friend Sub Save()
		Data.AcceptChanges()
		Dim sStoreFile As String = Path.Combine(DataPath, "Store.xml")
		Data.WriteXml(sStoreFile & ".new")
		If File.Exists(sStoreFile) Then File.Delete(sStoreFile)
		File.Move(sStoreFile & ".new", sStoreFile)
	End Sub

	''' <summary>Rows of a table where each named column equals the given value (name, value, name, value...).</summary>
	Friend Function Rows(ByVal sTable As String, ByVal ParamArray aWhere() As String) As List(Of DataRow)
		Dim oResult As New List(Of DataRow)
		For Each oRow As DataRow In Data.Tables(sTable).Rows
			Dim bMatch As Boolean = True
			For i As Integer = 0 To aWhere.Length - 2 Step 2
				If Not String.Equals(CStr(oRow(aWhere(i))), aWhere(i + 1), StringComparison.OrdinalIgnoreCase) Then
					bMatch = False
					Exit For
				End If
			Next
			If bMatch Then oResult.Add(oRow)
		Next
		Return oResult
	End Function

	Friend Function FirstRow(ByVal sTable As String, ByVal ParamArray aWhere() As String) As DataRow
		Dim oRows As List(Of DataRow) = Rows(sTable, aWhere)
		If oRows.Count = 0 Then Return Nothing
		Return oRows(0)
	End Function

	''' <summary>The row with this ID, or an error the client shows.</summary>
	Friend Function RowByID(ByVal sTable As String, ByVal sID As String, Optional ByVal sIDColumn As String = "ID") As DataRow
		Dim oRow As DataRow = FirstRow(sTable, sIDColumn, sID)
		If oRow Is Nothing Then Throw New ApplicationException(sTable.TrimEnd("s"c) & " " & sID & " does not exist.")
		Return oRow
	End Function

	''' <summary>Adds a row (name, value, name, value...) and returns it.</summary>
	Friend Function AddRow(ByVal sTable As String, ByVal ParamArray aValues() As String) As DataRow
		Dim oRow As DataRow = Data.Tables(sTable).NewRow
		For i As Integer = 0 To aValues.Length - 2 Step 2
			oRow(aValues(i)) = If(aValues(i + 1), "")
		Next
		Data.Tables(sTable).Rows.Add(oRow)
		Return oRow
	End Function

	Friend Function NewID() As String
		Return Guid.NewGuid.ToString.ToUpper
	End Function

	Friend Function NowText() As String
		Return Now.ToString("yyyy-MM-dd HH:mm:ss")
	End Function

	Friend Function IsYes(ByVal sValue As String) As Boolean
		Return sValue.Trim.ToUpper = "TRUE" OrElse sValue.Trim.ToUpper = "YES" OrElse sValue.Trim = "1"
	End Function

	''' <summary>A copy of a table, for the log members that answer with a DataSet. It is named "Table", as a data
	''' adapter names it: the client's log viewers read Tables("Table").</summary>
	Friend Function TableAsDataSet(ByVal oRows As IEnumerable(Of DataRow), ByVal sTable As String) As DataSet
		Dim oSet As New DataSet("DocumentServer")
		Dim oTable As DataTable = Data.Tables(sTable).Clone
		oTable.TableName = "Table"
		For Each oRow As DataRow In oRows
			oTable.ImportRow(oRow)
		Next
		oSet.Tables.Add(oTable)
		Return oSet
	End Function

	''' <summary>SHA1 bytes in decimal separated by spaces, the client's own hash form.</summary>
	Friend Function FileHash(ByVal sFullPath As String) As String
		Using oSha As New System.Security.Cryptography.SHA1Managed, oStream As New FileStream(sFullPath, FileMode.Open, FileAccess.Read, FileShare.Read)
			Dim oText As New System.Text.StringBuilder
			For Each b As Byte In oSha.ComputeHash(oStream)
				oText.Append(b.ToString & " ")
			Next
			Return oText.ToString.Trim
		End Using
	End Function

	''' <summary>The user that the call names, or an exception for a wrong user or password. The login dialogs
	''' send "stored[Prompt]typed": the typed part is the one that counts.</summary>
	Friend Function CheckUser(ByVal oUser As DORVODOR_UserInfo) As DataRow
		If oUser Is Nothing Then Throw New ApplicationException("DORVODOR_101, No user was given.")
		Dim sName As String = PromptedPart(oUser.UserName)
		Dim sPassword As String = PromptedPart(oUser.UserPassword)
		Dim oRow As DataRow = FirstRow("Users", "UserName", sName)
		If oRow Is Nothing OrElse CStr(oRow("Password")) <> sPassword Then
			Throw New ApplicationException("DORVODOR_102, Login failed for user '" & sName & "'.")
		End If
		Return oRow
	End Function

	Private Function PromptedPart(ByVal sValue As String) As String
		If sValue Is Nothing Then Return ""
		If sValue.IndexOf("[Prompt]") >= 0 Then sValue = sValue.Substring(sValue.LastIndexOf("[Prompt]") + "[Prompt]".Length)
		Return sValue.Trim
	End Function

End Module
