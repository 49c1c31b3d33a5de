Imports DevExpress.XtraTreeList.Columns

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents tvwFolders As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tvwItems As DevExpress.XtraTreeList.TreeList
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents cmnuItems As System.Windows.Forms.ContextMenu
    Friend WithEvents pnlLANLAREL As System.Windows.Forms.Panel
    Friend WithEvents pnlMyPC As System.Windows.Forms.Panel
    Friend WithEvents tvwMyPc As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tvxFullName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tvxName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tvxType As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tvxSize As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tvxAttributes As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tvxCheck As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents cmnuViewInLANLAREL As System.Windows.Forms.MenuItem
    Friend WithEvents Sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuReplace As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEnvironmentSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuFolders As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuActive As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInactive As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDraft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleted As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cboProjects As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents lblProjects As System.Windows.Forms.Label
    Friend WithEvents pnlLANLAREL_Header As System.Windows.Forms.Panel
    Friend WithEvents lblPortals As System.Windows.Forms.Label
    Friend WithEvents cboProjectView As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents lblProjectView As System.Windows.Forms.Label
    Friend WithEvents cmnuAddSubFolder As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuPaste As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuRemove As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuResequence As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1_SHH As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuViewFolder As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuRenameFolder As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuDeleteFolder As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuUndoCheckOut As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuRefreshItems As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuModifyStatus As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuRefreshFolders As System.Windows.Forms.MenuItem
    Friend WithEvents staStatus As System.Windows.Forms.Label
    Friend WithEvents cmnuUploadFiles As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuPropertiesHeavy As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuTransactionsFolder As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSubmitRFI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemote As System.Windows.Forms.ToolStripMenuItem
End Class
