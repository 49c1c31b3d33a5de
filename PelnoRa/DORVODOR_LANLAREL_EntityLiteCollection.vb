' Keeps base entities in insertion order and finds them by e-mail address, compared
' case-insensitively through ToUpper.
Imports System
Imports System.Collections

<Serializable()> Public Class DORVODOR_LANLAREL_EntityLiteCollection
	Inherits ReadOnlyCollectionBase

	Sub new()
		'/* NOTE: base class automatically performs initialization */
	End Sub

	Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_EntityLite)
		InnerList.Add(oRow)
	End Sub

	''' <summary>
	''' This is the default property, so collection(address) yields a Boolean telling whether any
	''' entity has that e-mail address.
	''' </summary>
	Default Public ReadOnly Property Contains( sEmailAddress As String ) As Boolean
		Get
			For Each o As DORVODOR_LANLAREL_EntityLite In InnerList
				If o.EmailAddress.ToUpper = sEmailAddress.ToUpper Then
					Return True
				End If
			Next
      Return False
		End Get
	End Property

	Public Sub Remove(oRow As DORVODOR_LANLAREL_EntityLite)
		InnerList.Remove(oRow)
	End Sub

	Public Sub Remove(iIndex As Integer)
  	InnerList.RemoveAt(iIndex)  
	End Sub

    Public ReadOnly Property Row( ByVal iIndex As Integer) As DORVODOR_LANLAREL_EntityLite
      Get
          ' Row counts from 1, so Row(1) is InnerList(0); Remove(Integer) instead takes the
          ' 0-based position.
          Return CType( InnerList(iIndex - 1), DORVODOR_LANLAREL_EntityLite)
      End Get
    End Property

	Public ReadOnly Property Item( sEmailAddress As String ) As DORVODOR_LANLAREL_EntityLite
		Get
			For Each o As DORVODOR_LANLAREL_EntityLite In InnerList
				If o.EmailAddress.ToUpper = sEmailAddress.ToUpper Then
					Return o
				End If
			Next
      ' When nothing matches, this returns a fresh entity with empty fields, not Nothing.
      Return New DORVODOR_LANLAREL_EntityLite
		End Get
	End Property

  	Public Sub ClearAll(  )
		InnerList.Clear()
  	End Sub

End Class
