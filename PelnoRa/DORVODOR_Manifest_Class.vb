' Holds plain data classes for manifest formats, attributes, sheet file lists, cross references,
' server lists and file details, together with typed collections over them. The collections come
' in two styles. Some are ReadOnlyCollectionBase subclasses: their Row indexer is 1-based over a
' 0-based InnerList, and their string lookup scans case-insensitively and returns a blank row on a
' miss. The others wrap Microsoft.VisualBasic.Collection and are keyed by a row field read at Add
' time. The Serializable row classes write each field under its own field name and read fields
' back by matching those names. DORVODOR_FileInfo fills its name, size and SHA-1 hash from disk
' when FullPath is set.
Option Explicit On
Option Strict On

''' <summary>
''' One format entry. Its Attributes collection is created with each instance, so it is not Nothing
''' unless the public field is reassigned.
''' </summary>
Public Class DORVODOR_Manifest_AddFormat
    Public Attributes As New DORVODOR_Manifest_Attributes
    Private sDisplayName As String = ""
    Private sFileName As String = ""
    Private sFormatType As String = ""
    ''' <summary>
    ''' These flags default to False. This class only stores them and never reads them itself.
    ''' </summary>
    Private bClearThumbnail As Boolean = False
    Private bClearDesignID As Boolean = False
    Private bSetDefaultElectronic As Boolean = False
    Private bSetDefaultMarkUp As Boolean = False
    Private bSetDefaultViewable As Boolean = False
    Private bSetDefaultPrintable As Boolean = False

    Public Property DisplayName() As String
        Get
            Return sDisplayName
        End Get
        Set(ByVal Value As String)
            sDisplayName = Value
        End Set
    End Property
    Public Property FileName() As String
        Get
            Return sFileName
        End Get
        Set(ByVal Value As String)
            sFileName = Value
        End Set
    End Property
    Public Property FormatType() As String
        Get
            Return sFormatType
        End Get
        Set(ByVal Value As String)
            sFormatType = Value
        End Set
    End Property
    Public Property ClearThumbnail() As Boolean
        Get
            Return bClearThumbnail
        End Get
        Set(ByVal Value As Boolean)
            bClearThumbnail = Value
        End Set
    End Property
    Public Property ClearDesignID() As Boolean
        Get
            Return bClearDesignID
        End Get
        Set(ByVal Value As Boolean)
            bClearDesignID = Value
        End Set
    End Property
    Public Property SetDefaultElectronic() As Boolean
        Get
            Return bSetDefaultElectronic
        End Get
        Set(ByVal Value As Boolean)
            bSetDefaultElectronic = Value
        End Set
    End Property
    Public Property SetDefaultMarkUp() As Boolean
        Get
            Return bSetDefaultMarkUp
        End Get
        Set(ByVal Value As Boolean)
            bSetDefaultMarkUp = Value
        End Set
    End Property
    Public Property SetDefaultViewable() As Boolean
        Get
            Return bSetDefaultViewable
        End Get
        Set(ByVal Value As Boolean)
            bSetDefaultViewable = Value
        End Set
    End Property
    Public Property SetDefaultPrintable() As Boolean
        Get
            Return bSetDefaultPrintable
        End Get
        Set(ByVal Value As Boolean)
            bSetDefaultPrintable = Value
        End Set
    End Property
    ''' <summary>
    ''' Anything that shows the object through ToString displays DisplayName, which is an empty
    ''' string until it is set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return DisplayName
    End Function
End Class
''' <summary>
''' Count and enumeration come from ReadOnlyCollectionBase. Add, the two Remove overloads and
''' ClearAll are the only members here that change the underlying ArrayList.
''' </summary>
<Serializable()> _
Public Class DORVODOR_Manifest_Attributes
    Inherits System.Collections.ReadOnlyCollectionBase 'A typed, read-only collection

#Region "Builder Methods"
    Sub New()
        ' Remove this if any parameters are ever passed, it's 
        '  needed to support serialization
    End Sub
    ''' <summary>
    ''' There is no duplicate check, so two rows with the same ID can both be added. Contains and
    ''' Item then only ever see the first of them.
    ''' </summary>
    Public Sub Add(ByVal oRow As DORVODOR_Manifest_Attributes_Row)
        InnerList.Add(oRow)
    End Sub
