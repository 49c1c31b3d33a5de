Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.IO

''' <summary>
''' Holds the metadata for one design item and saves it to or loads it from a Manifest.xml file in a
''' given folder. SaveManifestXML calls SetManifestSchemaXSD to build typed tables, copies the
''' scalar properties into a single Manifest row and each collection entry into its own child table
''' stamped with Design_ID, rotates any existing file to Manifest.OLD, and writes the XML with its
''' schema embedded. LoadManifestXML reads that file back and uses the Get...FieldFromRow helpers,
''' so missing columns or DBNull values become empty or default values. CreateFormatIndex renders
''' the loaded state as a Formats.htm page in the same folder. Exists lets a caller check for the
''' file before loading.
''' </summary>
Public Class DORVODOR_Manifest

    ''' <summary>
    ''' Filled from the Attributes table on load and written back one row per entry on save;
    ''' CreateFormatIndex also lists every entry except those whose ID is SYS_ATTR7 to SYS_ATTR10.
    ''' </summary>
    Public Attributes As New DORVODOR_Manifest_Attributes
    ''' <summary>
    ''' Each entry becomes one xRefs row on save; that table is keyed on xRefItemID, so two entries
    ''' with the same xRefItemID make the save throw before any file is touched.
    ''' </summary>
    Public xRefs As New DORVODOR_Manifest_xRefs
    ''' <summary>
    ''' A single object rather than a list: save always writes exactly one AddFormat row, even when
    ''' nothing was set, and load copies the fields of whichever AddFormat row comes last.
    ''' </summary>
    Public AddFormat As New DORVODOR_Manifest_AddFormat
    ''' <summary>
    ''' Saved to and loaded from the Links table; unlike the other collections it is read back only
    ''' when the file contains that table.
    ''' </summary>
    Public Links As New DORVODOR_LANLAREL_LinkList
    ''' <summary>
    ''' Design_ID is the Manifest table's primary key and is copied into the Design_ID column of
    ''' every child row on save; load reads it only from the Manifest row.
    ''' </summary>
    Private sDesignID As String = ""
    Private sPreviousVersionId As String = ""
    Private sSourceItemID As String = ""
    Private sDefaultStatus As String = ""
    Private sCreationUserName As String = ""
    Private sCreationUserPassword As String = ""
    Private sMachineName As String = ""
    Private sNetworkUserName As String = ""
    Private sUserName As String = ""
    Private sUserPassword As String = ""
    Private sLogComment As String = ""
    ''' <summary>
    ''' ParentInfo has no table of its own; its Company, LANLAREL, Folder, Library, Owner, Product
    ''' and Type values travel as extra columns of the single Manifest row.
    ''' </summary>
    Public ParentInfo As New DORVODOR_ParentInfo
    Private sDesignFileName As String = ""
    Private sElectronicFileName As String = ""
    Private sThumbnailFileName As String = ""
    ''' <summary>
    ''' PrintableFiles and ViewableFiles are separate lists, but CreateFormatIndex pairs them by
    ''' position, so entry i of one is shown beside entry i of the other.
    ''' </summary>
    Public PrintableFiles As New DORVODOR_Manifest_FileLists
    Public ViewableFiles As New DORVODOR_Manifest_FileLists
    Private sItemName As String = ""
    Private sItemNumber As String = ""
    Private sItemVersion As String = ""
    Private sItemRevision As String = ""
    Private sItemDescription As String = ""
    Private sTransactionUser As String = ""
    ''' <summary>
    ''' Date fields start as Date.MinValue, the value that equals Nothing for a Date;
    ''' CreateFormatIndex treats that value as not set and prints an empty cell for the revised and
    ''' approved dates.
    ''' </summary>
    Private dTransactionDate As Date
    Private sDORVODORServer As String = ""
    Private sDesignContact As String = ""
    Private dEstimatedCompletionDate As Date
    Private sRevisedBy As String = ""
    Private dRevisedDate As Date
    Private sApprovedBy As String = ""
    Private dApprovedDate As Date
    Private sDesignApplication As String = ""
    Private sDesignComments As String = ""
    Private sApplicationComments As String = ""
    Private sDesignVersion As String = ""
    Private sDesignSource As String = ""
    Private sDesignType As String = ""
    Private sOriginalFileName As String = ""
    Private sOriginalFileNameHash As String = ""

    ''' <summary>
    ''' Every property below only reads or writes its backing field with no checks; the bracketed
    ''' names are spelled exactly like the XML column names that SaveManifestXML and LoadManifestXML
    ''' map them to.
    ''' </summary>
    Public Property [Design_ID]() As String
        Get
            [Design_ID] = Me.sDesignID
        End Get
        Set(ByVal Value As String)
            Me.sDesignID = Value
        End Set
    End Property
    Public Property [Previous_Version_ID]() As String
        Get
            [Previous_Version_ID] = Me.sPreviousVersionId
        End Get
        Set(ByVal Value As String)
            Me.sPreviousVersionId = Value
        End Set
    End Property
    Public Property [Source_Item_ID]() As String
        Get
            [Source_Item_ID] = Me.sSourceItemID
        End Get
        Set(ByVal Value As String)
            Me.sSourceItemID = Value
        End Set
    End Property
    Public Property [Default_Status]() As String
        Get
            [Default_Status] = Me.sDefaultStatus
        End Get
        Set(ByVal Value As String)
            Me.sDefaultStatus = Value
        End Set
    End Property
    Public Property [Creation_UserName]() As String
        Get
            [Creation_UserName] = Me.sCreationUserName
        End Get
        Set(ByVal Value As String)
            Me.sCreationUserName = Value
        End Set
    End Property
    Public Property [Creation_UserPassword]() As String
        Get
            [Creation_UserPassword] = Me.sCreationUserPassword
        End Get
        Set(ByVal Value As String)
            Me.sCreationUserPassword = Value
        End Set
    End Property
    Public Property [MachineName]() As String
        Get
            [MachineName] = Me.sMachineName
        End Get
        Set(ByVal Value As String)
            Me.sMachineName = Value
        End Set
    End Property
    Public Property [NetworkUserName]() As String
        Get
            [NetworkUserName] = Me.sNetworkUserName
        End Get
        Set(ByVal Value As String)
            Me.sNetworkUserName = Value
        End Set
    End Property
    Public Property [UserName]() As String
        Get
            [UserName] = Me.sUserName
        End Get
        Set(ByVal Value As String)
            Me.sUserName = Value
        End Set
    End Property
    Public Property [UserPassword]() As String
        Get
            [UserPassword] = Me.sUserPassword
        End Get
        Set(ByVal Value As String)
            Me.sUserPassword = Value
        End Set
    End Property
    Public Property [Design_FileName]() As String
        Get
            [Design_FileName] = Me.sDesignFileName
        End Get
        Set(ByVal Value As String)
            Me.sDesignFileName = Value
        End Set
    End Property
    Public Property [Electronic_FileName]() As String
        Get
            [Electronic_FileName] = Me.sElectronicFileName
        End Get
        Set(ByVal Value As String)
            Me.sElectronicFileName = Value
        End Set
    End Property
    Public Property [Thumbnail_FileName]() As String
        Get
            [Thumbnail_FileName] = Me.sThumbnailFileName
        End Get
        Set(ByVal Value As String)
            Me.sThumbnailFileName = Value
        End Set
    End Property
    Public Property [LogComment]() As String
        Get
            [LogComment] = Me.sLogComment
        End Get
        Set(ByVal Value As String)
            Me.sLogComment = Value
        End Set
    End Property
    Public Property [Item_Name]() As String
        Get
            [Item_Name] = Me.sItemName
        End Get
        Set(ByVal Value As String)
            Me.sItemName = Value
        End Set
    End Property
    Public Property [Item_Number]() As String
        Get
            [Item_Number] = Me.sItemNumber
        End Get
        Set(ByVal Value As String)
            Me.sItemNumber = Value
        End Set
    End Property
    Public Property [Item_Version]() As String
        Get
            [Item_Version] = Me.sItemVersion
        End Get
        Set(ByVal Value As String)
            Me.sItemVersion = Value
        End Set
    End Property
    Public Property [Item_Revision]() As String
        Get
            [Item_Revision] = Me.sItemRevision
        End Get
        Set(ByVal Value As String)
            Me.sItemRevision = Value
        End Set
    End Property
    Public Property [Item_Description]() As String
        Get
            [Item_Description] = Me.sItemDescription
        End Get
        Set(ByVal Value As String)
            Me.sItemDescription = Value
        End Set
    End Property
    Public Property [Transaction_User]() As String
        Get
            [Transaction_User] = Me.sTransactionUser
        End Get
        Set(ByVal Value As String)
            Me.sTransactionUser = Value
        End Set
    End Property
    Public Property [Transaction_Date]() As Date
        Get
            [Transaction_Date] = Me.dTransactionDate
        End Get
        Set(ByVal Value As Date)
            Me.dTransactionDate = Value
        End Set
    End Property
    Public Property [DORVODOR_Server]() As String
        Get
            [DORVODOR_Server] = Me.sDORVODORServer
        End Get
        Set(ByVal Value As String)
            Me.sDORVODORServer = Value
        End Set
    End Property
    Public Property [Design_Contact]() As String
        Get
            [Design_Contact] = Me.sDesignContact
        End Get
        Set(ByVal Value As String)
            Me.sDesignContact = Value
        End Set
    End Property
    Public Property [Estimated_Completion_Date]() As Date
        Get
            [Estimated_Completion_Date] = Me.dEstimatedCompletionDate
        End Get
        Set(ByVal Value As Date)
            Me.dEstimatedCompletionDate = Value
        End Set
    End Property
    Public Property [Revised_By]() As String
        Get
            [Revised_By] = Me.sRevisedBy
        End Get
        Set(ByVal Value As String)
            Me.sRevisedBy = Value
        End Set
    End Property
    Public Property [Revised_Date]() As Date
        Get
            [Revised_Date] = Me.dRevisedDate
        End Get
        Set(ByVal Value As Date)
            Me.dRevisedDate = Value
        End Set
    End Property
    Public Property [Approved_By]() As String
        Get
            [Approved_By] = Me.sApprovedBy
        End Get
        Set(ByVal Value As String)
            Me.sApprovedBy = Value
        End Set
    End Property
    Public Property [Approved_Date]() As Date
        Get
            [Approved_Date] = Me.dApprovedDate
        End Get
        Set(ByVal Value As Date)
            Me.dApprovedDate = Value
        End Set
    End Property
    Public Property [Design_Application]() As String
        Get
            [Design_Application] = Me.sDesignApplication
        End Get
        Set(ByVal Value As String)
            Me.sDesignApplication = Value
        End Set
    End Property
    Public Property [Design_Comments]() As String
        Get
            [Design_Comments] = Me.sDesignComments
        End Get
        Set(ByVal Value As String)
            Me.sDesignComments = Value
        End Set
    End Property
    Public Property [Application_Comments]() As String
        Get
            [Application_Comments] = Me.sApplicationComments
        End Get
        Set(ByVal Value As String)
            Me.sApplicationComments = Value
        End Set
    End Property
    Public Property [Design_Version]() As String
        Get
            [Design_Version] = Me.sDesignVersion
        End Get
        Set(ByVal Value As String)
            Me.sDesignVersion = Value
        End Set
    End Property
    Public Property [Design_Source]() As String
        Get
            [Design_Source] = Me.sDesignSource
        End Get
        Set(ByVal Value As String)
            Me.sDesignSource = Value
        End Set
    End Property
    Public Property [Design_Type]() As String
        Get
            [Design_Type] = Me.sDesignType
        End Get
        Set(ByVal Value As String)
            Me.sDesignType = Value
        End Set
    End Property
    Public Property [Original_FileName]() As String
        Get
            [Original_FileName] = Me.sOriginalFileName
        End Get
        Set(ByVal Value As String)
            Me.sOriginalFileName = Value
        End Set
    End Property
    Public Property [Original_FileNameHash]() As String
        Get
            [Original_FileNameHash] = Me.sOriginalFileNameHash
        End Get
        Set(ByVal Value As String)
            Me.sOriginalFileNameHash = Value
        End Set
    End Property


    ''' <summary>
    ''' Reads a column as text and tolerates manifests written with fewer columns: a missing column
    ''' or a DBNull value both give an empty string, so callers never see Nothing from this helper.
    ''' </summary>
    Protected Function GetStringFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As String
        'Objectives:
        ' given a row, retrieves the specific column value from that row
        '  returning a string


        If rowSource.Table.Columns.Contains(sFieldName) Then
            ' The DBNull test must come first, because converting DBNull.Value to String throws
            ' InvalidCastException.
            If TypeOf rowSource.Item(sFieldName) Is System.DBNull Then
                GetStringFieldFromRow = ""
            Else
                ' Option Strict Off lets the Object from the row be converted to String
                ' implicitly, so a non-string column value is turned into its text form here.
                GetStringFieldFromRow = rowSource.Item(sFieldName)
            End If
        Else
            GetStringFieldFromRow = ""
        End If
    End Function

    ''' <summary>
    ''' Same lookup as GetStringFieldFromRow but for Date columns; a missing column or DBNull both
    ''' give Date.MinValue, which CreateFormatIndex later reads as no date.
    ''' </summary>
    Protected Function GetDateFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As Date
        'Objectives:
        ' given a row, retrieves the specific column value from that row
        '  returning a date

        If rowSource.Table.Columns.Contains(sFieldName) Then
            If TypeOf rowSource.Item(sFieldName) Is System.DBNull Then
                ' Nothing assigned to a Date is Date.MinValue, not a null reference.
                GetDateFieldFromRow = Nothing
            Else
                ' The value is converted to Date implicitly; when the file's embedded schema types
                ' the column as DateTime it arrives as a Date already, otherwise a text value is
                ' parsed and an unparseable one throws InvalidCastException.
                GetDateFieldFromRow = rowSource.Item(sFieldName)
            End If
        Else
            GetDateFieldFromRow = Nothing
        End If
    End Function

    ''' <summary>
    ''' Decimal variant of the same pattern: a missing column or DBNull returns Nothing, which for a
    ''' Decimal is 0, so a stored zero and an absent value look the same to the caller.
    ''' </summary>
    Protected Function GetDecimalFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As Decimal
        'Objectives:
        ' given a row, retrieves the specific column value from that row
        '  returning a decimal

        If rowSource.Table.Columns.Contains(sFieldName) Then
            If TypeOf rowSource.Item(sFieldName) Is System.DBNull Then
                GetDecimalFieldFromRow = Nothing
            Else
                GetDecimalFieldFromRow = rowSource.Item(sFieldName)
            End If
        Else
            GetDecimalFieldFromRow = Nothing
        End If
    End Function

    ''' <summary>
    ''' Boolean variant used for the AddFormat flags: a missing column or DBNull reads as False, so
    ''' older manifests without a flag column load with that flag switched off.
    ''' </summary>
    Protected Function GetBooleanFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As Boolean
        'Objectives:
        ' given a row, retrieves the specific column value from that row
        '  returning a boolean


        If rowSource.Table.Columns.Contains(sFieldName) Then
            If TypeOf rowSource.Item(sFieldName) Is System.DBNull Then
                GetBooleanFieldFromRow = False
            Else
                ' Implicit conversion to Boolean; a text value such as "true" is converted, while
                ' text that is not a Boolean throws InvalidCastException.
                GetBooleanFieldFromRow = rowSource.Item(sFieldName)
            End If
        Else
            GetBooleanFieldFromRow = False
        End If
    End Function

    ''' <summary>
    ''' Reports whether Manifest.xml is present in the given folder, which lets a caller avoid the
    ''' exception LoadManifestXML raises when the file is absent.
    ''' </summary>
    Public Function Exists(ByVal sManifestPath As String) As Boolean
        Try
            ' Path.Combine adds the separator only when needed, so "C:\Work" and "C:\Work\" both
            ' resolve to the same file; load and save build the path by appending "\Manifest.xml"
            ' instead.
            Return System.IO.File.Exists(System.IO.Path.Combine(sManifestPath, "Manifest.xml"))
        Catch ex As Exception
            ' Any failure, such as a path with invalid characters that makes Path.Combine throw,
            ' is reported as the file not existing rather than propagated.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds the in-memory tables that SaveManifestXML fills: one single-row Manifest table plus
    ''' one child table per collection, each carrying Design_ID; column names here must match those
    ''' used in the save and load loops.
    ''' </summary>
    Private Sub SetManifestSchemaXSD(ByRef oDS As System.Data.DataSet)
        'Objectives: Sets the XSD for the Manifest.
        oDS.CaseSensitive = False
        ' The DataSetName becomes the root element of the XML written by WriteXml.
        oDS.DataSetName = "DORVODORManifest"

        'Manifest Section
        oDS.Tables.Add("Manifest")
        ' Column order matters: the primary key below is picked by position, so Design_ID must
        ' stay the first column of this table.
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Design_ID", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Previous_Version_ID", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Source_Item_ID", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Default_Status", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Creation_UserName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Creation_UserPassword", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("MachineName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("NetworkUserName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("UserName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("UserPassword", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Design_FileName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Original_FileName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Original_FileNameHash", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Electronic_FileName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Thumbnail_FileName", GetType(System.String)))
        ' These columns carry the ParentInfo values flattened into the Manifest row; they have no
        ' properties of their own on this class.
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Company_DisplayName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Company_ID", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("LANLAREL_DisplayName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("LANLAREL_ID", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Folder_DisplayName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Folder_ID", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Product_DisplayName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Product_ID", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Library_ID", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Owner_DisplayName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Owner_ID", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Type_DisplayName", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Type_ID", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("LogComment", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Item_Name", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Item_Number", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Item_Version", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Item_Revision", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Item_Description", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Transaction_User", GetType(System.String)))
        ' The four date columns are typed DateTime, so the embedded schema keeps them as dates
        ' when the file is read back.
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Transaction_Date", GetType(System.DateTime)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("DORVODOR_Server", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Design_Contact", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Estimated_Completion_Date", GetType(System.DateTime)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Revised_By", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Revised_Date", GetType(System.DateTime)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Approved_By", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Approved_Date", GetType(System.DateTime)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Design_Application", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Design_Comments", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Application_Comments", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Design_Version", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Design_Source", GetType(System.String)))
        oDS.Tables("Manifest").Columns.Add(New DataColumn("Design_Type", GetType(System.String)))
        ' Design_ID becomes the primary key, so it may not be null and must be unique within the
        ' table; with the single row written by save this is met whenever Design_ID is not
        ' Nothing.
        Dim manifestPK(0) As DataColumn
        manifestPK(0) = oDS.Tables("Manifest").Columns.Item(0)
        oDS.Tables("Manifest").PrimaryKey = manifestPK

        'PrintableFiles Section
        oDS.Tables.Add("PrintableFiles")
        oDS.Tables("PrintableFiles").Columns.Add(New DataColumn("Design_ID", GetType(System.String)))
        oDS.Tables("PrintableFiles").Columns.Add(New DataColumn("FileName", GetType(System.String)))
        oDS.Tables("PrintableFiles").Columns.Add(New DataColumn("Sheet_Number", GetType(System.String)))
        oDS.Tables("PrintableFiles").Columns.Add(New DataColumn("Sheet_Description", GetType(System.String)))
        ' The PrintableFiles key is the column at position 2, which is Sheet_Number; two printable
        ' entries with the same sheet number make Rows.Add throw a ConstraintException during
        ' save.
        Dim PrintableFilesPK(0) As DataColumn
        PrintableFilesPK(0) = oDS.Tables("PrintableFiles").Columns.Item(2)
        oDS.Tables("PrintableFiles").PrimaryKey = PrintableFilesPK

        'ViewableFiles Section
        oDS.Tables.Add("ViewableFiles")
        oDS.Tables("ViewableFiles").Columns.Add(New DataColumn("Design_ID", GetType(System.String)))
        oDS.Tables("ViewableFiles").Columns.Add(New DataColumn("FileName", GetType(System.String)))
        oDS.Tables("ViewableFiles").Columns.Add(New DataColumn("Sheet_Number", GetType(System.String)))
        oDS.Tables("ViewableFiles").Columns.Add(New DataColumn("Sheet_Description", GetType(System.String)))
        ' Same rule for ViewableFiles: Sheet_Number, at position 2, must be unique among the
        ' viewable entries.
        Dim ViewableFilesPK(0) As DataColumn
        ViewableFilesPK(0) = oDS.Tables("ViewableFiles").Columns.Item(2)
        oDS.Tables("ViewableFiles").PrimaryKey = ViewableFilesPK

        'Attributes Section
        oDS.Tables.Add("Attributes")
        ' The Attributes table has no primary key, so duplicate attribute IDs are written and read
        ' back as separate rows.
        oDS.Tables("Attributes").Columns.Add(New DataColumn("Design_ID", GetType(System.String)))
        oDS.Tables("Attributes").Columns.Add(New DataColumn("ID", GetType(System.String)))
        oDS.Tables("Attributes").Columns.Add(New DataColumn("DisplayName", GetType(System.String)))
        oDS.Tables("Attributes").Columns.Add(New DataColumn("Value", GetType(System.String)))

        'xRef Section
        oDS.Tables.Add("xRefs")
        ' All xRef columns, including ClientFileSize, are stored as strings; no numeric conversion
        ' happens in this class.
        oDS.Tables("xRefs").Columns.Add(New DataColumn("Design_ID", GetType(System.String)))
        oDS.Tables("xRefs").Columns.Add(New DataColumn("ClientFileHash", GetType(System.String)))
        oDS.Tables("xRefs").Columns.Add(New DataColumn("ClientFileName", GetType(System.String)))
        oDS.Tables("xRefs").Columns.Add(New DataColumn("ClientFileSize", GetType(System.String)))
        oDS.Tables("xRefs").Columns.Add(New DataColumn("ParentFormatID", GetType(System.String)))
        oDS.Tables("xRefs").Columns.Add(New DataColumn("ParentItemID", GetType(System.String)))
        oDS.Tables("xRefs").Columns.Add(New DataColumn("xRefFormatID", GetType(System.String)))
        oDS.Tables("xRefs").Columns.Add(New DataColumn("xRefItemID", GetType(System.String)))
        oDS.Tables("xRefs").Columns.Add(New DataColumn("xRefProductID", GetType(System.String)))
        ' Position 7 is xRefItemID, so each cross-reference must carry a distinct, non-null item
        ' ID for the save to succeed.
        Dim xRefsPK(0) As DataColumn
        xRefsPK(0) = oDS.Tables("xRefs").Columns.Item(7)
        oDS.Tables("xRefs").PrimaryKey = xRefsPK

        'AddFormat Section
        oDS.Tables.Add("AddFormat")
        ' AddFormat holds the single add-format command; it has no key, and save always writes
        ' exactly one row to it.
        oDS.Tables("AddFormat").Columns.Add(New DataColumn("Design_ID", GetType(System.String)))
        oDS.Tables("AddFormat").Columns.Add(New DataColumn("DisplayName", GetType(System.String)))
        oDS.Tables("AddFormat").Columns.Add(New DataColumn("FileName", GetType(System.String)))
        oDS.Tables("AddFormat").Columns.Add(New DataColumn("FormatType", GetType(System.String)))
        ' The six flag columns are Boolean, so they round-trip as true or false values and are
        ' read back through GetBooleanFieldFromRow.
        oDS.Tables("AddFormat").Columns.Add(New DataColumn("ClearThumbnail", GetType(System.Boolean)))
        oDS.Tables("AddFormat").Columns.Add(New DataColumn("ClearDesignID", GetType(System.Boolean)))
        oDS.Tables("AddFormat").Columns.Add(New DataColumn("SetDefaultElectronic", GetType(System.Boolean)))
        oDS.Tables("AddFormat").Columns.Add(New DataColumn("SetDefaultMarkUp", GetType(System.Boolean)))
        oDS.Tables("AddFormat").Columns.Add(New DataColumn("SetDefaultViewable", GetType(System.Boolean)))
        oDS.Tables("AddFormat").Columns.Add(New DataColumn("SetDefaultPrintable", GetType(System.Boolean)))

        'AddFormatAttributes Section
        oDS.Tables.Add("AddFormatAttributes")
        ' Same layout as the Attributes table but holds the attributes belonging to the AddFormat
        ' command.
        oDS.Tables("AddFormatAttributes").Columns.Add(New DataColumn("Design_ID", GetType(System.String)))
        oDS.Tables("AddFormatAttributes").Columns.Add(New DataColumn("ID", GetType(System.String)))
        oDS.Tables("AddFormatAttributes").Columns.Add(New DataColumn("DisplayName", GetType(System.String)))
        oDS.Tables("AddFormatAttributes").Columns.Add(New DataColumn("Value", GetType(System.String)))


        'Links Section
        oDS.Tables.Add("Links")
        ' Column names here are ObjectID and Relationship; the save and load code spell them
        ' ObjectId and RelationShip and depend on ADO.NET's case-insensitive column-name lookup to
        ' find them.
        oDS.Tables("Links").Columns.Add(New DataColumn("Design_ID", GetType(System.String)))
        oDS.Tables("Links").Columns.Add(New DataColumn("ID", GetType(System.String)))
        oDS.Tables("Links").Columns.Add(New DataColumn("LinkType", GetType(System.String)))
        oDS.Tables("Links").Columns.Add(New DataColumn("LoadingObjectID", GetType(System.String)))
        oDS.Tables("Links").Columns.Add(New DataColumn("ObjectID", GetType(System.String)))
        oDS.Tables("Links").Columns.Add(New DataColumn("ObjectType", GetType(System.String)))
        oDS.Tables("Links").Columns.Add(New DataColumn("Relationship", GetType(System.String)))
        oDS.Tables("Links").Columns.Add(New DataColumn("ExtendedInformation", GetType(System.String)))

    End Sub

    ''' <summary>
    ''' Fills this object from Manifest.xml in the given folder. Scalar fields are overwritten, but
    ''' collection entries are appended without clearing first, so loading into an object that
    ''' already holds entries adds to them.
    ''' </summary>
    Public Sub LoadManifestXML(ByVal sManifestPath As String)

        Dim oDS As New System.Data.DataSet
        Dim dr As DataRow
        Dim oAttribute As DORVODOR_Manifest_Attributes_Row
        Dim oPrintableFiles As DORVODOR_Manifest_FileLists_Row
        Dim oViewableFiles As DORVODOR_Manifest_FileLists_Row
        Dim oxRef As DORVODOR_Manifest_xRefs_Row
        Dim oLink As DORVODOR_LANLAREL_LinkInfo
        Dim oFormatAttributes As DORVODOR_Manifest_Attributes_Row

        'Objectives: Load the manifest data from the specified path.

        System.IO.File.Exists(sManifestPath & "\Manifest.xml")
        ' ReadXml throws if the file is absent or not valid XML. Because save writes the schema
        ' inline, the tables come back with their declared column types and keys; the Manifest,
        ' PrintableFiles, ViewableFiles, Attributes and xRefs tables must all exist, since only
        ' the last three tables are checked with Tables.Contains.
        oDS.ReadXml(sManifestPath & "\Manifest.xml")

        ' Save writes a single Manifest row; if a file held several, each row overwrites the same
        ' properties and the last one wins, and an empty table leaves every property unchanged.
        For Each dr In oDS.Tables("Manifest").Rows
            Me.Design_ID = GetStringFieldFromRow(dr, "Design_ID")
            Me.Previous_Version_ID = GetStringFieldFromRow(dr, "Previous_Version_ID")
            Me.Source_Item_ID = GetStringFieldFromRow(dr, "Source_Item_ID")
            Me.Default_Status = GetStringFieldFromRow(dr, "Default_Status")
            Me.Creation_UserName = GetStringFieldFromRow(dr, "Creation_UserName")
            Me.Creation_UserPassword = GetStringFieldFromRow(dr, "Creation_UserPassword")
            Me.LogComment = GetStringFieldFromRow(dr, "LogComment")
            Me.MachineName = GetStringFieldFromRow(dr, "MachineName")
            Me.NetworkUserName = GetStringFieldFromRow(dr, "NetworkUserName")
            Me.UserName = GetStringFieldFromRow(dr, "UserName")
            Me.UserPassword = GetStringFieldFromRow(dr, "UserPassword")
            Me.Design_FileName = GetStringFieldFromRow(dr, "Design_FileName")
            Me.Original_FileName = GetStringFieldFromRow(dr, "Original_FileName")
            Me.Original_FileNameHash = GetStringFieldFromRow(dr, "Original_FileNameHash")
            Me.Electronic_FileName = GetStringFieldFromRow(dr, "Electronic_FileName")
            Me.Thumbnail_FileName = GetStringFieldFromRow(dr, "Thumbnail_FileName")
            ' Parent information is read from columns of the same Manifest row, mirroring how save
            ' flattens ParentInfo into that row.
            Me.ParentInfo.Company_DisplayName = GetStringFieldFromRow(dr, "Company_DisplayName")
            Me.ParentInfo.Company_ID = GetStringFieldFromRow(dr, "Company_ID")
            Me.ParentInfo.LANLAREL_DisplayName = GetStringFieldFromRow(dr, "LANLAREL_DisplayName")
            Me.ParentInfo.LANLAREL_ID = GetStringFieldFromRow(dr, "LANLAREL_ID")
            Me.ParentInfo.Folder_DisplayName = GetStringFieldFromRow(dr, "Folder_DisplayName")
            Me.ParentInfo.Folder_ID = GetStringFieldFromRow(dr, "Folder_ID")
            Me.ParentInfo.Library_ID = GetStringFieldFromRow(dr, "Library_ID")
            Me.ParentInfo.Owner_DisplayName = GetStringFieldFromRow(dr, "Owner_DisplayName")
            Me.ParentInfo.Owner_ID = GetStringFieldFromRow(dr, "Owner_ID")
            Me.ParentInfo.Product_DisplayName = GetStringFieldFromRow(dr, "Product_DisplayName")
            Me.ParentInfo.Product_ID = GetStringFieldFromRow(dr, "Product_ID")
            Me.ParentInfo.Type_DisplayName = GetStringFieldFromRow(dr, "Type_DisplayName")
            Me.ParentInfo.Type_ID = GetStringFieldFromRow(dr, "Type_ID")
            Me.Item_Name = GetStringFieldFromRow(dr, "Item_Name")
            Me.Item_Number = GetStringFieldFromRow(dr, "Item_Number")
            Me.Item_Version = GetStringFieldFromRow(dr, "Item_Version")
            Me.Item_Revision = GetStringFieldFromRow(dr, "Item_Revision")
            Me.Item_Description = GetStringFieldFromRow(dr, "Item_Description")
            Me.Transaction_User = GetStringFieldFromRow(dr, "Transaction_User")
            ' A missing or empty date column yields Date.MinValue here, which is the same value an
            ' unset Date property has.
            Me.Transaction_Date = GetDateFieldFromRow(dr, "Transaction_Date")
            Me.DORVODOR_Server = GetStringFieldFromRow(dr, "DORVODOR_Server")
            Me.Design_Contact = GetStringFieldFromRow(dr, "Design_Contact")
            Me.Estimated_Completion_Date = GetDateFieldFromRow(dr, "Estimated_Completion_Date")
            Me.Revised_By = GetStringFieldFromRow(dr, "Revised_By")
            Me.Revised_Date = GetDateFieldFromRow(dr, "Revised_Date")
            Me.Approved_By = GetStringFieldFromRow(dr, "Approved_By")
            Me.Approved_Date = GetDateFieldFromRow(dr, "Approved_Date")
            Me.Design_Application = GetStringFieldFromRow(dr, "Design_Application")
            Me.Design_Comments = GetStringFieldFromRow(dr, "Design_Comments")
            Me.Application_Comments = GetStringFieldFromRow(dr, "Application_Comments")
            Me.Design_Version = GetStringFieldFromRow(dr, "Design_Version")
            Me.Design_Source = GetStringFieldFromRow(dr, "Design_Source")
            Me.Design_Type = GetStringFieldFromRow(dr, "Design_Type")
        Next

        For Each dr In oDS.Tables("PrintableFiles").Rows
            ' A new row object is created on each pass so every collection entry is distinct;
            ' reusing one object would leave all entries pointing at the last file read.
            oPrintableFiles = New DORVODOR_Manifest_FileLists_Row()
            oPrintableFiles.FileName = GetStringFieldFromRow(dr, "FileName")
            oPrintableFiles.Sheet_Number = GetStringFieldFromRow(dr, "Sheet_Number")
            oPrintableFiles.Sheet_Description = GetStringFieldFromRow(dr, "Sheet_Description")
            Me.PrintableFiles.Add(oPrintableFiles)
            oPrintableFiles = Nothing
        Next

        For Each dr In oDS.Tables("ViewableFiles").Rows
            oViewableFiles = New DORVODOR_Manifest_FileLists_Row()
            oViewableFiles.FileName = GetStringFieldFromRow(dr, "FileName")
            oViewableFiles.Sheet_Number = GetStringFieldFromRow(dr, "Sheet_Number")
            oViewableFiles.Sheet_Description = GetStringFieldFromRow(dr, "Sheet_Description")
            Me.ViewableFiles.Add(oViewableFiles)
            oViewableFiles = Nothing
        Next

        'Load all of the attributes
        For Each dr In oDS.Tables("Attributes").Rows
            ' Attribute rows keep their order from the file; the Design_ID column of the child row
            ' is not read back.
            oAttribute = New DORVODOR_Manifest_Attributes_Row()
            oAttribute.ID = GetStringFieldFromRow(dr, "ID")
            oAttribute.DisplayName = GetStringFieldFromRow(dr, "DisplayName")
            oAttribute.Value = GetStringFieldFromRow(dr, "Value")
            Me.Attributes.Add(oAttribute)
            oAttribute = Nothing
        Next

        'Load all of the xRefs
        For Each dr In oDS.Tables("xRefs").Rows
            ' ClientFileSize is kept as text exactly as stored; no size parsing happens on load.
            oxRef = New DORVODOR_Manifest_xRefs_Row()
            oxRef.ClientFileHash = GetStringFieldFromRow(dr, "ClientFileHash")
            oxRef.ClientFileName = GetStringFieldFromRow(dr, "ClientFileName")
            oxRef.ClientFileSize = GetStringFieldFromRow(dr, "ClientFileSize")
            oxRef.ParentFormatID = GetStringFieldFromRow(dr, "ParentFormatID")
            oxRef.ParentItemID = GetStringFieldFromRow(dr, "ParentItemID")
            oxRef.xRefFormatID = GetStringFieldFromRow(dr, "xRefFormatID")
            oxRef.xRefItemID = GetStringFieldFromRow(dr, "xRefItemID")
            oxRef.xRefProductID = GetStringFieldFromRow(dr, "xRefProductID")
            Me.xRefs.Add(oxRef)
            oxRef = Nothing
        Next

        ' AddFormat, AddFormatAttributes and Links are checked with Tables.Contains, so a manifest
        ' that lacks these tables still loads and leaves those members unchanged.
        If oDS.Tables.Contains("AddFormat") Then
            'Load all of the add format info
            For Each dr In oDS.Tables("AddFormat").Rows
                ' There is one AddFormat object, so each row overwrites the previous values; with
                ' the single row that save writes this simply restores it.
                AddFormat.DisplayName = GetStringFieldFromRow(dr, "DisplayName")
                AddFormat.FileName = GetStringFieldFromRow(dr, "FileName")
                AddFormat.FormatType = GetStringFieldFromRow(dr, "FormatType")
                AddFormat.ClearThumbnail = GetBooleanFieldFromRow(dr, "ClearThumbnail")
                AddFormat.ClearDesignID = GetBooleanFieldFromRow(dr, "ClearDesignID")
                AddFormat.SetDefaultElectronic = GetBooleanFieldFromRow(dr, "SetDefaultElectronic")
                AddFormat.SetDefaultMarkUp = GetBooleanFieldFromRow(dr, "SetDefaultMarkUp")
                AddFormat.SetDefaultPrintable = GetBooleanFieldFromRow(dr, "SetDefaultPrintable")
                AddFormat.SetDefaultViewable = GetBooleanFieldFromRow(dr, "SetDefaultViewable")
            Next
        End If

        If oDS.Tables.Contains("AddFormatAttributes") Then
            'Load all of the add format attributes
            For Each dr In oDS.Tables("AddFormatAttributes").Rows
                ' Format attributes go into AddFormat.Attributes, not into the manifest's own
                ' Attributes collection, even though both tables have the same columns.
                oFormatAttributes = New DORVODOR_Manifest_Attributes_Row()
                oFormatAttributes.ID = GetStringFieldFromRow(dr, "ID")
                oFormatAttributes.DisplayName = GetStringFieldFromRow(dr, "DisplayName")
                oFormatAttributes.Value = GetStringFieldFromRow(dr, "Value")
                AddFormat.Attributes.Add(oFormatAttributes)
                oFormatAttributes = Nothing
            Next
        End If

        If oDS.Tables.Contains("Links") Then
            'Load all of the links
            For Each dr In oDS.Tables("Links").Rows
                ' Each link row becomes a new link object appended to Links in file order.
                oLink = New DORVODOR_LANLAREL_LinkInfo
                oLink.ID = GetStringFieldFromRow(dr, "ID")
                oLink.LinkType = GetStringFieldFromRow(dr, "LinkType")
                oLink.LoadingObjectID = GetStringFieldFromRow(dr, "LoadingObjectID")
                ' ObjectId and RelationShip differ in case from the schema's ObjectID and
                ' Relationship; Columns.Contains and Item match them while ignoring case, so these
                ' values are still found.
                oLink.ObjectId = GetStringFieldFromRow(dr, "ObjectId")
                oLink.ObjectType = GetStringFieldFromRow(dr, "ObjectType")
                oLink.RelationShip = GetStringFieldFromRow(dr, "RelationShip")
                oLink.ExtendedInformation = GetStringFieldFromRow(dr, "ExtendedInformation")
                Me.Links.Add(oLink)
                oLink = Nothing
            Next
        End If

        dr = Nothing
        ' The DataSet only served as a reader; all values were copied into this object's fields
        ' and collections before it is disposed.
        oDS.Dispose()

        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Writes this object to Manifest.xml in the given folder, creating the folder if needed and
    ''' keeping the previous file as Manifest.OLD. All rows are built in memory first, so a
    ''' constraint failure throws before any file is moved or written.
    ''' </summary>
    Public Sub SaveManifestXML(ByVal sManifestPath As String)

        Dim oDS As New DataSet
        Dim dr As DataRow
        Dim i As Integer

        ' The tables must exist before NewRow is called on them; SetManifestSchemaXSD also sets
        ' the keys that enforce unique Design_ID, Sheet_Number and xRefItemID.
        Call SetManifestSchemaXSD(oDS)

        ' Exactly one Manifest row is written; every scalar property and the ParentInfo values go
        ' into it.
        dr = oDS.Tables("Manifest").NewRow()
        dr.Item("Design_ID") = Me.Design_ID
        dr.Item("Previous_Version_ID") = Me.Previous_Version_ID
        dr.Item("Source_Item_ID") = Me.Source_Item_ID
        dr.Item("Default_Status") = Me.Default_Status
        dr.Item("Creation_UserName") = Me.Creation_UserName
        dr.Item("Creation_UserPassword") = Me.Creation_UserPassword
        dr.Item("LogComment") = Me.LogComment
        dr.Item("MachineName") = Me.MachineName
        dr.Item("NetworkUserName") = Me.NetworkUserName
        dr.Item("UserName") = Me.UserName
        dr.Item("UserPassword") = Me.UserPassword
        dr.Item("Design_FileName") = Me.Design_FileName
        dr.Item("Original_FileName") = Me.Original_FileName
        dr.Item("Original_FileNameHash") = Me.Original_FileNameHash

        dr.Item("Electronic_FileName") = Me.Electronic_FileName
        dr.Item("Thumbnail_FileName") = Me.Thumbnail_FileName
        dr.Item("Company_DisplayName") = Me.ParentInfo.Company_DisplayName
        dr.Item("Company_ID") = Me.ParentInfo.Company_ID
        dr.Item("LANLAREL_DisplayName") = Me.ParentInfo.LANLAREL_DisplayName
        dr.Item("LANLAREL_ID") = Me.ParentInfo.LANLAREL_ID
        dr.Item("Folder_DisplayName") = Me.ParentInfo.Folder_DisplayName
        dr.Item("Folder_ID") = Me.ParentInfo.Folder_ID
        dr.Item("Library_ID") = Me.ParentInfo.Library_ID
        dr.Item("Owner_DisplayName") = Me.ParentInfo.Owner_DisplayName
        dr.Item("Owner_ID") = Me.ParentInfo.Owner_ID
        dr.Item("Product_DisplayName") = Me.ParentInfo.Product_DisplayName
        dr.Item("Product_ID") = Me.ParentInfo.Product_ID
        dr.Item("Type_DisplayName") = Me.ParentInfo.Type_DisplayName
        dr.Item("Type_ID") = Me.ParentInfo.Type_ID
        dr.Item("Item_Name") = Me.Item_Name
        dr.Item("Item_Number") = Me.Item_Number
        dr.Item("Item_Version") = Me.Item_Version
        dr.Item("Item_Revision") = Me.Item_Revision
        dr.Item("Item_Description") = Me.Item_Description
        dr.Item("Transaction_User") = Me.Transaction_User
        ' Unset dates are written as Date.MinValue rather than left empty, and on load they read
        ' back as Date.MinValue, so the unset state is kept across a round trip.
        dr.Item("Transaction_Date") = Me.Transaction_Date
        dr.Item("DORVODOR_Server") = Me.DORVODOR_Server
        dr.Item("Design_Contact") = Me.Design_Contact
        dr.Item("Estimated_Completion_Date") = Me.Estimated_Completion_Date
        dr.Item("Revised_By") = Me.Revised_By
        dr.Item("Revised_Date") = Me.Revised_Date
        dr.Item("Approved_By") = Me.Approved_By
        dr.Item("Approved_Date") = Me.Approved_Date
        dr.Item("Design_Application") = Me.Design_Application
        dr.Item("Design_Comments") = Me.Design_Comments
        dr.Item("Application_Comments") = Me.Application_Comments
        dr.Item("Design_Version") = Me.Design_Version
        dr.Item("Design_Source") = Me.Design_Source
        dr.Item("Design_Type") = Me.Design_Type
        ' Adding the row enforces the Design_ID key; a Design_ID of Nothing leaves the key column
        ' null and Rows.Add throws.
        oDS.Tables("Manifest").Rows.Add(dr)
        dr = Nothing

        ' The collections are indexed from 1 to Count here; an empty collection gives Count 0, so
        ' the loop body does not run and the table stays empty.
        For i = 1 To Me.PrintableFiles.Count
            dr = oDS.Tables("PrintableFiles").NewRow()
            ' Design_ID is repeated in each child row so every row in the file can be tied back to
            ' its manifest.
            dr.Item("Design_ID") = Me.Design_ID
            dr.Item("FileName") = Me.PrintableFiles(i).FileName
            ' Sheet_Number is this table's key: if PrintableFiles holds two entries with sheet
            ' number "1", the second Rows.Add throws a ConstraintException.
            dr.Item("Sheet_Number") = Me.PrintableFiles(i).Sheet_Number
            dr.Item("Sheet_Description") = Me.PrintableFiles(i).Sheet_Description
            oDS.Tables("PrintableFiles").Rows.Add(dr)
            dr = Nothing
        Next

        For i = 1 To Me.ViewableFiles.Count
            dr = oDS.Tables("ViewableFiles").NewRow()
            dr.Item("Design_ID") = Me.Design_ID
            dr.Item("FileName") = Me.ViewableFiles(i).FileName
            dr.Item("Sheet_Number") = Me.ViewableFiles(i).Sheet_Number
            dr.Item("Sheet_Description") = Me.ViewableFiles(i).Sheet_Description
            oDS.Tables("ViewableFiles").Rows.Add(dr)
            dr = Nothing
        Next

        'Save all of the attributes
        For i = 1 To Me.Attributes.Count
            dr = oDS.Tables("Attributes").NewRow()
            dr.Item("Design_ID") = Me.Design_ID
            ' Attributes are read through their Row accessor, again from 1 to Count; duplicate IDs
            ' are allowed because this table has no key.
            dr.Item("ID") = Me.Attributes.Row(i).ID
            dr.Item("DisplayName") = Me.Attributes.Row(i).DisplayName
            dr.Item("Value") = Me.Attributes.Row(i).Value
            oDS.Tables("Attributes").Rows.Add(dr)
            dr = Nothing
        Next

        'Save all of the xRefs
        For i = 1 To xRefs.Count
            ' One xRefs row per cross-reference; the xRefItemID set below is the table key and
            ' must be unique among all xRefs.
            dr = oDS.Tables("xRefs").NewRow()
            dr.Item("Design_ID") = Me.Design_ID
            dr.Item("ClientFileHash") = Me.xRefs.Item(i).ClientFileHash
            dr.Item("ClientFileName") = Me.xRefs.Item(i).ClientFileName
            dr.Item("ClientFileSize") = Me.xRefs.Item(i).ClientFileSize
            dr.Item("ParentFormatID") = Me.xRefs.Item(i).ParentFormatID
            dr.Item("ParentItemID") = Me.xRefs.Item(i).ParentItemID
            dr.Item("xRefFormatID") = Me.xRefs.Item(i).xRefFormatID
            dr.Item("xRefItemID") = Me.xRefs.Item(i).xRefItemID
            dr.Item("xRefProductID") = Me.xRefs.Item(i).xRefProductID
            oDS.Tables("xRefs").Rows.Add(dr)
            dr = Nothing
        Next

        'Save the add format command info
        dr = oDS.Tables("AddFormat").NewRow()
        ' Unlike the collections, the AddFormat row is written unconditionally, so a manifest that
        ' never set it still stores a row with empty text and all six flags False.
        dr.Item("Design_ID") = Me.Design_ID
        dr.Item("DisplayName") = Me.AddFormat.DisplayName
        dr.Item("FileName") = Me.AddFormat.FileName
        dr.Item("FormatType") = Me.AddFormat.FormatType
        dr.Item("ClearThumbnail") = Me.AddFormat.ClearThumbnail
        dr.Item("ClearDesignID") = Me.AddFormat.ClearDesignID
        dr.Item("SetDefaultElectronic") = Me.AddFormat.SetDefaultElectronic
        dr.Item("SetDefaultMarkUp") = Me.AddFormat.SetDefaultMarkUp
        dr.Item("SetDefaultPrintable") = Me.AddFormat.SetDefaultPrintable
        dr.Item("SetDefaultViewable") = Me.AddFormat.SetDefaultViewable
        oDS.Tables("AddFormat").Rows.Add(dr)
        dr = Nothing

        'Save the add format attributes
        For i = 1 To Me.AddFormat.Attributes.Count
            ' Format attributes are written to their own table, keeping them separate from the
            ' manifest's Attributes on reload.
            dr = oDS.Tables("AddFormatAttributes").NewRow()
            dr.Item("Design_ID") = Me.Design_ID
            dr.Item("ID") = Me.AddFormat.Attributes.Row(i).ID
            dr.Item("DisplayName") = Me.AddFormat.Attributes.Row(i).DisplayName
            dr.Item("Value") = Me.AddFormat.Attributes.Row(i).Value
            oDS.Tables("AddFormatAttributes").Rows.Add(dr)
            dr = Nothing
        Next

        'Save all of the links
        For i = 1 To Me.Links.Count
            dr = oDS.Tables("Links").NewRow()
            dr.Item("Design_ID") = Me.Design_ID
            dr.Item("ID") = Me.Links.Row(i).ID
            dr.Item("LinkType") = Me.Links.Row(i).LinkType
            dr.Item("LoadingObjectID") = Me.Links.Row(i).LoadingObjectID
            ' ObjectId and RelationShip resolve to the ObjectID and Relationship columns only
            ' because column names are matched without regard to case.
            dr.Item("ObjectId") = Me.Links.Row(i).ObjectId
            dr.Item("ObjectType") = Me.Links.Row(i).ObjectType
            dr.Item("RelationShip") = Me.Links.Row(i).RelationShip
            dr.Item("ExtendedInformation") = Me.Links.Row(i).ExtendedInformation
            oDS.Tables("Links").Rows.Add(dr)
            dr = Nothing
        Next

        ' The folder is created only after every row has been added, so a save that fails on a
        ' constraint leaves no new folder behind.
        If Not (System.IO.Directory.Exists(sManifestPath)) Then
            System.IO.Directory.CreateDirectory(sManifestPath)
        End If

        ' Rotation keeps one prior copy: the current Manifest.xml becomes Manifest.OLD and the new
        ' data is then written as Manifest.xml.
        If System.IO.File.Exists(sManifestPath & "\Manifest.xml") Then
            ' File.Move throws when the destination exists, so any older Manifest.OLD is deleted
            ' first; File.Delete does nothing when there is no such file.
            System.IO.File.Delete(sManifestPath & "\Manifest.OLD")
            System.IO.File.Move(sManifestPath & "\Manifest.xml", sManifestPath & "\Manifest.OLD")
        End If

        ' WriteSchema embeds the table definitions in the file, which is how LoadManifestXML gets
        ' typed DateTime and Boolean columns and the same keys back.
        oDS.WriteXml(sManifestPath & "\Manifest.xml", System.Data.XmlWriteMode.WriteSchema)

        oDS.Dispose()
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Writes Formats.htm into the given folder: a page with the thumbnail, a sheet table pairing
    ''' viewable and printable files, a table of document details, and a table of attributes. Every
    ''' text value is HTML-encoded before it is inserted.
    ''' </summary>
    Public Sub CreateFormatIndex(ByVal sManifestPath As String)

        Dim sHTML As String = ""

        ' Any earlier index is removed first; the writer at the end would overwrite it anyway.
        If System.IO.File.Exists(sManifestPath & "\Formats.htm") Then
            System.IO.File.Delete(sManifestPath & "\Formats.htm")
        End If

        sHTML &= "<HTML>" & vbCrLf
        ' Item_Name is encoded so characters such as < or & in a name cannot break the page
        ' markup.
        sHTML &= "<HEAD><TITLE>Formats Created for " & System.Net.WebUtility.HtmlEncode(Item_Name) & "</TITLE></HEAD>" & vbCrLf
        sHTML &= "<BODY>" & vbCrLf
        sHTML &= "<CENTER>" & vbCrLf
        sHTML &= vbCrLf
        sHTML &= "<BIG><BIG>Example Company</BIG></BIG>" & vbCrLf
        sHTML &= "<BR>" & vbCrLf
        sHTML &= "<BIG><BIG>Formats Created for " & System.Net.WebUtility.HtmlEncode(Item_Name) & "</BIG></BIG>" & vbCrLf
        sHTML &= vbCrLf
        sHTML &= "<BR><BR><BR>" & vbCrLf
        ' The thumbnail file name goes into the SRC attribute as given, so the browser resolves it
        ' relative to Formats.htm, in the same folder unless the name holds a path.
        sHTML &= "<IMG SRC='" & System.Net.WebUtility.HtmlEncode(Thumbnail_FileName) & "'>" & vbCrLf
        sHTML &= "<BR><BR><BR>" & vbCrLf
        sHTML &= vbCrLf
        sHTML &= "<TABLE BORDER=1>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B><CENTER>Sheet Number</CENTER></B></TD>" & vbCrLf
        sHTML &= "    <TD><B>Sheet Description</B></TD>" & vbCrLf
        sHTML &= "    <TD><B>Viewable File</B></TD>" & vbCrLf
        sHTML &= "    <TD><B>Printable File</B></TD>" & vbCrLf
        sHTML &= "  </TR>" & vbCrLf

        ' Rows are driven by ViewableFiles only, so the page has one row per viewable file and
        ' printable entries beyond that count are never shown.
        For i As Integer = 1 To Me.ViewableFiles.Count
            sHTML &= "  <TR>" & vbCrLf
            sHTML &= "    <TD><CENTER>" & System.Net.WebUtility.HtmlEncode(Me.ViewableFiles(i).Sheet_Number) & "</CENTER></TD>" & vbCrLf
            ' The trailing non-breaking space keeps a cell from being empty when the value is an
            ' empty string, so bordered cells still render.
            sHTML &= "    <TD>" & System.Net.WebUtility.HtmlEncode(Me.ViewableFiles(i).Sheet_Description) & "&nbsp</TD>" & vbCrLf
            sHTML &= "    <TD><CENTER><A TARGET='_blank' HREF='" & System.Net.WebUtility.HtmlEncode(Me.ViewableFiles(i).FileName) & "'>Sheet&nbsp" & System.Net.WebUtility.HtmlEncode(Me.ViewableFiles(i).Sheet_Number) & "</A></CENTER></TD>" & vbCrLf
            ' Printable files are matched by position: with 3 viewable and 2 printable entries,
            ' rows 1 and 2 get a printable link and row 3 gets an empty cell.
            If i <= Me.PrintableFiles.Count Then
                ' The link label uses the viewable entry's Sheet_Number, so the printable column
                ' shows the sheet number of the viewable file in the same row, not its own.
                sHTML &= "    <TD><CENTER><A TARGET='_blank' HREF='" & System.Net.WebUtility.HtmlEncode(Me.PrintableFiles(i).FileName) & "'>Sheet&nbsp" & System.Net.WebUtility.HtmlEncode(Me.ViewableFiles(i).Sheet_Number) & "</A></CENTER></TD>" & vbCrLf
            Else
                sHTML &= "    <TD>&nbsp</TD>" & vbCrLf
            End If
            sHTML &= "  </TR>" & vbCrLf
        Next

        sHTML &= "</TABLE>" & vbCrLf
        sHTML &= vbCrLf
        sHTML &= "<BR><BR><BR>" & vbCrLf
        sHTML &= "<TABLE BORDER=1>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B>Document Name</B></TD>" & vbCrLf
        sHTML &= "    <TD>" & System.Net.WebUtility.HtmlEncode(Item_Name) & "&nbsp</TD>" & vbCrLf
        sHTML &= "  </TR>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B>Document Number</B></TD>" & vbCrLf
        sHTML &= "    <TD>" & System.Net.WebUtility.HtmlEncode(Item_Number) & "&nbsp</TD>" & vbCrLf
        sHTML &= "  </TR>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B>Version</B></TD>" & vbCrLf
        sHTML &= "    <TD>" & System.Net.WebUtility.HtmlEncode(Item_Version) & "&nbsp</TD>" & vbCrLf
        sHTML &= "  </TR>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B>Revision</B></TD>" & vbCrLf
        sHTML &= "    <TD>" & System.Net.WebUtility.HtmlEncode(Item_Revision) & "&nbsp</TD>" & vbCrLf
        sHTML &= "  </TR>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B>Revised By</B></TD>" & vbCrLf
        sHTML &= "    <TD>" & System.Net.WebUtility.HtmlEncode(Revised_By) & "&nbsp</TD>" & vbCrLf
        sHTML &= "  </TR>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B>Revised Date</B></TD>" & vbCrLf
        ' Comparing a Date with Nothing tests for Date.MinValue, the value an unset or missing
        ' revised date holds after load, and shows an empty cell in that case.
        If Me.Revised_Date = Nothing Then
            sHTML &= "    <TD>&nbsp</TD>" & vbCrLf
        Else
            ' The Date is concatenated through implicit conversion, so its text follows the
            ' current culture's date format; it is not HTML-encoded, unlike the string fields.
            sHTML &= "    <TD>" & Revised_Date & "&nbsp</TD>" & vbCrLf
        End If
        sHTML &= "  </TR>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B>Approved By</B></TD>" & vbCrLf
        sHTML &= "    <TD>" & System.Net.WebUtility.HtmlEncode(Approved_By) & "&nbsp</TD>" & vbCrLf
        sHTML &= "  </TR>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B>Approved Date</B></TD>" & vbCrLf
        If Me.Approved_Date = Nothing Then
            sHTML &= "    <TD>&nbsp</TD>" & vbCrLf
        Else
            ' Approved_Date follows the same rule: Date.MinValue gives an empty cell, any other
            ' value is shown in the current culture's format.
            sHTML &= "    <TD>" & Approved_Date & "&nbsp</TD>" & vbCrLf
        End If
        sHTML &= "  </TR>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B>Primary Contact</B></TD>" & vbCrLf
        sHTML &= "    <TD>" & System.Net.WebUtility.HtmlEncode(Design_Contact) & "&nbsp</TD>" & vbCrLf
        sHTML &= "  </TR>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B>Document Comments</B></TD>" & vbCrLf
        sHTML &= "    <TD>" & System.Net.WebUtility.HtmlEncode(Design_Comments) & "&nbsp</TD>" & vbCrLf
        sHTML &= "  </TR>" & vbCrLf
        sHTML &= "  <TR>" & vbCrLf
        sHTML &= "    <TD><B>Application Comments</B></TD>" & vbCrLf
        sHTML &= "    <TD>" & System.Net.WebUtility.HtmlEncode(Application_Comments) & "&nbsp</TD>" & vbCrLf
        sHTML &= "  </TR>" & vbCrLf
        sHTML &= "</TABLE>" & vbCrLf
        sHTML &= vbCrLf
        sHTML &= "<TABLE BORDER=1>" & vbCrLf
        ' Attributes are listed in collection order in a separate table, one row per attribute
        ' whose ID is not one of the four skipped IDs below.
        For Each oAttribute As DORVODOR_Manifest_Attributes_Row In Me.Attributes
            ' ToUpper makes the comparison case-insensitive, so "sys_attr7" is skipped as well;
            ' the four empty Case branches add nothing, and all other IDs fall through to Case
            ' Else and are rendered.
            Select Case oAttribute.ID.ToUpper()
                Case "SYS_ATTR7"
                Case "SYS_ATTR8"
                Case "SYS_ATTR9"
                Case "SYS_ATTR10"
                Case Else
                    sHTML &= "  <TR>" & vbCrLf
                    sHTML &= "    <TD><B>" & System.Net.WebUtility.HtmlEncode(oAttribute.DisplayName) & "</B>&nbsp</TD>" & vbCrLf
                    sHTML &= "    <TD>" & System.Net.WebUtility.HtmlEncode(oAttribute.Value) & "&nbsp</TD>" & vbCrLf
                    sHTML &= "  </TR>" & vbCrLf
            End Select
        Next
        sHTML &= "</TABLE>" & vbCrLf
        sHTML &= vbCrLf
        sHTML &= "</CENTER>" & vbCrLf
        sHTML &= "</BODY>" & vbCrLf
        sHTML &= "</HTML>" & vbCrLf

        ' StreamWriter creates or overwrites Formats.htm but does not create the folder, so unlike
        ' SaveManifestXML this method expects sManifestPath to exist already.
        Dim objWriter As New System.IO.StreamWriter(sManifestPath & "\Formats.htm")
        objWriter.Write(sHTML)
        objWriter.Close()
    End Sub

End Class
