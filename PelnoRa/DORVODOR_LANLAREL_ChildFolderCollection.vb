''' <summary>
''' Keeps an ordered list of child folders, changed only through these methods, together with the ID
''' and display name of their parent folder. Items are read by position through the default Row
''' property or by folder ID through Item. ToString shows the parent's display name.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_ChildFolderCollection
  Inherits System.Collections.ReadOnlyCollectionBase

  Public Sub New()
    MyBase.New()
  End Sub

  'Implement the Add method
  Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_ChildFolder)
    MyBase.InnerList.Add(oRow)
  End Sub

  'Implement the Remove method
  Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_ChildFolder)
    MyBase.InnerList.Remove(oRow)
  End Sub
  ''' <summary>
  ''' The index is zero-based here, so Remove(0) drops the item that Row(1) returns.
  ''' </summary>
  Public Sub Remove(ByVal iIndex As Integer)
    MyBase.InnerList.RemoveAt(iIndex)
  End Sub

  Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_ChildFolder
    Get
      ' Row is one-based: Row(1) reads InnerList item 0, and Row(0) or an index past Count throws
      ' ArgumentOutOfRangeException.
      Return CType(MyBase.InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_ChildFolder)
    End Get
  End Property

  Public ReadOnly Property Item(ByVal sFolderID As String) As DORVODOR_LANLAREL_ChildFolder
    Get
      Dim oChildFolder As DORVODOR_LANLAREL_ChildFolder
      For Each oChildFolder In MyBase.InnerList
        ' Comparing upper-cased IDs makes "ab" match "AB". The first match in insertion order
        ' wins, and a Nothing ID on either side throws once the loop body runs.
        If oChildFolder.ID.ToUpper = sFolderID.ToUpper Then
          Return oChildFolder
        End If
      Next oChildFolder
      ' With no match the caller gets a new folder whose ID is "", not Nothing.
      Return New DORVODOR_LANLAREL_ChildFolder
    End Get
  End Property

  Public Sub ClearAll()
    MyBase.InnerList.Clear()
  End Sub


  Public Property ParentFolderDisplayName() As String
    Get
      Return sParentFolderDisplayName
    End Get
    Set(ByVal Value As String)
      sParentFolderDisplayName = Value
    End Set
  End Property

  Public Property ParentFolderID() As String
    Get
      Return sParentFolderID
    End Get
    Set(ByVal Value As String)
      sParentFolderID = Value
    End Set
  End Property

  Public Overrides Function ToString() As String
    Return ParentFolderDisplayName
  End Function

  Private sParentFolderDisplayName As String = ""
  Private sParentFolderID As String = ""
End Class 'DORVODOR_LANLAREL_ChildFolderCollection
