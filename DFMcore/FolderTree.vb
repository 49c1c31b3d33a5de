' Holds a folder hierarchy in memory as a flat DataTable with one row per folder, keyed by
' ChildFolderID; ParentFolderID links each folder to its parent and ProductID links it to its
' product. DFM_TablesFolderTree owns the table and returns DFM_TablesFolderTreeRow copies. A copy
' built by GetClassFromDataRow writes each non-key change back through UpdateRow, which replaces
' the stored DataRow at the same position. The children of a folder, or all folders of a product,
' come back as new collections sorted by DisplayOrder, which is kept as a Decimal column.
Imports System.Data.SqlServerCe
Imports DFMcore.DFM_Core.Functions
Imports System.Collections.Generic

#Region " DFM FolderTree Collection object"
Public Class DFM_TablesFolderTree

	''' <summary>
	''' Every filter in this class reads this table; only ChildFolderID is unique in it.
	''' </summary>
	Private dtFolderTree As DataTable = Nothing
	'------------------------------------------------
	Public Sub New()
		SetLocalDataTableSchema()
	End Sub

	Friend Property DataTable() As DataTable
		Get
			Return dtFolderTree
		End Get
		Set(ByVal Value As DataTable)
			dtFolderTree = Value
		End Set
	End Property

	''' <summary>
	''' Copies the row into a new DataRow. A folder ID already present breaks the primary key, and
	''' the DataTable throws.
	''' </summary>
	Public Sub Add(ByVal oRow As DFM_TablesFolderTreeRow)
		dtFolderTree.Rows.Add(GetDataRowFromClass(oRow))
	End Sub

	Public Sub ClearAll()
		dtFolderTree.Clear()
	End Sub

	Public Sub ClearProductFolders(ByVal sProductID As String)
		Dim aoFoundRows() As DataRow = Nothing
		Dim oFrow As DataRow

		aoFoundRows = dtFolderTree.Select("[ProductID] = '" & sProductID & "'")
		For Each oFrow In aoFoundRows
			dtFolderTree.Rows.Remove(oFrow)
		Next
		aoFoundRows = Nothing
	End Sub

	''' <summary>
	''' As the default property, tree("F1") tells whether a folder with that ID exists anywhere in
	''' the table, whatever its parent or product.
	''' </summary>
	Default Public ReadOnly Property Contains(ByVal sFolderID As String) As Boolean
		Get
			Dim aoFoundRows() As DataRow = Nothing

			aoFoundRows = dtFolderTree.Select("[ChildFolderID] = '" & sFolderID & "'")
			If aoFoundRows.Length = 0 Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	Public ReadOnly Property Count() As Integer
		Get
			Return dtFolderTree.Rows.Count
		End Get
	End Property

	''' <summary>
	''' A missing folder yields a new empty row rather than Nothing, so callers must check
	''' ChildFolderID for "".
	''' </summary>
	Public ReadOnly Property Item(ByVal sFolderID As String) As DFM_TablesFolderTreeRow
		Get
			Dim oDrow As DataRow = Nothing

			oDrow = ItemAsDataRow(sFolderID)
			If IsNothing(oDrow) Then
				Return New DFM_TablesFolderTreeRow
			Else
				Return GetClassFromDataRow(oDrow)
			End If
		End Get
	End Property

	Friend ReadOnly Property ItemAsDataRow(ByVal sChildFolderID As String) As DataRow
		Get
			Dim aoFoundRows() As DataRow = Nothing

			aoFoundRows = dtFolderTree.Select("[ChildFolderID] = '" & sChildFolderID & "'")
			If aoFoundRows.Length = 0 Then
				Return Nothing
			Else
				Return aoFoundRows(0)
			End If
		End Get
	End Property

	''' <summary>
	''' Only the folder's own row is removed; rows whose ParentFolderID names it stay in the table.
	''' </summary>
	Public Sub Remove(ByVal sChildFolderID As String)
		Dim oFoundDrow As DataRow = ItemAsDataRow(sChildFolderID)
		If Not oFoundDrow Is Nothing Then dtFolderTree.Rows.Remove(oFoundDrow)
	End Sub

	Public ReadOnly Property Row(ByVal iIndex As Integer) As DFM_TablesFolderTreeRow
		Get
			' One-based: Row(1) reads Rows(0).
			Return GetClassFromDataRow(dtFolderTree.Rows(iIndex - 1))
		End Get
	End Property


	''' <summary>
	''' Removal must precede the insert because the replacement shares the ChildFolderID key.
	''' Reinserting at the saved index keeps the positional order that Row(i) reads. A row whose ID
	''' is no longer in the table is ignored.
	''' </summary>
	Friend Sub UpdateRow(ByVal oRow As DFM_TablesFolderTreeRow)
		Dim oDrow As DataRow = Nothing
		Dim iOldPosition As Integer

		oDrow = ItemAsDataRow(oRow.ChildFolderID)
		If Not oDrow Is Nothing Then
			iOldPosition = dtFolderTree.Rows.IndexOf(oDrow)
			dtFolderTree.Rows.Remove(oDrow)
			dtFolderTree.Rows.InsertAt(GetDataRowFromClass(oRow), iOldPosition)
		End If
		oDrow = Nothing
	End Sub

	Private Function GetChildFoldersAsRowArray(ByVal sParentFolderID As String) As DataRow()
		Dim aoFoundRows() As DataRow = Nothing

		' DisplayOrder here is a Decimal column, so the sort is numeric: orders 10, 2 and 1 come
		' back as 1, 2, 10. Only direct children are returned; going deeper means calling again
		' with each child's ChildFolderID.
		aoFoundRows = dtFolderTree.Select("[ParentFolderID] = '" & sParentFolderID & "'", "[DisplayOrder]")
		Return aoFoundRows
	End Function

	Public Function GetChildFolders(ByVal sParentFolderID As String) As DFM_TablesFolderTree
		Dim aoFoundRows() As DataRow = Nothing
		Dim oDataRow As DataRow
		Dim oDFolder As New DFM_TablesFolderTree

		aoFoundRows = GetChildFoldersAsRowArray(sParentFolderID)
		For Each oDataRow In aoFoundRows
			oDFolder.Add(GetClassFromDataRow(oDataRow))
		Next
		Return oDFolder
	End Function

	Private Function GetProductFolderTreeAsRowArray(ByVal sProductID As String) As DataRow()
		Dim aoFoundRows() As DataRow = Nothing

		aoFoundRows = dtFolderTree.Select("[ProductID] = '" & sProductID & "'", "[DisplayOrder]")
		Return aoFoundRows
	End Function

	''' <summary>
	''' Filters the ProductID column with the value passed as sProjectID. Every folder of that
	''' product, at every depth, comes back in one list sorted by DisplayOrder alone, so parents and
	''' children are interleaved by order value rather than grouped.
	''' </summary>
	Public Function GetProductFolderTree(ByVal sProjectID As String) As DFM_TablesFolderTree
		Dim aoFoundRows() As DataRow = Nothing
		Dim oDataRow As DataRow
		Dim oDFolderTree As New DFM_TablesFolderTree

		aoFoundRows = GetProductFolderTreeAsRowArray(sProjectID)
		For Each oDataRow In aoFoundRows
			oDFolderTree.Add(GetClassFromDataRow(oDataRow))
		Next
		Return oDFolderTree
	End Function