#End Region
#Region "Collection Methods"
    ''' <summary>
    ''' This is the default property, so oAttributes("X") is a membership test returning Boolean,
    ''' not the row. Both sides are upper-cased, so "abc" matches "ABC". On an empty collection it
    ''' returns False without touching the argument.
    ''' </summary>
    Default Public ReadOnly Property Contains(ByVal sAttributeID As String) As Boolean
        Get
            For Each oRow As DORVODOR_Manifest_Attributes_Row In InnerList
                If oRow.ID.ToUpper = sAttributeID.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
#End Region
#Region "IList Interface"

#Region "Remove"
    ''' <summary>
    ''' Rows do not override Equals, so this removes the first element that is the same object
    ''' reference. A row that is not in the list is ignored.
    ''' </summary>
    Public Sub Remove(ByVal oRow As DORVODOR_Manifest_Attributes_Row)
        InnerList.Remove(oRow)
    End Sub
    ''' <summary>
    ''' Unlike Row, this index goes straight to RemoveAt, so it is zero-based: Remove(0) drops the
    ''' first row.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub
#End Region
#Region "Item(Index) - Get/Set"
    ''' <summary>
    ''' The index is 1-based: Row(1) returns InnerList(0). Row(0) or Row(Count + 1) throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_Manifest_Attributes_Row
        Get
            Return CType(InnerList(iIndex - 1), DORVODOR_Manifest_Attributes_Row)
        End Get
    End Property
    ''' <summary>
    ''' Returns the first row whose ID matches case-insensitively. On a miss it returns a new blank
    ''' row whose ID is "" and does not add it to the collection. Use Contains first to tell a miss
    ''' apart from a real row.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sAttributeID As String) As DORVODOR_Manifest_Attributes_Row
        Get
            For Each oRow As DORVODOR_Manifest_Attributes_Row In InnerList
                If oRow.ID.ToUpper = sAttributeID.ToUpper Then
                    Return oRow
                End If
            Next
            Return (New DORVODOR_Manifest_Attributes_Row)
        End Get
    End Property
#End Region
#Region "Clear/Add more here"
    Public Sub ClearAll()
        InnerList.Clear()
    End Sub
#End Region

#End Region

