' Holds item info rows in an ordered list that outside code changes only through Add, Remove and
' ClearAll, and finds rows by one-based position or by case-insensitive ID.
Option Strict On
<Serializable()> _
Public Class DORVODOR_LANLAREL_ItemList
    Inherits System.Collections.ReadOnlyCollectionBase

    ''' <summary>
    ''' Kept apart from the stored rows: it is never in InnerList, so Count, Row and Item never see
    ''' it.
    ''' </summary>
    Private oCurrentVersion As New DORVODOR_LANLAREL_ItemInfo
    '  Current Working Version of the Class

    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_ItemInfo)
        InnerList.Add(oRow)
    End Sub

    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_ItemInfo)
        InnerList.Remove(oRow)
    End Sub

    Public Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub

    ''' <summary>
    ''' One-based: Row(1) reads InnerList element 0, and Row(0) asks for element -1 and throws.
    ''' </summary>
    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_ItemInfo
        Get
            Return CType(InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_ItemInfo)
        End Get
    End Property

    ''' <summary>
    ''' Compares upper-cased IDs, so "ab1" finds a row with ID "AB1"; with no match it returns a new
    ''' ItemInfo rather than Nothing, so callers never get Nothing back and must check the returned
    ''' row's fields to spot a miss.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sItemID As String) As DORVODOR_LANLAREL_ItemInfo
        Get
            Dim oRow As DORVODOR_LANLAREL_ItemInfo
            For Each oRow In InnerList
                If oRow.ID.ToUpper = sItemID.ToUpper Then
                    Return oRow
                End If
            Next
            Return New DORVODOR_LANLAREL_ItemInfo
        End Get
    End Property

    Public Sub ClearAll()
        InnerList.Clear()
    End Sub

    Public Property CurrentVersion() As DORVODOR_LANLAREL_ItemInfo
        Get
            Return oCurrentVersion
        End Get
        Set(ByVal Value As DORVODOR_LANLAREL_ItemInfo)
            oCurrentVersion = Value
        End Set
    End Property
End Class
