''' <summary>
''' Status flags of projects (as FormatConstantStatus reads them) and the date-range results of
''' the release and expiry checks. The status values are bits, so a filter adds them up
''' (3 = Draft + Active).
''' </summary>
Public Class DFM_Constants
    Public Const ProductStatus_Draft As Integer = 1
    Public Const ProductStatus_Complete As Integer = 2
    Public Const ProductStatus_Inactive As Integer = 4
    Public Const ProductStatus_Deleted As Integer = 8
    Public Const ProductStatus_Undercahnge_Available As Integer = 16
    Public Const ProductStatus_Undercahnge_Unavailable As Integer = 32

    ' Release and expiry results are combined with And: one OutOfDateRange gives OutOfDateRange.
    Public Const OutOfDateRange As Integer = 0
    Public Const InDateRange As Integer = 1
End Class

''' <summary>
''' The same status bits for portals, projects, folders and items.
''' </summary>
<Flags()> Public Enum FolderItemStatus_Flags
    Draft = 1
    Active = 2
    InActive = 4
    Deleted = 8
    UnderChange_Available = 16
    UnderChange_Unavailable = 32
End Enum

''' <summary>
''' What frmCheckOut hands back from DFM_Remote.CheckOut.
''' </summary>
Public Class DFM_CheckOutResult
    Public FormCancelled As Boolean = False
    Public CachedFile As String = ""
    Public Item As PelnoRa.DORVODOR_LANLAREL_FolderItem
    Public NewUnderChangeComment As String = ""
    Public NewUnderChangeStatus As String = ""
    Public SequenceNumber As String = ""
    Public NewDesignID As String = ""
End Class