#Region "Management Functions"
	''' <summary>
	''' Fields are filled before ParentCollection is set, so the setters' write-back stays off until
	''' the copy is complete.
	''' </summary>
	Friend Function GetClassFromDataRow(ByVal oDataRow As DataRow) As DFM_TablesFolderTreeRow
		Dim oReturnRow As New DFM_TablesFolderTreeRow

		oReturnRow.ChildFolderDisplayName = Database.GetStringFieldFromRow(oDataRow, "ChildFolderDisplayName")
		oReturnRow.ChildFolderID = Database.GetStringFieldFromRow(oDataRow, "ChildFolderID")
		oReturnRow.ChildFolderStatus = Database.GetStringFieldFromRow(oDataRow, "ChildFolderStatus")
		oReturnRow.ChildFolderReleaseDate = Database.GetStringFieldFromRow(oDataRow, "ChildFolderReleaseDate")
		oReturnRow.ChildFolderExpireDate = Database.GetStringFieldFromRow(oDataRow, "ChildFolderExpireDate")

		' The Decimal column narrows to the row's Integer property. CType rounds halves to even,
		' so 2.5 reads as 2 and 3.5 as 4, and that rounded value is what UpdateRow later writes
		' back.
		oReturnRow.DisplayOrder = CType(Database.GetDecimalFieldFromRow(oDataRow, "DisplayOrder"), Integer)
		oReturnRow.ParentFolderID = Database.GetStringFieldFromRow(oDataRow, "ParentFolderID")
		oReturnRow.ProductID = Database.GetStringFieldFromRow(oDataRow, "ProductID")

		oReturnRow.ParentCollection = Me
		Return oReturnRow
	End Function

	Friend Function GetDataRowFromClass(ByVal oRow As DFM_TablesFolderTreeRow) As DataRow
		Dim oDataRow As DataRow = Nothing

		oDataRow = dtFolderTree.NewRow()
		oDataRow("ChildFolderDisplayName") = oRow.ChildFolderDisplayName
		oDataRow("ChildFolderID") = oRow.ChildFolderID
		oDataRow("ChildFolderStatus") = oRow.ChildFolderStatus
		oDataRow("ChildFolderReleaseDate") = oRow.ChildFolderReleaseDate
		oDataRow("ChildFolderExpireDate") = oRow.ChildFolderExpireDate

		oDataRow("DisplayOrder") = oRow.DisplayOrder
		oDataRow("ParentFolderID") = oRow.ParentFolderID
		oDataRow("ProductID") = oRow.ProductID

		Return oDataRow
	End Function

	Private Sub SetLocalDataTableSchema()
		' A one-element array in VB, holding ChildFolderID as the sole key.
		Dim primary_keys(0) As DataColumn

		If IsNothing(dtFolderTree) Then
			dtFolderTree = New DataTable("FolderTree")
			'----------------------------
			dtFolderTree.Columns.Add(New DataColumn("ChildFolderID", Type.GetType("System.String")))
			dtFolderTree.Columns.Add(New DataColumn("ChildFolderDisplayName", Type.GetType("System.String")))
			dtFolderTree.Columns.Add(New DataColumn("ChildFolderStatus", Type.GetType("System.String")))
			dtFolderTree.Columns.Add(New DataColumn("ChildFolderReleaseDate", Type.GetType("System.String")))
			dtFolderTree.Columns.Add(New DataColumn("ChildFolderExpireDate", Type.GetType("System.String")))
			dtFolderTree.Columns.Add(New DataColumn("DisplayOrder", Type.GetType("System.Decimal")))
			dtFolderTree.Columns.Add(New DataColumn("ParentFolderID", Type.GetType("System.String")))
			dtFolderTree.Columns.Add(New DataColumn("ProductID", Type.GetType("System.String")))
			'----------------------------
			primary_keys(0) = dtFolderTree.Columns(0)
			'----------------------------
			dtFolderTree.PrimaryKey = primary_keys
		End If
	End Sub
