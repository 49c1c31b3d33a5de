''' <summary>
''' A named list of ListItem entries that also carries its own descriptive fields: ID, ObjectID,
''' DisplayName, Description, DataText, Scope and a Readonly flag. Entries live in the InnerList of
''' ReadOnlyCollectionBase. The default indexer Row counts from 1, while Remove by index counts from
''' 0. Item finds the first entry whose DisplayValue matches when compared in upper case, or returns
''' a new blank ListItem. ToString shows DisplayName.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_List : Inherits System.Collections.ReadOnlyCollectionBase
    
    Private sDataText As String = ""
    Private sDescription As String = ""
    Private sDisplayName As String = ""
    Private sID As String = ""
    Private sObjectID As String = ""
    ''' <summary>
    ''' Only stored. Add, Remove and ClearAll never check it, so setting it does not block changes
    ''' to the list.
    ''' </summary>
    Private bReadonly As Boolean = False
    Private sScope As String = ""

    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_ListItem)
        InnerList.Add(oRow)
    End Sub
    Public Overloads Sub Remove(ByVal oRow As DORVODOR_LANLAREL_ListItem)
        InnerList.Remove(oRow)
    End Sub
    Public Overloads Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub
    ''' <summary>
    ''' Default property: list(1) is the first item and list(0) throws, while Remove(0) removes that
    ''' same first item.
    ''' </summary>
    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_ListItem
        Get
            Return CType(InnerList(iIndex - 1), DORVODOR_LANLAREL_ListItem)
        End Get
    End Property
    ''' <summary>
    ''' Both DisplayValue and the argument are upper-cased, so "Open" matches "OPEN". A miss returns
    ''' a new ListItem with DisplayValue "" that is not added to the list.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sDisplayValue As String) As DORVODOR_LANLAREL_ListItem
        Get
            Dim oReturnRow As DORVODOR_LANLAREL_ListItem
            Dim Row As DORVODOR_LANLAREL_ListItem
            For Each Row In InnerList
                If Row.DisplayValue.ToUpper = sDisplayValue.ToUpper Then
                    oReturnRow = Row
                    Return oReturnRow
                End If
            Next
            Return New DORVODOR_LANLAREL_ListItem
        End Get
    End Property
    Public Sub ClearAll()
        InnerList.Clear()
    End Sub

    Public Property DataText() As String
        Get
            DataText = sDataText
        End Get
        Set(ByVal Value As String)
            sDataText = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Description = sDescription
        End Get
        Set(ByVal Value As String)
            sDescription = Value
        End Set
    End Property
    Public Property DisplayName() As String
        Get
            DisplayName = sDisplayName
        End Get
        Set(ByVal Value As String)
            sDisplayName = Value
        End Set
    End Property
    Public Property ID() As String
        Get
            ID = sID
        End Get
        Set(ByVal Value As String)
            sID = Value
        End Set
    End Property
    Public Property ObjectID() As String
        Get
            ObjectID = sObjectID
        End Get
        Set(ByVal Value As String)
            sObjectID = Value
        End Set
    End Property
    ''' <summary>
    ''' The name is in brackets because Readonly is a Visual Basic keyword.
    ''' </summary>
    Public Property [Readonly]() As Boolean
        Get
            [Readonly] = bReadonly
        End Get
        Set(ByVal Value As Boolean)
            bReadonly = Value
        End Set
    End Property
    Public Property Scope() As String
        Get
            Scope = sScope
        End Get
        Set(ByVal Value As String)
            sScope = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns DisplayName alone, so two lists with the same DisplayName look alike when shown as
    ''' text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return sDisplayName
    End Function
End Class
