''' <summary>
''' Holds List objects in the InnerList of ReadOnlyCollectionBase and finds them by ID. The default
''' property Contains and Item both upper-case the two IDs they compare and stop at the first match.
''' Item returns a new blank List on a miss. Row counts from 1, while Remove by index counts from 0.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_ListList : Inherits System.Collections.ReadOnlyCollectionBase

    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_List)
        InnerList.Add(oRow)
    End Sub
    ''' <summary>
    ''' Default property, so lists("abc") returns a Boolean. The argument must not be Nothing.
    ''' </summary>
    Default Public ReadOnly Property Contains(ByVal sID As String) As Boolean
        Get
            Dim Row As DORVODOR_LANLAREL_List
            For Each Row In InnerList
                If Row.ID.ToUpper = sID.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    Public Overloads Sub Remove(ByVal oRow As DORVODOR_LANLAREL_List)
        InnerList.Remove(oRow)
    End Sub
    Public Overloads Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub
    ''' <summary>
    ''' Row(1) is InnerList(0); Row(0) throws.
    ''' </summary>
    Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_List
        Get
            Return CType(InnerList(iIndex - 1), DORVODOR_LANLAREL_List)
        End Get
    End Property
    ''' <summary>
    ''' A miss returns a new List with ID "" and no items, and that List is not added to the
    ''' collection.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sID As String) As DORVODOR_LANLAREL_List
        Get
            Dim oReturnRow As DORVODOR_LANLAREL_List
            Dim Row As DORVODOR_LANLAREL_List
            For Each Row In InnerList
                If Row.ID.ToUpper = sID.ToUpper Then
                    oReturnRow = Row
                    Return oReturnRow
                End If
            Next

            Return New DORVODOR_LANLAREL_List
        End Get
    End Property
    Public Sub ClearAll()
        InnerList.Clear()
    End Sub

End Class