#End Region
End Class
#End Region

#Region " DFM FolderTree Row object"
''' <summary>
''' Editable copy of one folder row. When tied to a collection, the ChildFolderID key is locked and
''' every other setter writes the whole row back into the table.
''' </summary>
Public Class DFM_TablesFolderTreeRow
	Private oParentCollection As DFM_TablesFolderTree = Nothing
	Private DFMex As New DFM_Exception
	'------------------------------------------------
	Private sChildFolderID As String = ""
	Private sChildFolderDisplayName As String = ""
	Private sChildFolderStatus As String = ""
	Private sChildFolderReleaseDate As String = ""
	Private sChildFolderExpireDate As String = ""
	Private iDisplayOrder As Integer = 0
	Private sParentFolderID As String = ""
	Private sProductID As String = ""


	Friend Property ParentCollection() As DFM_TablesFolderTree
		Get
			Return oParentCollection
		End Get
		Set(ByVal Value As DFM_TablesFolderTree)
			oParentCollection = Value
		End Set
	End Property

	Public Property ChildFolderID() As String
		Get
			Return sChildFolderID
		End Get
		Set(ByVal Value As String)
			' Allowed while the ID is still empty or the row is detached. Otherwise the change is
			' handed to DFMex.ThrowEx, because UpdateRow finds the stored row by this ID.
			If sChildFolderID = "" OrElse oParentCollection Is Nothing Then
				sChildFolderID = Value
			Else
				DFMex.ThrowEx(New Exception("DFM_075, Can not update the primary key of a collection item."))
			End If
		End Set
	End Property

	Public Property ChildFolderDisplayName() As String
		Get
			Return sChildFolderDisplayName
		End Get
		Set(ByVal Value As String)
			sChildFolderDisplayName = Value
			UpdateParentCollection()
		End Set
	End Property

	Public Property ChildFolderStatus() As String
		Get
			Return sChildFolderStatus
		End Get
		Set(ByVal Value As String)
			sChildFolderStatus = Value
			UpdateParentCollection()
		End Set
	End Property

	Public Property ChildFolderReleaseDate() As String
		Get
			Return sChildFolderReleaseDate
		End Get
		Set(ByVal Value As String)
			sChildFolderReleaseDate = Value
			UpdateParentCollection()
		End Set
	End Property

	Public Property ChildFolderExpireDate() As String
		Get
			Return sChildFolderExpireDate
		End Get
		Set(ByVal Value As String)
			sChildFolderExpireDate = Value
			UpdateParentCollection()
		End Set
	End Property

	Public Property DisplayOrder() As Integer
		Get
			Return iDisplayOrder
		End Get
		Set(ByVal Value As Integer)
			' Each setter triggers a full remove-and-reinsert of the stored row, so setting
			' several fields on an attached row replaces it once per field.
			iDisplayOrder = Value
			UpdateParentCollection()
		End Set
	End Property

	Public Property ParentFolderID() As String
		Get
			Return sParentFolderID
		End Get
		Set(ByVal Value As String)
			sParentFolderID = Value
			UpdateParentCollection()
		End Set
	End Property

	Public Property ProductID() As String
		Get
			Return sProductID
		End Get
		Set(ByVal Value As String)
			sProductID = Value
			UpdateParentCollection()
		End Set
	End Property

	''' <summary>
	''' Converting the row to a string yields the folder's display name rather than the type name.
	''' </summary>
	Public Overrides Function ToString() As String
		Return sChildFolderDisplayName
	End Function

	''' <summary>
	''' A new folder with this row's name, ID, dates, status and parent folder ID. Its ParentInfo
	''' is left for the caller.
	''' </summary>
	Public Function ToFolder() As PelnoRa.DORVODOR_LANLAREL_Folder
		' DisplayOrder and ProductID are not carried over to the folder.
		ToFolder = New PelnoRa.DORVODOR_LANLAREL_Folder
		ToFolder.DisplayName = sChildFolderDisplayName
		ToFolder.ExpireDate = sChildFolderExpireDate
		ToFolder.ID = sChildFolderID
		ToFolder.ReleaseDate = sChildFolderReleaseDate
		ToFolder.Status = sChildFolderStatus
		ToFolder.ParentFolderId = sParentFolderID
	End Function

#Region "Management Functions"
	Private Sub UpdateParentCollection()
		If Not oParentCollection Is Nothing Then
			oParentCollection.UpdateRow(Me)
		End If
	End Sub
#End Region
End Class
#End Region