End Class
<Serializable()> _
Public Class DORVODOR_Manifest_Attributes_Row
    Implements System.Runtime.Serialization.ISerializable
    ''' <summary>
    ''' New() leaves this at 1. The deserializing constructor sets it to 0 and then overwrites it
    ''' only if the stream has an iObjectVersion entry, so an old stream without that entry yields
    ''' 0.
    ''' </summary>
    Private iObjectVersion As Integer = 1
#Region "Fields for Row Data"
    Private sID As String = ""
    Private sDisplayName As String = ""
    Private sValue As String = ""
#End Region

#Region "Implements ISerialization"
    'Required for IBOSerialization
    Private Sub NewHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                          ByVal ctx As System.Runtime.Serialization.StreamingContext)

    End Sub
    ''' <summary>
    ''' Both helpers are empty hooks, called last by the deserializing constructor and by
    ''' GetObjectData. Code added to them runs after the standard fields have been read or written.
    ''' </summary>
    Private Sub GetObjectDataHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                    ByVal ctx As System.Runtime.Serialization.StreamingContext)

    End Sub
    'Modified for IBOSerialization
    Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                      ByVal ctx As System.Runtime.Serialization.StreamingContext)
        ' Tell the Serialization Handler that a New() is ocurring
        '  By setting the version of the object to 0
        iObjectVersion = 0

        ' Get an enumerator of this data stream
        Dim sie As System.Runtime.Serialization.SerializationInfoEnumerator
        ' Walking the entries that are present avoids the SerializationException that GetString
        ' throws for a missing name. Any field without an entry keeps its "" initializer.
        sie = si.GetEnumerator

        While sie.MoveNext
            ' The Case strings must match the names written in GetObjectData exactly. If one side
            ' is renamed, that field silently stays at its default after a round trip.
            Select Case sie.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sID"
                    sID = si.GetString("sID")
                Case "sDisplayName"
                    sDisplayName = si.GetString("sDisplayName")
                Case "sValue"
                    sValue = si.GetString("sValue")
            End Select
        End While

        ' Call User
        NewHelper(si, ctx)
    End Sub
    'No modification required for this method
    Public Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                         ByVal ctx As System.Runtime.Serialization.StreamingContext) _
                                         Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' GetObjectData() with no specific version
        With si
            ' Write order does not matter, because the reader matches entries by name, not by
            ' position.
            .AddValue("iObjectVersion", iObjectVersion)
            .AddValue("sID", sID)
            .AddValue("sDisplayName", sDisplayName)
            .AddValue("sValue", sValue)
        End With
        ' Call User
        GetObjectDataHelper(si, ctx)
    End Sub
#End Region

    Public Sub New()
        ' Called to create a New object (set version to 1)
    End Sub
#Region "Properties"
    ''' <summary>
    ''' This is the value Contains and Item compare against, upper-casing both sides.
    ''' </summary>
    Public Property ID() As String
        Get
            Return sID
        End Get
        Set(ByVal Value As String)
            sID = Value
        End Set
    End Property
    Public Property DisplayName() As String
        Get
            Return sDisplayName
        End Get
        Set(ByVal Value As String)
            sDisplayName = Value
        End Set
    End Property
    Public Property Value() As String
        Get
            Return sValue
        End Get
        Set(ByVal Value As String)
            sValue = Value
        End Set
    End Property
    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property
    ''' <summary>
    ''' Falls back to DisplayName, not ID, so a blank row from a missed Item lookup shows as an
    ''' empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return DisplayName
    End Function
#End Region

End Class
''' <summary>
''' Keyed by Sheet_Number. Microsoft.VisualBasic.Collection uses 1-based positions and matches
''' string keys without regard to case.
''' </summary>
Public Class DORVODOR_Manifest_FileLists
    Private cRows As New Microsoft.VisualBasic.Collection

    Public Sub Add(ByVal oRow As DORVODOR_Manifest_FileLists_Row)
        ' The key is captured here. Changing Sheet_Number on a row after it is added does not
        ' re-key it, so Item and Remove still need the old value. A duplicate key throws
        ' ArgumentException and the row is not added.
        cRows.Add(oRow, oRow.Sheet_Number)
    End Sub
    Public Sub Remove(ByVal sSheetNumber As String)
        ' A sheet number that is not present throws ArgumentException.
        cRows.Remove(sSheetNumber)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return cRows.Count
        End Get
    End Property

    ''' <summary>
    ''' The Integer overload is a position, 1-based: Row(1) is the first row added. It is out of
    ''' range at 0 or above Count.
    ''' </summary>
    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_Manifest_FileLists_Row
        Get
            Return CType(cRows(iIndex), DORVODOR_Manifest_FileLists_Row)
        End Get
    End Property
    ''' <summary>
    ''' The String argument is used as a key, never as a position, so "3" finds sheet "3", not the
    ''' third row. Unlike the attribute and server lookups, a miss throws rather than returning a
    ''' blank row.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sSheetNumber As String) As DORVODOR_Manifest_FileLists_Row
        Get
            Return CType(cRows(sSheetNumber), DORVODOR_Manifest_FileLists_Row)
        End Get
    End Property

    Public Sub ClearAll()
        Dim i As Integer

        ' The upper bound is read once, before the loop starts, and each pass removes whatever is
        ' currently first. With 3 rows, item 1 is removed three times and none are left. Removing
        ' item i instead would skip rows as the others shift down.
        For i = 1 To cRows.Count
            cRows.Remove(1)
        Next
    End Sub
    ''' <summary>
    ''' Returns the rows in insertion order, typed as Object. For Each over this class uses this
    ''' method.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator
        Return cRows.GetEnumerator
    End Function
End Class
''' <summary>
''' Sheet_Number must be set before the row is passed to DORVODOR_Manifest_FileLists.Add, because
''' that value becomes its key.
''' </summary>
Public Class DORVODOR_Manifest_FileLists_Row
    Private sFileName As String = ""
    Private sSheetNumber As String = ""
    Private sSheetDescription As String = ""

    Public Property FileName() As String
        Get
            Return sFileName
        End Get
        Set(ByVal Value As String)
            sFileName = Value
        End Set
    End Property
    Public Property Sheet_Number() As String
        Get
            Return sSheetNumber
        End Get
        Set(ByVal Value As String)
            sSheetNumber = Value
        End Set
    End Property
    Public Property Sheet_Description() As String
        Get
            Return sSheetDescription
        End Get
        Set(ByVal Value As String)
            sSheetDescription = Value
        End Set
    End Property
