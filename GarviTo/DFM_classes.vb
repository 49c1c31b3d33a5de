''' <summary>
''' Keeps a lazily loaded list of library rows that mirrors LibraryObjects\LibraryList.xml under the
''' owner's DesignSpacePath. Add, Remove, Contains, Row and Item first call LoadLibraries while
''' bNotLoaded is set; it empties the list and refills it from the XML file. Add and both Remove
''' overloads then rewrite the whole file through SaveLibraries, which keeps the previous file as
''' LibraryList.OLD. ClearAll only empties memory and marks the list for reload, so the next access
''' rereads the file. LANLAREL_LibraryRow holds one entry, and rows are equal when their LibraryID
''' matches exactly.
''' </summary>
<Serializable()> Public Class LANLAREL_Libraries
    Inherits System.Collections.ReadOnlyCollectionBase
    ''' <summary>
    ''' Becomes False only after a successful read or save; if the file is missing, it stays True,
    ''' so each access checks for the file again.
    ''' </summary>
    Dim bNotLoaded As Boolean = True
    ''' <summary>
    ''' Owner supplying DesignSpacePath, DeleteROFile and DFMex for all file work.
    ''' </summary>
    Dim oParent As DFM_Loose

    Public Sub New(ByVal DFM As DFM_Loose)
        oParent = DFM
    End Sub

    ''' <summary>
    ''' Rows are appended without checking for an existing LibraryID.
    ''' </summary>
    Public Sub Add(ByVal oRow As LANLAREL_LibraryRow)
        If bNotLoaded = True Then LoadLibraries()
        Me.InnerList.Add(oRow)
        Try
            SaveLibraries()
        Catch
            ' If saving fails, the just-appended row (always last) is taken out again, restoring
            ' the previous in-memory list, and the original exception is rethrown.
            Me.InnerList.RemoveAt(Me.InnerList.Count - 1)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Matching uses LANLAREL_LibraryRow.Equals, so the first row with the same LibraryID is
    ''' removed, even if it is a different instance.
    ''' </summary>
    Public Sub Remove(ByVal oRow As LANLAREL_LibraryRow)
        If bNotLoaded = True Then LoadLibraries()
        Me.InnerList.Remove(oRow)
        ' The file is rewritten even when no matching row was found.
        SaveLibraries()
    End Sub

    ''' <summary>
    ''' Uses a zero-based index, unlike Row, which is one-based; an out-of-range index throws before
    ''' anything is saved.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Integer)
        If bNotLoaded = True Then LoadLibraries()
        Me.InnerList.RemoveAt(iIndex)
        SaveLibraries()
    End Sub

    ''' <summary>
    ''' Compares IDs ordinally and ignores case, so "abc" matches "ABC", whereas Equals and
    ''' Remove(row) are case-sensitive.
    ''' </summary>
    Default Public ReadOnly Property Contains(ByVal sLibraryID As String) As Boolean
        Get
            Dim iLib As LANLAREL_LibraryRow
            If bNotLoaded = True Then LoadLibraries()

            For Each iLib In Me.InnerList
                If String.Equals(iLib.LibraryID, sLibraryID, StringComparison.OrdinalIgnoreCase) = True Then Return True
            Next

            Return False
        End Get
    End Property

    Public ReadOnly Property Row(ByVal iIndex As Integer) As LANLAREL_LibraryRow
        Get
            If bNotLoaded = True Then LoadLibraries()
            ' Row is one-based: Row(1) returns InnerList(0), and Row(0) throws.
            Return DirectCast(Me.InnerList(iIndex - 1), LANLAREL_LibraryRow)
        End Get
    End Property

    Public ReadOnly Property Item(ByVal sLibraryID As String) As LANLAREL_LibraryRow
        Get
            Dim oLibrary As LANLAREL_LibraryRow
            If bNotLoaded = True Then LoadLibraries()

            For Each oLibrary In Me.InnerList
                If oLibrary.LibraryID.ToUpper = sLibraryID.ToUpper Then Return oLibrary
            Next
            ' If no ID matches, a new row with LibraryID "" is returned instead of Nothing, so
            ' callers should use Contains to detect absence.
            Return New LANLAREL_LibraryRow
        End Get
    End Property

    Public Sub ClearAll()
        ' Only memory is cleared, and the file is left untouched.
        Me.InnerList.Clear()
        bNotLoaded = True
    End Sub

    ''' <summary>
    ''' CaseSensitive False makes the LibraryID primary key ignore case, so two rows whose IDs
    ''' differ only in case make Rows.Add in SaveLibraries throw, which Add then undoes.
    ''' </summary>
    Private Sub SetLibrarySchemaXSD(ByRef oDS As DataSet)

        oDS.CaseSensitive = False
        oDS.DataSetName = "DFMLibraries"
        oDS.Tables.Add("Libraries")

        oDS.Tables("Libraries").Columns.Add(New DataColumn("LibraryID", Type.GetType("System.String")))
        oDS.Tables("Libraries").Columns.Add(New DataColumn("UserIsAdmin", Type.GetType("System.Boolean")))
        oDS.Tables("Libraries").Columns.Add(New DataColumn("WebAppPath", Type.GetType("System.String")))


        'Set Column Def
        Dim Keys(0) As DataColumn
        Keys(0) = CType(oDS.Tables("Libraries").Columns(0), DataColumn)
        oDS.Tables("Libraries").PrimaryKey = Keys
    End Sub

    Private Sub LoadLibraries()
        Dim oDS As New DataSet
        Dim oDR As DataRow
        ' Clearing first means a load always replaces the list instead of appending to it.
        ClearAll()


        '<?xml version="1.0" standalone="yes"?>
        '-<DFMLibraries>
        '-<Libraries>
        '  <LibraryID>50171</LibraryID> 
        '  <UserIsAdmin>false</UserIsAdmin> 
        '  </Libraries>

        Try
            If IO.File.Exists(oParent.FileOps.DesignSpacePath & "\LibraryObjects\LibraryList.xml") Then
                oDS.ReadXml(oParent.FileOps.DesignSpacePath & "\LibraryObjects\LibraryList.xml")
            Else
                GoTo enditall
            End If
        Catch ex As Exception
            ' Any exception from the existence check or ReadXml is wrapped with code DFM_702 and
            ' handed to DFMex.ThrowEx.
            oParent.DFMex.ThrowEx(New Exception("DFM_702, LibraryList.XML file not found", ex))
        End Try

        ' The file must contain a Libraries table; otherwise Tables("Libraries") is Nothing and
        ' this loop throws.
        For Each oDR In oDS.Tables("Libraries").Rows
            Dim oRow As New LANLAREL_LibraryRow
            oRow.LibraryID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(oDR, "LibraryID")
            oRow.UserIsAdmin = DFMcore.DFM_Core.Functions.Database.GetBooleanFieldFromRow(oDR, "UserIsAdmin")
            oRow.WebAppPath = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(oDR, "WebAppPath")
            Me.InnerList.Add(oRow)
        Next
        bNotLoaded = False
