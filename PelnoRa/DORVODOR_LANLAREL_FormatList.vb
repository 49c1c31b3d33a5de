' Keeps format objects in an untyped inner list behind a read-only collection base and adds typed
' add, remove and lookup members. The default indexer is one-based: Row(1) returns the element at
' inner index 0.
Option Explicit On 



<Serializable()> _
Public Class DORVODOR_LANLAREL_FormatList
	Inherits System.Collections.ReadOnlyCollectionBase

	Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_Format)
		InnerList.Add(oRow)
	End Sub

	Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_Format)
		InnerList.Remove(oRow)
	End Sub

	Public Sub Remove(ByVal iIndex As Integer)
		InnerList.RemoveAt(iIndex)
	End Sub

	Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_Format
		Get
			Return CType(InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_Format)
		End Get
	End Property

	Public ReadOnly Property Item(ByVal sID As String) As DORVODOR_LANLAREL_Format
		Get
			Dim e As IEnumerator = InnerList.GetEnumerator()
			While e.MoveNext()
				Dim oItem As DORVODOR_LANLAREL_Format = CType(e.Current, DORVODOR_LANLAREL_Format)
				' Upper-casing both sides makes IDs that differ only in letter case match, and the
				' first match in insertion order wins.
				If oItem.ID.ToUpper = sID.ToUpper Then
					Return oItem
				End If
			End While

			' A miss returns a fresh empty format rather than Nothing, so callers can spot it only
			' by its empty ID.
			Return New DORVODOR_LANLAREL_Format
		End Get
	End Property

	Public Sub ClearAll()
		InnerList.Clear()
	End Sub

End Class
