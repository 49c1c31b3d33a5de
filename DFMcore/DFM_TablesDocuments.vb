''' <summary>
''' Keeps a list of design documents in an in-memory DataTable keyed on Design_ID, and converts
''' between its DataRows and DFM_TablesDocumentsRow objects. Rows come in through Add, which copies
''' a DFM_CoreTablesDesignsRow, or through AddAsDocumentRow. Lookups, removal and the filtered,
''' sorted lists all run DataTable.Select expressions. Row objects handed out by GetClassFromDataRow
''' keep a back reference to this collection. Each change to one of their string properties stamps
''' the current time and writes the whole row back through UpdateRow at the same position.
''' GetDocumentList and GetProjectList share one filter builder that turns a bit mask, optional IDs
''' and a search text into a Select expression.
''' </summary>
Public Class DFM_TablesDocuments

    ' Internal description of Documents
    ' ------------------------------
    ' This collection is a UI data table. It is used for display purposes only and should never be used to store data.

    Private dtDocuments As DataTable = Nothing
    Private Constants As New DFM_Constants
    Private DFMex As New DFM_Exception

#Region "Constructors and destructors"
    ''' <summary>
    ''' Builds the table schema before any other member runs, because every method here assumes
    ''' dtDocuments is not Nothing.
    ''' </summary>
    Public Sub New()
        SetLocalDataTableSchema()
    End Sub
#End Region

