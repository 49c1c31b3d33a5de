Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents mnuLocal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSepMode0_SHH As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuEditFolder As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUnderChangeAvailableFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnderChangeUnAvailableFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem4_SHH As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuActiveFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInactiveFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDraftFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeletedFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem5_SHH As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuActiveProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInactiveProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDraftProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeletedProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnderChangeAvailableProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnderChangeUnAvailableProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuProjects As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuSyncProjectOffline As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuMarkup As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuAddMarkup As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuViewMarkup As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuCreateRFI As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuRFI As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuModifyRFI As System.Windows.Forms.MenuItem
    Friend WithEvents Sep3 As System.Windows.Forms.MenuItem
    Friend WithEvents Sep4 As System.Windows.Forms.MenuItem
    Friend WithEvents Sep5 As System.Windows.Forms.MenuItem
    Friend WithEvents Sep2 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuSubmit As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuExtract As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuSyncFolderOffline As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuCloseRFI As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuLink As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchronizations As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSynchronize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem7_SHH As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuActivePortal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInactivePortal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDraftPortal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeletedPortal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem8_SHH As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuObserveReleaseExpireDate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cboPortals As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents cmnuURLItem As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuURLGotoItem As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuURLCopyItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuURLFolder As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuURLGotoFolder As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuURLCopyFolder As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuURLProject As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuURLGotoProject As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuURLCopyProject As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem

#End Region
End Class