End Class
''' <summary>
''' Same keyed-collection behaviour as DORVODOR_Manifest_FileLists, keyed by xRefItemID instead:
''' 1-based positions, case-insensitive keys, and exceptions on duplicate or missing keys.
''' </summary>
Public Class DORVODOR_Manifest_xRefs
    Private cRows As New Microsoft.VisualBasic.Collection

    Public Sub Add(ByVal oRow As DORVODOR_Manifest_xRefs_Row)
        ' The key is taken from xRefItemID at this moment, so set it before adding and do not rely
        ' on later edits to it.
        cRows.Add(oRow, oRow.xRefItemID)
    End Sub
    Public Sub Remove(ByVal xRefItemID As String)
        cRows.Remove(xRefItemID)
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return cRows.Count
        End Get
    End Property
    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_Manifest_xRefs_Row
        Get
            Return CType(cRows(iIndex), DORVODOR_Manifest_xRefs_Row)
        End Get
    End Property
    Public ReadOnly Property Item(ByVal xRefItemID As String) As DORVODOR_Manifest_xRefs_Row
        Get
            ' A String argument is always treated as a key. An unknown ID throws
            ' ArgumentException.
            Return CType(cRows(xRefItemID), DORVODOR_Manifest_xRefs_Row)
        End Get
    End Property

    Public Sub ClearAll()
        Dim i As Integer

        ' Count is fixed at loop entry and item 1 is removed each time, which empties the
        ' collection.
        For i = 1 To cRows.Count
            cRows.Remove(1)
        Next
    End Sub

    Public Function GetEnumerator() As IEnumerator
        Return cRows.GetEnumerator
    End Function
End Class
''' <summary>
''' xRefItemID doubles as the key in DORVODOR_Manifest_xRefs, and the other fields are free text
''' with no format checked here.
''' </summary>
Public Class DORVODOR_Manifest_xRefs_Row
    Private sParentFormatID As String = ""
    Private sParentItemID As String = ""
    Private sxRefFormatID As String = ""
    Private sxRefItemID As String = ""
    Private sxRefProductID As String = ""
    Private sClientFileHash As String = ""
    Private sClientFileName As String = ""
    ''' <summary>
    ''' Held as text, unlike DORVODOR_FileInfo.FileSize, which is a Long.
    ''' </summary>
    Private sClientFileSize As String = ""

#Region "Properties"
    Public Property ParentFormatID() As String
        Get
            Return sParentFormatID
        End Get
        Set(ByVal Value As String)
            sParentFormatID = Value
        End Set
    End Property
    Public Property ParentItemID() As String
        Get
            Return sParentItemID
        End Get
        Set(ByVal Value As String)
            sParentItemID = Value
        End Set
    End Property
    Public Property xRefFormatID() As String
        Get
            Return sxRefFormatID
        End Get
        Set(ByVal Value As String)
            sxRefFormatID = Value
        End Set
    End Property
    Public Property xRefItemID() As String
        Get
            Return sxRefItemID
        End Get
        Set(ByVal Value As String)
            sxRefItemID = Value
        End Set
    End Property
    Public Property xRefProductID() As String
        Get
            Return sxRefProductID
        End Get
        Set(ByVal Value As String)
            sxRefProductID = Value
        End Set
    End Property
    Public Property ClientFileHash() As String
        Get
            Return sClientFileHash
        End Get
        Set(ByVal Value As String)
            sClientFileHash = Value
        End Set
    End Property
    Public Property ClientFileName() As String
        Get
            Return sClientFileName
        End Get
        Set(ByVal Value As String)
            sClientFileName = Value
        End Set
    End Property
    Public Property ClientFileSize() As String
        Get
            Return sClientFileSize
        End Get
        Set(ByVal Value As String)
            sClientFileSize = Value
        End Set
    End Property
#End Region

End Class
''' <summary>
''' Built the same way as DORVODOR_Manifest_Attributes, except that here the 1-based Row indexer is
''' the default property instead of a membership test.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_Servers
    Inherits System.Collections.ReadOnlyCollectionBase 'A typed, read-only collection

#Region "Builder Methods"
    Sub New()
        ' Remove this if any parameters are ever passed, it's 
        '  needed to support serialization
    End Sub
    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_Servers_Row)
        ' No duplicate check; lookups by LANLAREL_ID return the first match.
        InnerList.Add(oRow)
    End Sub
#End Region

#Region "IList Interface"

#Region "Remove"
    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_Servers_Row)
        InnerList.Remove(oRow)
    End Sub
    Public Sub Remove(ByVal iIndex As Integer)
        ' Zero-based, unlike the Row indexer: Remove(0) removes the row that Row(1) returns.
        InnerList.RemoveAt(iIndex)
    End Sub
