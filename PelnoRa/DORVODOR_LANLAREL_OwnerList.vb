''' <summary>
''' Keeps owner records in the base class's inner list, reached by one-based position through Row or
''' by an ID match that ignores letter case.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_OwnerList
	Inherits ReadOnlyCollectionBase
	
	Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_OwnerInfo)
		InnerList.Add(oRow)
	End Sub
	
	Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_OwnerInfo)
		InnerList.Remove(oRow)
	End Sub
	
	Public Sub Remove(ByVal iIndex As Integer)
		InnerList.RemoveAt(iIndex)
	End Sub
	
	Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_OwnerInfo
		Get
			Return InnerList.Item(iIndex - 1)
		End Get
	End Property
	
	Public ReadOnly Property Item(ByVal sOwnerID As String) As DORVODOR_LANLAREL_OwnerInfo
		Get
			Dim c As DORVODOR_LANLAREL_OwnerInfo
			
			For Each c In InnerList
				If c.ID.ToUpper = sOwnerID.ToUpper Then Return c
			Next
			
			' A miss returns a new blank record that is not added to the list, never Nothing.
			Return New DORVODOR_LANLAREL_OwnerInfo
		End Get
	End Property
	
	Public Sub ClearAll()
		InnerList.Clear()
	End Sub
	
End Class
