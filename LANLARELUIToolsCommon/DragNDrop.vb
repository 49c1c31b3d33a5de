Option Explicit On
Option Strict On

Namespace DragNDrop

  ''' <summary>
  ''' The drag payload for documents dragged out of the items list: their IDs and, when known, the
  ''' folder they came from ("" when not known).
  ''' </summary>
  <Serializable()> _
  Public Class Items
    Private mlstItemIds As List(Of String)
    Private mstrSourceFolderId As String = String.Empty

    Public Sub New(ByVal ItemIds As List(Of String))
      mlstItemIds = ItemIds
    End Sub

    Public ReadOnly Property ItemIds() As List(Of String)
      Get
        Return mlstItemIds
      End Get
    End Property

    Public Property SourceFolderId() As String
      Get
        Return mstrSourceFolderId
      End Get
      Set(ByVal Value As String)
        mstrSourceFolderId = Value
      End Set
    End Property
  End Class

End Namespace