#End Region
#Region "Item(Index) - Get/Set"
    ''' <summary>
    ''' Subtracts 1 from the index, so valid values run from 1 to Count.
    ''' </summary>
    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_Servers_Row
        Get
            Return CType(InnerList(iIndex - 1), DORVODOR_LANLAREL_Servers_Row)
        End Get
    End Property
    Public ReadOnly Property Item(ByVal LANLAREL_ID As String) As DORVODOR_LANLAREL_Servers_Row
        Get
            For Each oRow As DORVODOR_LANLAREL_Servers_Row In InnerList
                ' Upper-cases both sides, so IDs that differ only in case are treated as equal.
                ' The blank row returned below is not added to the collection.
                If oRow.LANLAREL_ID.ToUpper = LANLAREL_ID.ToUpper Then
                    Return oRow
                End If
            Next
            ' Never Nothing. An empty LANLAREL_ID on the result means no row matched.
            Return (New DORVODOR_LANLAREL_Servers_Row)
        End Get
    End Property
#End Region
#Region "Clear/Add more here"
    Public Sub ClearAll()
        InnerList.Clear()
    End Sub
#End Region

#End Region

End Class
<Serializable()> _
Public Class DORVODOR_LANLAREL_Servers_Row
    Implements System.Runtime.Serialization.ISerializable
    ''' <summary>
    ''' It is 1 for rows made with New(). After deserialization it holds the stored value, or 0 when
    ''' the stream has no iObjectVersion entry.
    ''' </summary>
    Private iObjectVersion As Integer = 1
#Region "Fields for Row Data"
    Private sLANLAREL_ID As String = ""
    Private sLANLAREL_Viewer_URL As String = ""
    Private sDisplay_Name As String = ""
    Private sMap_ID As String = ""
#End Region

#Region "Implements ISerialization"
    'Required for IBOSerialization
    Private Sub NewHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                          ByVal ctx As System.Runtime.Serialization.StreamingContext)

    End Sub
    Private Sub GetObjectDataHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                    ByVal ctx As System.Runtime.Serialization.StreamingContext)

    End Sub
    'Modified for IBOSerialization
    Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                      ByVal ctx As System.Runtime.Serialization.StreamingContext)
        ' Tell the Serialization Handler that a New() is ocurring
        '  By setting the version of the object to 0
        iObjectVersion = 0

        ' Get an enumerator of this data stream
        Dim sie As System.Runtime.Serialization.SerializationInfoEnumerator
        ' Only the entries present are visited, so a stream missing, for example, sMap_ID leaves
        ' that field as "". Unknown names fall through the Select and are ignored.
        sie = si.GetEnumerator

        While sie.MoveNext
            ' These names must stay identical to the AddValue names in GetObjectData, or the value
            ' is dropped without error when read back.
            Select Case sie.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sLANLAREL_ID"
                    sLANLAREL_ID = si.GetString("sLANLAREL_ID")
                Case "sLANLAREL_Viewer_URL"
                    sLANLAREL_Viewer_URL = si.GetString("sLANLAREL_Viewer_URL")
                Case "sDisplay_Name"
                    sDisplay_Name = si.GetString("sDisplay_Name")
                Case "sMap_ID"
                    sMap_ID = si.GetString("sMap_ID")
            End Select
        End While

        ' Call User
        NewHelper(si, ctx)
    End Sub
    'No modification required for this method
    Public Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                         ByVal ctx As System.Runtime.Serialization.StreamingContext) _
                                         Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' GetObjectData() with no specific version
        With si
            .AddValue("iObjectVersion", iObjectVersion)
            .AddValue("sLANLAREL_ID", sLANLAREL_ID)
            .AddValue("sLANLAREL_Viewer_URL", sLANLAREL_Viewer_URL)
            .AddValue("sDisplay_Name", sDisplay_Name)
            .AddValue("sMap_ID", sMap_ID)
        End With
        ' Call User
        GetObjectDataHelper(si, ctx)
    End Sub
#End Region

    Public Sub New()
        ' Called to create a New object (set version to 1)
    End Sub
#Region "Properties"
    ''' <summary>
    ''' This is the key that DORVODOR_LANLAREL_Servers.Item matches case-insensitively.
    ''' </summary>
    Public Property LANLAREL_ID() As String
        Get
            Return sLANLAREL_ID
        End Get
        Set(ByVal Value As String)
            sLANLAREL_ID = Value
        End Set
    End Property
    Public Property LANLAREL_Viewer_URL() As String
        Get
            Return sLANLAREL_Viewer_URL
        End Get
        Set(ByVal Value As String)
            sLANLAREL_Viewer_URL = Value
        End Set
    End Property
    Public Property Display_Name() As String
        Get
            Return sDisplay_Name
        End Get
        Set(ByVal Value As String)
            sDisplay_Name = Value
        End Set
    End Property
    Public Property Map_ID() As String
        Get
            Return sMap_ID
        End Get
        Set(ByVal Value As String)
            sMap_ID = Value
        End Set
    End Property
    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property
    ''' <summary>
    ''' Returns Display_Name, so a blank row from a missed lookup shows as an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Display_Name
    End Function
