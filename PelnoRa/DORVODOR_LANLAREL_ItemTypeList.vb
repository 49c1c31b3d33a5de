' Holds item types with one-based positional access, case-insensitive lookups by ID or display
' name, and a separate set of lookup lists carried alongside.
Option Strict On
<Serializable()> _
Public Class DORVODOR_LANLAREL_ItemTypeList
    Inherits System.Collections.ReadOnlyCollectionBase

    ''' <summary>
    ''' Separate from the item types: Add, Remove and ClearAll never touch it.
    ''' </summary>
    Public LookupLists As New DORVODOR_LANLAREL_ListList

    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_ItemType)
        InnerList.Add(oRow)
    End Sub

    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_ItemType)
        InnerList.Remove(oRow)
    End Sub

    Public Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub

    ''' <summary>
    ''' One-based: Row(1) reads InnerList element 0.
    ''' </summary>
    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_ItemType
        Get
            Return CType(InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_ItemType)
        End Get
    End Property

    ''' <summary>
    ''' Returns the one-based position that Row accepts, or -1 when nothing matches; with IDs "a"
    ''' and "B" stored in that order, asking for "b" returns 2.
    ''' </summary>
    Public ReadOnly Property RowIndexByID(ByVal sID As String) As Integer
        Get
            Dim i As Integer
            For i = 1 To Count
                If Row(i).ID.ToUpper = sID.ToUpper Then
                    Return i
                End If
            Next
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Same scan by display name; if names repeat, the first match wins.
    ''' </summary>
    Public ReadOnly Property RowIndexByDisplayName(ByVal sDisplayName As String) As Integer
        Get
            Dim i As Integer
            For i = 1 To Count
                If Row(i).DisplayName.ToUpper = sDisplayName.ToUpper Then
                    Return i
                End If
            Next
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' With no match it returns a new empty ItemType rather than Nothing.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sID As String) As DORVODOR_LANLAREL_ItemType
        Get
            Dim oRow As DORVODOR_LANLAREL_ItemType
            For Each oRow In InnerList
                If oRow.ID.ToUpper = sID.ToUpper Then
                    Return oRow
                End If
            Next
            Return New DORVODOR_LANLAREL_ItemType
        End Get
    End Property

    Public Sub ClearAll()
        InnerList.Clear()
    End Sub
End Class
