<Serializable()> _
Public Class DORVODOR_LANLAREL_CompanyList
  Inherits System.Collections.ReadOnlyCollectionBase

  Public Sub New()
    MyBase.New()
  End Sub

  'Implement the Add method
  Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_CompanyInfo)
    MyBase.InnerList.Add(oRow)
  End Sub

  'Implement the Remove method
  Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_ProductInfo)
    MyBase.InnerList.Remove(oRow)
  End Sub
  Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_CompanyInfo)
    MyBase.InnerList.Remove(oRow)
  End Sub
  Public Sub Remove(ByVal iIndex As Integer)
    MyBase.InnerList.RemoveAt(iIndex)
  End Sub

  ''' <summary>
  ''' Row is 1-based, so Row(1) is the first entry, while Remove(iIndex) passes its index to
  ''' RemoveAt unchanged, so it is zero-based.
  ''' </summary>
  Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_ProductInfo
    Get
      Return CType(MyBase.InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_ProductInfo)
    End Get
  End Property

  ''' <summary>
  ''' Case-insensitive match on Id. No match returns a new empty object, never Nothing.
  ''' </summary>
  Public ReadOnly Property Item(ByVal sProductID As String) As DORVODOR_LANLAREL_ProductInfo
    Get
      Dim oProductInfo As DORVODOR_LANLAREL_ProductInfo
      For Each oProductInfo In MyBase.InnerList
        If oProductInfo.Id.ToUpper = sProductID.ToUpper Then
          Return oProductInfo
        End If
      Next oProductInfo
      Return New DORVODOR_LANLAREL_ProductInfo
    End Get
  End Property

  Public Sub ClearAll()
    MyBase.InnerList.Clear()
  End Sub

End Class