#End Region

End Class
''' <summary>
''' Same structure as DORVODOR_LANLAREL_Servers: a 1-based default Row indexer, zero-based
''' Remove(Integer), and a case-insensitive Item that returns a blank row on a miss.
''' </summary>
<Serializable()> _
Public Class DORVODOR_Servers
    Inherits System.Collections.ReadOnlyCollectionBase 'A typed, read-only collection

#Region "Builder Methods"
    Sub New()
        ' Remove this if any parameters are ever passed, it's 
        '  needed to support serialization
    End Sub
    Public Sub Add(ByVal oRow As DORVODOR_Servers_Row)
        ' No duplicate check; lookups by DORVODOR_ID return the first match.
        InnerList.Add(oRow)
    End Sub
#End Region

#Region "IList Interface"

#Region "Remove"
    Public Sub Remove(ByVal oRow As DORVODOR_Servers_Row)
        InnerList.Remove(oRow)
    End Sub
    Public Sub Remove(ByVal iIndex As Integer)
        ' Zero-based, while Row below is 1-based.
        InnerList.RemoveAt(iIndex)
    End Sub
#End Region
#Region "Item(Index) - Get/Set"
    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_Servers_Row
        Get
            ' Row(1) maps to InnerList(0). Out-of-range values throw ArgumentOutOfRangeException.
            Return CType(InnerList(iIndex - 1), DORVODOR_Servers_Row)
        End Get
    End Property
    Public ReadOnly Property Item(ByVal DORVODOR_ID As String) As DORVODOR_Servers_Row
        Get
            For Each oRow As DORVODOR_Servers_Row In InnerList
                ' Both IDs are upper-cased before comparing. The first match wins if IDs repeat.
                If oRow.DORVODOR_ID.ToUpper = DORVODOR_ID.ToUpper Then
                    Return oRow
                End If
            Next
            ' Never Nothing. An empty DORVODOR_ID on the result means no row matched.
            Return (New DORVODOR_Servers_Row)
        End Get
    End Property
#End Region
#Region "Clear/Add more here"
    Public Sub ClearAll()
        InnerList.Clear()
    End Sub
#End Region

#End Region

End Class
<Serializable()> _
Public Class DORVODOR_Servers_Row
    Implements System.Runtime.Serialization.ISerializable
    ''' <summary>
    ''' Starts at 1 for rows made with New(). The deserializing constructor resets it to 0 before
    ''' reading.
    ''' </summary>
    Private iObjectVersion As Integer = 1
#Region "Fields for Row Data"
    Private sDORVODOR_ID As String = ""
    Private sDisplay_Name As String = ""
    Private sDORVODOR_URL As String = ""
    Private sUserName As String = ""
    Private sUserPassword As String = ""
#End Region

