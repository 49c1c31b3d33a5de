''' <summary>
''' Values frmMain passes to DFMcore.DFM_TablesDocuments.GetDocumentList (frmMain.Connection.vb imports this
''' module).
''' </summary>
Public Module DFM_Globals

    ''' <summary>
    ''' iFilter bits of GetDocumentList. Documents queued offline (CheckInAction.OfflineQueue) are
    ''' indexed with Design_Status "CheckIn", bit 2048.
    ''' </summary>
    Public Enum DFMdocumentList As Integer
        IsOfflineNew = 2048
    End Enum

    ''' <summary>
    ''' Passed in the iSort slot of GetDocumentList. The local design index holds only this user's
    ''' documents, so every row is writeable by the current user; 0 leaves the rows unsorted.
    ''' </summary>
    Public Enum AccessType As Integer
        WriteableByCurrentUser = 0
    End Enum

End Module
