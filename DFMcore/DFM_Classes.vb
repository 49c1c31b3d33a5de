' Supplies keyed list wrappers around a VB Collection, display helpers whose ToString yields the
' text to show, a serializable settings object, a DataTable adapter for folder rows, and an
' abstract design-record base. DFM_List, DFM_ListDesign and DFM_ListString each keep one private
' Collection. Each adds items under a key, reads them back by 1-based position or by key, tests
' membership by scanning, and empties itself by repeatedly removing the first entry.
' DFM_CoreSettings normalises values in its setters, and its ClearAll and SetObject both route
' values through those setters, so the same limits hold after a reset or a copy.
' DFM_ListParentFolders builds one folder row from its DataTable on each read instead of caching
' converted rows.
Imports System
''' <summary>
''' Holds DFM_ListItem objects in a VB Collection keyed by each item's ID, so lookup works either by
''' 1-based position or by ID, and iteration follows insertion order.
''' </summary>
Public Class DFM_List
    ''' <summary>
    ''' Exposing GetEnumerator lets For Each walk the stored items without the class implementing
    ''' IEnumerable.
    ''' </summary>
    Function GetEnumerator() As System.Collections.IEnumerator
        Return cRows.GetEnumerator
    End Function

    ''' <summary>
    ''' Collection keys must be unique, and a VB Collection compares keys without regard to case, so
    ''' IDs that differ only in case clash.
    ''' </summary>
    Private cRows As New Collection

    ''' <summary>
    ''' Adding an item whose ID is already a key makes Collection.Add throw; an existing entry is
    ''' never replaced.
    ''' </summary>
    Sub Add(ByVal oListItem As DFM_ListItem)
        cRows.Add(oListItem, oListItem.ID)
    End Sub

    ''' <summary>
    ''' Builds the DFM_ListItem here and stores it under sID, with the same duplicate-key rule as
    ''' the other Add.
    ''' </summary>
    Sub Add(ByVal sDisplayName As String, ByVal sID As String)
        Dim oNew As New DFM_ListItem
        oNew.DisplayName = sDisplayName
        oNew.ID = sID
        cRows.Add(oNew, oNew.ID)
    End Sub

    ''' <summary>
    ''' Removing an ID that is not a key makes Collection.Remove throw, so call Contains first when
    ''' unsure.
    ''' </summary>
    Sub Remove(ByVal sID As String)
        cRows.Remove(sID)
    End Sub

    ''' <summary>
    ''' Scans the items in order and compares IDs with =, returning at the first match; cost grows
    ''' with the length of the list.
    ''' </summary>
    Function Contains(ByVal sID As String) As Boolean
        Dim oRow As DFM_ListItem

        For Each oRow In cRows
            If oRow.ID = sID Then
                Contains = True
                Exit Function
            End If
        Next

        Contains = False
    End Function

    ReadOnly Property Count() As Integer
        Get
            Count = cRows.Count
        End Get
    End Property

    ''' <summary>
    ''' Default property, so list(1) returns the first item; positions start at 1, as in a VB
    ''' Collection, and 0 or anything above Count throws.
    ''' </summary>
    Default ReadOnly Property Row(ByVal iIndex As Integer) As DFM_ListItem
        Get
            Row = cRows.Item(iIndex)
        End Get
    End Property

    ''' <summary>
    ''' Looks the item up by its Collection key and throws if no item has that ID.
    ''' </summary>
    ReadOnly Property Item(ByVal sID As String) As DFM_ListItem
        Get
            Item = cRows.Item(sID)
        End Get
    End Property

    ''' <summary>
    ''' The loop bound is read once and each pass removes position 1, so after Count passes the list
    ''' is empty; removing by a rising index would skip items as the rest shift down.
    ''' </summary>
    Sub ClearAll()
        Dim i As Integer
        For i = 1 To cRows.Count
            cRows.Remove(1)
        Next
    End Sub

End Class

''' <summary>
''' Same keyed-collection pattern as DFM_List, but stores DFM_TablesDocumentsRow objects keyed by
''' Design_ID.
''' </summary>
Public Class DFM_ListDesign
    Function GetEnumerator() As System.Collections.IEnumerator
        Return cRows.GetEnumerator
    End Function

    Private cRows As New Collection

    ''' <summary>
    ''' A second row with the same Design_ID makes Collection.Add throw.
    ''' </summary>
    Sub Add(ByVal oRow As DFM_TablesDocumentsRow)
        cRows.Add(oRow, oRow.Design_ID)
    End Sub

    Sub Remove(ByVal sDesignID As String)
        cRows.Remove(sDesignID)
    End Sub

    ''' <summary>
    ''' This default property returns a Boolean, so list("X") tests membership rather than fetching
    ''' a row; use Item to fetch one.
    ''' </summary>
    Default ReadOnly Property ContainsID(ByVal sDesignID As String) As Boolean
        Get
            Dim oDesign As DFM_TablesDocumentsRow

            ContainsID = False
            ' Compares upper-cased IDs, so "ab1" matches a stored "AB1"; the loop runs to the end
            ' even after a match.
            For Each oDesign In cRows
                If oDesign.Design_ID.ToUpper = sDesignID.ToUpper Then
                    ContainsID = True
                End If
            Next
        End Get
    End Property

    ReadOnly Property Count() As Integer
        Get
            Count = cRows.Count
        End Get
    End Property

    ''' <summary>
    ''' Position is 1-based, as in Collection.Item.
    ''' </summary>
    ReadOnly Property Row(ByVal iIndex As Integer) As DFM_TablesDocumentsRow
        Get
            Row = cRows.Item(iIndex)
        End Get
    End Property

    ReadOnly Property Item(ByVal sDesignID As String) As DFM_TablesDocumentsRow
        Get
            Item = cRows.Item(sDesignID)
        End Get
    End Property

    ''' <summary>
    ''' Empties the list by removing position 1 Count times, as DFM_List.ClearAll does.
    ''' </summary>
    Sub ClearAll()
        Dim i As Integer
        For i = 1 To cRows.Count
            cRows.Remove(1)
        Next
    End Sub