#Region "Implements ISerialization"
    'Required for IBOSerialization
    Private Sub NewHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                          ByVal ctx As System.Runtime.Serialization.StreamingContext)

    End Sub
    Private Sub GetObjectDataHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                    ByVal ctx As System.Runtime.Serialization.StreamingContext)

    End Sub
    'Modified for IBOSerialization
    Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                      ByVal ctx As System.Runtime.Serialization.StreamingContext)
        ' Tell the Serialization Handler that a New() is ocurring
        '  By setting the version of the object to 0
        iObjectVersion = 0

        ' Get an enumerator of this data stream
        Dim sie As System.Runtime.Serialization.SerializationInfoEnumerator
        ' Only entries that are present are read, so a stream lacking a name keeps that field's ""
        ' default.
        sie = si.GetEnumerator

        While sie.MoveNext
            ' Each Case string must equal the name used in GetObjectData, including sUserName and
            ' sUserPassword, which are written and read like every other field here.
            Select Case sie.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sDORVODOR_ID"
                    sDORVODOR_ID = si.GetString("sDORVODOR_ID")
                Case "sDisplay_Name"
                    sDisplay_Name = si.GetString("sDisplay_Name")
                Case "sDORVODOR_URL"
                    sDORVODOR_URL = si.GetString("sDORVODOR_URL")
                Case "sUserName"
                    sUserName = si.GetString("sUserName")
                Case "sUserPassword"
                    sUserPassword = si.GetString("sUserPassword")
            End Select
        End While

        ' Call User
        NewHelper(si, ctx)
    End Sub
    'No modification required for this method
    Public Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                         ByVal ctx As System.Runtime.Serialization.StreamingContext) _
                                         Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' GetObjectData() with no specific version
        With si
            ' Each value is stored under its own field name, and the reader depends on those exact
            ' names.
            .AddValue("iObjectVersion", iObjectVersion)
            .AddValue("sDORVODOR_ID", sDORVODOR_ID)
            .AddValue("sDisplay_Name", sDisplay_Name)
            .AddValue("sDORVODOR_URL", sDORVODOR_URL)
            .AddValue("sUserName", sUserName)
            .AddValue("sUserPassword", sUserPassword)

        End With
        ' Call User
        GetObjectDataHelper(si, ctx)
    End Sub
#End Region

    Public Sub New()
        ' Called to create a New object (set version to 1)
    End Sub
