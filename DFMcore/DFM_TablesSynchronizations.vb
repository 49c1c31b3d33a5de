' Holds an in-memory table of synchronization entries, one per ObjectID, and serves them as row
' objects that write their edits back. Lookups, Contains and Remove work on ObjectID alone, which
' is the table's key. GetSynchronizations and RemoveSynchronizations filter on any mix of
' LANLAREL_ID, ProjectID, ObjectType and SyncType through one shared filter builder. Row objects
' made by GetClassFromDataRow point back to this collection, so a setter calls UpdateRow, which
' swaps the stored row in place. ObjectID can be set only while it is empty or while the row is
' detached.
Imports DFMcore.DFM_Core.Functions


Public Class DFM_TablesSynchronizations
    ''' <summary>
    ''' Created by the constructor; all members assume it exists with the schema from
    ''' SetLocalDataTableSchema.
    ''' </summary>
    Dim dtSyncs As System.Data.DataTable = Nothing

    Sub New()
        SetLocalDataTableSchema()
    End Sub
    ''' <summary>
    ''' Swapping the table bypasses SetLocalDataTableSchema. The filters below expect its
    ''' columns, such as ObjectID, LANLAREL_ID and SyncType.
    ''' </summary>
    Friend Property DataTable() As DataTable
        Get
            Return dtSyncs
        End Get
        Set(ByVal Value As DataTable)
            dtSyncs = Value
        End Set
    End Property
    Public Sub Add(ByVal oRow As DFM_TablesSynchronizationsRow)
        ' Copies the fields into a new table row. An entry whose ObjectID is already present
        ' breaks the key, so the add fails.
        Call dtSyncs.Rows.Add(GetDataRowFromClass(oRow))
    End Sub
    Public Sub ClearAll()
        Call dtSyncs.Clear()
    End Sub
    ''' <summary>
    ''' Default property: syncs("X") is True when an entry with ObjectID X exists.
    ''' </summary>
    Default Public ReadOnly Property Contains(ByVal sObjectID As String) As Boolean
        Get
            Dim oRows As System.Data.DataRow() = Nothing
            oRows = dtSyncs.Select("[ObjectID] = '" & sObjectID & "'")
            If oRows.Length = 0 Then Contains = False Else Contains = True
            oRows = Nothing
        End Get
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            Return dtSyncs.Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' A miss returns a new blank, detached row instead of Nothing; its ObjectID is empty and its
    ''' edits never reach this table.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sObjectID As String) As DFM_TablesSynchronizationsRow
        Get
            Dim oRow As System.Data.DataRow = Nothing
            oRow = Me.ItemAsDataRow(sObjectID)
            If IsNothing(oRow) = True Then
                Item = New DFM_TablesSynchronizationsRow
            Else
                Item = GetClassFromDataRow(oRow)
            End If
            oRow = Nothing
        End Get
    End Property
    Friend ReadOnly Property ItemAsDataRow(ByVal sObjectID As String) As System.Data.DataRow
        Get
            Dim oRows As System.Data.DataRow() = Nothing
            oRows = dtSyncs.Select("[ObjectID] = '" & sObjectID & "'")
            ' ObjectID is the key, so at most one row matches.
            If oRows.Length = 0 Then ItemAsDataRow = Nothing Else ItemAsDataRow = oRows(0)
            oRows = Nothing
        End Get
    End Property
    Public Sub Remove(ByVal sObjectID As String)
        Dim oTableRow As System.Data.DataRow = Me.ItemAsDataRow(sObjectID)
        If Not oTableRow Is Nothing Then Call dtSyncs.Rows.Remove(oTableRow)
    End Sub
    Public ReadOnly Property Row(ByVal iIndex As Integer) As DFM_TablesSynchronizationsRow
        Get
            ' 1-based: Row(1) is the first table row, and 0 or an index above Count is out of
            ' range.
            Row = GetClassFromDataRow(dtSyncs.Rows(iIndex - 1))
        End Get
    End Property
    ''' <summary>
    ''' Called by row setters. The entry is found by the row's own ObjectID, which the setter lock
    ''' keeps unchanged while the row is attached.
    ''' </summary>
    Friend Sub UpdateRow(ByVal oRow As DFM_TablesSynchronizationsRow)
        Dim oTableRow As System.Data.DataRow = Me.ItemAsDataRow(oRow.ObjectID)
        If Not oTableRow Is Nothing Then
            Dim iIndex As Integer = dtSyncs.Rows.IndexOf(oTableRow)
            ' Remove followed by InsertAt at the saved index keeps the entry's position for
            ' Row(i); earlier DataRow references to it are left outside the table.
            Call dtSyncs.Rows.Remove(oTableRow)
            Call dtSyncs.Rows.InsertAt(Me.GetDataRowFromClass(oRow), iIndex)
        End If
    End Sub
    ''' <summary>
    ''' Each non-empty argument adds an equality test, and the tests are joined with AND; empty
    ''' arguments are skipped. Example: sLANLAREL_ID "A" with sSyncType "B" gives "[LANLAREL_ID] = 'A' AND
    ''' [SyncType] = 'B'". With all four empty the filter is "" and every row matches.
    ''' </summary>
    Private Function GetSynchronizationsAsRowArray(Optional ByVal sLANLAREL_ID As String = "", Optional ByVal sProjectID As String = "", Optional ByVal sObjectType As String = "", Optional ByVal sSyncType As String = "") As System.Data.DataRow()
        Dim oRows As System.Data.DataRow() = Nothing
        Dim sWhere As String = ""
        Dim sSort As String = ""

        '***> Where clause.
        If sLANLAREL_ID <> "" Then
            ' The joining AND is added only when an earlier test is already present.
            If sWhere <> "" Then sWhere = sWhere & " AND "
            sWhere = sWhere & "[LANLAREL_ID] = '" & sLANLAREL_ID & "'"
        End If
        If sProjectID <> "" Then 'should use DORVODOR_LANLAREL_Project.ID
            If sWhere <> "" Then sWhere = sWhere & " AND "
            sWhere = sWhere & "[ProjectID] = '" & sProjectID & "'"
        End If
        If sObjectType <> "" Then
            If sWhere <> "" Then sWhere = sWhere & " AND "
            sWhere = sWhere & "[ObjectType] = '" & sObjectType & "'"
        End If
        If sSyncType <> "" Then
            If sWhere <> "" Then sWhere = sWhere & " AND "
            sWhere = sWhere & "[SyncType] = '" & sSyncType & "'"
        End If

        '***>Sort clause.
        sSort = ""

        If sSort = "" Then oRows = dtSyncs.Select(sWhere) _
        Else oRows = dtSyncs.Select(sWhere, sSort)

        GetSynchronizationsAsRowArray = oRows
        oRows = Nothing
    End Function
    ''' <summary>
    ''' With all filters empty, every entry is copied. The result is a separate collection, and
    ''' edits to its items change only it.
    ''' </summary>
    Public Function GetSynchronizations(Optional ByVal sLANLAREL_ID As String = "", Optional ByVal sProjectID As String = "", Optional ByVal sObjectType As String = "", Optional ByVal sSyncType As String = "") As DFM_TablesSynchronizations
        Dim oSyncs As DFM_TablesSynchronizations = New DFM_TablesSynchronizations
        Dim oRows As System.Data.DataRow() = Nothing
        oRows = GetSynchronizationsAsRowArray(sLANLAREL_ID, sProjectID, sObjectType, sSyncType)
        For Each oRow As System.Data.DataRow In oRows
            Call oSyncs.Add(GetClassFromDataRow(oRow))
        Next
        GetSynchronizations = oSyncs
    End Function
    ''' <summary>
    ''' With every argument empty the filter matches all rows, so this call empties the table just
    ''' as ClearAll does.
    ''' </summary>
    Public Sub RemoveSynchronizations(Optional ByVal sLANLAREL_ID As String = "", Optional ByVal sProjectID As String = "", Optional ByVal sObjectType As String = "", Optional ByVal sSyncType As String = "")
        Dim oRows As System.Data.DataRow() = Nothing
        oRows = GetSynchronizationsAsRowArray(sLANLAREL_ID, sProjectID, sObjectType, sSyncType)
        ' The Select result is a separate array, so rows can be removed inside the loop.
        For Each oRow As System.Data.DataRow In oRows
            Call dtSyncs.Rows.Remove(oRow)
        Next
    End Sub
    Friend Function GetClassFromDataRow(ByVal oDataRow As System.Data.DataRow) As DFM_TablesSynchronizationsRow
        ' Values are set before ParentCollection, so the setters skip UpdateRow and the ObjectID
        ' lock is not yet active; assigning Me last enables write-back.
        Dim oClass As DFM_TablesSynchronizationsRow = New DFM_TablesSynchronizationsRow

        oClass.LANLAREL_ID = Database.GetStringFieldFromRow(oDataRow, "LANLAREL_ID")
        oClass.ObjectID = Database.GetStringFieldFromRow(oDataRow, "ObjectID")
        oClass.ObjectDisplayName = Database.GetStringFieldFromRow(oDataRow, "ObjectDisplayName")
        oClass.ObjectType = Database.GetStringFieldFromRow(oDataRow, "ObjectType")
        oClass.ProjectID = Database.GetStringFieldFromRow(oDataRow, "ProjectID")
        oClass.ProjectDisplayName = Database.GetStringFieldFromRow(oDataRow, "ProjectDisplayName")
        oClass.SyncType = Database.GetStringFieldFromRow(oDataRow, "SyncType")
        oClass.ParentCollection = Me
        GetClassFromDataRow = oClass
        oClass = Nothing
    End Function
    Friend Function GetDataRowFromClass(ByVal oRow As DFM_TablesSynchronizationsRow) As System.Data.DataRow
        ' Returns a detached row with this table's schema; Add or UpdateRow puts it in the table.
        Dim oDataRow As System.Data.DataRow = dtSyncs.NewRow

        oDataRow("LANLAREL_ID") = oRow.LANLAREL_ID
        oDataRow("ObjectDisplayName") = oRow.ObjectDisplayName
        oDataRow("ObjectID") = oRow.ObjectID
        oDataRow("ObjectType") = oRow.ObjectType
        oDataRow("ProjectID") = oRow.ProjectID
        oDataRow("ProjectDisplayName") = oRow.ProjectDisplayName
        oDataRow("SyncType") = oRow.SyncType
        GetDataRowFromClass = oDataRow
        oDataRow = Nothing
    End Function
    Private Sub SetLocalDataTableSchema()
        If IsNothing(dtSyncs) = True Then
            dtSyncs = New DataTable("Synchronizations")
            dtSyncs.Columns.Add(New DataColumn("ObjectID", Type.GetType("System.String")))
            dtSyncs.Columns.Add(New DataColumn("ObjectDisplayName", Type.GetType("System.String")))
            dtSyncs.Columns.Add(New DataColumn("ObjectType", Type.GetType("System.String")))
            dtSyncs.Columns.Add(New DataColumn("SyncType", Type.GetType("System.String")))
            dtSyncs.Columns.Add(New DataColumn("ProjectID", Type.GetType("System.String")))
            dtSyncs.Columns.Add(New DataColumn("ProjectDisplayName", Type.GetType("System.String")))
            dtSyncs.Columns.Add(New DataColumn("LANLAREL_ID", Type.GetType("System.String")))
            ' ObjectID, the first column, is the only key column, so a duplicate ObjectID is
            ' rejected on add.
            Dim PrimaryKeyColumn(1) As DataColumn
            PrimaryKeyColumn(0) = dtSyncs.Columns(0)
            dtSyncs.PrimaryKey = PrimaryKeyColumn
        End If
    End Sub
End Class

''' <summary>
''' One synchronization entry held as a plain object. Once ParentCollection is set, every setter
''' except ObjectID copies the object back into the collection's table.
''' </summary>
Public Class DFM_TablesSynchronizationsRow
    Private oParentCollection As DFM_TablesSynchronizations = Nothing
    Private DFMex As DFM_Exception = New DFM_Exception

    Private sObjectID As System.String = ""
    Private sObjectDisplayName As System.String = ""
    Private sObjectType As System.String = ""
    Private sSyncType As System.String = ""
    Private sProjectID As System.String = ""
    Private sProjectDisplayName As System.String = ""
    Private sLANLAREL_ID As System.String = ""
    Friend Property ParentCollection() As DFM_TablesSynchronizations
        Get
            Return oParentCollection
        End Get
        Set(ByVal Value As DFM_TablesSynchronizations)
            oParentCollection = Value
        End Set
    End Property
    Public Property ObjectID() As String
        Get
            Return sObjectID
        End Get
        Set(ByVal Value As String)
            ' Writable while the row is detached or the value is empty. On an attached row a
            ' change is refused with DFM_075, because UpdateRow finds the table entry by this
            ' value.
            If sObjectID = "" OrElse oParentCollection Is Nothing Then
                sObjectID = Value
            Else
                DFMex.ThrowEx(New Exception("DFM_075, Can not update the primary key of a collection item."))
            End If
        End Set
    End Property
    Public Property ObjectDisplayName() As String
        Get
            Return sObjectDisplayName
        End Get
        Set(ByVal Value As String)
            sObjectDisplayName = Value
            ' Each setter call on an attached row replaces the stored row once.
            UpdateParentCollection()
        End Set
    End Property
    Public Property ObjectType() As String
        Get
            Return sObjectType
        End Get
        Set(ByVal Value As String)
            sObjectType = Value
            UpdateParentCollection()
        End Set
    End Property
    Public Property SyncType() As String
        Get
            Return sSyncType
        End Get
        Set(ByVal Value As String)
            sSyncType = Value
            UpdateParentCollection()
        End Set
    End Property
    Public Property ProjectID() As String
        Get
            Return sProjectID
        End Get
        Set(ByVal Value As String)
            sProjectID = Value
            UpdateParentCollection()
        End Set
    End Property
    Public Property ProjectDisplayName() As String
        Get
            Return sProjectDisplayName
        End Get
        Set(ByVal Value As String)
            sProjectDisplayName = Value
            UpdateParentCollection()
        End Set
    End Property
    Public Property LANLAREL_ID() As String
        Get
            Return sLANLAREL_ID
        End Get
        Set(ByVal Value As String)
            sLANLAREL_ID = Value
            UpdateParentCollection()
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' A blank or whitespace SyncType gives ""; 'Full' gives 'Full  Synchronization Type', with
        ' two spaces.
        If Trim(Me.SyncType) <> "" Then
            Return Me.SyncType & "  Synchronization Type"
        End If
        Return ""
    End Function

    Private Sub UpdateParentCollection()
        ' For a detached row, only the local field changes.
        If oParentCollection IsNot Nothing Then Call oParentCollection.UpdateRow(Me)
    End Sub
End Class