End Class

''' <summary>
''' Pairs a display name with an ID; ToString returns the display name, so anything that shows
''' objects through ToString shows the name, and both fields start as empty strings.
''' </summary>
Public Class DFM_ListItem
    Private sDisplayName As String = ""
    Private sID As String = ""

    Public Overrides Function ToString() As String
        Return sDisplayName
    End Function

    Property DisplayName() As String
        Get
            Return sDisplayName
        End Get
        Set(ByVal Value As String)
            sDisplayName = Value
        End Set
    End Property

    Property ID() As String
        Get
            Return sID
        End Get
        Set(ByVal Value As String)
            sID = Value
        End Set
    End Property
End Class

''' <summary>
''' Wraps any object with fixed display text: ToString returns the text given to the constructor,
''' and GetObject hands back the wrapped object unchanged.
''' </summary>
Public Class DFM_SmartItem
    Private mstrToString As String
    Private mobjObject As Object

    Public Sub New(ByVal vObject As Object, ByVal vToString As String)
        mobjObject = vObject
        mstrToString = vToString
    End Sub

    ReadOnly Property GetObject() As Object
        Get
            GetObject = mobjObject
        End Get
    End Property

    Public Overrides Function ToString() As String
        ToString = mstrToString
    End Function
End Class

''' <summary>
''' Serializable holder for connection, user and transport settings; several setters normalise their
''' input, so a value read back can differ from the one written.
''' </summary>
<Serializable()> Public Class DFM_CoreSettings

