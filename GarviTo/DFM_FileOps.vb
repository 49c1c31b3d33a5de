Imports System.IO

''' <summary>
''' Reads and writes a design's Design.xml and the library list files under DesignSpacePath.
''' Each save builds a typed DataSet, moves the existing file to .OLD and writes the new one
''' with its schema. The design methods and the library saves go through Parent, so it must be
''' set before they are called.
''' </summary>
Public Class DFM_FileOps
    Inherits DFMcore.DFM_CoreFileOps
    ''' <summary>
    ''' Holds the DFM_Loose owner assigned through Parent, and stays Nothing until then. The four
    ''' list loads never read it. Each list save reads it only when an older list file already
    ''' exists, so the first save of a list works without a parent. LoadDesignXML and SaveDesignXML
    ''' need it on every call.
    ''' </summary>
    Private oParent As DFM_Loose

    'This object is designed to encapsulate all operations 
    'that affect the file system where the design sapce of 
    'an archive resides. 

    Friend Property Parent() As DFM_Loose
        Get
            ' Returns the field as it stands, with no check, so a caller that reaches Parent
            ' before the setter has run gets Nothing and fails on the first member it touches.
            Return oParent
        End Get
        Set(ByVal Value As DFM_Loose)
            oParent = Value
            ' The field is set first because Parent reads it back. The two cached values then
            ' come from this new parent; passing Nothing fails here on the Settings lookup.
            Me.ParentSettingsCore = Parent.Settings.Core
            ' Parent.Tables must also be non-null. If it is not, the exception comes after oParent
            ' and ParentSettingsCore already point to the new parent while ParentTablesDesignIndex
            ' still holds the old one.
            ParentTablesDesignIndex = Parent.Tables.DesignIndex
        End Set
    End Property

    ''' <summary>
    ''' Write-only; sets the inherited sKey field.
    ''' </summary>
    Friend WriteOnly Property Key() As String
        Set(ByVal Value As String)
            ' There is no Get, so the value set here can be read back only through the inherited
            ' sKey field; nothing else in this class reads it.
            sKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the empty Design table for saving. LoadDesignXML does not call this and relies on
    ''' the schema stored in the file, so files written before a column is added here do not
    ''' contain that column.
    ''' </summary>
    Private Sub SetDesignSchemaXSD(ByRef oDS As DataSet)
        'initialize
        oDS.CaseSensitive = False
        ' The DataSetName becomes the root element of the written XML.
        oDS.DataSetName = "DFMDesign"
        'Design
        oDS.Tables.Add("Design")
        ' Load and save map each Design property to its column by the name strings used here.
        ' Renaming a column means changing the same string in SetDesignSchemaXSD, LoadDesignXML
        ' and SaveDesignXML, or files written under the old name no longer yield that value.
        oDS.Tables("Design").Columns.Add(New DataColumn("Design_ID", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Design_Source", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Design_Name", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Design_Number", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Design_Revision", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Design_Version", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Design_Type", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Design_Status", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Previous_Version_Name", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Previous_Version_ID", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Next_Version_ID", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Source_Item_ID", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Revised_By", Type.GetType("System.String")))
        ' This is one of only two DateTime columns in the Design table, the other being
        ' Approved_Date. Every other column is String, so values assigned to them during the save
        ' are stored as text.
        oDS.Tables("Design").Columns.Add(New DataColumn("Revised_Date", Type.GetType("System.DateTime")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Approved_By", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Approved_Date", Type.GetType("System.DateTime")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Design_Contact", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Design_Comments", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Application_Name", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Application_Version", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Application_Comments", Type.GetType("System.String")))
        ' Held as String, although LoadDesignXML reads it with GetDateFieldFromRow and the save
        ' assigns the Design property straight into it. The date therefore passes through the file
        ' as text, and reading it back depends on how that helper parses text.
        oDS.Tables("Design").Columns.Add(New DataColumn("Estimated_Completion_Date", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Thumbnail_FileName", Type.GetType("System.String")))
        ' UnderChangeStatus is the last of the design's own fields. The columns after it are
        ' filled from Parent.Tables.Design.ParentInfo during the save and read back into
        ' ParentInfo on load.
        oDS.Tables("Design").Columns.Add(New DataColumn("UnderChangeStatus", Type.GetType("System.String")))

        '    Parents
        oDS.Tables("Design").Columns.Add(New DataColumn("Company_DisplayName", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Company_ID", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("LANLAREL_DisplayName", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("LANLAREL_ID", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Folder_DisplayName", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Folder_ID", Type.GetType("System.String")))
        ' Library_ID stands alone here. The other parent entries come in DisplayName and ID pairs.
        oDS.Tables("Design").Columns.Add(New DataColumn("Library_ID", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Owner_DisplayName", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Owner_ID", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Product_DisplayName", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Product_ID", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Type_DisplayName", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("Type_ID", Type.GetType("System.String")))
        '    Formats
        oDS.Tables("Design").Columns.Add(New DataColumn("FullPath", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("DesignFormatFullPathHASH", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("DesignFormatZip", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("DesignFormatZipHASH", Type.GetType("System.String")))
        ' Printable likewise carries the PrintableFormat property, while its hash column keeps the
        ' longer name PrintableFormatHASH on both sides.
        oDS.Tables("Design").Columns.Add(New DataColumn("Printable", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("PrintableFormatHASH", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("ViewableFormat", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("ViewableFormatHASH", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("MarkupFormat", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("MarkupFormatHASH", Type.GetType("System.String")))
        oDS.Tables("Design").Columns.Add(New DataColumn("PrintableSmall", Type.GetType("System.String")))
        ' EditGUID is the last column added, so it has the highest index. New columns can be
        ' appended after it without moving the key, which is taken from index 0.
        oDS.Tables("Design").Columns.Add(New DataColumn("EditGUID", Type.GetType("System.String")))

        ' Primary Key
        Dim key(0) As DataColumn
        ' The key is picked by position, so Design_ID must stay the first column added above.
        ' With CaseSensitive off, IDs that differ only in letter case count as the same key.
        key(0) = oDS.Tables("Design").Columns(0)
        ' Making Design_ID the primary key also makes it unique and disallows DBNull in it. The
        ' single row built by SaveDesignXML is therefore rejected at Rows.Add if its Design_ID is
        ' DBNull, and no file has been touched at that point.
        oDS.Tables("Design").PrimaryKey = key
    End Sub

    ''' <summary>
    ''' Fills Parent.Tables.Design and its ParentInfo from the design's Design.xml. sDesignID
    ''' only selects the folder; the Design_ID kept is the one read from the file.
    ''' </summary>
    Public Sub LoadDesignXML(ByVal sDesignID As String)
        ' Starts with no tables. ReadXml below builds them from the schema stored with the file,
        ' or infers them if the file has none, so the column types seen in the loop depend on how
        ' the file was written.
        Dim oDS As New DataSet
        Dim row As DataRow
        Try
            ' No separator is inserted between DesignSpacePath and the relative design path.
            ' Any ReadXml failure, a malformed file included, is reported as DFM_026 with the
            ' original exception inside.
            oDS.ReadXml(DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(sDesignID) & "\Design.xml")
        Catch ex As Exception
            DFMex.ThrowEx(New Exception("DFM_026, Design.XML file not found", ex))
        End Try

        ' The record is cleared before the loop. A file with an empty Design table leaves it
        ' blank, and with more than one row the last row's values are the ones kept.
        Me.Parent.Tables.Design.ClearAll()
        ' The table is fetched by the name SetDesignSchemaXSD gives it. A file without a Design
        ' table returns Nothing here, and the GetEnumerator call then fails.
        Dim oEnumerator As System.Collections.IEnumerator = oDS.Tables("Design").Rows.GetEnumerator()
        While oEnumerator.MoveNext
            ' Current is typed Object, so this assignment relies on late binding to yield the
            ' DataRow.
            row = oEnumerator.Current
            ' Each property is looked up by column name in the row read from the file. The names
            ' must match the strings in SetDesignSchemaXSD, which is why FullPath and Printable
            ' feed differently named properties further down.
            Me.Parent.Tables.Design.Application_Comments = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Application_Comments")
            Me.Parent.Tables.Design.Application_Name = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Application_Name")
            Me.Parent.Tables.Design.Application_Version = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Application_Version")
            Me.Parent.Tables.Design.Approved_By = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Approved_By")
            Me.Parent.Tables.Design.Approved_Date = DFMcore.DFM_Core.Functions.Database.GetDateFieldFromRow(row, "Approved_Date")
            ' Read here with the date helper, although this column is String in the stored schema,
            ' so the helper receives text rather than a DateTime value.
            Me.Parent.Tables.Design.Estimated_Completion_Date = DFMcore.DFM_Core.Functions.Database.GetDateFieldFromRow(row, "Estimated_Completion_Date")
            Me.Parent.Tables.Design.Design_Comments = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Design_Comments")
            ' The Design_ID in the file replaces any earlier value. For example, if the folder for
            ' "A" holds a file whose Design_ID is "B", the record takes "B", and the next
            ' SaveDesignXML writes into B's folder.
            Me.Parent.Tables.Design.Design_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Design_ID")
            Me.Parent.Tables.Design.Design_Source = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Design_Source")
            Me.Parent.Tables.Design.Design_Name = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Design_Name")
            Me.Parent.Tables.Design.Design_Number = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Design_Number")
            Me.Parent.Tables.Design.Design_Revision = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Design_Revision")
            Me.Parent.Tables.Design.Design_Version = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Design_Version")
            Me.Parent.Tables.Design.Design_Status = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Design_Status")
            Me.Parent.Tables.Design.Design_Type = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Design_Type")
            ' Previous_Version_ID and Next_Version_ID are copied as plain strings; nothing here
            ' checks that the designs they name exist.
            Me.Parent.Tables.Design.Previous_Version_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Previous_Version_ID")
            Me.Parent.Tables.Design.Next_Version_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Next_Version_ID")
            Me.Parent.Tables.Design.Source_Item_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Source_Item_ID")
            Me.Parent.Tables.Design.Previous_Version_Name = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Previous_Version_Name")
            Me.Parent.Tables.Design.Design_Contact = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Design_Contact")
            Me.Parent.Tables.Design.Revised_By = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Revised_By")
            ' Revised_Date is the second DateTime column and goes through the same date helper as
            ' Approved_Date.
            Me.Parent.Tables.Design.Revised_Date = DFMcore.DFM_Core.Functions.Database.GetDateFieldFromRow(row, "Revised_Date")
            Me.Parent.Tables.Design.Thumbnail_FileName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Thumbnail_FileName")
            Me.Parent.Tables.Design.UnderChangeStatus = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "UnderChangeStatus")
            '----Design Formats
            Me.Parent.Tables.Design.DesignFormatFullPath = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "FullPath")
            ' Each format value is followed by its hash column. The two are copied independently,
            ' so nothing here checks that a hash still matches its file.
            Me.Parent.Tables.Design.DesignFormatFullPathHASH = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "DesignFormatFullPathHASH")
            Me.Parent.Tables.Design.DesignFormatZip = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "DesignFormatZip")
            Me.Parent.Tables.Design.DesignFormatZipHASH = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "DesignFormatZipHASH")
            ' The Printable column fills PrintableFormat. SaveDesignXML writes this same pair back
            ' under the same names, so the round trip holds.
            Me.Parent.Tables.Design.PrintableFormat = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Printable")
            Me.Parent.Tables.Design.PrintableFormatHASH = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "PrintableFormatHASH")
            Me.Parent.Tables.Design.ViewableFormat = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ViewableFormat")
            Me.Parent.Tables.Design.ViewableFormatHASH = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ViewableFormatHASH")
            Me.Parent.Tables.Design.MarkupFormat = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "MarkupFormat")
            Me.Parent.Tables.Design.MarkupFormatHASH = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "MarkupFormatHASH")
            Me.Parent.Tables.Design.PrintableSmall = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "PrintableSmall")
            Me.Parent.Tables.Design.EditGUID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "EditGUID")
            '----Parent Info
            Me.Parent.Tables.Design.ParentInfo.Company_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Company_DisplayName")
            Me.Parent.Tables.Design.ParentInfo.Company_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Company_ID")
            Me.Parent.Tables.Design.ParentInfo.LANLAREL_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "LANLAREL_DisplayName")
            Me.Parent.Tables.Design.ParentInfo.LANLAREL_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "LANLAREL_ID")
            Me.Parent.Tables.Design.ParentInfo.Folder_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Folder_DisplayName")
            Me.Parent.Tables.Design.ParentInfo.Folder_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Folder_ID")
            Me.Parent.Tables.Design.ParentInfo.Library_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Library_ID")
            Me.Parent.Tables.Design.ParentInfo.Owner_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Owner_DisplayName")
            Me.Parent.Tables.Design.ParentInfo.Owner_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Owner_ID")
            Me.Parent.Tables.Design.ParentInfo.Product_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Product_DisplayName")
            Me.Parent.Tables.Design.ParentInfo.Product_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Product_ID")
            Me.Parent.Tables.Design.ParentInfo.Type_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Type_DisplayName")
            Me.Parent.Tables.Design.ParentInfo.Type_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Type_ID")

        End While
        ' Drops the last row reference before the DataSet is disposed; only the values copied into
        ' Parent.Tables.Design remain.
        row = Nothing
        ' oDS was created with New at the top, so the Nothing check always passes here. The
        ' Dispose is reached only when the loop finishes without an exception.
        If Not oDS Is Nothing Then oDS.Dispose()

    End Sub

    ''' <summary>
    ''' Writes the current Parent.Tables.Design record as a one-row Design.xml in the folder of
    ''' its own Design_ID, keeping the previous file as Design.OLD.
    ''' </summary>
    Public Sub SaveDesignXML()
        ' The DataSet is built locally for this one write and disposed at the end.
        ' SetDesignSchemaXSD gives it the single Design table before any row is made.
        Dim oDS As New DataSet
        Dim row As DataRow
        'For non-AutoCAD designs, we need to write the Design_ID field manually as a 'Design_ID.xml' filename
        'since the default Design_ID.xml file is to large for the new xml (DataTable can't handle XML
        'of that size -- bizzare...  so this can't be a default design for non-AutoCAD items

        If Me.Parent.Tables.Design.Design_Type = "AutoCAD" Then DFMex.ThrowEx(New Exception("DFM_070, Can not save a Design.XML for another design type.")) : Exit Sub
        ' Reached only for a Design_Type other than "AutoCAD". The whole DataSet is built
        ' before any file is touched, so a failure while filling the row leaves Design.xml as
        ' it was.
        Me.SetDesignSchemaXSD(oDS)
        ' NewRow gives a detached row with the table's columns. It is checked against the key only
        ' when Rows.Add runs below, after every column has been filled.
        row = oDS.Tables("Design").NewRow
        row("Application_Comments") = Me.Parent.Tables.Design.Application_Comments
        row("Application_Name") = Me.Parent.Tables.Design.Application_Name
        row("Application_Version") = Me.Parent.Tables.Design.Application_Version
        row("Approved_By") = Me.Parent.Tables.Design.Approved_By
        ' Goes into a DateTime column, so the Design property must hold a value that converts to
        ' DateTime, or the assignment throws before any file is touched.
        row("Approved_Date") = Me.Parent.Tables.Design.Approved_Date
        ' This date goes into the String column and is stored as text.
        row("Estimated_Completion_Date") = Me.Parent.Tables.Design.Estimated_Completion_Date
        row("Design_Comments") = Me.Parent.Tables.Design.Design_Comments
        ' Every file path below is built from this same Design_ID, so the save targets the folder
        ' of the ID now in the record. For example, a record loaded from folder "A" and then given
        ' Design_ID "B" is written under B, and A's Design.xml stays as it was.
        row("Design_ID") = Me.Parent.Tables.Design.Design_ID
        row("Design_Source") = Me.Parent.Tables.Design.Design_Source
        row("Design_Name") = Me.Parent.Tables.Design.Design_Name
        row("Design_Number") = Me.Parent.Tables.Design.Design_Number
        row("Design_Revision") = Me.Parent.Tables.Design.Design_Revision
        row("Design_Version") = Me.Parent.Tables.Design.Design_Version
        row("Design_Status") = Me.Parent.Tables.Design.Design_Status
        ' Design_Type is written after the check at the top, so a file saved here never holds the
        ' exact value "AutoCAD".
        row("Design_Type") = Me.Parent.Tables.Design.Design_Type
        row("Previous_Version_ID") = Me.Parent.Tables.Design.Previous_Version_ID
        row("Next_Version_ID") = Me.Parent.Tables.Design.Next_Version_ID
        row("Source_Item_ID") = Me.Parent.Tables.Design.Source_Item_ID
        row("Previous_Version_Name") = Me.Parent.Tables.Design.Previous_Version_Name
        row("Design_Contact") = Me.Parent.Tables.Design.Design_Contact
        row("Revised_By") = Me.Parent.Tables.Design.Revised_By
        row("Revised_Date") = Me.Parent.Tables.Design.Revised_Date
        row("Thumbnail_FileName") = Me.Parent.Tables.Design.Thumbnail_FileName
        row("UnderChangeStatus") = Me.Parent.Tables.Design.UnderChangeStatus

        ' The parent block is read from ParentInfo, mirroring the loop in LoadDesignXML, so the
        ' same fields come back on the next load.
        row("Company_DisplayName") = Me.Parent.Tables.Design.ParentInfo.Company_DisplayName
        row("Company_ID") = Me.Parent.Tables.Design.ParentInfo.Company_ID
        row("LANLAREL_DisplayName") = Me.Parent.Tables.Design.ParentInfo.LANLAREL_DisplayName
        row("LANLAREL_ID") = Me.Parent.Tables.Design.ParentInfo.LANLAREL_ID
        row("Folder_DisplayName") = Me.Parent.Tables.Design.ParentInfo.Folder_DisplayName
        row("Folder_ID") = Me.Parent.Tables.Design.ParentInfo.Folder_ID
        row("Library_ID") = Me.Parent.Tables.Design.ParentInfo.Library_ID
        row("Owner_DisplayName") = Me.Parent.Tables.Design.ParentInfo.Owner_DisplayName
        row("Owner_ID") = Me.Parent.Tables.Design.ParentInfo.Owner_ID
        row("Product_DisplayName") = Me.Parent.Tables.Design.ParentInfo.Product_DisplayName
        row("Product_ID") = Me.Parent.Tables.Design.ParentInfo.Product_ID
        row("Type_DisplayName") = Me.Parent.Tables.Design.ParentInfo.Type_DisplayName
        row("Type_ID") = Me.Parent.Tables.Design.ParentInfo.Type_ID

        ' DesignFormatFullPath goes into the column named FullPath.
        row("FullPath") = Me.Parent.Tables.Design.DesignFormatFullPath
        row("DesignFormatFullPathHASH") = Me.Parent.Tables.Design.DesignFormatFullPathHASH
        row("DesignFormatZip") = Me.Parent.Tables.Design.DesignFormatZip
        row("DesignFormatZipHASH") = Me.Parent.Tables.Design.DesignFormatZipHASH
        ' PrintableFormat goes into Printable. Every other format value and hash uses the same
        ' name on both sides.
        row("Printable") = Me.Parent.Tables.Design.PrintableFormat
        row("PrintableFormatHASH") = Me.Parent.Tables.Design.PrintableFormatHASH
        row("ViewableFormat") = Me.Parent.Tables.Design.ViewableFormat
        row("ViewableFormatHASH") = Me.Parent.Tables.Design.ViewableFormatHASH
        row("MarkupFormat") = Me.Parent.Tables.Design.MarkupFormat
        row("MarkupFormatHASH") = Me.Parent.Tables.Design.MarkupFormatHASH
        row("PrintableSmall") = Me.Parent.Tables.Design.PrintableSmall
        row("EditGUID") = Me.Parent.Tables.Design.EditGUID

        ' This is the method's only Rows.Add, so the table holds exactly one row. With one row the
        ' unique key cannot collide, and only a DBNull Design_ID fails here.
        oDS.Tables("Design").Rows.Add(row)
        row = Nothing

        ' The old file is renamed, not overwritten, so between this move and the WriteXml
        ' below no Design.xml exists. If that write fails, Design.OLD holds the last saved
        ' copy.
        If File.Exists(DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(Me.Parent.Tables.Design.Design_ID) & "\Design.xml") Then
            ' File.Move will not replace an existing destination, so any earlier Design.OLD is
            ' deleted first. Only one backup generation is ever kept.
            File.Delete(DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(Me.Parent.Tables.Design.Design_ID) & "\Design.OLD")
            ' Source and destination differ only in file name, so the backup stays in the design's
            ' own folder, where the next save deletes it again.
            File.Move(DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(Me.Parent.Tables.Design.Design_ID) & "\Design.xml", DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(Me.Parent.Tables.Design.Design_ID) & "\Design.OLD")
        End If

        ' CreateDirectory also creates any missing parent folders, so a new design needs no
        ' folder prepared beforehand.
        If Not Directory.Exists(DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(Me.Parent.Tables.Design.Design_ID)) Then
            ' Reached only when the folder is missing. In that case the File.Exists test above was
            ' false too, so there was nothing to back up.
            Directory.CreateDirectory(DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(Me.Parent.Tables.Design.Design_ID))
        End If
        ' WriteSchema embeds the column types in the file. LoadDesignXML therefore gets
        ' DateTime values back for Revised_Date and Approved_Date instead of text inferred
        ' from the XML.
        oDS.WriteXml(DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(Me.Parent.Tables.Design.Design_ID) & "\Design.xml", XmlWriteMode.WriteSchema)
        ' As in LoadDesignXML, oDS is never Nothing here, and it is disposed only when the write
        ' succeeds.
        If Not oDS Is Nothing Then oDS.Dispose()

    End Sub

#Region "Functions: Item Type List"
    ''' <summary>
    ''' Four flat tables. Attributes and list items point to their parent only by the ItemTypeID
    ''' and ListID values, with no DataRelation, so nothing here checks that the parent row
    ''' exists.
    ''' </summary>
    Private Sub SetItemTypeListSchemaXSD(ByRef oDS As DataSet)
        'initialize
        oDS.CaseSensitive = False
        ' Each schema method gives its DataSet a different name, so each list file has its own
        ' root element.
        oDS.DataSetName = "DFMItemTypeList"

        'Item Type
        oDS.Tables.Add("ItemTypes")
        oDS.Tables("ItemTypes").Columns.Add(New DataColumn("Description", Type.GetType("System.String")))
        oDS.Tables("ItemTypes").Columns.Add(New DataColumn("DisplayName", Type.GetType("System.String")))
        ' HasRequiredAttributes is stored exactly as the item type holds it. Nothing here compares
        ' it with the Required flags of that item type's attributes.
        oDS.Tables("ItemTypes").Columns.Add(New DataColumn("HasRequiredAttributes", Type.GetType("System.Boolean")))
        oDS.Tables("ItemTypes").Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        oDS.Tables("ItemTypes").Columns.Add(New DataColumn("ObjectID", Type.GetType("System.String")))
        oDS.Tables("ItemTypes").Columns.Add(New DataColumn("Scope", Type.GetType("System.String")))
        oDS.Tables("ItemTypes").Columns.Add(New DataColumn("Status", Type.GetType("System.String")))
        oDS.Tables("ItemTypes").Columns.Add(New DataColumn("StatusDisplayName", Type.GetType("System.String")))

        ' Primary Key
        Dim key(0) As DataColumn
        ' Column 3 is ID. The key is set by position, so the column order above must not
        ' change.
        key(0) = oDS.Tables("ItemTypes").Columns(3)
        ' Besides uniqueness, the key disallows DBNull, so every item type needs an ID before it
        ' can be saved.
        oDS.Tables("ItemTypes").PrimaryKey = key

        ' Attributes
        oDS.Tables.Add("ItemTypeAttributes")
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("Class", Type.GetType("System.String")))
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("Description", Type.GetType("System.String")))
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("DisplayName", Type.GetType("System.String")))
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("ListID", Type.GetType("System.String")))
        ' MaxLength is the only Int32 column in the item type list and is read back with
        ' GetIntegerFieldFromRow.
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("MaxLength", Type.GetType("System.Int32")))
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("MultiValue", Type.GetType("System.Boolean")))
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("ObjectID", Type.GetType("System.String")))
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("Required", Type.GetType("System.Boolean")))
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("Scope", Type.GetType("System.String")))
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("Type", Type.GetType("System.String")))
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("TypeDisplayName", Type.GetType("System.String")))
        ' ItemTypeID is the last column, at index 12, which the key below relies on. The save
        ' fills it from the enclosing item type, not from a property of the attribute.
        oDS.Tables("ItemTypeAttributes").Columns.Add(New DataColumn("ItemTypeID", Type.GetType("System.String")))

        ' Primary Key
        ReDim key(1)
        ' The key is ID plus ItemTypeID (columns 3 and 12). Attribute "A1" may appear under
        ' both "T1" and "T2", but a second "A1" under "T1" makes Rows.Add throw a
        ' ConstraintException during the save.
        key(0) = oDS.Tables("ItemTypeAttributes").Columns(3)
        key(1) = oDS.Tables("ItemTypeAttributes").Columns(12)
        ' Both key columns disallow DBNull once they form the key, so an attribute row needs both
        ' its own ID and its item type's ID.
        oDS.Tables("ItemTypeAttributes").PrimaryKey = key


        'Lookup Lists
        oDS.Tables.Add("Lists")
        ' DataText is copied through on save and load as it stands; nothing in this class
        ' interprets it.
        oDS.Tables("Lists").Columns.Add(New DataColumn("DataText", Type.GetType("System.String")))
        oDS.Tables("Lists").Columns.Add(New DataColumn("Description", Type.GetType("System.String")))
        oDS.Tables("Lists").Columns.Add(New DataColumn("DisplayName", Type.GetType("System.String")))
        oDS.Tables("Lists").Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        oDS.Tables("Lists").Columns.Add(New DataColumn("ObjectID", Type.GetType("System.String")))
        oDS.Tables("Lists").Columns.Add(New DataColumn("ReadOnly", Type.GetType("System.Boolean")))
        oDS.Tables("Lists").Columns.Add(New DataColumn("Scope", Type.GetType("System.String")))

        ' Primary Key
        ReDim key(0)
        ' Index 3 is ID here as well. List IDs must be unique, with letter case ignored, and list
        ' items rely on this ID to find their list on load.
        key(0) = oDS.Tables("Lists").Columns(3)
        oDS.Tables("Lists").PrimaryKey = key

        ' List Items
        oDS.Tables.Add("ListItems")
        ' ListItems has no primary key, so repeated items within one list are stored as they
        ' are.
        oDS.Tables("ListItems").Columns.Add(New DataColumn("Data", Type.GetType("System.String")))
        ' DefaultItem is a Boolean column, and nothing here limits a list to one default item.
        oDS.Tables("ListItems").Columns.Add(New DataColumn("DefaultItem", Type.GetType("System.Boolean")))
        oDS.Tables("ListItems").Columns.Add(New DataColumn("DisplayValue", Type.GetType("System.String")))
        oDS.Tables("ListItems").Columns.Add(New DataColumn("SaveValue", Type.GetType("System.String")))
        ' The save fills ListID from the enclosing list, never from the item itself.
        oDS.Tables("ListItems").Columns.Add(New DataColumn("ListID", Type.GetType("System.String")))

    End Sub

    ''' <summary>
    ''' Rebuilds an item type list from ItemTypeList.xml under LibraryObjects. The tables are
    ''' read in the order they were saved, because each child is attached through a lookup on
    ''' what was loaded before it.
    ''' </summary>
    Public Function LoadItemTypeList(ByVal sLibraryID As String) As PelnoRa.DORVODOR_LANLAREL_ItemTypeList
        Dim oDS As New DataSet
        ' Created fresh on every call and filled only from the file. It is returned even when all
        ' four tables are empty.
        Dim oItemTypeList As New PelnoRa.DORVODOR_LANLAREL_ItemTypeList
        Dim row As DataRow
        Try
            ' The library folder is LibraryObjects followed by the relative path for sLibraryID.
            ' All four list saves build the same string, so each list is read from where it was
            ' written.
            oDS.ReadXml(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ItemTypeList.xml")
        Catch ex As Exception
            DFMex.ThrowEx(New Exception("DFM_701, ItemTypeList.XML file not found", ex))
        End Try
        ' These locals are reused across the four loops and set to Nothing after each add, so
        ' every row starts with a new object.
        Dim oItemType As PelnoRa.DORVODOR_LANLAREL_ItemType
        Dim oAttrDef As PelnoRa.DORVODOR_LANLAREL_AttributeDef
        Dim sItemTypeID As String
        Dim oList As PelnoRa.DORVODOR_LANLAREL_List
        Dim oListItem As PelnoRa.DORVODOR_LANLAREL_ListItem
        Dim sParentListID As String

        '----------------------------------
        ' Item Types
        '----------------------------------
        Dim oEnumerator As System.Collections.IEnumerator = oDS.Tables("ItemTypes").Rows.GetEnumerator()
        ' The first pass adds one item type per ItemTypes row, in file order.
        While oEnumerator.MoveNext
            row = oEnumerator.Current
            oItemType = New PelnoRa.DORVODOR_LANLAREL_ItemType
            oItemType.Description = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Description")
            oItemType.DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "DisplayName")
            oItemType.HasRequiredAttributes = DFMcore.DFM_Core.Functions.Database.GetBooleanFieldFromRow(row, "HasRequiredAttributes")
            ' Attribute rows later use this ID value to find the item type through Item.
            oItemType.ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ID")
            oItemType.ObjectID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ObjectID")
            oItemType.Scope = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Scope")
            oItemType.Status = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Status")
            oItemType.StatusDisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "StatusDisplayName")

            ' Adds the item type to the list; its attributes are attached by the next loop.
            oItemTypeList.Add(oItemType)
            oItemType = Nothing
        End While

        '----------------------------------
        ' Attributes
        '----------------------------------
        oEnumerator = oDS.Tables("ItemTypeAttributes").Rows.GetEnumerator()
        ' This loop must run after the item types loop. Each attribute is attached through
        ' oItemTypeList.Item(ItemTypeID), so its item type must already be in the list.
        While oEnumerator.MoveNext
            row = oEnumerator.Current
            oAttrDef = New PelnoRa.DORVODOR_LANLAREL_AttributeDef
            sItemTypeID = ""
            oAttrDef.Class = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Class")
            oAttrDef.Description = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Description")
            oAttrDef.DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "DisplayName")
            oAttrDef.ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ID")
            oAttrDef.ListID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ListID")
            ' MaxLength is read with the integer helper to match its Int32 column.
            oAttrDef.MaxLength = DFMcore.DFM_Core.Functions.Database.GetIntegerFieldFromRow(row, "MaxLength")
            oAttrDef.MultiValue = DFMcore.DFM_Core.Functions.Database.GetBooleanFieldFromRow(row, "MultiValue")
            oAttrDef.ObjectID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ObjectID")
            oAttrDef.Required = DFMcore.DFM_Core.Functions.Database.GetBooleanFieldFromRow(row, "Required")
            oAttrDef.Scope = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Scope")
            oAttrDef.Type = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Type")
            oAttrDef.TypeDisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "TypeDisplayName")
            ' The saved ItemTypeID, not the attribute's own ID, decides where the attribute goes.
            sItemTypeID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ItemTypeID")

            ' The attribute joins the item type whose ID matches the saved ItemTypeID. For
            ' example, a row with ItemTypeID "T2" goes into T2's Attributes wherever that row sits
            ' in the table.
            oItemTypeList.Item(sItemTypeID).Attributes.Add(oAttrDef)

            oAttrDef = Nothing
        End While

        '----------------------------------
        ' Lookup Lists
        '----------------------------------
        oEnumerator = oDS.Tables("Lists").Rows.GetEnumerator()
        ' The third pass depends only on the Lists table, because lists do not point at item
        ' types.
        While oEnumerator.MoveNext
            row = oEnumerator.Current
            oList = New PelnoRa.DORVODOR_LANLAREL_List
            oList.DataText = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "DataText")
            oList.Description = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Description")
            oList.DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "DisplayName")
            oList.ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ID")
            oList.ObjectID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ObjectID")
            ' The file column is ReadOnly while the List property is spelled Readonly.
            ' SaveItemTypeList writes to the same ReadOnly column.
            oList.Readonly = DFMcore.DFM_Core.Functions.Database.GetBooleanFieldFromRow(row, "ReadOnly")
            oList.Scope = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Scope")

            ' Lookup lists belong to the whole item type list, not to one item type;
            ' attributes refer to them by ListID.
            oItemTypeList.LookupLists.Add(oList)
            oList = Nothing
        End While
        '----------------------------------
        ' List Items
        '----------------------------------
        oEnumerator = oDS.Tables("ListItems").Rows.GetEnumerator()
        ' This loop runs after the Lists loop, since each item is added through
        ' LookupLists.Item(ListID).
        While oEnumerator.MoveNext
            row = oEnumerator.Current
            oListItem = New PelnoRa.DORVODOR_LANLAREL_ListItem
            sParentListID = ""
            oListItem.Data = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Data")
            oListItem.DefaultItem = DFMcore.DFM_Core.Functions.Database.GetBooleanFieldFromRow(row, "DefaultItem")
            oListItem.DisplayValue = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "DisplayValue")
            oListItem.SaveValue = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "SaveValue")
            ' ListID is the ID of the list this item was saved under.
            sParentListID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ListID")

            ' Item(sParentListID) finds a list loaded by the previous loop. Items keep their file
            ' order within each list.
            oItemTypeList.LookupLists.Item(sParentListID).Add(oListItem)

            oListItem = Nothing
        End While


        ' Item types, their attributes, the lookup lists and their items are all held in this one
        ' returned object.
        Return oItemTypeList
    End Function

    ''' <summary>
    ''' Flattens the list into four tables. Attribute rows take ItemTypeID from the item type
    ''' being walked, and list item rows take ListID from their list, which is how
    ''' LoadItemTypeList joins them back together.
    ''' </summary>
    Public Sub SaveItemTypeList(ByVal sLibraryID As String, ByVal oItemTypeList As PelnoRa.DORVODOR_LANLAREL_ItemTypeList)
        ' As in SaveDesignXML, the whole DataSet is filled in memory before the existing file is
        ' moved.
        Dim oDS As New DataSet
        Dim row As DataRow
        ' Must run before the loops, which fill tables by the names created there.
        Me.SetItemTypeListSchemaXSD(oDS)

        Dim oItemType As PelnoRa.DORVODOR_LANLAREL_ItemType
        Dim oAttrDef As PelnoRa.DORVODOR_LANLAREL_AttributeDef
        Dim oList As PelnoRa.DORVODOR_LANLAREL_List
        Dim oListItem As PelnoRa.DORVODOR_LANLAREL_ListItem

        '----------------------------------
        ' Item Types
        '----------------------------------
        Dim oEnumerator As System.Collections.IEnumerator = oItemTypeList.GetEnumerator
        While oEnumerator.MoveNext
            ' Current is Object, so late binding turns it into the item type.
            oItemType = oEnumerator.Current
            ' Rows come from the table SetItemTypeListSchemaXSD created, so every column name used
            ' below must exist there.
            row = oDS.Tables("ItemTypes").NewRow

            row("Description") = oItemType.Description
            row("DisplayName") = oItemType.DisplayName
            ' HasRequiredAttributes goes into the Boolean column as given.
            row("HasRequiredAttributes") = oItemType.HasRequiredAttributes
            row("ID") = oItemType.ID
            row("ObjectID") = oItemType.ObjectID
            row("Scope") = oItemType.Scope
            row("Status") = oItemType.Status
            row("StatusDisplayName") = oItemType.StatusDisplayName

            ' A duplicate item type ID (letter case ignored) throws here, before any file is
            ' renamed.
            oDS.Tables("ItemTypes").Rows.Add(row)
            row = Nothing

            '----------------------------------
            ' Attributes
            '----------------------------------
            Dim oAttrEnumerator As System.Collections.IEnumerator = oItemType.Attributes.GetEnumerator
            ' Attributes are written right after their item type, so attribute rows are grouped by
            ' item type in the file. LoadItemTypeList does not rely on that grouping, because it
            ' reads all item types first.
            While oAttrEnumerator.MoveNext
                oAttrDef = oAttrEnumerator.Current
                row = oDS.Tables("ItemTypeAttributes").NewRow

                row("Class") = oAttrDef.Class
                row("Description") = oAttrDef.Description
                row("DisplayName") = oAttrDef.DisplayName
                row("ID") = oAttrDef.ID
                row("ListID") = oAttrDef.ListID
                ' MaxLength goes into the Int32 column.
                row("MaxLength") = oAttrDef.MaxLength
                row("MultiValue") = oAttrDef.MultiValue
                row("ObjectID") = oAttrDef.ObjectID
                row("Required") = oAttrDef.Required
                row("Scope") = oAttrDef.Scope
                row("Type") = oAttrDef.Type
                row("TypeDisplayName") = oAttrDef.TypeDisplayName
                ' Taken from the enclosing item type, not from the attribute, so on load the
                ' attribute returns to the item type it was saved under.
                row("ItemTypeID") = oItemType.ID

                oDS.Tables("ItemTypeAttributes").Rows.Add(row)
                row = Nothing

            End While
        End While


        '----------------------------------
        ' Lists
        '----------------------------------
        Dim oListEnumerator As System.Collections.IEnumerator = oItemTypeList.LookupLists.GetEnumerator
        ' Lookup lists are walked after every item type and attribute has been written, which is
        ' also the load order.
        While oListEnumerator.MoveNext
            oList = oListEnumerator.Current
            row = oDS.Tables("Lists").NewRow

            row("DataText") = oList.DataText
            row("Description") = oList.Description
            row("DisplayName") = oList.DisplayName
            ' List IDs go into the keyed ID column, so a repeated list ID stops the save at the
            ' Rows.Add below, before any file is moved.
            row("ID") = oList.ID
            row("ObjectID") = oList.ObjectID
            ' The Readonly property goes into the ReadOnly column, the spelling the load reads
            ' back.
            row("ReadOnly") = oList.Readonly
            row("Scope") = oList.Scope

            oDS.Tables("Lists").Rows.Add(row)
            row = Nothing

            '----------------------------------
            ' ListItems
            '----------------------------------
            Dim oListItemEnumerator As System.Collections.IEnumerator = oList.GetEnumerator
            ' Items are added in the list's enumeration order, which is the order they are read
            ' back into that list.
            While oListItemEnumerator.MoveNext
                oListItem = oListItemEnumerator.Current
                row = oDS.Tables("ListItems").NewRow

                row("Data") = oListItem.Data
                ' DefaultItem goes into the Boolean column.
                row("DefaultItem") = oListItem.DefaultItem
                row("DisplayValue") = oListItem.DisplayValue
                row("SaveValue") = oListItem.SaveValue
                ' Taken from the enclosing list so LoadItemTypeList can add the item back into
                ' that list.
                row("ListID") = oList.ID

                oDS.Tables("ListItems").Rows.Add(row)
                row = Nothing

            End While
        End While


        ' Same backup steps as SaveDesignXML, except the old backup is removed through
        ' Parent.DeleteROFile. Between the move and the WriteXml below, no ItemTypeList.xml
        ' exists.
        If File.Exists(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ItemTypeList.xml") Then
            ' This is the method's only use of Parent. With no existing ItemTypeList.xml, the save
            ' runs without touching Parent.
            Me.Parent.DeleteROFile(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ItemTypeList.OLD")
            ' The current file becomes ItemTypeList.OLD in the same folder. File.Move does not
            ' overwrite, so the old backup must already be gone by this point.
            File.Move(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ItemTypeList.xml", DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ItemTypeList.OLD")
        End If

        If Not Directory.Exists(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID)) Then
            ' Reached only on a first save for a library that has no folder yet.
            Directory.CreateDirectory(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID))
        End If
        ' The embedded schema keeps the Boolean and Int32 column types. It also defines all
        ' four tables even when they hold no rows, so an empty list loads back as empty
        ' tables.
        oDS.WriteXml(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ItemTypeList.xml", XmlWriteMode.WriteSchema)
        ' oDS always exists here, and it is disposed only when WriteXml succeeded.
        If Not oDS Is Nothing Then oDS.Dispose()

        ' A full garbage collection is forced after every list save. SaveDesignXML and the loads
        ' do not force one.
        GC.Collect()
    End Sub
#End Region

#Region "Functions: Company List"
    ''' <summary>
    ''' One Companies table keyed on ID (column 2). With CaseSensitive off, IDs that differ only
    ''' in letter case collide.
    ''' </summary>
    Private Sub SetCompanyListSchemaXSD(ByRef oDS As DataSet)
        'initialize
        oDS.CaseSensitive = False
        ' This name becomes the root element of CompanyList.xml.
        oDS.DataSetName = "DFMCompanyList"

        ' Companies
        oDS.Tables.Add("Companies")
        ' With this column order, ID sits at index 2, which the key below relies on.
        oDS.Tables("Companies").Columns.Add(New DataColumn("DisplayName", Type.GetType("System.String")))
        oDS.Tables("Companies").Columns.Add(New DataColumn("FolderID", Type.GetType("System.String")))
        oDS.Tables("Companies").Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        oDS.Tables("Companies").Columns.Add(New DataColumn("LibraryID", Type.GetType("System.String")))
        oDS.Tables("Companies").Columns.Add(New DataColumn("Status", Type.GetType("System.String")))
        oDS.Tables("Companies").Columns.Add(New DataColumn("StatusDisplayName", Type.GetType("System.String")))

        ' Primary Key
        Dim key(0) As DataColumn
        ' The key is set by index and also disallows DBNull, so every company must carry an ID.
        key(0) = oDS.Tables("Companies").Columns(2)
        oDS.Tables("Companies").PrimaryKey = key


    End Sub

    ''' <summary>
    ''' Reads CompanyList.xml under LibraryObjects and adds the items in file order. Read
    ''' failures are reported as DFM_705.
    ''' </summary>
    Public Function LoadCompanyList(ByVal sLibraryID As String) As PelnoRa.DORVODOR_LANLAREL_CompanyList
        ' Empty until ReadXml fills it from the file and its stored schema.
        Dim oDS As New DataSet
        ' Returned as it is when the Companies table has no rows.
        Dim oObjectList As New PelnoRa.DORVODOR_LANLAREL_CompanyList
        Dim row As DataRow
        Try
            ' This is the same LibraryObjects path that SaveCompanyList writes to.
            oDS.ReadXml(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\CompanyList.xml")
        Catch ex As Exception
            DFMex.ThrowEx(New Exception("DFM_705, CompanyList.XML file not found", ex))
        End Try
        '----------------------------------
        ' Items
        '----------------------------------
        Dim oObject As PelnoRa.DORVODOR_LANLAREL_CompanyInfo
        ' The table name Companies must match the one SetCompanyListSchemaXSD creates.
        Dim oEnumerator As System.Collections.IEnumerator = oDS.Tables("Companies").Rows.GetEnumerator()
        While oEnumerator.MoveNext
            ' Late binding converts the Object from Current into a DataRow.
            row = oEnumerator.Current
            oObject = New PelnoRa.DORVODOR_LANLAREL_CompanyInfo
            oObject.DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "DisplayName")
            oObject.FolderID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "FolderID")
            ' ID keeps the letter case it was saved with.
            oObject.ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ID")
            oObject.LibraryID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "LibraryID")
            oObject.Status = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Status")
            oObject.StatusDisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "StatusDisplayName")
            ' Companies are added in file order, which is the order SaveCompanyList enumerated
            ' them.
            oObjectList.Add(oObject)
            oObject = Nothing
        End While

        Return oObjectList
    End Function

    ''' <summary>
    ''' Writes the list as CompanyList.xml and keeps the prior file as CompanyList.OLD. The
    ''' DataSet is filled before the files are touched, so a duplicate ID stops the save with
    ''' the old file still in place.
    ''' </summary>
    Public Sub SaveCompanyList(ByVal sLibraryID As String, ByVal oCompanyList As PelnoRa.DORVODOR_LANLAREL_CompanyList)
        ' SetCompanyListSchemaXSD gives it the Companies table before any row is added.
        Dim oDS As New DataSet
        Dim row As DataRow
        Me.SetCompanyListSchemaXSD(oDS)

        Dim oObject As PelnoRa.DORVODOR_LANLAREL_CompanyInfo

        '----------------------------------
        ' Items
        '----------------------------------
        Dim oEnumerator As System.Collections.IEnumerator = oCompanyList.GetEnumerator
        While oEnumerator.MoveNext
            ' Late binding converts the enumerator's current item into a CompanyInfo.
            oObject = oEnumerator.Current
            row = oDS.Tables("Companies").NewRow

            row("DisplayName") = oObject.DisplayName
            row("FolderID") = oObject.FolderID
            ' ID is the key column, so a repeated ID ends the save at the Rows.Add below.
            row("ID") = oObject.ID
            row("LibraryID") = oObject.LibraryID
            row("Status") = oObject.Status
            row("StatusDisplayName") = oObject.StatusDisplayName

            oDS.Tables("Companies").Rows.Add(row)
            row = Nothing
        End While
        ' Only an existing file is backed up. A first save goes straight to the folder check and
        ' WriteXml.
        If File.Exists(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\CompanyList.xml") Then
            ' Parent is needed only here, and only when CompanyList.xml already exists.
            Me.Parent.DeleteROFile(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\CompanyList.OLD")
            ' The prior list becomes CompanyList.OLD, the single backup kept.
            File.Move(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\CompanyList.xml", DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\CompanyList.OLD")
        End If

        If Not Directory.Exists(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID)) Then
            ' Reached only when the library folder does not exist yet.
            Directory.CreateDirectory(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID))
        End If

        ' Written with its schema, so the ID key and the column types travel with the file.
        oDS.WriteXml(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\CompanyList.xml", XmlWriteMode.WriteSchema)
        If Not oDS Is Nothing Then oDS.Dispose()
        ' This is the same forced collection as in the other list saves.
        GC.Collect()
    End Sub
#End Region

#Region "Functions: Owner List"
    ''' <summary>
    ''' Builds the single Owners table used by SaveOwnerList. LoadOwnerList does not call it and
    ''' takes its table layout from the file.
    ''' </summary>
    Private Sub SetOwnerListSchemaXSD(ByRef oDS As DataSet)
        'initialize
        oDS.CaseSensitive = False
        ' This name becomes the root element of OwnerList.xml.
        oDS.DataSetName = "DFMOwnerList"

        ' Owners
        oDS.Tables.Add("Owners")
        ' Each owner repeats its company's ID, name and display name as plain strings; nothing
        ' here checks them against CompanyList.xml.
        oDS.Tables("Owners").Columns.Add(New DataColumn("CompanyDisplayName", Type.GetType("System.String")))
        oDS.Tables("Owners").Columns.Add(New DataColumn("CompanyID", Type.GetType("System.String")))
        oDS.Tables("Owners").Columns.Add(New DataColumn("CompanyName", Type.GetType("System.String")))
        oDS.Tables("Owners").Columns.Add(New DataColumn("DisplayName", Type.GetType("System.String")))
        ' FirstName and LastName are stored separately from DisplayName, and nothing here builds
        ' one from the others.
        oDS.Tables("Owners").Columns.Add(New DataColumn("FirstName", Type.GetType("System.String")))
        oDS.Tables("Owners").Columns.Add(New DataColumn("FolderID", Type.GetType("System.String")))
        oDS.Tables("Owners").Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        oDS.Tables("Owners").Columns.Add(New DataColumn("LastName", Type.GetType("System.String")))
        oDS.Tables("Owners").Columns.Add(New DataColumn("Status", Type.GetType("System.String")))
        oDS.Tables("Owners").Columns.Add(New DataColumn("StatusDisplayName", Type.GetType("System.String")))

        ' Primary Key
        Dim key(0) As DataColumn
        ' Column 6 is ID. Because the key is set by position, inserting a column before it
        ' would move the key.
        key(0) = oDS.Tables("Owners").Columns(6)
        ' A one-column key on ID, which also disallows DBNull, so every owner must carry an ID.
        oDS.Tables("Owners").PrimaryKey = key
    End Sub

    ''' <summary>
    ''' Reads OwnerList.xml under LibraryObjects; read failures are reported as DFM_704.
    ''' </summary>
    Public Function LoadOwnerList(ByVal sLibraryID As String) As PelnoRa.DORVODOR_LANLAREL_OwnerList
        ' Filled by ReadXml from the file and its stored schema.
        Dim oDS As New DataSet
        ' Returned even when the Owners table has no rows.
        Dim oList As New PelnoRa.DORVODOR_LANLAREL_OwnerList
        Dim row As DataRow
        Try
            ' This is the same LibraryObjects path that SaveOwnerList writes to.
            oDS.ReadXml(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\OwnerList.xml")
        Catch ex As Exception
            DFMex.ThrowEx(New Exception("DFM_704, OwnerList.XML file not found", ex))
        End Try
        Dim oObject As PelnoRa.DORVODOR_LANLAREL_OwnerInfo

        ' The table name Owners must match the one SetOwnerListSchemaXSD creates.
        Dim oEnumerator As System.Collections.IEnumerator = oDS.Tables("Owners").Rows.GetEnumerator()
        While oEnumerator.MoveNext
            ' Late binding converts the Object from Current into a DataRow.
            row = oEnumerator.Current
            oObject = New PelnoRa.DORVODOR_LANLAREL_OwnerInfo
            oObject.CompanyDisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "CompanyDisplayName")
            oObject.CompanyID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "CompanyID")
            oObject.CompanyName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "CompanyName")
            oObject.DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "DisplayName")
            oObject.FirstName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "FirstName")
            oObject.FolderID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "FolderID")
            ' ID was the key column when the file was saved.
            oObject.ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ID")
            oObject.LastName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "LastName")
            oObject.Status = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Status")
            oObject.StatusDisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "StatusDisplayName")
            ' Owners are added in file order.
            oList.Add(oObject)
            oObject = Nothing
        End While


        Return oList
    End Function

    ''' <summary>
    ''' Same pattern as SaveCompanyList: the table is filled first, then OwnerList.xml is moved
    ''' to OwnerList.OLD and written again.
    ''' </summary>
    Public Sub SaveOwnerList(ByVal sLibraryID As String, ByVal oOwnerList As PelnoRa.DORVODOR_LANLAREL_OwnerList)
        ' This DataSet exists only for this save and is disposed at the end.
        Dim oDS As New DataSet
        Dim row As DataRow
        ' Creates the Owners table before any row is made.
        Me.SetOwnerListSchemaXSD(oDS)
        Dim oObject As PelnoRa.DORVODOR_LANLAREL_OwnerInfo

        '----------------------------------
        ' Items
        '----------------------------------
        Dim oEnumerator As System.Collections.IEnumerator = oOwnerList.GetEnumerator
        ' One row is built per owner, in enumeration order.
        While oEnumerator.MoveNext
            oObject = oEnumerator.Current
            row = oDS.Tables("Owners").NewRow

            row("CompanyDisplayName") = oObject.CompanyDisplayName
            row("CompanyID") = oObject.CompanyID
            row("CompanyName") = oObject.CompanyName
            row("DisplayName") = oObject.DisplayName
            row("FirstName") = oObject.FirstName
            row("FolderID") = oObject.FolderID
            ' ID is the key column, so a repeated owner ID, letter case ignored, makes Rows.Add
            ' throw before OwnerList.xml is moved.
            row("ID") = oObject.ID
            row("LastName") = oObject.LastName
            row("Status") = oObject.Status
            row("StatusDisplayName") = oObject.StatusDisplayName

            oDS.Tables("Owners").Rows.Add(row)
            row = Nothing
        End While
        ' Only an existing file is backed up.
        If File.Exists(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\OwnerList.xml") Then
            ' Parent is touched only in this branch.
            Me.Parent.DeleteROFile(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\OwnerList.OLD")
            ' OwnerList.OLD keeps the previous list.
            File.Move(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\OwnerList.xml", DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\OwnerList.OLD")
        End If

        If Not Directory.Exists(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID)) Then
            ' Reached only when the library folder is missing.
            Directory.CreateDirectory(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID))
        End If
        ' The schema is included, so the key and column types travel with the file.
        oDS.WriteXml(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\OwnerList.xml", XmlWriteMode.WriteSchema)
        If Not oDS Is Nothing Then oDS.Dispose()
        ' This is the same forced collection as in the other list saves.
        GC.Collect()
    End Sub
#End Region

#Region "Functions: Product List"
    ''' <summary>
    ''' Builds the single Products table used by SaveProductList. LoadProductList does not call it
    ''' and reads the layout stored in the file instead.
    ''' </summary>
    Private Sub SetProductListSchemaXSD(ByRef oDS As DataSet)
        'initialize
        oDS.CaseSensitive = False
        ' This name becomes the root element of ProductList.xml.
        oDS.DataSetName = "DFMProductList"

        ' Products
        oDS.Tables.Add("Products")
        ' The product dates are string columns, so their text is stored and read back without
        ' any DateTime conversion.
        oDS.Tables("Products").Columns.Add(New DataColumn("CreateDate", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("DisplayName", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("ExpireDate", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("FolderId", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("ID", Type.GetType("System.String")))
        ' IsCurrentVersion is the only Boolean column; every other product column is String.
        oDS.Tables("Products").Columns.Add(New DataColumn("IsCurrentVersion", Type.GetType("System.Boolean")))
        ' NextVersionId, PreviousVersionId and SourceProductId are plain strings, and nothing here
        ' checks that the products they name are in the list.
        oDS.Tables("Products").Columns.Add(New DataColumn("NextVersionId", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("OwnerId", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("PreviousVersionId", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("ProductTypeId", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("ProductTypeName", Type.GetType("System.String")))
        ' ReleaseDate is text, like CreateDate and ExpireDate.
        oDS.Tables("Products").Columns.Add(New DataColumn("ReleaseDate", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Revision", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("SourceProductId", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Status", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("StatusDisplayName", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Version", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("VersionControlType", Type.GetType("System.String")))
        '    Parents
        oDS.Tables("Products").Columns.Add(New DataColumn("Company_DisplayName", Type.GetType("System.String")))
        ' The parent block uses the same column names as the Design table's parent block, so
        ' product and design files share one naming for ParentInfo.
        oDS.Tables("Products").Columns.Add(New DataColumn("Company_ID", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("LANLAREL_DisplayName", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("LANLAREL_ID", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Folder_DisplayName", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Folder_ID", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Library_ID", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Owner_DisplayName", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Owner_ID", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Product_DisplayName", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Product_ID", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Type_DisplayName", Type.GetType("System.String")))
        oDS.Tables("Products").Columns.Add(New DataColumn("Type_ID", Type.GetType("System.String")))

        ' Primary Key
        Dim key(0) As DataColumn
        ' Column 4 is ID; the key is set by position, so keep the column order.
        key(0) = oDS.Tables("Products").Columns(4)
        ' The key is set by index, so ID must stay at index 4. It also disallows DBNull.
        oDS.Tables("Products").PrimaryKey = key

    End Sub

    ''' <summary>
    ''' Reads ProductList.xml under LibraryObjects; read failures are reported as DFM_703.
    ''' </summary>
    Public Function LoadProductList(ByVal sLibraryID As String) As PelnoRa.DORVODOR_LANLAREL_ProductList
        ' Filled by ReadXml from the file and its stored schema.
        Dim oDS As New DataSet
        ' Returned even when the Products table has no rows.
        Dim oList As New PelnoRa.DORVODOR_LANLAREL_ProductList
        Dim row As DataRow
        Try
            ' This is the same LibraryObjects path that SaveProductList writes to.
            oDS.ReadXml(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ProductList.xml")
        Catch ex As Exception
            DFMex.ThrowEx(New Exception("DFM_703, ProductList.XML file not found", ex))
        End Try
        '----------------------------------
        ' Items
        '----------------------------------
        Dim oObject As PelnoRa.DORVODOR_LANLAREL_ProductInfo
        ' The table name Products must match the one SetProductListSchemaXSD creates.
        Dim oEnumerator As System.Collections.IEnumerator = oDS.Tables("Products").Rows.GetEnumerator()
        While oEnumerator.MoveNext
            row = oEnumerator.Current
            oObject = New PelnoRa.DORVODOR_LANLAREL_ProductInfo
            ' CreateDate is read with the string helper, matching its String column.
            oObject.CreateDate = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "CreateDate")
            oObject.DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "DisplayName")
            oObject.ExpireDate = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ExpireDate")
            ' The product column is spelled FolderId, while the company and owner tables use
            ' FolderID; load and save here both use FolderId.
            oObject.FolderId = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "FolderId")
            ' The file column is "ID" while the property is Id. SaveProductList writes the
            ' same "ID" name.
            oObject.Id = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ID")
            ' IsCurrentVersion is read with the Boolean helper to match its Boolean column.
            oObject.IsCurrentVersion = DFMcore.DFM_Core.Functions.Database.GetBooleanFieldFromRow(row, "IsCurrentVersion")
            oObject.NextVersionId = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "NextVersionId")
            oObject.OwnerId = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "OwnerId")
            oObject.PreviousVersionId = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "PreviousVersionId")
            oObject.ProductTypeId = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ProductTypeId")
            oObject.ProductTypeName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ProductTypeName")
            ' ReleaseDate is read back as text and is not converted.
            oObject.ReleaseDate = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "ReleaseDate")
            oObject.Revision = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Revision")
            oObject.SourceProductId = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "SourceProductId")
            oObject.Status = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Status")
            oObject.StatusDisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "StatusDisplayName")
            oObject.Version = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Version")
            oObject.VersionControlType = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "VersionControlType")
            ' attach Parent Info
            oObject.ParentInfo.Company_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Company_DisplayName")
            ' The ParentInfo of each new product is filled field by field from the parent columns.
            oObject.ParentInfo.Company_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Company_ID")
            oObject.ParentInfo.LANLAREL_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "LANLAREL_DisplayName")
            oObject.ParentInfo.LANLAREL_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "LANLAREL_ID")
            oObject.ParentInfo.Folder_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Folder_DisplayName")
            oObject.ParentInfo.Folder_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Folder_ID")
            oObject.ParentInfo.Library_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Library_ID")
            oObject.ParentInfo.Owner_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Owner_DisplayName")
            oObject.ParentInfo.Owner_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Owner_ID")
            oObject.ParentInfo.Product_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Product_DisplayName")
            oObject.ParentInfo.Product_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Product_ID")
            oObject.ParentInfo.Type_DisplayName = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Type_DisplayName")
            oObject.ParentInfo.Type_ID = DFMcore.DFM_Core.Functions.Database.GetStringFieldFromRow(row, "Type_ID")
            ' add to collection
            oList.Add(oObject)
            'cleanup
            oObject = Nothing
        End While

        ' The list holds the products in file order.
        Return oList
    End Function

    ''' <summary>
    ''' Same pattern as the other list saves: all rows first, then ProductList.xml is moved to
    ''' ProductList.OLD and written with its schema.
    ''' </summary>
    Public Sub SaveProductList(ByVal sLibraryID As String, ByVal oProductList As PelnoRa.DORVODOR_LANLAREL_ProductList)
        ' This DataSet exists only for this save and is disposed at the end.
        Dim oDS As New DataSet
        Dim row As DataRow
        ' Creates the Products table before any row is made.
        Me.SetProductListSchemaXSD(oDS)

        Dim oObject As PelnoRa.DORVODOR_LANLAREL_ProductInfo

        '----------------------------------
        ' Items
        '----------------------------------
        Dim oEnumerator As System.Collections.IEnumerator = oProductList.GetEnumerator
        ' One row is built per product, in enumeration order.
        While oEnumerator.MoveNext
            oObject = oEnumerator.Current
            row = oDS.Tables("Products").NewRow

            ' CreateDate goes into a String column.
            row("CreateDate") = oObject.CreateDate
            row("DisplayName") = oObject.DisplayName
            row("ExpireDate") = oObject.ExpireDate
            row("FolderId") = oObject.FolderId
            ' The Id property goes into the keyed ID column, so a repeated ID stops the save
            ' before ProductList.xml is moved.
            row("ID") = oObject.Id
            ' IsCurrentVersion goes into the Boolean column.
            row("IsCurrentVersion") = oObject.IsCurrentVersion
            row("NextVersionId") = oObject.NextVersionId
            row("OwnerId") = oObject.OwnerId
            row("PreviousVersionId") = oObject.PreviousVersionId
            row("ProductTypeId") = oObject.ProductTypeId
            row("ProductTypeName") = oObject.ProductTypeName
            row("ReleaseDate") = oObject.ReleaseDate
            row("Revision") = oObject.Revision
            row("SourceProductId") = oObject.SourceProductId
            row("Status") = oObject.Status
            row("StatusDisplayName") = oObject.StatusDisplayName
            row("Version") = oObject.Version
            row("VersionControlType") = oObject.VersionControlType
            ' write Parent Info
            row("Company_DisplayName") = oObject.ParentInfo.Company_DisplayName
            ' ParentInfo fields are written under the names LoadProductList reads back.
            row("Company_ID") = oObject.ParentInfo.Company_ID
            row("LANLAREL_DisplayName") = oObject.ParentInfo.LANLAREL_DisplayName
            row("LANLAREL_ID") = oObject.ParentInfo.LANLAREL_ID
            row("Folder_DisplayName") = oObject.ParentInfo.Folder_DisplayName
            row("Folder_ID") = oObject.ParentInfo.Folder_ID
            row("Library_ID") = oObject.ParentInfo.Library_ID
            row("Owner_DisplayName") = oObject.ParentInfo.Owner_DisplayName
            row("Owner_ID") = oObject.ParentInfo.Owner_ID
            row("Product_DisplayName") = oObject.ParentInfo.Product_DisplayName
            row("Product_ID") = oObject.ParentInfo.Product_ID
            row("Type_DisplayName") = oObject.ParentInfo.Type_DisplayName
            row("Type_ID") = oObject.ParentInfo.Type_ID
            ' add row to table
            oDS.Tables("Products").Rows.Add(row)
            'cleanup
            row = Nothing
        End While

        ' Only an existing file is backed up.
        If File.Exists(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ProductList.xml") Then
            ' Parent is needed only in this branch.
            Me.Parent.DeleteROFile(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ProductList.OLD")
            ' ProductList.OLD keeps the previous list.
            File.Move(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ProductList.xml", DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ProductList.OLD")
        End If

        If Not Directory.Exists(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID)) Then
            ' Reached only when the library folder is missing.
            Directory.CreateDirectory(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID))
        End If
        ' The schema is written with the data, so IsCurrentVersion stays Boolean when the file is
        ' read back.
        oDS.WriteXml(DesignSpacePath & "\LibraryObjects" & DFMcore.DFM_Core.Functions.RelativeDesignPath(sLibraryID) & "\ProductList.xml", XmlWriteMode.WriteSchema)
        ' oDS always exists here, and it is disposed only after a successful write.
        If Not oDS Is Nothing Then oDS.Dispose()
        ' This is the same forced collection as in the other list saves.
        GC.Collect()

    End Sub
#End Region

End Class
