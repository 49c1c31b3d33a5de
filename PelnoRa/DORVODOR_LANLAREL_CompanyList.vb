''' <summary>
''' Holds an ordered list of companies that callers fill with Add and read back either by one-based
''' position through the default Row property or by ID through Item.
''' </summary>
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
    ' Takes a zero-based index, unlike Row: Remove(0) removes what Row(1) returns.
    MyBase.InnerList.RemoveAt(iIndex)
  End Sub

  Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_CompanyInfo
    Get
      ' Subtracts 1 to turn the one-based argument into the list's zero-based index, so Row(0)
      ' throws ArgumentOutOfRangeException.
      Return CType(MyBase.InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_CompanyInfo)
    End Get
  End Property

  ''' <summary>
  ''' Case-insensitive match on ID. No match returns a new empty object, never Nothing.
  ''' </summary>
  Public ReadOnly Property Item(ByVal sCompanyID As String) As DORVODOR_LANLAREL_CompanyInfo
    Get
      Dim oCompanyInfo As DORVODOR_LANLAREL_CompanyInfo
      For Each oCompanyInfo In MyBase.InnerList
        ' When several companies share an ID, the one added earliest is returned, and a Nothing
        ' argument throws as soon as the list has an item.
        If oCompanyInfo.ID.ToUpper = sCompanyID.ToUpper Then
          Return oCompanyInfo
        End If
      Next oCompanyInfo
      Return New DORVODOR_LANLAREL_CompanyInfo
    End Get
  End Property

  Public Sub ClearAll()
    MyBase.InnerList.Clear()
  End Sub

End Class
