' Keeps in memory which items sit in which folders: one DataTable row per folder/item pair, with
' its display order and product, keyed by FolderID and ItemID together. DFM_TablesFolderContents
' owns the table and hands out DFM_TablesFolderContentsRow objects that are detached copies of
' table rows. A copy built by GetClassFromDataRow keeps a back reference, so setting its
' DisplayOrder or ProductID calls UpdateRow, which swaps a fresh DataRow in at the same position.
' Key fields can only be set while empty or while the copy has no parent collection.
Imports System.Data.SqlServerCe
Imports DFMcore.DFM_Core.Functions
Imports System.Collections.Generic

#Region "FolderContents Collection object"
Public Class DFM_TablesFolderContents

	''' <summary>
	''' Built by SetLocalDataTableSchema in the constructor; every lookup filters it with
	''' DataTable.Select expressions built from the given IDs.
	''' </summary>
	Private dtFolderContents As DataTable = Nothing

	Public Sub New()
		SetLocalDataTableSchema()
	End Sub

	Friend Property DataTable() As DataTable
		Get
			Return dtFolderContents
		End Get
		Set(ByVal Value As DataTable)
			dtFolderContents = Value
		End Set
	End Property

	''' <summary>
	''' The values are copied into a new DataRow, so later changes to oRow reach the table only if
	''' oRow is tied to a collection. A second entry with the same FolderID and ItemID breaks the
	''' primary key, and the DataTable throws.
	''' </summary>
	Public Sub Add(ByVal oRow As DFM_TablesFolderContentsRow)
		dtFolderContents.Rows.Add(GetDataRowFromClass(oRow))
	End Sub

	Public Sub ClearAll()
		dtFolderContents.Clear()
	End Sub

	Public Sub ClearFolderContents(ByVal sFolderID As String)
		Dim aoFoundRows() As DataRow = Nothing
		Dim oFrow As DataRow

		' Select returns an array snapshot, so removing the found rows inside the loop does not
		' disturb the iteration.
		aoFoundRows = dtFolderContents.Select("[FolderID] = '" & sFolderID & "'")
		For Each oFrow In aoFoundRows
			dtFolderContents.Rows.Remove(oFrow)
		Next
		aoFoundRows = Nothing
	End Sub

	Public Sub ClearProductFolderContents(ByVal sProductID As String)
		Dim aoFoundRows() As DataRow = Nothing
		Dim oFrow As DataRow

		aoFoundRows = dtFolderContents.Select("[ProductID] = '" & sProductID & "'")
		For Each oFrow In aoFoundRows
			dtFolderContents.Rows.Remove(oFrow)
		Next
		aoFoundRows = Nothing
	End Sub

	''' <summary>
	''' As the default property, collection("A") tests membership on ItemID alone. An empty
	''' sFolderID or sProductID leaves that column out of the filter, so ("A", "", "P1") matches
	''' item A in any folder of product P1.
	''' </summary>
	Default Public ReadOnly Property Contains(ByVal sItemID As String, Optional ByVal sFolderID As String = "", Optional ByVal sProductID As String = "") As Boolean
		Get
			Dim aoFoundRows() As DataRow = Nothing
			Dim sFilter As String = ""

			sFilter = "[ItemID] = '" & sItemID & "'"
			If sFolderID <> "" Then
				sFilter = sFilter & " AND [FolderID] = '" & sFolderID & "'"
			End If
			If sProductID <> "" Then
				sFilter = sFilter & " AND [ProductID] = '" & sProductID & "'"
			End If
			aoFoundRows = dtFolderContents.Select(sFilter)
			If aoFoundRows.Length = 0 Then
				Return False
			Else
				Return True
			End If
		End Get
	End Property

	Public ReadOnly Property Count() As Integer
		Get
			Return dtFolderContents.Rows.Count
		End Get
	End Property


	''' <summary>
	''' Never returns Nothing: a missing pair yields a new empty row with no parent collection, so
	''' callers must test its ItemID for "" to detect a miss.
	''' </summary>
	Public ReadOnly Property Item(ByVal sItemID As String, ByVal sFolderID As String) As DFM_TablesFolderContentsRow
		Get
			Dim oDrow As DataRow = Nothing

			oDrow = ItemAsDataRow(sItemID, sFolderID)
			If IsNothing(oDrow) Then
				Return New DFM_TablesFolderContentsRow
			Else
				Return GetClassFromDataRow(oDrow)
			End If
		End Get
	End Property

	Friend ReadOnly Property ItemAsDataRow(ByVal sItemID As String, ByVal sFolderID As String) As DataRow
		Get
			Dim aoFoundRows() As DataRow = Nothing

			' FolderID and ItemID form the primary key, so at most one row can match and taking
			' the first is exact.
			aoFoundRows = dtFolderContents.Select("[ItemID] = '" & sItemID & "' AND [FolderID] = '" & sFolderID & "'")
			If aoFoundRows.Length = 0 Then
				Return Nothing
			Else
				Return aoFoundRows(0)
			End If
		End Get
	End Property

	''' <summary>
	''' The optional folder decides the scope. The all-folders case also ignores ProductID, so the
	''' item is dropped under every product.
	''' </summary>
	Public Sub Remove(ByVal sItemID As String, Optional ByVal sFolderID As String = "")
		If sFolderID = "" Then
			'Remove all occurences of the ItemID in all folders
			Dim aoDataRows() As DataRow = Nothing
			Dim oTmpDrow As DataRow

			aoDataRows = GetItemWhereUsedAsRowArray(sItemID)
			For Each oTmpDrow In aoDataRows
				dtFolderContents.Rows.Remove(oTmpDrow)
			Next
			aoDataRows = Nothing
		Else
			'Remove only a single occurence of the ItemID in the specified folder
			Dim oFoundDrow As DataRow = ItemAsDataRow(sItemID, sFolderID)
			If Not oFoundDrow Is Nothing Then
				dtFolderContents.Rows.Remove(oFoundDrow)
			End If
		End If
	End Sub

	''' <summary>
	''' One-based: Row(1) reads Rows(0). An index of 0 or above Count fails in the
	''' DataRowCollection.
	''' </summary>
	Public ReadOnly Property Row(ByVal iIndex As Integer) As DFM_TablesFolderContentsRow
		Get
			Return GetClassFromDataRow(dtFolderContents.Rows(iIndex - 1))
		End Get
	End Property


	''' <summary>
	''' Looks up the stored row by the copy's keys, removes it and inserts the new DataRow at the
	''' old index, so positional order survives. Removal must come first because the new row carries
	''' the same primary key and would clash. If the keys match no row, nothing happens.
	''' </summary>
	Friend Sub UpdateRow(ByVal oRow As DFM_TablesFolderContentsRow)
		Dim oDrow As DataRow = Nothing
		Dim iOldPosition As Integer

		oDrow = ItemAsDataRow(oRow.ItemID, oRow.FolderID)
		If Not oDrow Is Nothing Then
			iOldPosition = dtFolderContents.Rows.IndexOf(oDrow)
			dtFolderContents.Rows.Remove(oDrow)
			dtFolderContents.Rows.InsertAt(GetDataRowFromClass(oRow), iOldPosition)
		End If
		oDrow = Nothing
	End Sub


	Private Function GetFolderContentsAsRowArray(ByVal sFolderID As String) As DataRow()
		Dim aoFoundRows() As DataRow = Nothing

		' DisplayOrder is a string column, so this sort is textual. The DisplayOrder setter's
		' zero-padded format makes it follow numeric order: 2 and 10 become "00000002.00000000"
		' and "00000010.00000000".
		aoFoundRows = dtFolderContents.Select("[FolderID] = '" & sFolderID & "'", "[DisplayOrder]")
		Return aoFoundRows
	End Function

	Public Function GetFolderContents(ByVal sFolderID As String) As DFM_List
		Dim aoFoundRows() As DataRow = Nothing
		Dim oDataRow As DataRow
		Dim oDFolderContents As New DFM_List

		aoFoundRows = GetFolderContentsAsRowArray(sFolderID)
		For Each oDataRow In aoFoundRows
			' Pairs each item's DisplayOrder with its ItemID in folder order; each row is
			' converted twice, once per value.
			oDFolderContents.Add(GetClassFromDataRow(oDataRow).DisplayOrder, GetClassFromDataRow(oDataRow).ItemID)
		Next
		Return oDFolderContents
	End Function

	Private Function GetItemWhereUsedAsRowArray(ByVal sItemID As String, Optional ByVal sProductID As String = "") As DataRow()
		Dim aoFoundRows() As DataRow = Nothing
		Dim sFilter As String = ""

		sFilter = "[ItemID] = '" & sItemID & "'"
		If sProductID <> "" Then
			sFilter = sFilter & " AND [ProductID] = '" & sProductID & "'"
		End If
		aoFoundRows = dtFolderContents.Select(sFilter)
		Return aoFoundRows
	End Function

	''' <summary>
	''' Builds a separate collection holding copies of every row for the item, optionally limited to
	''' one product. Edits through it do not touch this table.
	''' </summary>
	Public Function GetItemWhereUsed(ByVal sItemID As String, Optional ByVal sProductID As String = "") As DFM_TablesFolderContents
		Dim aoFoundRows() As DataRow = Nothing
		Dim oDataRow As DataRow
		Dim oDFolderContents As New DFM_TablesFolderContents

		aoFoundRows = GetItemWhereUsedAsRowArray(sItemID, sProductID)

		For Each oDataRow In aoFoundRows
			oDFolderContents.Add(GetClassFromDataRow(oDataRow))
		Next

		Return oDFolderContents
	End Function


	Friend Function GetClassFromDataRow(ByVal oDataRow As DataRow) As DFM_TablesFolderContentsRow
		' Fields are set while the new row has no parent, so the DisplayOrder and ProductID
		' setters do not call UpdateRow with half-filled keys. The parent link is attached only
		' after all four values are in.
		Dim oReturnRow As New DFM_TablesFolderContentsRow

		oReturnRow.DisplayOrder = Database.GetStringFieldFromRow(oDataRow, "DisplayOrder")
		oReturnRow.FolderID = Database.GetStringFieldFromRow(oDataRow, "FolderID")
		oReturnRow.ItemID = Database.GetStringFieldFromRow(oDataRow, "ItemID")
		oReturnRow.ProductID = Database.GetStringFieldFromRow(oDataRow, "ProductID")

		oReturnRow.ParentCollection = Me
		Return oReturnRow
	End Function

	Friend Function GetDataRowFromClass(ByVal oRow As DFM_TablesFolderContentsRow) As DataRow
		Dim oDataRow As DataRow = Nothing

		oDataRow = dtFolderContents.NewRow()
		oDataRow("DisplayOrder") = oRow.DisplayOrder
		oDataRow("FolderID") = oRow.FolderID
		oDataRow("ItemID") = oRow.ItemID
		oDataRow("ProductID") = oRow.ProductID

		Return oDataRow
	End Function

	Private Sub SetLocalDataTableSchema()
		' VB array bounds are upper indexes, so this holds two columns: FolderID and ItemID.
		Dim primary_keys(1) As DataColumn

		If IsNothing(dtFolderContents) Then
			dtFolderContents = New DataTable("FolderContents")
			'----------------------------
			dtFolderContents.Columns.Add(New DataColumn("FolderID", Type.GetType("System.String")))
			dtFolderContents.Columns.Add(New DataColumn("ItemID", Type.GetType("System.String")))
			dtFolderContents.Columns.Add(New DataColumn("DisplayOrder", Type.GetType("System.String")))
			dtFolderContents.Columns.Add(New DataColumn("ProductID", Type.GetType("System.String")))
			'----------------------------
			primary_keys(0) = dtFolderContents.Columns(0)
			primary_keys(1) = dtFolderContents.Columns(1)
			'----------------------------
			dtFolderContents.PrimaryKey = primary_keys
		End If
	End Sub
End Class
#End Region

#Region "FolderContents Row object"
''' <summary>
''' Holds one folder/item entry's values. While attached through ParentCollection, its key fields
''' are locked and the other setters push changes back into the collection's table.
''' </summary>
Public Class DFM_TablesFolderContentsRow
	Private oParentCollection As DFM_TablesFolderContents = Nothing
	Private DFMex As New DFM_Exception
	'------------------------------------------------
	Private sFolderID As String = ""
	Private sItemID As String = ""
	Private sDisplayOrder As String = ""
	Private sProductID As String = ""


	Friend Property ParentCollection() As DFM_TablesFolderContents
		Get
			Return oParentCollection
		End Get
		Set(ByVal Value As DFM_TablesFolderContents)
			oParentCollection = Value
		End Set
	End Property

	Public Property FolderID() As String
		Get
			Return sFolderID
		End Get
		Set(ByVal Value As String)
			' A key may be set once, or freely while detached. On an attached row, UpdateRow finds
			' the stored row by this key, so a change is handed to DFMex.ThrowEx instead.
			If sFolderID = "" OrElse oParentCollection Is Nothing Then
				sFolderID = Value
			Else
				DFMex.ThrowEx(New Exception("DFM_075, Can not update the primary key of a collection item."))
			End If
		End Set
	End Property

	Public Property ItemID() As String
		Get
			Return sItemID
		End Get
		Set(ByVal Value As String)
			If sItemID = "" OrElse oParentCollection Is Nothing Then
				sItemID = Value
			Else
				DFMex.ThrowEx(New Exception("DFM_075, Can not update the primary key of a collection item."))
			End If
		End Set
	End Property

	Public Property DisplayOrder() As String
		Get
			Return sDisplayOrder
		End Get
		Set(ByVal Value As String)
			Try
				' Numeric input is rewritten with eight digits on each side of the decimal point,
				' so "3.5" becomes "00000003.50000000". Text that CDbl cannot parse is kept as
				' given and then sorts textually among the padded values.
				sDisplayOrder = CDbl(Value).ToString("00000000.00000000")
			Catch ex As Exception
				sDisplayOrder = Value
			End Try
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


#Region "Management Functions"
	Private Sub UpdateParentCollection()
		If Not oParentCollection Is Nothing Then
			oParentCollection.UpdateRow(Me)
		End If
	End Sub
#End Region
End Class
#End Region
