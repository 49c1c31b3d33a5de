' Keeps an in-memory table of links between objects and hands them out as row objects that write
' their own edits back into it. Each link row is keyed by ID plus RelationShip. Select filters
' find links either by the object that loaded them (LoadingObjectID) or by the object they point
' at (ObjectId), and the Get...Links methods copy the matches into a new, separate collection. Row
' objects built by GetClassFromDataRow keep a reference to the collection that made them, so
' setting a non-key property calls UpdateRow, which replaces the matching table row in place. Key
' fields can be set only while they are empty or while the row is detached.
Imports DFMcore.DFM_Core.Functions


Public Class DFM_TablesLinks
    ''' <summary>
    ''' Created by the constructor with seven string columns; every member below reads or writes
    ''' this table, so it must exist before any call.
    ''' </summary>
    Dim dtLinks As System.Data.DataTable = Nothing

    Sub New()
        SetLocalDataTableSchema()
    End Sub
    ''' <summary>
    ''' Swapping in another table skips SetLocalDataTableSchema; the filters and row copies here
    ''' look up ID, RelationShip, LoadingObjectID, ObjectId and the other columns by name.
    ''' </summary>
    Friend Property DataTable() As DataTable
        Get
            Return dtLinks
        End Get
        Set(ByVal Value As DataTable)
            dtLinks = Value
        End Set
    End Property
    Public Sub Add(ByVal oRow As DFM_TablesLinksRow)
        ' The fields are copied into a new DataRow, and Add does not set the object's
        ' ParentCollection. A second row with the same ID and RelationShip breaks the primary key,
        ' so the add fails.
        Call dtLinks.Rows.Add(GetDataRowFromClass(oRow))
    End Sub
    ''' <summary>
    ''' Same as the other Add, but the seven fields come from the proxy link type through
    ''' GetDataRowFromProxyClass.
    ''' </summary>
    Public Sub Add(ByVal oRow As PelnoRa.DORVODOR_LANLAREL_LinkInfo)
        Call dtLinks.Rows.Add(GetDataRowFromProxyClass(oRow))
    End Sub
    Public Sub ClearAll()
        Call dtLinks.Clear()
    End Sub
    Public Sub ClearChildLinks(ByVal sLoadingObjectID As String)
        'this cleares all links that this object's form loaded.
        Dim oRows As System.Data.DataRow() = Nothing
        ' Only rows this object loaded with RelationShip 'Child' match; 'Parent' rows with the
        ' same LoadingObjectID stay.
        oRows = dtLinks.Select("[LoadingObjectID] = '" & sLoadingObjectID & "' AND [RelationShip] = 'Child'")
        ' Select returns a separate array, so rows can be removed from the table inside the loop
        ' without disturbing the enumeration.
        For Each oRow As System.Data.DataRow In oRows
            Call dtLinks.Rows.Remove(oRow)
        Next
        oRows = Nothing

    End Sub
    Public Sub ClearParentLinks(ByVal sObjectId As String)
        'this cleares all links that point to this object
        Dim oRows As System.Data.DataRow() = Nothing
        ' Matches on ObjectId, the object pointed at, and keeps only 'Parent' rows; child links
        ' naming the same object are left in place.
        oRows = dtLinks.Select("[ObjectId] = '" & sObjectId & "' AND [RelationShip] = 'Parent'")
        For Each oRow As System.Data.DataRow In oRows
            Call dtLinks.Rows.Remove(oRow)
        Next
        oRows = Nothing
    End Sub
    ''' <summary>
    ''' Default property: links("X") is True when any row has X as either its LoadingObjectID or its
    ''' ObjectId, whatever the RelationShip.
    ''' </summary>
    Default Public ReadOnly Property Contains(ByVal sLoadingObjectID_OR_ObjectID As String) As Boolean
        Get
            Dim oRows As System.Data.DataRow() = Nothing
            oRows = GetAllLinksAsRowArray(sLoadingObjectID_OR_ObjectID)
            If oRows.Length = 0 Then Contains = False Else Contains = True
            oRows = Nothing
        End Get
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            Return dtLinks.Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' A miss returns a new blank row with no ParentCollection instead of Nothing, so setting its
    ''' properties never changes this table. A miss can be recognised by its empty ID.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sLinkID As String, ByVal sRelationShip As String) As DFM_TablesLinksRow
        Get
            Dim oRow As System.Data.DataRow = Nothing
            oRow = Me.ItemAsDataRow(sLinkID, sRelationShip)
            If IsNothing(oRow) = True Then
                Item = New DFM_TablesLinksRow
            Else
                Item = GetClassFromDataRow(oRow)
            End If
            oRow = Nothing
        End Get
    End Property
    Friend ReadOnly Property ItemAsDataRow(ByVal sLinkID As String, ByVal sRelationShip As String) As System.Data.DataRow
        Get
            Dim oRows As System.Data.DataRow() = Nothing
            ' ID and RelationShip together form the primary key, so at most one row matches and
            ' the first is taken.
            oRows = dtLinks.Select("[ID] = '" & sLinkID & "' AND [RelationShip] = '" & sRelationShip & "'")
            If oRows.Length = 0 Then ItemAsDataRow = Nothing Else ItemAsDataRow = oRows(0)
            oRows = Nothing
        End Get
    End Property
    Public Sub Remove(ByVal sLinkID As String, ByVal sRelationShip As String)
        Dim oTableRow As System.Data.DataRow = ItemAsDataRow(sLinkID, sRelationShip)
        If Not oTableRow Is Nothing Then Call dtLinks.Rows.Remove(oTableRow)
    End Sub
    Public Sub RemoveObjectLinks(ByVal sLoadingObjectID_OR_ObjectID As String)
        Dim oRows As System.Data.DataRow() = Nothing
        ' Removes every link touching the object in either role, unlike ClearChildLinks and
        ' ClearParentLinks, which also filter on RelationShip.
        oRows = dtLinks.Select("[LoadingObjectID] = '" & sLoadingObjectID_OR_ObjectID & "' OR [ObjectId] = '" & sLoadingObjectID_OR_ObjectID & "'")
        For Each oRow As System.Data.DataRow In oRows
            Call dtLinks.Rows.Remove(oRow)
        Next
    End Sub
    ''' <summary>
    ''' iIndex is 1-based: Row(1) reads table row 0, and Row(0) or an index above Count falls
    ''' outside the table.
    ''' </summary>
    Public ReadOnly Property Row(ByVal iIndex As Integer) As DFM_TablesLinksRow
        Get
            Row = GetClassFromDataRow(dtLinks.Rows(iIndex - 1))
        End Get
    End Property
    ''' <summary>
    ''' Called from a row's property setters. The key pair is read from the row object, and the
    ''' setter lock keeps it unchanged while attached, so it finds the row the object was built
    ''' from.
    ''' </summary>
    Friend Sub UpdateRow(ByVal oRow As DFM_TablesLinksRow)
        Dim oTableRow As System.Data.DataRow = Me.ItemAsDataRow(oRow.ID, oRow.RelationShip)
        If Not oTableRow Is Nothing Then
            Dim iIndex As Integer = dtLinks.Rows.IndexOf(oTableRow)
            ' Removing and then re-inserting at the saved index keeps the row's position, so
            ' Row(i) still returns it after an edit. DataRow references taken before this point no
            ' longer belong to the table.
            Call dtLinks.Rows.Remove(oTableRow)
            Call dtLinks.Rows.InsertAt(Me.GetDataRowFromClass(oRow), iIndex)
        End If
    End Sub
    Private Function GetAllLinksAsRowArray(ByVal sLoadingObjectID_OR_ObjectID As String) As System.Data.DataRow()
        Dim oRows As System.Data.DataRow() = Nothing
        oRows = dtLinks.Select("[LoadingObjectID] = '" & sLoadingObjectID_OR_ObjectID & "' OR [ObjectId] = '" & sLoadingObjectID_OR_ObjectID & "'")
        GetAllLinksAsRowArray = oRows
        oRows = Nothing
    End Function
    ''' <summary>
    ''' Returns a new, separate collection whose rows are copies; items read from it are attached to
    ''' it, so their edits change only it.
    ''' </summary>
    Public Function GetAllLinks(ByVal sLoadingObjectID_OR_ObjectID As String) As DFM_TablesLinks
        Dim oDFMlinks As DFM_TablesLinks = New DFM_TablesLinks
        Call GetAllLinks(sLoadingObjectID_OR_ObjectID, oDFMlinks)
        GetAllLinks = oDFMlinks
    End Function
    Public Sub GetAllLinks(ByVal sLoadingObjectID_OR_ObjectID As String, ByRef oLinks As DFM_TablesLinks, Optional ByVal bAppendToCollection As Boolean = False)
        ' ByRef lets a Nothing argument come back as a new collection.
        If oLinks Is Nothing Then oLinks = New DFM_TablesLinks
        ' Unless appending, the target's earlier contents are dropped first. With append on, a
        ' link that is already there collides on the key when it is added again.
        If bAppendToCollection = False Then oLinks.ClearAll()

        ' Walks every row with an ordinal, case-insensitive comparison instead of a Select filter,
        ' so 'ab' and 'AB' both match.
        For Each oRow As System.Data.DataRow In dtLinks.Rows
            If System.String.Equals(oRow("LoadingObjectID").ToString(), sLoadingObjectID_OR_ObjectID, StringComparison.OrdinalIgnoreCase) OrElse _
            System.String.Equals(oRow("ObjectId").ToString(), sLoadingObjectID_OR_ObjectID, StringComparison.OrdinalIgnoreCase) Then
                Call oLinks.Add(GetClassFromDataRow(oRow))
            End If
        Next
    End Sub
    Private Function GetChildLinksAsRowArray(ByVal sLoadingObjectID As String) As System.Data.DataRow()
        Dim oRows As System.Data.DataRow() = Nothing
        oRows = dtLinks.Select("[LoadingObjectID] = '" & sLoadingObjectID & "' AND [RelationShip] = 'Child'")
        GetChildLinksAsRowArray = oRows
        oRows = Nothing
    End Function
    ''' <summary>
    ''' Copies of the links loaded by the given object with RelationShip 'Child', returned in a new
    ''' collection.
    ''' </summary>
    Public Function GetChildLinks(ByVal sLoadingObjectID As String) As DFM_TablesLinks
        Dim oLinks As DFM_TablesLinks = New DFM_TablesLinks
        Dim oRows As System.Data.DataRow() = Nothing
        oRows = GetChildLinksAsRowArray(sLoadingObjectID)
        For Each oRow As System.Data.DataRow In oRows
            Call oLinks.Add(GetClassFromDataRow(oRow))
        Next
        GetChildLinks = oLinks
    End Function
    Private Function GetParentLinksAsRowArray(ByVal sObjectID As String) As System.Data.DataRow()
        Dim oRows As System.Data.DataRow() = Nothing
        oRows = dtLinks.Select("[ObjectId] = '" & sObjectID & "' AND [RelationShip] = 'Parent'")
        GetParentLinksAsRowArray = oRows
        oRows = Nothing
    End Function
    ''' <summary>
    ''' Copies of the 'Parent' links that point at the given object, returned in a new collection.
    ''' </summary>
    Public Function GetParentLinks(ByVal sObjectID As String) As DFM_TablesLinks
        Dim oLinks As DFM_TablesLinks = New DFM_TablesLinks
        Dim oRows As System.Data.DataRow() = Nothing
        oRows = GetParentLinksAsRowArray(sObjectID)
        For Each oRow As System.Data.DataRow In oRows
            Call oLinks.Add(GetClassFromDataRow(oRow))
        Next
        GetParentLinks = oLinks
    End Function
    Friend Function GetClassFromDataRow(ByVal oDataRow As System.Data.DataRow) As DFM_TablesLinksRow
        ' Fields are set while the new object has no ParentCollection, so the setters do not call
        ' UpdateRow and the key setters accept values. Attaching Me last turns on the write-back.
        Dim oClass As DFM_TablesLinksRow = New DFM_TablesLinksRow

        oClass.ExtendedInformation = Database.GetStringFieldFromRow(oDataRow, "ExtendedInformation")
        oClass.ID = Database.GetStringFieldFromRow(oDataRow, "ID")
        oClass.LinkType = Database.GetStringFieldFromRow(oDataRow, "LinkType")
        oClass.LoadingObjectID = Database.GetStringFieldFromRow(oDataRow, "LoadingObjectID")
        oClass.ObjectId = Database.GetStringFieldFromRow(oDataRow, "ObjectId")
        oClass.ObjectType = Database.GetStringFieldFromRow(oDataRow, "ObjectType")
        oClass.RelationShip = Database.GetStringFieldFromRow(oDataRow, "RelationShip")
        oClass.ParentCollection = Me
        GetClassFromDataRow = oClass
        oClass = Nothing
    End Function
    Friend Function GetDataRowFromClass(ByVal oRow As DFM_TablesLinksRow) As System.Data.DataRow
        ' NewRow gives a detached row with this table's schema; the caller adds or inserts it.
        Dim oDataRow As System.Data.DataRow = dtLinks.NewRow

        oDataRow("ExtendedInformation") = oRow.ExtendedInformation
        oDataRow("ID") = oRow.ID
        oDataRow("LinkType") = oRow.LinkType
        oDataRow("LoadingObjectID") = oRow.LoadingObjectID
        oDataRow("ObjectId") = oRow.ObjectId
        oDataRow("ObjectType") = oRow.ObjectType
        oDataRow("RelationShip") = oRow.RelationShip
        GetDataRowFromClass = oDataRow
        oDataRow = Nothing
    End Function
    Friend Function GetDataRowFromProxyClass(ByVal oRow As PelnoRa.DORVODOR_LANLAREL_LinkInfo) As System.Data.DataRow
        Dim oDataRow As System.Data.DataRow = dtLinks.NewRow

        oDataRow("ExtendedInformation") = oRow.ExtendedInformation
        oDataRow("ID") = oRow.ID
        oDataRow("LinkType") = oRow.LinkType
        oDataRow("LoadingObjectID") = oRow.LoadingObjectID
        oDataRow("ObjectId") = oRow.ObjectId
        oDataRow("ObjectType") = oRow.ObjectType
        oDataRow("RelationShip") = oRow.RelationShip
        GetDataRowFromProxyClass = oDataRow
        oDataRow = Nothing
    End Function
    Private Sub SetLocalDataTableSchema()
        ' Builds the schema only when no table exists yet.
        If IsNothing(dtLinks) = True Then
            dtLinks = New DataTable("Links")
            dtLinks.Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
            dtLinks.Columns.Add(New DataColumn("RelationShip", Type.GetType("System.String")))
            dtLinks.Columns.Add(New DataColumn("ExtendedInformation", Type.GetType("System.String")))
            dtLinks.Columns.Add(New DataColumn("LinkType", Type.GetType("System.String")))
            dtLinks.Columns.Add(New DataColumn("LoadingObjectID", Type.GetType("System.String")))
            dtLinks.Columns.Add(New DataColumn("ObjectId", Type.GetType("System.String")))
            dtLinks.Columns.Add(New DataColumn("ObjectType", Type.GetType("System.String")))
            ' The key is ID plus RelationShip, the first two columns added above, so one ID may
            ' appear once per RelationShip.
            Dim PrimaryKeyColumn(2) As DataColumn
            PrimaryKeyColumn(0) = dtLinks.Columns(0)
            PrimaryKeyColumn(1) = dtLinks.Columns(1)
            dtLinks.PrimaryKey = PrimaryKeyColumn
        End If
    End Sub
End Class

''' <summary>
''' One link held as a plain object. When ParentCollection is set, each non-key setter pushes the
''' whole object back into that collection's table.
''' </summary>
Public Class DFM_TablesLinksRow
    Private oParentCollection As DFM_TablesLinks = Nothing
    ''' <summary>
    ''' Receives the exception raised when a key field is changed on an attached row.
    ''' </summary>
    Private DFMex As DFM_Exception = New DFM_Exception

    Private sID As System.String = ""
    Private sObjectId As System.String = ""
    Private sObjectType As System.String = ""
    Private sLinkType As System.String = ""
    Private sLoadingObjectID As System.String = ""
    Private sRelationShip As System.String = ""
    Private sExtendedInformation As System.String = ""
    ''' <summary>
    ''' Scratch value reused by ToString.
    ''' </summary>
    Private sReturn As System.String = ""
    Friend Property ParentCollection() As DFM_TablesLinks
        Get
            Return oParentCollection
        End Get
        Set(ByVal Value As DFM_TablesLinks)
            oParentCollection = Value
        End Set
    End Property
    Public Property ID() As String
        Get
            Return sID
        End Get
        Set(ByVal Value As String)
            ' The key can be written freely while the row is detached, or once while it is empty.
            ' Changing a non-empty ID on an attached row is refused with DFM_075, because
            ' UpdateRow finds the table row by this key.
            If sID = "" OrElse oParentCollection Is Nothing Then
                sID = Value
            Else
                DFMex.ThrowEx(New Exception("DFM_075, Can not update the primary key of a collection item."))
            End If
        End Set
    End Property
    Public Property ObjectId() As String
        Get
            Return sObjectId
        End Get
        Set(ByVal Value As String)
            sObjectId = Value
            ' Each non-key setter rewrites the whole table row, so setting four fields replaces
            ' that row four times.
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
    Public Property LinkType() As String
        Get
            Return sLinkType
        End Get
        Set(ByVal Value As String)
            sLinkType = Value
            UpdateParentCollection()
        End Set
    End Property
    Public Property LoadingObjectID() As String
        Get
            Return sLoadingObjectID
        End Get
        Set(ByVal Value As String)
            sLoadingObjectID = Value
            UpdateParentCollection()
        End Set
    End Property
    Public Property RelationShip() As String
        Get
            Return sRelationShip
        End Get
        Set(ByVal Value As String)
            ' Same lock as ID, since RelationShip is the second half of the key.
            If sRelationShip = "" OrElse oParentCollection Is Nothing Then
                sRelationShip = Value
            Else
                DFMex.ThrowEx(New Exception("DFM_075, Can not update the primary key of a collection item."))
            End If
        End Set
    End Property
    Public Property ExtendedInformation() As String
        Get
            Return sExtendedInformation
        End Get
        Set(ByVal Value As String)
            sExtendedInformation = Value
            UpdateParentCollection()
        End Set
    End Property
    Public Overrides Function ToString() As String
        ' Empty RelationShip and ObjectType give "". Otherwise, RelationShip 'Child', ObjectType
        ' 'Doc' and ExtendedInformation 'Note||rest' give 'Child Doc Link (Note)': only the text
        ' before the first '||' is shown, and without '||' the bracket is left off.
        If Trim(RelationShip & ObjectType) <> "" Then
            sReturn = RelationShip & " " & ObjectType & " Link"
            If ExtendedInformation.Contains("||") Then sReturn = sReturn & " (" & ExtendedInformation.Substring(0, ExtendedInformation.IndexOf("||")) & ")"
            Return sReturn
        End If
        Return ""
    End Function

    Private Sub UpdateParentCollection()
        ' A detached row keeps its edits locally only.
        If oParentCollection IsNot Nothing Then Call oParentCollection.UpdateRow(Me)
    End Sub
End Class
