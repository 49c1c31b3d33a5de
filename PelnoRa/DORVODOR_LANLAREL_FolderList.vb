' Holds DORVODOR_LANLAREL_FolderList_Row objects and lets callers test for or fetch a row by ID
' without regard to case. The default member is the Boolean Contains, so list("x") answers whether
' a row exists rather than returning one.
Option Strict On
Option Explicit On 

<Serializable()> Public Class DORVODOR_LANLAREL_FolderList
    Inherits System.Collections.ReadOnlyCollectionBase

    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_FolderList_Row)
        InnerList.Add(oRow)
    End Sub

    ''' <summary>
    ''' Uses the same upper-cased comparison as Item, so Contains(s) is True exactly when Item(s)
    ''' finds a real row rather than a new empty one.
    ''' </summary>
    Default Public ReadOnly Property Contains(ByVal sFolderID As String) As Boolean
        Get
            Dim t As DORVODOR_LANLAREL_FolderList_Row
            For Each t In InnerList
                If t.ID.ToUpper = sFolderID.ToUpper Then Return True
            Next
            Return False
        End Get
    End Property

    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_FolderList_Row)
        InnerList.Remove(oRow)
    End Sub

    ''' <summary>
    ''' Zero-based, whereas Row is one-based.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub

    Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_FolderList_Row
        Get
            Return CType(InnerList(iIndex - 1), DORVODOR_LANLAREL_FolderList_Row)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first match. On a miss it returns a new empty row rather than Nothing, so check
    ''' Contains first when a miss matters.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sFolderID As String) As DORVODOR_LANLAREL_FolderList_Row
        Get
            Dim t As DORVODOR_LANLAREL_FolderList_Row
            For Each t In InnerList
                If t.ID.ToUpper = sFolderID.ToUpper Then Return t
            Next
            Return New DORVODOR_LANLAREL_FolderList_Row()
        End Get
    End Property

    Public Sub ClearAll()
        InnerList.Clear()
    End Sub

End Class
