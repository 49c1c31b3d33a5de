''' <summary>
''' Keeps an ordered list of components, filled with Add and looked up either by one-based position
''' through Row or by case-insensitive ID through Item.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_ComponentList
  Inherits System.Collections.ReadOnlyCollectionBase

  Public Sub New()
    MyBase.New()
  End Sub

  'Implement the Add method
  Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_Component)
    MyBase.InnerList.Add(oRow)
  End Sub

  'Implement the Remove method
  Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_Component)
    MyBase.InnerList.Remove(oRow)
  End Sub
  Public Sub Remove(ByVal iIndex As Integer)
    ' The index is zero-based, unlike Row: Remove(0) removes the item that Row(1) returns.
    MyBase.InnerList.RemoveAt(iIndex)
  End Sub

  Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_Component
    Get
      Return CType(MyBase.InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_Component)
    End Get
  End Property

  Public ReadOnly Property Item(ByVal sID As String) As DORVODOR_LANLAREL_Component
    Get
      Dim oComponent As DORVODOR_LANLAREL_Component
      For Each oComponent In MyBase.InnerList
        ' Returns the first component whose upper-cased ID equals the upper-cased argument. With
        ' no match, a new component with ID "" comes back, and a Nothing argument throws when the
        ' list is not empty.
        If oComponent.ID.ToUpper = sID.ToUpper Then
          Return oComponent
        End If
      Next oComponent
      Return New DORVODOR_LANLAREL_Component
    End Get
  End Property

  Public Sub ClearAll()
    MyBase.InnerList.Clear()
  End Sub

End Class 'DORVODOR_LANLAREL_ComponentList