enditall:
    End Sub

    Private Sub SaveLibraries()
        Dim oDS As New DataSet
        SetLibrarySchemaXSD(oDS)
        Dim oDR As DataRow


        For Each iLib As LANLAREL_LibraryRow In Me.InnerList
            oDR = oDS.Tables("Libraries").NewRow
            oDR("LibraryID") = iLib.LibraryID
            oDR("UserIsAdmin") = iLib.UserIsAdmin
            oDR("WebAppPath") = iLib.WebAppPath
            oDS.Tables("Libraries").Rows.Add(oDR)
            oDR = Nothing
        Next

        ' Any earlier .OLD file is deleted first because File.Move throws when the target exists,
        ' so only one backup is ever kept.
        If IO.File.Exists(oParent.FileOps.DesignSpacePath & "\LibraryObjects\LibraryList.xml") Then
            oParent.DeleteROFile(oParent.FileOps.DesignSpacePath & "\LibraryObjects\LibraryList.OLD")

            IO.File.Move(oParent.FileOps.DesignSpacePath & "\LibraryObjects\LibraryList.xml", oParent.FileOps.DesignSpacePath & "\LibraryObjects\LibraryList.OLD")
        End If

        If IO.Directory.Exists(oParent.FileOps.DesignSpacePath & "\LibraryObjects") = False Then
            IO.Directory.CreateDirectory(oParent.FileOps.DesignSpacePath & "\LibraryObjects")
        End If

        ' WriteSchema embeds the schema so the next ReadXml gets typed columns, such as
        ' UserIsAdmin as Boolean.
        oDS.WriteXml(oParent.FileOps.DesignSpacePath & "\LibraryObjects\LibraryList.xml", XmlWriteMode.WriteSchema)

        If oDS Is Nothing = False Then oDS.Dispose()
        GC.Collect()
        ' After a save, memory counts as loaded, so the next access does not reread the file.
        bNotLoaded = False
    End Sub

    Public Overrides Function ToString() As String
        ' Does not trigger a load, so before the first access it reports 0 libraries.
        Return "Collection of " & Me.InnerList.Count & " Libraries"
    End Function

End Class

<Serializable()> Public Class LANLAREL_LibraryRow

    Dim sLibraryID As String = ""
    Dim bUserIsAdmin As Boolean = False
    Dim sWebAppPath As String = ""

    Public Sub New()

    End Sub

    Public Property LibraryID() As String
        Get
            Return sLibraryID
        End Get

        Set(ByVal Value As String)
            sLibraryID = Value
        End Set
    End Property

    Public Property UserIsAdmin() As Boolean
        Get
            Return bUserIsAdmin
        End Get

        Set(ByVal Value As Boolean)
            bUserIsAdmin = Value
        End Set
    End Property

    Public Property WebAppPath() As String
        Get
            Return sWebAppPath
        End Get

        Set(ByVal Value As String)
            sWebAppPath = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return sLibraryID
    End Function

    ''' <summary>
    ''' Compares LibraryID exactly and case-sensitively; Nothing or any non-row object gives False.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf (obj) Is LANLAREL_LibraryRow Then
            If CType(obj, LANLAREL_LibraryRow).LibraryID = sLibraryID Then
                Return True
            Else
                Return False
            End If

        End If
        Return False
    End Function

End Class