#Region " DesignSpacePath "

    Private sDesignSpacePath As String = ""

    Property DesignSpacePath() As String
        Get
            Return sDesignSpacePath
        End Get
        Set(ByVal Value As String)
            ' Strips one trailing backslash, so "C:\Work\" is stored as "C:\Work", while a path
            ' ending in two backslashes keeps one. Value must not be Nothing, since EndsWith is
            ' called on it.
            If Value.EndsWith("\") Then
                sDesignSpacePath = Value.Substring(0, Value.Length - 1)
            Else
                sDesignSpacePath = Value
            End If
        End Set
    End Property

#End Region

#Region " DORVODOR Server Info "

    Public DORVODOR_Servers As New PelnoRa.DORVODOR_Servers
    Private sDORVODOR_Display_Name As String
    Private sDORVODOR_URL As String
    Private sLANLAREL_ID As String
    Private sLANLAREL_Display_Name As String

    Property DORVODOR_Display_Name() As String
        Get
            Return sDORVODOR_Display_Name
        End Get
        Set(ByVal Value As String)
            sDORVODOR_Display_Name = Value
        End Set
    End Property


    Property DORVODOR_URL() As String
        Get
            Return sDORVODOR_URL
        End Get
        Set(ByVal Value As String)
            sDORVODOR_URL = Value
        End Set
    End Property


    Property LANLAREL_ID() As String
        Get
            Return sLANLAREL_ID
        End Get
        Set(ByVal Value As String)
            sLANLAREL_ID = Value
        End Set
    End Property


    Property LANLAREL_Display_Name() As String
        Get
            Return sLANLAREL_Display_Name
        End Get
        Set(ByVal Value As String)
            sLANLAREL_Display_Name = Value
        End Set
    End Property


#End Region

#Region " User Info "

    ''' <summary>
    ''' Read from the running environment on each call and held in no field, so these two values are
    ''' never part of the saved settings.
    ''' </summary>
    ReadOnly Property MachineName() As String
        Get
            Return System.Environment.MachineName
        End Get
    End Property

    ReadOnly Property NetworkUserName() As String
        Get
            Return System.Environment.UserName
        End Get
    End Property

    Private sUserName As String = ""
    Private sUserPassword As String = ""

    Property UserName() As String
        Get
            Return sUserName
        End Get
        Set(ByVal Value As String)
            sUserName = Value
        End Set
    End Property

    Property UserPassword() As String
        Get
            Return sUserPassword
        End Get
        Set(ByVal Value As String)
            sUserPassword = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new DORVODOR_UserInfo on every read, copying machine and network names from the
    ''' environment and trimming the user name and password, so " bob " is sent as "bob".
    ''' </summary>
    ReadOnly Property oUser() As PelnoRa.DORVODOR_UserInfo
        Get
            Dim oUserInfo As New PelnoRa.DORVODOR_UserInfo
            oUserInfo.MachineName = Me.MachineName
            oUserInfo.NetworkUserName = Me.NetworkUserName
            oUserInfo.UserName = Me.UserName.Trim()
            oUserInfo.UserPassword = Me.UserPassword.Trim()
            Return oUserInfo
        End Get
    End Property

#End Region

#Region " Web Service Settings "
    ''' <summary>
    ''' Defaults to 60000; the setter never stores a value below 10000.
    ''' </summary>
    Private iTimeout As Integer = 60000

    Property Timeout() As Integer
        Get
            Return iTimeout
        End Get
        Set(ByVal Value As Integer)
            ' 0 restores the 60000 default; any other value below 10000, negatives included, is
            ' raised to 10000. So 5000 becomes 10000, 0 becomes 60000, and 90000 stays 90000.
            If Value = 0 Then
                iTimeout = 60000
            ElseIf Value < 10000 Then
                iTimeout = 10000
            Else
                iTimeout = Value
            End If
        End Set
    End Property

    Private iPacketSize As Integer = 50000

    Property PacketSize() As Integer
        Get
            Return iPacketSize
        End Get
        Set(ByVal Value As Integer)
            ' Same scheme as Timeout, with a 50000 default and a 5000 floor: 0 becomes 50000, 3000
            ' becomes 5000, and 80000 stays 80000.
            If Value = 0 Then
                iPacketSize = 50000
            ElseIf Value < 5000 Then
                iPacketSize = 5000
            Else
                iPacketSize = Value
            End If
        End Set
    End Property

    Private sTransportFormat As String = "BINARY"

    Property TransportFormat() As String
        Get
            Return sTransportFormat
        End Get
        Set(ByVal Value As String)
            ' Only "SOAP", in any case, is kept, and it is stored upper-case; every other value,
            ' including an empty string, becomes "BINARY". Value must not be Nothing, since
            ' ToUpper is called on it.
            If Value.ToUpper = "SOAP" Then
                sTransportFormat = "SOAP"
            Else
                sTransportFormat = "BINARY"
            End If
        End Set
    End Property

    Private oProxySettings As New PelnoRa.DORVODOR_ProxySettings()

    Property ProxySettings() As PelnoRa.DORVODOR_ProxySettings
        Get
            Return oProxySettings
        End Get
        Set(ByVal Value As PelnoRa.DORVODOR_ProxySettings)
            oProxySettings = Value
        End Set
    End Property

#End Region

#Region " XML Version "

    Private sXMLVersion As String = ""
    Property XMLVersion() As String
        Get
            Return sXMLVersion
        End Get
        Set(ByVal Value As String)
            sXMLVersion = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Resets every field through its setter and empties the server list and proxy settings objects
    ''' in place rather than replacing them.
    ''' </summary>
    Public Sub ClearAll()
        Me.DORVODOR_Servers.ClearAll()
        Me.DesignSpacePath = ""
        Me.UserName = ""
        Me.UserPassword = ""
        Me.DORVODOR_Display_Name = ""
        Me.DORVODOR_URL = ""
        Me.LANLAREL_ID = ""
        Me.LANLAREL_Display_Name = ""
        Me.Timeout = 60000
        Me.PacketSize = 50000
        Me.TransportFormat = "BINARY"
        Me.ProxySettings.ClearAll()
        Me.XMLVersion = ""
    End Sub

    ''' <summary>
    ''' Clears first, then copies each value through its setter, so path trimming and the Timeout
    ''' and PacketSize floors also apply to copied values. DORVODOR_Servers and ProxySettings are
    ''' assigned from the source as they are, not rebuilt field by field.
    ''' </summary>
    Friend Sub SetObject(ByVal oCoreSettings As DFM_CoreSettings)
        ' Copying onto itself would clear the source before reading it, so a self-copy does
        ' nothing.
        If oCoreSettings Is Me Then Exit Sub
        ' Fresh objects are put in place first, so the ClearAll call below empties these new
        ' objects rather than the server list and proxy settings held until now.
        Me.DORVODOR_Servers = New PelnoRa.DORVODOR_Servers
        Me.ProxySettings = New PelnoRa.DORVODOR_ProxySettings()
        Me.ClearAll()
        Me.DORVODOR_Servers = oCoreSettings.DORVODOR_Servers
        Me.DesignSpacePath = oCoreSettings.DesignSpacePath
        Me.UserName = oCoreSettings.UserName
        Me.UserPassword = oCoreSettings.UserPassword
        Me.DORVODOR_Display_Name = oCoreSettings.DORVODOR_Display_Name
        Me.DORVODOR_URL = oCoreSettings.DORVODOR_URL
        Me.LANLAREL_ID = oCoreSettings.LANLAREL_ID
        Me.LANLAREL_Display_Name = oCoreSettings.LANLAREL_Display_Name
        Me.Timeout = oCoreSettings.Timeout
        Me.PacketSize = oCoreSettings.PacketSize
        Me.TransportFormat = oCoreSettings.TransportFormat
        Me.ProxySettings = oCoreSettings.ProxySettings
        Me.XMLVersion = oCoreSettings.XMLVersion
    End Sub
End Class

''' <summary>
''' Reads parent-folder rows from a DataTable and turns each one into a DORVODOR_FolderStructure_Row
''' when it is asked for.
''' </summary>
Public Class DFM_ListParentFolders
    Private dtDataTable As New DataTable
    Friend Property DataTable() As DataTable
        Get
            Return dtDataTable
        End Get
        Set(ByVal Value As DataTable)
            dtDataTable = Value
        End Set
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            ' A table set to Nothing counts as empty here, though Row still needs a table.
            If IsNothing(dtDataTable) Then Return 0
            Return dtDataTable.Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' iIndex is 1-based, so Row(iIndex) reads DataTable row iIndex - 1. An index above Count
    ''' returns an empty DORVODOR_FolderStructure_Row instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As PelnoRa.DORVODOR_FolderStructure_Row
        Get
            ' Returned with its default field values when iIndex is above the row count.
            Dim oRow As New PelnoRa.DORVODOR_FolderStructure_Row
            If iIndex <= dtDataTable.Rows.Count Then
                Dim drRow As New PelnoRa.DORVODOR_FolderStructure_Row

                ' Each of the six fields is read by column name from the same DataTable row
                ' through GetStringFieldFromRow.
                drRow.ChildFolderDisplayName = DFM_Core.Functions.Database.GetStringFieldFromRow(dtDataTable.Rows(iIndex - 1), "ChildFolderDisplayName")
                drRow.ChildFolderID = DFM_Core.Functions.Database.GetStringFieldFromRow(dtDataTable.Rows(iIndex - 1), "ChildFolderID")
                drRow.FolderDisplayName = DFM_Core.Functions.Database.GetStringFieldFromRow(dtDataTable.Rows(iIndex - 1), "FolderDisplayName")
                drRow.FolderID = DFM_Core.Functions.Database.GetStringFieldFromRow(dtDataTable.Rows(iIndex - 1), "FolderID")
                drRow.ParentFolderDisplayName = DFM_Core.Functions.Database.GetStringFieldFromRow(dtDataTable.Rows(iIndex - 1), "ParentFolderDisplayName")
                drRow.ParentFolderId = DFM_Core.Functions.Database.GetStringFieldFromRow(dtDataTable.Rows(iIndex - 1), "ParentFolderId")

                oRow = drRow
            End If
            Return oRow
        End Get
    End Property

End Class

''' <summary>
''' Wraps a DataRow so it can be listed by one of its columns; Row must be set before ToString is
''' called.
''' </summary>
Public Class DFM_ListDataRow
    Private rowRow As DataRow

    Property Row() As DataRow
        Get
            Return rowRow
        End Get
        Set(ByVal Value As DataRow)
            rowRow = Value
        End Set
    End Property

    Private iToStringIndex As Integer = 0

    Property ToStringIndex() As Integer
        Get
            Return iToStringIndex
        End Get
        Set(ByVal Value As Integer)
            iToStringIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the column at ToStringIndex, which defaults to 0; setting it to 2 shows the third
    ''' column.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return rowRow.Item(iToStringIndex).ToString()
    End Function
End Class

''' <summary>
''' Keyed collection of strings in which each string is its own key, giving a set-like list in
''' insertion order.
''' </summary>
Public Class DFM_ListString
    Function GetEnumerator() As System.Collections.IEnumerator
        Return cRows.GetEnumerator
    End Function

    Private cRows As New Collection

    ''' <summary>
    ''' Because the string is also the key, adding the same string twice throws, and so does adding
    ''' one that differs only in case, since Collection keys ignore case.
    ''' </summary>
    Sub Add(ByVal sListItem As String)
        cRows.Add(sListItem, sListItem)
    End Sub

    Sub Remove(ByVal sListItem As String)
        cRows.Remove(sListItem)
    End Sub

    ''' <summary>
    ''' Upper-cases both sides, so Contains("abc") is True when "ABC" is stored.
    ''' </summary>
    Function Contains(ByVal sListItem As String) As Boolean
        Dim oRow As String

        For Each oRow In cRows
            If oRow.ToUpper = sListItem.ToUpper Then
                Contains = True
                Exit Function
            End If
        Next

        Contains = False
    End Function

    ReadOnly Property Count() As Integer
        Get
            Count = cRows.Count
        End Get
    End Property

    ''' <summary>
    ''' Position is 1-based.
    ''' </summary>
    Default ReadOnly Property Row(ByVal iIndex As Integer) As String
        Get
            Row = cRows.Item(iIndex)
        End Get
    End Property

    ''' <summary>
    ''' Removes position 1 Count times, leaving the list empty.
    ''' </summary>
    Sub ClearAll()
        Dim i As Integer
        For i = 1 To cRows.Count
            cRows.Remove(1)
        Next
    End Sub

End Class

''' <summary>
''' Abstract base for a design record, with plain properties for identity, version chain, approval
''' and application details, and ToString returning Design_Name.
''' </summary>
Public MustInherit Class DFM_CoreTablesDesignsRow

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each row creates its own exception helper and constants object for derived classes to use.
    ''' </summary>
    Protected DFMex As New DFM_Exception
    Protected Constants As New DFM_Constants

    Overrides Function ToString() As String
        Return Design_Name
    End Function

    Private sDesignID As String = ""
    Private sDesignType As String = ""
    Private sDesignStatus As String = ""
    Private sUnderChangeStatus As String = ""
    Private bHasDiscussions As Boolean = False
    Private bHasLinks As Boolean = False
    Private bHasMarkup As Boolean = False

    Property Design_ID() As String
        Get
            Return sDesignID
        End Get
        Set(ByVal Value As String)
            sDesignID = Value
        End Set
    End Property

    Private sDesignName As String = ""
    Private sDesignNumber As String = ""
    Private sDesignRevision As String = ""
    Private sDesignVersion As String = ""
    Private sDesignSource As String = ""

    Property Design_Name() As String
        Get
            Return sDesignName
        End Get
        Set(ByVal Value As String)
            sDesignName = Value
        End Set
    End Property

    Property Design_Number() As String
        Get
            Return sDesignNumber
        End Get
        Set(ByVal Value As String)
            sDesignNumber = Value
        End Set
    End Property

    Property Design_Revision() As String
        Get
            Return sDesignRevision
        End Get
        Set(ByVal Value As String)
            sDesignRevision = Value
        End Set
    End Property

    Property Design_Version() As String
        Get
            Return sDesignVersion
        End Get
        Set(ByVal Value As String)
            sDesignVersion = Value
        End Set
    End Property

    Property Design_Source() As String
        Get
            Return sDesignSource
        End Get
        Set(ByVal Value As String)
            sDesignSource = Value
        End Set
    End Property

    Property Design_Type() As String
        Get
            Return sDesignType
        End Get
        Set(ByVal Value As String)
            sDesignType = Value
        End Set
    End Property

    Property Design_Status() As String
        Get
            Return sDesignStatus
        End Get
        Set(ByVal Value As String)
            sDesignStatus = Value
        End Set
    End Property

    Property HasDiscussions() As Boolean
        Get
            Return bHasDiscussions
        End Get
        Set(ByVal Value As Boolean)
            bHasDiscussions = Value
        End Set
    End Property

    Property HasLinks() As Boolean
        Get
            Return bHasLinks
        End Get
        Set(ByVal Value As Boolean)
            bHasLinks = Value
        End Set
    End Property

    Property HasMarkup() As Boolean
        Get
            Return bHasMarkup
        End Get
        Set(ByVal Value As Boolean)
            bHasMarkup = Value
        End Set
    End Property
    Property UnderChangeStatus() As String
        Get
            Return sUnderChangeStatus
        End Get
        Set(ByVal Value As String)
            sUnderChangeStatus = Value
        End Set
    End Property

    Private sPreviousVersionID As String = ""
    Private sPreviousVersionName As String = ""
    Private sNextVersionID As String = ""
    Private sSourceItemID As String = ""
    Private sRevisedBy As String = ""
    ''' <summary>
    ''' Date fields that are never set hold Date's default value, 1 January of year 1, rather than
    ''' Nothing.
    ''' </summary>
    Private dRevisedDate As Date
    Private sApprovedBy As String = ""
    Private dApprovedDate As Date

    Property Previous_Version_ID() As String
        Get
            Return sPreviousVersionID
        End Get
        Set(ByVal Value As String)
            sPreviousVersionID = Value
        End Set
    End Property

    Property Previous_Version_Name() As String
        Get
            Return sPreviousVersionName
        End Get
        Set(ByVal Value As String)
            sPreviousVersionName = Value
        End Set
    End Property

    Property Next_Version_ID() As String
        Get
            Return sNextVersionID
        End Get
        Set(ByVal Value As String)
            sNextVersionID = Value
        End Set
    End Property

    Property Source_Item_ID() As String
        Get
            Return sSourceItemID
        End Get
        Set(ByVal Value As String)
            sSourceItemID = Value
        End Set
    End Property

    Property Revised_By() As String
        Get
            Return sRevisedBy
        End Get
        Set(ByVal Value As String)
            sRevisedBy = Value
        End Set
    End Property

    Property Revised_Date() As Date
        Get
            Return dRevisedDate
        End Get
        Set(ByVal Value As Date)
            dRevisedDate = Value
        End Set
    End Property

    Property Approved_By() As String
        Get
            Return sApprovedBy
        End Get
        Set(ByVal Value As String)
            sApprovedBy = Value
        End Set
    End Property

    Property Approved_Date() As Date
        Get
            Return dApprovedDate
        End Get
        Set(ByVal Value As Date)
            dApprovedDate = Value
        End Set
    End Property

    Private sDesignContact As String = ""
    Private sDesignComments As String = ""
    Private sApplicationName As String = ""
    Private sApplicationVersion As String = ""
    Private sApplicationComments As String = ""
    Private dEstimatedCompletionDate As Date

    Property Design_Contact() As String
        Get
            Return sDesignContact
        End Get
        Set(ByVal Value As String)
            sDesignContact = Value
        End Set
    End Property

    Property Design_Comments() As String
        Get
            Return sDesignComments
        End Get
        Set(ByVal Value As String)
            sDesignComments = Value
        End Set
    End Property

    Property Application_Name() As String
        Get
            Return sApplicationName
        End Get
        Set(ByVal Value As String)
            sApplicationName = Value
        End Set
    End Property

    Property Application_Version() As String
        Get
            Return sApplicationVersion
        End Get
        Set(ByVal Value As String)
            sApplicationVersion = Value
        End Set
    End Property

    Property Application_Comments() As String
        Get
            Return sApplicationComments
        End Get
        Set(ByVal Value As String)
            sApplicationComments = Value
        End Set
    End Property

    Property Estimated_Completion_Date() As Date
        Get
            Return dEstimatedCompletionDate
        End Get
        Set(ByVal Value As Date)
            dEstimatedCompletionDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Created per row, so each design record starts with its own ParentInfo object.
    ''' </summary>
    Public ParentInfo As New PelnoRa.DORVODOR_ParentInfo

    Public sThumbnail_FileName As String = ""
    Property Thumbnail_FileName() As String
        Get
            Return sThumbnail_FileName
        End Get
        Set(ByVal Value As String)
            sThumbnail_FileName = Value
        End Set
    End Property

End Class