#Region "Properties"
    ''' <summary>
    ''' DORVODOR_Servers.Item compares this value case-insensitively.
    ''' </summary>
    Public Property DORVODOR_ID() As String
        Get
            Return sDORVODOR_ID
        End Get
        Set(ByVal Value As String)
            sDORVODOR_ID = Value
        End Set
    End Property
    Public Property Display_Name() As String
        Get
            Return sDisplay_Name
        End Get
        Set(ByVal Value As String)
            sDisplay_Name = Value
        End Set
    End Property
    Public Property DORVODOR_URL() As String
        Get
            Return sDORVODOR_URL
        End Get
        Set(ByVal Value As String)
            sDORVODOR_URL = Value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return sUserName
        End Get
        Set(ByVal Value As String)
            sUserName = Value
        End Set
    End Property
    Public Property UserPassword() As String
        Get
            Return sUserPassword
        End Get
        Set(ByVal Value As String)
            sUserPassword = Value
        End Set
    End Property
    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property
    ''' <summary>
    ''' Falls back to Display_Name, which is "" on the blank row returned by a missed lookup.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Display_Name
    End Function
#End Region

End Class
<Serializable()> _
Public Class DORVODOR_FileInfo
    Implements System.Runtime.Serialization.ISerializable
    ''' <summary>
    ''' The string fields below have no initializer, so they are Nothing, and the size is 0, until
    ''' FullPath is set or the object is deserialized.
    ''' </summary>
    Private iObjectVersion As Integer = 1
    Private sFullPath As String
    Private sFileName As String
    Private sFileHash As String
    Private lFileSize As Long
#Region "Implements ISerialization"
    'Required for IBOSerialization
    Private Sub NewHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                          ByVal ctx As System.Runtime.Serialization.StreamingContext)

    End Sub
    Private Sub GetObjectDataHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                    ByVal ctx As System.Runtime.Serialization.StreamingContext)

    End Sub
    'Modified for IBOSerialization
    Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                      ByVal ctx As System.Runtime.Serialization.StreamingContext)
        ' Tell the Serialization Handler that a New() is ocurring
        '  By setting the version of the object to 0
        iObjectVersion = 0

        ' Get an enumerator of this data stream
        Dim sie As System.Runtime.Serialization.SerializationInfoEnumerator
        ' Absent entries leave their field as Nothing or 0, because only the entries present are
        ' visited.
        sie = si.GetEnumerator

        While sie.MoveNext
            Select Case sie.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sFullPath"
                    sFullPath = si.GetString("sFullPath")
                Case "sFileName"
                    sFileName = si.GetString("sFileName")
                Case "sFileHash"
                    sFileHash = si.GetString("sFileHash")
                Case "lFileSize"
                    ' lFileSize is read with GetInt64, matching the Long written in GetObjectData.
                    ' Changing the field's type means changing both sides.
                    lFileSize = si.GetInt64("lFileSize")
            End Select
        End While

        ' Call User
        NewHelper(si, ctx)
    End Sub
    'No modification required for this method
    Public Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                         ByVal ctx As System.Runtime.Serialization.StreamingContext) _
                                         Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' GetObjectData() with no specific version
        With si
            .AddValue("iObjectVersion", iObjectVersion)
            .AddValue("sFullPath", sFullPath)
            .AddValue("sFileName", sFileName)
            .AddValue("sFileHash", sFileHash)
            ' Each field is written under its own name, including the Long size, which the reader
            ' expects as Int64.
            .AddValue("lFileSize", lFileSize)
        End With
        ' Call User
        GetObjectDataHelper(si, ctx)
    End Sub
#End Region

    Public Sub New()
        ' Called to create a New object (set version to 1)
    End Sub

    ''' <summary>
    ''' Turns each byte into its decimal text, separated by spaces. For example, bytes {10, 255, 0}
    ''' become "10 255 0". No hex and no zero padding are used.
    ''' </summary>
    Private Function ByteHashToString(ByVal bytHash() As Byte) As String
        Dim sb As System.Text.StringBuilder
        Try
            ' The capacity is only a starting size. The builder grows as needed, since each byte
            ' adds up to four characters.
            sb = New System.Text.StringBuilder(bytHash.Length)
            For Each b As Byte In bytHash
                sb.Append(b.ToString & " ")
            Next
            ' Trim removes the trailing space left after the last byte.
            Return sb.ToString.Trim
        Finally
            sb = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the SHA-1 of the file's contents in ByteHashToString form. There is no Catch, so
    ''' open or read errors reach the caller after the Finally block has run.
    ''' </summary>
    Private Function GetFileHash(ByVal vstrFileInfo As String) As String
        Dim fs As System.IO.Stream = Nothing
        Dim sha As System.Security.Cryptography.SHA1Managed = Nothing
        Try
            '  Setup the streams
            sha = New System.Security.Cryptography.SHA1Managed
            ' Read in the file
            fs = System.IO.File.Open(vstrFileInfo, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            ' SHA-1 yields 20 bytes, so the result is 20 space-separated decimal numbers, each
            ' from 0 to 255.
            Return ByteHashToString(sha.ComputeHash(fs))
        Finally
            ' When finished then clean up 
            If Not fs Is Nothing Then
                fs.Close()
            End If
            fs = Nothing
            If Not sha Is Nothing Then
                ' Clear releases the hash object's resources whether the hashing succeeded or
                ' threw.
                sha.Clear()
            End If
            sha = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads the size through FileInfo.Length, which throws FileNotFoundException if the path does
    ''' not exist.
    ''' </summary>
    Private Function GetFileSize(ByVal vstrFileInfo As String) As Long
        Dim f As New System.IO.FileInfo(vstrFileInfo)
        Dim lSize As Long = f.Length
        f = Nothing
        Return lSize
    End Function

#Region "Properties"
    ''' <summary>
    ''' Setting this property is the only way to fill FileName, FileSize and FileHash outside of
    ''' deserialization.
    ''' </summary>
    Public Property FullPath() As String
        Get
            Return sFullPath
        End Get
        Set(ByVal Value As String)
            ' File.Exists also returns False for Nothing, an empty or invalid path, or a file the
            ' caller cannot see. Every field is then reset, so no values from an earlier file
            ' remain.
            If Not System.IO.File.Exists(Value) Then
                sFullPath = ""
                sFileName = ""
                sFileHash = ""
                lFileSize = 0
                Exit Property
            End If
            'NOTE: The file existence must be checked prior to setting this property. The DCP might have
            '      remove the file prior to this class being called to populate it.
            sFullPath = Value
            ' Name and Length come from the same FileInfo object, so they describe the file as it
            ' is at this moment.
            Dim f As New System.IO.FileInfo(sFullPath)
            ' Populate the File Name
            sFileName = f.Name
            lFileSize = f.Length
            ' Reads the whole file on every assignment. If the open fails here, the exception
            ' propagates with the path, name and size already updated but the hash still from
            ' before.
            sFileHash = GetFileHash(sFullPath)
            f = Nothing
        End Set
    End Property
    ''' <summary>
    ''' Read-only. The value changes only through the FullPath setter or deserialization.
    ''' </summary>
    Public ReadOnly Property FileName() As String
        Get
            Return sFileName
        End Get
    End Property
    Public ReadOnly Property FileHash() As String
        Get
            Return sFileHash
        End Get
    End Property
    Public ReadOnly Property FileSize() As Long
        Get
            Return lFileSize
        End Get
    End Property
    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property
    ''' <summary>
    ''' Returns FileName, which is Nothing before FullPath has been set and "" after a path that did
    ''' not exist.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return FileName
    End Function
#End Region


End Class
