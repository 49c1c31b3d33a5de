' Keeps entity roles in insertion order and finds them by ID or display name, comparing
' case-insensitively through ToUpper.
Imports System
Imports System.Collections

''' ****************************************************************************
''' <summary>
''' class used to represent list of DORVODOR_LANLAREL_entity_role 
''' </summary>
''' <remarks>
''' </remarks>
''' ****************************************************************************
<Serializable()> Public Class DORVODOR_LANLAREL_EntityRoleCollection
	Inherits ReadOnlyCollectionBase

	Sub new()
		'/* NOTE: base class automatically performs initialization */
	End Sub


	Public Sub Add(oRow As DORVODOR_LANLAREL_EntityRole)
		InnerList.Add(oRow)
	End Sub

	Public Sub Remove(oRow As DORVODOR_LANLAREL_EntityRole)
		InnerList.Remove(oRow)
	End Sub

	''' <summary>
	''' Takes InnerList's 0-based position, unlike Row and the RowIndexBy lookups, which count from
	''' 1: a role found by RowIndexByID at 2 is removed with Remove(1).
	''' </summary>
	Public Sub Remove(iIndex As Integer)
  	InnerList.RemoveAt(iIndex)  
	End Sub

	Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_EntityRole
		Get
			' Default property, 1-based: Row(1) returns InnerList(0), and an index of 0 or one
			' above Count throws ArgumentOutOfRangeException.
			Return CType(InnerList(iIndex - 1), DORVODOR_LANLAREL_EntityRole)
		End Get
	End Property

	Public ReadOnly Property RowIndexByID(ByVal sEntityRoleID As String) As Integer
		Get
			' Returns the first matching 1-based position, ready for Row, or -1 when nothing
			' matches, including on an empty collection.
			For iRow As Integer = 1 To Me.Count
				If Me.Row(iRow).EntityRoleId.ToUpper = sEntityRoleID.ToUpper Then
					Return iRow
				End If
			Next
			Return -1
		End Get
	End Property

	Public ReadOnly Property RowIndexByDisplayName(ByVal sDisplayName As String) As Integer
		Get
			For iRow As Integer = 1 To Me.Count
				If Me.Row(iRow).DisplayName.ToUpper = sDisplayName.ToUpper Then
					Return iRow
				End If
			Next
			Return -1
		End Get
	End Property

	Public ReadOnly Property Item( sEntityRoleId As String ) As DORVODOR_LANLAREL_EntityRole
		Get
			For Each o As DORVODOR_LANLAREL_EntityRole In InnerList
				If o.EntityRoleId.ToUpper = sEntityRoleId.ToUpper Then
					Return o
				End If
			Next
			' When nothing matches, this returns a fresh role with empty fields, not Nothing.
			Return New DORVODOR_LANLAREL_EntityRole
		End Get
	End Property

	Public Sub ClearAll(  )
		InnerList.Clear()
	End Sub

End Class
