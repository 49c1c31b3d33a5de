''' <summary>
''' Keeps attribute objects in insertion order. The base collection has no public adders, so Add,
''' Remove and ClearAll are the only ways to change it. Row reads by one-based position while Remove
''' takes a zero-based one, so Row(1) and Remove(0) refer to the same entry. Item matches IDs
''' ignoring case and returns a new empty attribute, not Nothing, when no ID matches.
''' </summary>
<Serializable()> Public Class DORVODOR_LANLAREL_AttributeList
    Inherits System.Collections.ReadOnlyCollectionBase

    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_Attribute)
        MyBase.InnerList.Add(oRow)
    End Sub
    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_Attribute)
        MyBase.InnerList.Remove(oRow)
    End Sub
    Public Sub Remove(ByVal iIndex As Integer)
        MyBase.InnerList.RemoveAt(iIndex)
    End Sub
    Public Default ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_Attribute
        Get
            Row = CType(MyBase.InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_Attribute)
        End Get
    End Property
    Public ReadOnly Property Item(ByVal sAttributeID As String) As DORVODOR_LANLAREL_Attribute
        Get
            For Each sAttribute As DORVODOR_LANLAREL_Attribute In MyBase.InnerList
                If sAttribute.ID.ToUpper = sAttributeID.ToUpper Then
                    Return sAttribute
                End If
            Next
            Return New DORVODOR_LANLAREL_Attribute
        End Get
    End Property
    Public Sub ClearAll()
        MyBase.InnerList.Clear()
    End Sub
End Class
