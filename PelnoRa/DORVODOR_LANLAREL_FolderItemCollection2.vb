' Keeps DORVODOR_LANLAREL_FolderItem2 objects in the base class's inner list. Row counts from one,
' Remove(Integer) counts from zero, and Item finds an element by ID regardless of letter case. Two
' caller strings travel with the list without affecting it.
Option Strict On
Option Explicit On 

''' <summary>
''' Typed list of DORVODOR_LANLAREL_FolderItem2. The base class only exposes Count and enumeration, so
''' adding and removing go through these members.
''' </summary>
<Serializable()> Public Class DORVODOR_LANLAREL_FolderItemCollection2
    Inherits System.Collections.ReadOnlyCollectionBase

    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_FolderItem2)
        InnerList.Add(oRow)
    End Sub

    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_FolderItem2)
        InnerList.Remove(oRow)
    End Sub

    ''' <summary>
    ''' The index goes straight to RemoveAt, so it is zero-based: Remove(0) drops the element that
    ''' Row(1) returns.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub

    ''' <summary>
    ''' Subtracts one before indexing, so valid indexes run from 1 to Count. Passing 0 throws an
    ''' out-of-range error.
    ''' </summary>
    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_FolderItem2
        Get
            Return CType(InnerList(iIndex - 1), DORVODOR_LANLAREL_FolderItem2)
        End Get
    End Property

    ''' <summary>
    ''' Upper-cases both sides, so "ab" finds an item whose ID is "AB". A miss yields a fresh
    ''' DORVODOR_LANLAREL_FolderItem2, not Nothing.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sItemID As String) As DORVODOR_LANLAREL_FolderItem2
        Get
            Dim t As DORVODOR_LANLAREL_FolderItem2
            For Each t In InnerList
                If t.ID.ToUpper = sItemID.ToUpper Then Return t
            Next
            Return New DORVODOR_LANLAREL_FolderItem2()
        End Get
    End Property

    Public Sub ClearAll()
        InnerList.Clear()
    End Sub

#Region "Data Storage Properties"

    ''' <summary>
    ''' This is plain stored data that the list members neither read nor change.
    ''' </summary>
    Private sCallingEntityID As String
    Property CallingEntityID() As String
        Get
            Return sCallingEntityID
        End Get
        Set(ByVal Value As String)
            sCallingEntityID = Value
        End Set
    End Property

    Private sCallingEntityDisplayName As String
    Property CallingEntityDisplayName() As String
        Get
            Return sCallingEntityDisplayName
        End Get
        Set(ByVal Value As String)
            sCallingEntityDisplayName = Value
        End Set
    End Property

#End Region

End Class
