''' <summary>
''' Keeps LinkInfo rows in the InnerList of ReadOnlyCollectionBase, which callers can change only
''' through Add, Remove and ClearAll. ContainsID, ContainsObjectID, ContainsObjectType and Item scan
''' the rows in order. Each compares upper-cased values and stops at the first match. Row counts
''' from 1, while Remove by index counts from 0.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_LinkList : Inherits System.Collections.ReadOnlyCollectionBase

    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_LinkInfo)
        InnerList.Add(oRow)
    End Sub
    ''' <summary>
    ''' This is the default property, so list("abc") returns a Boolean rather than a row. The
    ''' argument, and each row's ID, must not be Nothing, because ToUpper is called on both.
    ''' </summary>
    Default Public ReadOnly Property ContainsID(ByVal sLinkID As String) As Boolean
        Get
            Dim Row As DORVODOR_LANLAREL_LinkInfo
            For Each Row In InnerList
                If Row.ID.ToUpper = sLinkID.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    Public ReadOnly Property ContainsObjectID(ByVal sObjectID As String) As Boolean
        Get
            Dim Row As DORVODOR_LANLAREL_LinkInfo
            For Each Row In InnerList
                If Row.ObjectId.ToUpper = sObjectID.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    Public ReadOnly Property ContainsObjectType(ByVal sObjectType As String) As Boolean
        Get
            Dim Row As DORVODOR_LANLAREL_LinkInfo
            For Each Row In InnerList
                If Row.ObjectType.ToUpper = sObjectType.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Removes by reference through ArrayList.Remove; a row that is not in the list is ignored.
    ''' </summary>
    Public Overloads Sub Remove(ByVal oRow As DORVODOR_LANLAREL_LinkInfo)
        InnerList.Remove(oRow)
    End Sub
    Public Overloads Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub
    ''' <summary>
    ''' Row(1) returns InnerList(0), and Row(0) throws. Remove(1), by contrast, removes the row that
    ''' Row(2) returns.
    ''' </summary>
    Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_LinkInfo
        Get
            Return CType(InnerList(iIndex - 1), DORVODOR_LANLAREL_LinkInfo)
        End Get
    End Property


    ''' <summary>
    ''' When no ID matches, this returns a new blank LinkInfo, whose ID is "", and does not add it
    ''' to the list. Use ContainsID to tell a miss apart from a hit.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sLinkID As String) As DORVODOR_LANLAREL_LinkInfo
        Get
            Dim oReturnRow As DORVODOR_LANLAREL_LinkInfo
            Dim Row As DORVODOR_LANLAREL_LinkInfo
            For Each Row In InnerList
                If Row.ID.ToUpper = sLinkID.ToUpper Then
                    oReturnRow = Row
                    Return oReturnRow
                End If
            Next

            Return New DORVODOR_LANLAREL_LinkInfo
        End Get
    End Property
    Public Sub ClearAll()
        InnerList.Clear()
    End Sub

End Class
