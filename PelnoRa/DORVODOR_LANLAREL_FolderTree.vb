Option Strict On
Option Explicit On 

''' <summary>
''' Typed list of DORVODOR_LANLAREL_Folder. Row is one-based and Remove(Integer) is zero-based. Item
''' returns a new empty folder, not Nothing, when no ID matches case-insensitively.
''' </summary>
<Serializable()> Public Class DORVODOR_LANLAREL_FolderTree
    Inherits System.Collections.ReadOnlyCollectionBase

    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_Folder)
        InnerList.Add(oRow)
    End Sub

    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_Folder)
        InnerList.Remove(oRow)
    End Sub

    Public Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub

    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_Folder
        Get
            Return CType(InnerList(iIndex - 1), DORVODOR_LANLAREL_Folder)
        End Get
    End Property

    Public ReadOnly Property Item(ByVal sFolderID As String) As DORVODOR_LANLAREL_Folder
        Get
            Dim t As DORVODOR_LANLAREL_Folder
            For Each t In InnerList
                If t.ID.ToUpper = sFolderID.ToUpper Then Return t
            Next
            Return New DORVODOR_LANLAREL_Folder()
        End Get
    End Property

    Public Sub ClearAll()
        InnerList.Clear()
    End Sub

End Class
