''' <summary>
''' Keeps portal entries in the base class's inner list. Remove by number takes a zero-based index,
''' while Row subtracts one, so Row(1) is the first entry.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_PortalList
	Inherits ReadOnlyCollectionBase
	
	Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_PortalInfo)
		InnerList.Add(oRow)
	End Sub
	
	Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_PortalInfo)
		InnerList.Remove(oRow)
	End Sub
	
	Public Sub Remove(ByVal iIndex As Integer)
		InnerList.RemoveAt(iIndex)
	End Sub
	
	Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_PortalInfo
		Get
			Return InnerList.Item(iIndex - 1)
		End Get
	End Property
	
	Public ReadOnly Property Item(ByVal sPortalID As String) As DORVODOR_LANLAREL_PortalInfo
		Get
			Dim c As DORVODOR_LANLAREL_PortalInfo
			
			For Each c In InnerList
				' ToUpper on both sides makes the match ignore letter case, and the first matching
				' entry wins if IDs repeat.
				If c.ID.ToUpper = sPortalID.ToUpper Then Return c
			Next
			
			Return New DORVODOR_LANLAREL_PortalInfo
		End Get
	End Property
	
	Public Sub ClearAll()
		InnerList.Clear()
	End Sub
	
End Class
