<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgViewDataset
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgViewDataset))
        Me.tvwDataset = New DevExpress.XtraTreeList.TreeList()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuNewSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuFilterBySelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuClearSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmnuCopyCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuCopyRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuDisplayRow = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.tvwDataset, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.cmnuContext.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvwDataset
        '
        Me.tvwDataset.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwDataset.Location = New System.Drawing.Point(0, 24)
        Me.tvwDataset.Name = "tvwDataset"
        Me.tvwDataset.Size = New System.Drawing.Size(792, 542)
        Me.tvwDataset.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(792, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadToolStripMenuItem, Me.SaveToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'LoadToolStripMenuItem
        '
        Me.LoadToolStripMenuItem.Name = "LoadToolStripMenuItem"
        Me.LoadToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.LoadToolStripMenuItem.Text = "Load"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.SaveToolStripMenuItem.Text = "&Save"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'cmnuContext
        '
        Me.cmnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuNewSearch, Me.cmnuFilterBySelection, Me.cmnuClearSearch, Me.ToolStripSeparator1, Me.cmnuCopyCell, Me.cmnuCopyRow, Me.cmnuDisplayRow})
        Me.cmnuContext.Name = "ContextMenuStrip1"
        Me.cmnuContext.Size = New System.Drawing.Size(171, 142)
        '
        'cmnuNewSearch
        '
        Me.cmnuNewSearch.Name = "cmnuNewSearch"
        Me.cmnuNewSearch.Size = New System.Drawing.Size(170, 22)
        Me.cmnuNewSearch.Text = "New Search"
        '
        'cmnuFilterBySelection
        '
        Me.cmnuFilterBySelection.Name = "cmnuFilterBySelection"
        Me.cmnuFilterBySelection.Size = New System.Drawing.Size(170, 22)
        Me.cmnuFilterBySelection.Text = "Filter by Selection"
        '
        'cmnuClearSearch
        '
        Me.cmnuClearSearch.Name = "cmnuClearSearch"
        Me.cmnuClearSearch.Size = New System.Drawing.Size(170, 22)
        Me.cmnuClearSearch.Text = "Clear Search"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(167, 6)
        '
        'cmnuCopyCell
        '
        Me.cmnuCopyCell.Name = "cmnuCopyCell"
        Me.cmnuCopyCell.Size = New System.Drawing.Size(170, 22)
        Me.cmnuCopyCell.Text = "Copy Cell"
        '
        'cmnuCopyRow
        '
        Me.cmnuCopyRow.Name = "cmnuCopyRow"
        Me.cmnuCopyRow.Size = New System.Drawing.Size(170, 22)
        Me.cmnuCopyRow.Text = "Copy Row"
        '
        'cmnuDisplayRow
        '
        Me.cmnuDisplayRow.Name = "cmnuDisplayRow"
        Me.cmnuDisplayRow.Size = New System.Drawing.Size(170, 22)
        Me.cmnuDisplayRow.Text = "Display Row"
        '
        'dlgViewDataset
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.tvwDataset)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimizeBox = False
        Me.Name = "dlgViewDataset"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dlgViewDataset"
        CType(Me.tvwDataset, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.cmnuContext.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvwDataset As DevExpress.XtraTreeList.TreeList
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuNewSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuClearSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuCopyRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuCopyCell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuDisplayRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuFilterBySelection As System.Windows.Forms.ToolStripMenuItem
End Class