#Region "Public properties"

    ''' <summary>
    ''' Exposes the live table itself. A table assigned here replaces the one built by the
    ''' constructor without any schema check, and every Select and field copy below relies on its
    ''' column names.
    ''' </summary>
    Friend Property DataTable() As DataTable
        Get
            Return dtDocuments
        End Get

        Set(ByVal Value As DataTable)
            dtDocuments = Value
        End Set
    End Property

#End Region

#Region "Public methods"
    ''' <summary>
    ''' Converts the row object into a new DataRow of this table and appends it. Design_ID is the
    ''' primary key, so adding an ID that is already present raises a DataTable constraint exception
    ''' instead of replacing the row; an empty ID also counts as a value and can be stored only
    ''' once.
    ''' </summary>
    Public Sub AddAsDocumentRow(ByVal oRow As DFM_TablesDocumentsRow)
        dtDocuments.Rows.Add(GetDataRowFromClass(oRow))
    End Sub

    ''' <summary>
    ''' Copies each design field into a new, unlinked row object and then appends it. oRow has no
    ''' ParentCollection, so each setter only stamps Last_Activity_Date with the current time and
    ''' does not call UpdateRow. The stored row therefore carries the time of this call.
    ''' </summary>
    Public Sub Add(ByVal oDesign As DFM_CoreTablesDesignsRow)
        Dim oRow As New DFM_TablesDocumentsRow
        oRow.Design_ID = oDesign.Design_ID
        oRow.Design_Name = oDesign.Design_Name
        oRow.Design_Number = oDesign.Design_Number
        oRow.Design_Revision = oDesign.Design_Revision
        oRow.Design_Version = oDesign.Design_Version
        oRow.Design_Source = oDesign.Design_Source
        oRow.Design_Status = oDesign.Design_Status
        oRow.Design_Type = oDesign.Design_Type
        ' Parent_Product_ID and LANLAREL_ID come from ParentInfo, and the product and LANLAREL
        ' arguments of the list methods match against them.
        oRow.Parent_Product_ID = oDesign.ParentInfo.Product_ID
        ' The display name joins the product and LANLAREL names, for example "Pump -on- Main".
        ' GetProjectList shows this combined text.
        oRow.Parent_Product_Name = oDesign.ParentInfo.Product_DisplayName & " -on- " & oDesign.ParentInfo.LANLAREL_DisplayName
        oRow.Thumbnail_FileName = oDesign.Thumbnail_FileName
        oRow.UnderChangeStatus = oDesign.UnderChangeStatus
        oRow.LANLAREL_ID = oDesign.ParentInfo.LANLAREL_ID
        oRow.HasDiscussions = oDesign.HasDiscussions
        oRow.HasLinks = oDesign.HasLinks
        oRow.HasMarkup = oDesign.HasMarkup
        oRow.Next_Version_ID = oDesign.Next_Version_ID
        AddAsDocumentRow(oRow)
        oRow = Nothing
    End Sub

    ''' <summary>
    ''' Removes every row but keeps the columns and the primary key, so Add can be called again
    ''' right away.
    ''' </summary>
    Public Sub ClearAll()
        dtDocuments.Clear()
    End Sub

    ''' <summary>
    ''' Default property: indexing the collection with a design ID yields whether that ID is
    ''' present. Single quotes are doubled, so an ID such as O'Neil becomes 'O''Neil' inside the
    ''' Select expression instead of ending the literal early.
    ''' </summary>
    Default Public ReadOnly Property Contains(ByVal sDesignID As String) As Boolean
        Get
            Dim bReturnValue As Boolean
            Dim oDataRows() As DataRow = Nothing

            oDataRows = dtDocuments.Select("[Design_ID] = '" & Replace(sDesignID, "'", "''") & "'")
            If oDataRows.Length = 0 Then
                bReturnValue = False
            Else
                bReturnValue = True
            End If
            oDataRows = Nothing

            Return bReturnValue
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return dtDocuments.Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns a linked copy of the stored row, and its setters write back into this table. When
    ''' the ID is absent it returns a fresh row with no ParentCollection, so a miss shows up as a
    ''' row whose Design_ID is empty.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sDesignID As String) As DFM_TablesDocumentsRow
        Get
            Dim oReturnValue As DFM_TablesDocumentsRow
            Dim oItem As DataRow = Nothing

            oItem = ItemAsDataRow(sDesignID)
            If IsNothing(oItem) = True Then
                oReturnValue = New DFM_TablesDocumentsRow
            Else
                oReturnValue = GetClassFromDataRow(oItem)
            End If
            oItem = Nothing

            Return oReturnValue
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored DataRow itself, or Nothing when no row matches. The primary key on
    ''' Design_ID allows at most one match, so taking the first element loses nothing.
    ''' </summary>
    Friend ReadOnly Property ItemAsDataRow(ByVal sDesignID As String) As DataRow
        Get
            Dim oReturnValue As DataRow
            Dim oDataRows() As DataRow = Nothing

            oDataRows = dtDocuments.Select("[Design_ID] = '" & Replace(sDesignID, "'", "''") & "'")
            If oDataRows.Length = 0 Then
                oReturnValue = Nothing
            Else
                oReturnValue = oDataRows(0)
            End If
            oDataRows = Nothing

            Return oReturnValue
        End Get
    End Property

    ''' <summary>
    ''' Does nothing for an unknown ID instead of raising an error.
    ''' </summary>
    Public Sub Remove(ByVal sDesignID As String)
        Dim oTableRow As DataRow = ItemAsDataRow(sDesignID)
        If Not oTableRow Is Nothing Then dtDocuments.Rows.Remove(oTableRow)
    End Sub

    ''' <summary>
    ''' Index 1 maps to Rows(0). An index of 0 or one above Count makes the DataRowCollection
    ''' indexer throw. The order is the table's insertion order, which UpdateRow keeps.
    ''' </summary>
    Public ReadOnly Property Row(ByVal iIndex As Integer) As DFM_TablesDocumentsRow
        Get
            ' This is a 1-based collection.
            Row = GetClassFromDataRow(dtDocuments.Rows(iIndex - 1))
        End Get
    End Property

    ''' <summary>
    ''' Called from a row object's setters. Builds a fresh DataRow from oRow and puts it at the old
    ''' index. For example, an edit of the third row removes index 2 and inserts the new row at
    ''' index 2, so Row(3) still returns the same document. Removal must come first, because
    ''' inserting while the old row is present would repeat the primary key. A row whose ID is not
    ''' in the table is ignored.
    ''' </summary>
    Friend Sub UpdateRow(ByVal oRow As DFM_TablesDocumentsRow)
        Dim oExistingRow As DataRow

        oExistingRow = ItemAsDataRow(oRow.Design_ID)

        If oExistingRow Is Nothing = False Then
            Dim iIndex As Integer
            iIndex = dtDocuments.Rows.IndexOf(oExistingRow)
            dtDocuments.Rows.Remove(oExistingRow)
            dtDocuments.Rows.InsertAt(GetDataRowFromClass(oRow), iIndex)
        End If
    End Sub
#End Region

#Region "Private methods"
    ''' <summary>
    ''' Turns the bit mask into a Select expression. Bits 1, 4 and 2 pick Design_Source values, and
    ''' bit 4 alone stands for four sharing sources. Bits 8, 16, 32, 64, 2048 and 1024 pick
    ''' Design_Status values, 128 and 256 pick Design_Type, and 512 keeps rows that have a
    ''' Next_Version_ID. Bits 4096, 8192 and 16384 pick UnderChangeStatus. For example, iFilter = 25
    ''' (1 + 8 + 16) gives ([Design_Source] = 'Design') AND ([Design_Status] = 'In' OR
    ''' [Design_Status] = 'New').
    ''' </summary>
    Private Function GetDocumentListAsRowArray(ByVal iFilter As Integer, ByVal iSort As Integer, Optional ByVal sProductID As String = "", Optional ByVal sLANLAREL_ID As String = "", Optional ByVal sDocumentNameOrNumber As String = "") As DataRow()

        ' Build one group of conditions per criterion (joined with OR),
        ' then join the groups with AND.
        Dim oDataRows() As DataRow = Nothing
        Dim filter As String = ""
        Dim sourceFilter As String = ""
        Dim statusFilter As String = ""
        Dim typeFilter As String = ""
        Dim otherFilter As String = ""
        Dim changeFilter As String = ""
        Dim sortFilter As String = ""

        ' Zero means no criteria, but the product, LANLAREL and name arguments are still ANDed on
        ' below. If iFilter is nonzero but sets none of the known bits, the filter stays empty
        ' and Select returns every row.
        If iFilter = 0 Then
            ' Matches every row whose Design_ID is not empty. A nonzero mask adds no such
            ' condition.
            filter = "Design_ID <> ''"   '  filter on all rows
        Else
            If (iFilter And 1) = 1 Then
                If statusFilter <> "" Then
                    statusFilter = statusFilter & " OR "
                End If
                statusFilter = statusFilter & "[Design_Source] = 'Design'"
            End If
            If (iFilter And 4) = 4 Then
                If statusFilter <> "" Then
                    statusFilter = statusFilter & " OR "
                End If
                ' One bit adds four OR'ed source values, all within the same parenthesised group
                ' as bits 1 and 2.
                statusFilter = statusFilter & "[Design_Source] = 'Share File'"
                statusFilter = statusFilter & " OR [Design_Source] = 'Share Folder'"
                statusFilter = statusFilter & " OR [Design_Source] = 'Publish Sheet'"
                statusFilter = statusFilter & " OR [Design_Source] = 'Share DWG'"
            End If
            If (iFilter And 2) = 2 Then
                If statusFilter <> "" Then
                    statusFilter = statusFilter & " OR "
                End If
                statusFilter = statusFilter & "[Design_Source] = 'xRef'"
            End If

            If (iFilter And 8) = 8 Then
                If typeFilter <> "" Then
                    typeFilter = typeFilter & " OR "
                End If
                typeFilter = typeFilter & "[Design_Status] = 'In'"
            End If
            If (iFilter And 16) = 16 Then
                If typeFilter <> "" Then
                    typeFilter = typeFilter & " OR "
                End If
                typeFilter = typeFilter & "[Design_Status] = 'New'"
            End If
            If (iFilter And 32) = 32 Then
                If typeFilter <> "" Then
                    typeFilter = typeFilter & " OR "
                End If
                typeFilter = typeFilter & "[Design_Status] = 'Out'"
            End If
            If (iFilter And 64) = 64 Then
                If typeFilter <> "" Then
                    typeFilter = typeFilter & " OR "
                End If
                typeFilter = typeFilter & "[Design_Status] = 'Pending'"
            End If
            If (iFilter And 2048) = 2048 Then
                If typeFilter <> "" Then
                    typeFilter = typeFilter & " OR "
                End If
                typeFilter = typeFilter & "[Design_Status] = 'CheckIn'"
            End If
            If (iFilter And 1024) = 1024 Then
                If typeFilter <> "" Then
                    typeFilter = typeFilter & " OR "
                End If
                typeFilter = typeFilter & "[Design_Status] = 'Edit'"
            End If
            If (iFilter And 128) = 128 Then
                If otherFilter <> "" Then
                    otherFilter = otherFilter & " OR "
                End If
                otherFilter = otherFilter & "[Design_Type] = 'AutoCAD'"
            End If
            If (iFilter And 256) = 256 Then
                If otherFilter <> "" Then
                    otherFilter = otherFilter & " OR "
                End If
                otherFilter = otherFilter & "[Design_Type] = 'File Sharing'"
            End If
            If (iFilter And 512) = 512 Then
                ' Needs no OR joining, because 512 is the only bit feeding this group.
                sourceFilter = sourceFilter & "[Next_Version_ID] <> ''"
            End If

            If (iFilter And 4096) = 4096 Then
                If changeFilter <> "" Then
                    changeFilter = changeFilter & " OR "
                End If
                changeFilter = changeFilter & "[UnderChangeStatus] = 'NotUnderChange'"
            End If
            If (iFilter And 8192) = 8192 Then
                If changeFilter <> "" Then
                    changeFilter = changeFilter & " OR "
                End If
                changeFilter = changeFilter & "[UnderChangeStatus] = 'UnderChangeAvailable'"
            End If
            If (iFilter And 16384) = 16384 Then
                If changeFilter <> "" Then
                    changeFilter = changeFilter & " OR "
                End If
                changeFilter = changeFilter & "[UnderChangeStatus] = 'UnderChangeUnavailable'"
            End If

            ' The groups are appended in a fixed order: source, status, type, next version, change
            ' state. The parentheses stop each group's OR from binding across the AND.
            If statusFilter <> "" Then
                If filter <> "" Then
                    filter = filter & " AND "
                End If
                filter = filter & "(" & statusFilter & ")"
            End If
            If typeFilter <> "" Then
                If filter <> "" Then
                    filter = filter & " AND "
                End If
                filter = filter & "(" & typeFilter & ")"
            End If
            If otherFilter <> "" Then
                If filter <> "" Then
                    filter = filter & " AND "
                End If
                filter = filter & "(" & otherFilter & ")"
            End If
            If sourceFilter <> "" Then
                If filter <> "" Then
                    filter = filter & " AND "
                End If
                filter = filter & "(" & sourceFilter & ")"
            End If
            If changeFilter <> "" Then
                If filter <> "" Then
                    filter = filter & " AND "
                End If
                filter = filter & "(" & changeFilter & ")"
            End If
        End If

        ' We finally created the filter so there may be multiple conditions
        ' Then, concatenate to the filter the product filter.
        If sProductID <> "" Then
            If filter <> "" Then
                filter = filter & " AND "
            End If
            ' Exact match on the product ID, with quotes doubled as in Contains.
            filter = filter & "[Parent_Product_ID] = '" & Replace(sProductID, "'", "''") & "'"
        End If
        If sLANLAREL_ID <> "" Then
            If filter <> "" Then
                filter = filter & " AND "
            End If
            filter = filter & "[LANLAREL_ID] = '" & Replace(sLANLAREL_ID, "'", "''") & "'"
        End If

        If sDocumentNameOrNumber <> "" Then
            If filter <> "" Then
                filter = filter & " AND "
            End If
            ' Matches the text anywhere in the name or the number. The value goes through
            ' DFM_Functions.EscapeLikeValue and sits between * wildcards, so a search for 12 finds
            ' both number A-120 and name Pump 12.
            filter = filter & "([Design_Name] LIKE '*" & DFM_Functions.EscapeLikeValue(sDocumentNameOrNumber) & "*' OR [Design_Number] LIKE '*" & DFM_Functions.EscapeLikeValue(sDocumentNameOrNumber) & "*')"
        End If


        ' Now manage sorting
        Select Case iSort
            ' Sort codes are 1 for the design name, 2 for the product display name and 4 for the
            ' newest activity first. The value 3 and all other values leave the rows unsorted.
            Case 1
                sortFilter = "Design_Name"
            Case 2
                sortFilter = "Parent_Product_Name"
            Case 4
                sortFilter = "Last_Activity_Date DESC"
            Case Else
                sortFilter = ""
        End Select

        'Now send the real query

        If sortFilter = "" Then
            ' With an empty filter, Select returns every row in table order.
            oDataRows = dtDocuments.Select(filter)
        Else
            oDataRows = dtDocuments.Select(filter, sortFilter)
        End If

        Return oDataRows

    End Function
#End Region

#Region "Internal methods"

    ''' <summary>
    ''' Wraps each matching row in a row object linked back to this collection, so edits on the
    ''' returned items update the table. The order follows iSort.
    ''' </summary>
    Public Function GetDocumentList(ByVal iFilter As Integer, ByVal iSort As Integer, Optional ByVal sProductID As String = "", Optional ByVal sLANLAREL_ID As String = "", Optional ByVal sDocumentNameOrNumber As String = "") As DFM_ListDesign

        Dim oReturnValue As New DFM_ListDesign
        Dim oDataRows() As DataRow = Nothing
        oDataRows = GetDocumentListAsRowArray(iFilter, iSort, sProductID, sLANLAREL_ID, sDocumentNameOrNumber)

        Dim oDataRow As DataRow
        For Each oDataRow In oDataRows
            oReturnValue.Add(GetClassFromDataRow(oDataRow))
        Next

        Return oReturnValue
    End Function

    ''' <summary>
    ''' Lists the distinct parent products among the documents that pass iFilter, with no ID or text
    ''' restriction. A product is added only while oReturnValue.Contains reports its ID absent. The
    ''' first row in the chosen order therefore supplies the display name, and sort 2 yields
    ''' products ordered by that name.
    ''' </summary>
    Public Function GetProjectList(ByVal iFilter As Integer, ByVal iSort As Integer) As DFM_List
        Dim oReturnValue As New DFM_List
        Dim oDataRows() As DataRow = Nothing

        oDataRows = GetDocumentListAsRowArray(iFilter, iSort)

        Dim aRow As DFM_TablesDocumentsRow
        Dim oDataRow As DataRow
        For Each oDataRow In oDataRows
            aRow = GetClassFromDataRow(oDataRow)
            If oReturnValue.Contains(aRow.Parent_Product_ID) = False Then
                oReturnValue.Add(aRow.Parent_Product_Name, aRow.Parent_Product_ID)
            End If
        Next

        Return oReturnValue
    End Function

    ''' <summary>
    ''' Fills a new row object from a stored DataRow. The setters run while ParentCollection is
    ''' still Nothing, so they neither call UpdateRow nor trip the Design_ID guard. Each setter
    ''' stamps the current time, and the later assignment from the stored column replaces it.
    ''' ParentCollection is set last for this reason: set any earlier, every field copy would
    ''' rewrite the table row.
    ''' </summary>
    Friend Function GetClassFromDataRow(ByVal oDataRow As DataRow) As DFM_TablesDocumentsRow
        Dim oReturnValue As New DFM_TablesDocumentsRow

        oReturnValue.Design_ID = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Design_ID")
        oReturnValue.Design_Name = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Design_Name")
        oReturnValue.Design_Number = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Design_Number")
        oReturnValue.Design_Revision = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Design_Revision")
        oReturnValue.Design_Version = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Design_Version")
        oReturnValue.Design_Source = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Design_Source")
        oReturnValue.Design_Status = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Design_Status")
        oReturnValue.Design_Type = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Design_Type")
        oReturnValue.LANLAREL_ID = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "LANLAREL_ID")
        oReturnValue.HasDiscussions = DFM_Core.Functions.Database.GetBooleanFieldFromRow(oDataRow, "Has_Discussions")
        oReturnValue.HasLinks = DFM_Core.Functions.Database.GetBooleanFieldFromRow(oDataRow, "Has_Links")
        oReturnValue.HasMarkup = DFM_Core.Functions.Database.GetBooleanFieldFromRow(oDataRow, "Has_Markup")
        oReturnValue.Next_Version_ID = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Next_Version_ID")
        oReturnValue.Parent_Product_ID = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Parent_Product_ID")
        oReturnValue.Parent_Product_Name = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Parent_Product_Name")
        oReturnValue.Thumbnail_FileName = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "Thumbnail_FileName")
        oReturnValue.UnderChangeStatus = DFM_Core.Functions.Database.GetStringFieldFromRow(oDataRow, "UnderChangeStatus")
        ' Writes the field directly, because Last_Activity_Date is read-only and the setters above
        ' have moved it to the present time.
        oReturnValue.dLastActivityDate = DFM_Core.Functions.Database.GetDateFieldFromRow(oDataRow, "Last_Activity_Date")

        oReturnValue.ParentCollection = Me

        Return oReturnValue
    End Function

    ''' <summary>
    ''' Builds a detached DataRow with this table's schema, and the caller adds or inserts it.
    ''' Last_Activity_Date is copied from the object, so the time stamped by the last setter is the
    ''' one the date sort uses.
    ''' </summary>
    Friend Function GetDataRowFromClass(ByVal oRow As DFM_TablesDocumentsRow) As DataRow
        Dim oReturnValue As DataRow = dtDocuments.NewRow

        oReturnValue("Design_ID") = oRow.Design_ID
        oReturnValue("Design_Name") = oRow.Design_Name
        oReturnValue("Design_Number") = oRow.Design_Number
        oReturnValue("Design_Revision") = oRow.Design_Revision
        oReturnValue("Design_Version") = oRow.Design_Version
        oReturnValue("Design_Source") = oRow.Design_Source
        oReturnValue("Design_Status") = oRow.Design_Status
        oReturnValue("Design_Type") = oRow.Design_Type
        oReturnValue("LANLAREL_ID") = oRow.LANLAREL_ID
        oReturnValue("Has_Discussions") = oRow.HasDiscussions
        oReturnValue("Has_Links") = oRow.HasLinks
        oReturnValue("Has_Markup") = oRow.HasMarkup
        oReturnValue("Last_Activity_Date") = oRow.Last_Activity_Date
        oReturnValue("Next_Version_ID") = oRow.Next_Version_ID
        oReturnValue("Parent_Product_ID") = oRow.Parent_Product_ID
        oReturnValue("Parent_Product_Name") = oRow.Parent_Product_Name
        oReturnValue("Thumbnail_FileName") = oRow.Thumbnail_FileName
        oReturnValue("UnderChangeStatus") = oRow.UnderChangeStatus

        Return oReturnValue
    End Function
#End Region

#Region "Internal operations"
    ''' <summary>
    ''' Creates the table only when none exists, so a second call leaves the rows and columns as
    ''' they are. Every Select expression and field copy depends on these column names, so renaming
    ''' a column means changing those strings too.
    ''' </summary>
    Private Sub SetLocalDataTableSchema()
        If IsNothing(dtDocuments) = True Then
            dtDocuments = New DataTable("Documents")
            dtDocuments.Columns.Add(New DataColumn("Design_ID", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("Design_Name", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("Design_Number", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("Design_Revision", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("Design_Version", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("Design_Source", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("Design_Status", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("Design_Type", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("LANLAREL_ID", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("Has_Discussions", Type.GetType("System.Boolean")))
            dtDocuments.Columns.Add(New DataColumn("Has_Links", Type.GetType("System.Boolean")))
            dtDocuments.Columns.Add(New DataColumn("Has_Markup", Type.GetType("System.Boolean")))
            dtDocuments.Columns.Add(New DataColumn("Last_Activity_Date", Type.GetType("System.DateTime")))
            dtDocuments.Columns.Add(New DataColumn("Next_Version_ID", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("Parent_Product_Name", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("Parent_Product_ID", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("Thumbnail_FileName", Type.GetType("System.String")))
            dtDocuments.Columns.Add(New DataColumn("UnderChangeStatus", Type.GetType("System.String")))

            ' Column 0 is Design_ID because it is added first. It becomes the primary key, which
            ' rejects duplicate IDs and lets lookups expect at most one match; reordering the
            ' Columns.Add calls would move the key.
            Dim cPK(0) As DataColumn
            cPK(0) = dtDocuments.Columns(0)
            dtDocuments.PrimaryKey = cPK
        End If
    End Sub

#End Region

End Class


''' <summary>
''' Holds one document's fields outside the table. A row linked to a collection through
''' ParentCollection pushes each change of a string property back into that collection's table. An
''' unlinked row only keeps the values.
''' </summary>
Public Class DFM_TablesDocumentsRow

#Region "Private members"
    ''' <summary>
    ''' Set by GetClassFromDataRow and by ClearAll. While it is Nothing, setters skip UpdateRow and
    ''' Design_ID may be changed freely.
    ''' </summary>
    Private oParentCollection As DFM_TablesDocuments = Nothing
    Private DFMex As New DFM_Exception
    Private sDesignID As String = ""
    Private sDesignName As String = ""
    Private sDesignNumber As String = ""
    Private sDesignRevision As String = ""
    Private sDesignVersion As String = ""
    Private sDesignStatus As String = ""
    Private sDesignSource As String = ""
    Private sDesignType As String = ""
    Private sLANLAREL_ID As String = ""
    Private bHasDiscussions As Boolean = False
    Private bHasLinks As Boolean = False
    Private bHasMarkup As Boolean = False
    ''' <summary>
    ''' Declared Friend so the collection can restore the stored date. In VB, Nothing here means
    ''' DateTime.MinValue, and the setters read that as never touched. The first assignment to any
    ''' tracked property then always runs, even with an unchanged value such as an empty string.
    ''' </summary>
    Friend dLastActivityDate As DateTime = Nothing
    Private sNextVersionID As String = ""
    Private sParentProductName As String = ""
    Private sParentProductID As String = ""
    Private sThumbnailFileName As String = ""
    Private sUnderChangeStatus As String = ""
#End Region

#Region "Constructors and destructors"
    Public Sub New()
    End Sub
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Returns the design name, so anything that shows this object through ToString displays its
    ''' name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return sDesignName
    End Function

#End Region


#Region "Internal methods"
    Friend Property ParentCollection() As DFM_TablesDocuments
        Get
            Return oParentCollection
        End Get
        Set(ByVal Value As DFM_TablesDocuments)
            oParentCollection = Value
        End Set
    End Property

#End Region

#Region "Internal operations"
    ''' <summary>
    ''' Stamps the current time first, so the copy sent to UpdateRow carries it into
    ''' Last_Activity_Date and moves this document to the top under sort 4.
    ''' </summary>
    Private Sub UpdateParentCollection()
        dLastActivityDate = DateTime.Now

        If oParentCollection Is Nothing = False Then
            oParentCollection.UpdateRow(Me)
        End If
    End Sub
#End Region

#Region "Public properties"
    Public Property Design_ID() As String
        Get
            Return sDesignID
        End Get

        Set(ByVal Value As String)
            ' The ID may be set while it is empty or while the row is unlinked. On a linked row
            ' with an ID, a new value would point UpdateRow's lookup at a different key, so that
            ' case raises DFM_075 through DFMex.
            If sDesignID = "" OrElse oParentCollection Is Nothing = True Then
                sDesignID = Value
            Else
                DFMex.ThrowEx(New Exception("DFM_075, Can not update the primary key of a collection item."))
            End If
        End Set
    End Property

    Public Property Design_Name() As String
        Get
            Return sDesignName
        End Get
        Set(ByVal Value As String)
            ' Runs when the value differs or when the date is still unset. In both cases
            ' UpdateParentCollection refreshes the date and, for a linked row, rewrites the whole
            ' table row. The string setters below follow the same rule.
            If sDesignName <> Value OrElse dLastActivityDate = Nothing Then
                sDesignName = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property Design_Number() As String
        Get
            Return sDesignNumber
        End Get

        Set(ByVal Value As String)
            If sDesignNumber <> Value OrElse dLastActivityDate = Nothing Then
                sDesignNumber = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property Design_Revision() As String
        Get
            Return sDesignRevision
        End Get
        Set(ByVal Value As String)
            If sDesignRevision <> Value OrElse dLastActivityDate = Nothing Then
                sDesignRevision = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property Design_Version() As String
        Get
            Return sDesignVersion
        End Get
        Set(ByVal Value As String)
            If sDesignVersion <> Value OrElse dLastActivityDate = Nothing Then
                sDesignVersion = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property Design_Source() As String
        Get
            Return sDesignSource
        End Get
        Set(ByVal Value As String)
            If sDesignSource <> Value OrElse dLastActivityDate = Nothing Then
                sDesignSource = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property Design_Status() As String
        Get
            Return sDesignStatus
        End Get
        Set(ByVal Value As String)
            If sDesignStatus <> Value OrElse dLastActivityDate = Nothing Then
                sDesignStatus = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property Design_Type() As String
        Get
            Return sDesignType
        End Get
        Set(ByVal Value As String)
            If sDesignType <> Value OrElse dLastActivityDate = Nothing Then
                sDesignType = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property LANLAREL_ID() As String
        Get
            Return sLANLAREL_ID
        End Get

        Set(ByVal Value As String)
            If sLANLAREL_ID <> Value OrElse dLastActivityDate = Nothing Then
                sLANLAREL_ID = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property HasDiscussions() As Boolean
        Get
            Return bHasDiscussions
        End Get
        Set(ByVal Value As Boolean)
            ' The three flags only store the value, unlike the string properties. They do not
            ' stamp the date or call UpdateRow, so on a linked row a flag change reaches the table
            ' only when a later string setter rewrites the row.
            bHasDiscussions = Value
        End Set
    End Property

    Public Property HasLinks() As Boolean
        Get
            Return bHasLinks
        End Get
        Set(ByVal Value As Boolean)
            bHasLinks = Value
        End Set
    End Property

    Public Property HasMarkup() As Boolean
        Get
            Return bHasMarkup
        End Get
        Set(ByVal Value As Boolean)
            bHasMarkup = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only to callers. The value is set by UpdateParentCollection and by GetClassFromDataRow
    ''' through dLastActivityDate.
    ''' </summary>
    Public ReadOnly Property Last_Activity_Date() As DateTime
        Get
            Return dLastActivityDate
        End Get
    End Property

    Public Property Next_Version_ID() As String
        Get
            Return sNextVersionID
        End Get
        Set(ByVal Value As String)
            If sNextVersionID <> Value OrElse dLastActivityDate = Nothing Then
                sNextVersionID = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property Parent_Product_Name() As String
        Get
            Return sParentProductName
        End Get
        Set(ByVal Value As String)
            If sParentProductName <> Value OrElse dLastActivityDate = Nothing Then
                sParentProductName = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property Parent_Product_ID() As String
        Get
            Return sParentProductID
        End Get
        Set(ByVal Value As String)
            If sParentProductID <> Value OrElse dLastActivityDate = Nothing Then
                sParentProductID = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property Thumbnail_FileName() As String
        Get
            Return sThumbnailFileName
        End Get
        Set(ByVal Value As String)
            If sThumbnailFileName <> Value OrElse dLastActivityDate = Nothing Then
                sThumbnailFileName = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

    Public Property UnderChangeStatus() As String
        Get
            Return sUnderChangeStatus
        End Get
        Set(ByVal Value As String)
            If sUnderChangeStatus <> Value OrElse dLastActivityDate = Nothing Then
                sUnderChangeStatus = Value
                UpdateParentCollection()
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Resets every field, allowed under the same condition as changing Design_ID. The row is then
    ''' attached to a brand-new, empty collection, so later setters call UpdateRow on a table with
    ''' no rows and change nothing stored. The cleared date makes the next setter run even for an
    ''' unchanged value.
    ''' </summary>
    Public Sub ClearAll()
        If sDesignID = "" OrElse oParentCollection Is Nothing = True Then
            oParentCollection = New DFM_TablesDocuments

            sDesignID = ""
            sDesignName = ""
            sDesignNumber = ""
            sDesignRevision = ""
            sDesignVersion = ""
            sDesignStatus = ""
            sDesignSource = ""
            sDesignType = ""
            sLANLAREL_ID = ""
            bHasDiscussions = False
            bHasLinks = False
            bHasMarkup = False
            dLastActivityDate = Nothing
            sNextVersionID = ""
            sParentProductName = ""
            sParentProductID = ""
            sThumbnailFileName = ""
            sUnderChangeStatus = ""

        Else
            ' A linked row that has an ID is not cleared, because that would wipe its primary key.
            ' The same DFM_075 error is raised instead.
            DFMex.ThrowEx(New Exception("DFM_075, Can not update the primary key of a collection item."))
        End If
    End Sub

End Class
