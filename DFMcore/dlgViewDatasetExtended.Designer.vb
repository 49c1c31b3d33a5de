<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgViewDatasetExtended
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgViewDatasetExtended))
        Me.tvwDataset = New DevExpress.XtraTreeList.TreeList
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLoad = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuNewSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuFilterBySelection = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuClearSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmnuCopyCell = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuCopyRow = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuDisplayRow = New System.Windows.Forms.ToolStripMenuItem
        Me.lblSourceRowsLabel = New System.Windows.Forms.Label
        Me.lblFilteredRowsLabel = New System.Windows.Forms.Label
        Me.lblFilteredRows = New System.Windows.Forms.Label
        Me.lblSourceRows = New System.Windows.Forms.Label
        Me.lblFilter2 = New System.Windows.Forms.Label
        Me.lblFilter1 = New System.Windows.Forms.Label
        Me.lblFilter4 = New System.Windows.Forms.Label
        Me.lblFilter3 = New System.Windows.Forms.Label
        Me.lblFilter5 = New System.Windows.Forms.Label
        Me.txtFilter1 = New System.Windows.Forms.TextBox
        Me.txtFilter2 = New System.Windows.Forms.TextBox
        Me.txtFilter3 = New System.Windows.Forms.TextBox
        Me.txtFilter4 = New System.Windows.Forms.TextBox
        Me.txtFilter5 = New System.Windows.Forms.TextBox
        Me.btnBindSource = New System.Windows.Forms.Button
        Me.btnBindFilteredData = New System.Windows.Forms.Button
        Me.btnClearBinding = New System.Windows.Forms.Button
        Me.lblDataSummary = New System.Windows.Forms.Label
        Me.btnApplyFilter = New System.Windows.Forms.Button
        Me.btnFilter1 = New System.Windows.Forms.Button
        Me.btnFilter2 = New System.Windows.Forms.Button
        Me.btnFilter3 = New System.Windows.Forms.Button
        Me.btnFilter4 = New System.Windows.Forms.Button
        Me.btnFilter5 = New System.Windows.Forms.Button
        CType(Me.tvwDataset, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.cmnuContext.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvwDataset
        '
        Me.tvwDataset.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvwDataset.Location = New System.Drawing.Point(277, 24)
        Me.tvwDataset.Name = "tvwDataset"
        Me.tvwDataset.Size = New System.Drawing.Size(739, 710)
        Me.tvwDataset.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1016, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLoad, Me.mnuSave, Me.mnuExit})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuLoad
        '
        Me.mnuLoad.Name = "mnuLoad"
        Me.mnuLoad.Size = New System.Drawing.Size(152, 22)
        Me.mnuLoad.Text = "Load"
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(152, 22)
        Me.mnuSave.Text = "&Save"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(152, 22)
        Me.mnuExit.Text = "E&xit"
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
        'lblSourceRowsLabel
        '
        Me.lblSourceRowsLabel.AutoSize = True
        Me.lblSourceRowsLabel.Location = New System.Drawing.Point(23, 82)
        Me.lblSourceRowsLabel.Name = "lblSourceRowsLabel"
        Me.lblSourceRowsLabel.Size = New System.Drawing.Size(83, 13)
        Me.lblSourceRowsLabel.TabIndex = 2
        Me.lblSourceRowsLabel.Text = "Source Row(s) :"
        '
        'lblFilteredRowsLabel
        '
        Me.lblFilteredRowsLabel.AutoSize = True
        Me.lblFilteredRowsLabel.Location = New System.Drawing.Point(23, 108)
        Me.lblFilteredRowsLabel.Name = "lblFilteredRowsLabel"
        Me.lblFilteredRowsLabel.Size = New System.Drawing.Size(83, 13)
        Me.lblFilteredRowsLabel.TabIndex = 3
        Me.lblFilteredRowsLabel.Text = "Filtered Row(s) :"
        '
        'lblFilteredRows
        '
        Me.lblFilteredRows.AutoSize = True
        Me.lblFilteredRows.Location = New System.Drawing.Point(125, 108)
        Me.lblFilteredRows.Name = "lblFilteredRows"
        Me.lblFilteredRows.Size = New System.Drawing.Size(13, 13)
        Me.lblFilteredRows.TabIndex = 5
        Me.lblFilteredRows.Text = "0"
        '
        'lblSourceRows
        '
        Me.lblSourceRows.AutoSize = True
        Me.lblSourceRows.Location = New System.Drawing.Point(125, 82)
        Me.lblSourceRows.Name = "lblSourceRows"
        Me.lblSourceRows.Size = New System.Drawing.Size(13, 13)
        Me.lblSourceRows.TabIndex = 4
        Me.lblSourceRows.Text = "0"
        '
        'lblFilter2
        '
        Me.lblFilter2.AutoSize = True
        Me.lblFilter2.Location = New System.Drawing.Point(12, 246)
        Me.lblFilter2.Name = "lblFilter2"
        Me.lblFilter2.Size = New System.Drawing.Size(38, 13)
        Me.lblFilter2.TabIndex = 7
        Me.lblFilter2.Text = "Filter 2"
        '
        'lblFilter1
        '
        Me.lblFilter1.AutoSize = True
        Me.lblFilter1.Location = New System.Drawing.Point(12, 198)
        Me.lblFilter1.Name = "lblFilter1"
        Me.lblFilter1.Size = New System.Drawing.Size(38, 13)
        Me.lblFilter1.TabIndex = 6
        Me.lblFilter1.Text = "Filter 1"
        '
        'lblFilter4
        '
        Me.lblFilter4.AutoSize = True
        Me.lblFilter4.Location = New System.Drawing.Point(12, 350)
        Me.lblFilter4.Name = "lblFilter4"
        Me.lblFilter4.Size = New System.Drawing.Size(38, 13)
        Me.lblFilter4.TabIndex = 9
        Me.lblFilter4.Text = "Filter 4"
        '
        'lblFilter3
        '
        Me.lblFilter3.AutoSize = True
        Me.lblFilter3.Location = New System.Drawing.Point(12, 298)
        Me.lblFilter3.Name = "lblFilter3"
        Me.lblFilter3.Size = New System.Drawing.Size(38, 13)
        Me.lblFilter3.TabIndex = 8
        Me.lblFilter3.Text = "Filter 3"
        '
        'lblFilter5
        '
        Me.lblFilter5.AutoSize = True
        Me.lblFilter5.Location = New System.Drawing.Point(12, 401)
        Me.lblFilter5.Name = "lblFilter5"
        Me.lblFilter5.Size = New System.Drawing.Size(38, 13)
        Me.lblFilter5.TabIndex = 10
        Me.lblFilter5.Text = "Filter 5"
        '
        'txtFilter1
        '
        Me.txtFilter1.Location = New System.Drawing.Point(26, 214)
        Me.txtFilter1.Name = "txtFilter1"
        Me.txtFilter1.Size = New System.Drawing.Size(205, 20)
        Me.txtFilter1.TabIndex = 0
        '
        'txtFilter2
        '
        Me.txtFilter2.Location = New System.Drawing.Point(26, 262)
        Me.txtFilter2.Name = "txtFilter2"
        Me.txtFilter2.Size = New System.Drawing.Size(205, 20)
        Me.txtFilter2.TabIndex = 2
        '
        'txtFilter3
        '
        Me.txtFilter3.Location = New System.Drawing.Point(26, 314)
        Me.txtFilter3.Name = "txtFilter3"
        Me.txtFilter3.Size = New System.Drawing.Size(205, 20)
        Me.txtFilter3.TabIndex = 4
        '
        'txtFilter4
        '
        Me.txtFilter4.Location = New System.Drawing.Point(26, 366)
        Me.txtFilter4.Name = "txtFilter4"
        Me.txtFilter4.Size = New System.Drawing.Size(205, 20)
        Me.txtFilter4.TabIndex = 6
        '
        'txtFilter5
        '
        Me.txtFilter5.Location = New System.Drawing.Point(26, 417)
        Me.txtFilter5.Name = "txtFilter5"
        Me.txtFilter5.Size = New System.Drawing.Size(205, 20)
        Me.txtFilter5.TabIndex = 8
        '
        'btnBindSource
        '
        Me.btnBindSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBindSource.Location = New System.Drawing.Point(12, 667)
        Me.btnBindSource.Name = "btnBindSource"
        Me.btnBindSource.Size = New System.Drawing.Size(123, 23)
        Me.btnBindSource.TabIndex = 11
        Me.btnBindSource.Text = "Bind Source Data"
        Me.btnBindSource.UseVisualStyleBackColor = True
        '
        'btnBindFilteredData
        '
        Me.btnBindFilteredData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBindFilteredData.Location = New System.Drawing.Point(148, 667)
        Me.btnBindFilteredData.Name = "btnBindFilteredData"
        Me.btnBindFilteredData.Size = New System.Drawing.Size(123, 23)
        Me.btnBindFilteredData.TabIndex = 12
        Me.btnBindFilteredData.Text = "Bind Filtered Data"
        Me.btnBindFilteredData.UseVisualStyleBackColor = True
        '
        'btnClearBinding
        '
        Me.btnClearBinding.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearBinding.Location = New System.Drawing.Point(148, 696)
        Me.btnClearBinding.Name = "btnClearBinding"
        Me.btnClearBinding.Size = New System.Drawing.Size(123, 23)
        Me.btnClearBinding.TabIndex = 13
        Me.btnClearBinding.Text = "Clear Binding"
        Me.btnClearBinding.UseVisualStyleBackColor = True
        '
        'lblDataSummary
        '
        Me.lblDataSummary.AutoSize = True
        Me.lblDataSummary.Location = New System.Drawing.Point(12, 60)
        Me.lblDataSummary.Name = "lblDataSummary"
        Me.lblDataSummary.Size = New System.Drawing.Size(76, 13)
        Me.lblDataSummary.TabIndex = 19
        Me.lblDataSummary.Text = "Data Summary"
        '
        'btnApplyFilter
        '
        Me.btnApplyFilter.Location = New System.Drawing.Point(112, 454)
        Me.btnApplyFilter.Name = "btnApplyFilter"
        Me.btnApplyFilter.Size = New System.Drawing.Size(149, 23)
        Me.btnApplyFilter.TabIndex = 10
        Me.btnApplyFilter.Text = "Apply Starts-With Filters"
        Me.btnApplyFilter.UseVisualStyleBackColor = True
        '
        'btnFilter1
        '
        Me.btnFilter1.Location = New System.Drawing.Point(237, 212)
        Me.btnFilter1.Name = "btnFilter1"
        Me.btnFilter1.Size = New System.Drawing.Size(24, 22)
        Me.btnFilter1.TabIndex = 1
        Me.btnFilter1.Text = "..."
        Me.btnFilter1.UseVisualStyleBackColor = True
        '
        'btnFilter2
        '
        Me.btnFilter2.Location = New System.Drawing.Point(237, 260)
        Me.btnFilter2.Name = "btnFilter2"
        Me.btnFilter2.Size = New System.Drawing.Size(24, 22)
        Me.btnFilter2.TabIndex = 3
        Me.btnFilter2.Text = "..."
        Me.btnFilter2.UseVisualStyleBackColor = True
        '
        'btnFilter3
        '
        Me.btnFilter3.Location = New System.Drawing.Point(237, 312)
        Me.btnFilter3.Name = "btnFilter3"
        Me.btnFilter3.Size = New System.Drawing.Size(24, 22)
        Me.btnFilter3.TabIndex = 5
        Me.btnFilter3.Text = "..."
        Me.btnFilter3.UseVisualStyleBackColor = True
        '
        'btnFilter4
        '
        Me.btnFilter4.Location = New System.Drawing.Point(237, 366)
        Me.btnFilter4.Name = "btnFilter4"
        Me.btnFilter4.Size = New System.Drawing.Size(24, 22)
        Me.btnFilter4.TabIndex = 7
        Me.btnFilter4.Text = "..."
        Me.btnFilter4.UseVisualStyleBackColor = True
        '
        'btnFilter5
        '
        Me.btnFilter5.Location = New System.Drawing.Point(237, 417)
        Me.btnFilter5.Name = "btnFilter5"
        Me.btnFilter5.Size = New System.Drawing.Size(24, 22)
        Me.btnFilter5.TabIndex = 9
        Me.btnFilter5.Text = "..."
        Me.btnFilter5.UseVisualStyleBackColor = True
        '
        'dlgViewDatasetExtended
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(1016, 734)
        Me.Controls.Add(Me.btnFilter5)
        Me.Controls.Add(Me.btnFilter4)
        Me.Controls.Add(Me.btnFilter3)
        Me.Controls.Add(Me.btnFilter2)
        Me.Controls.Add(Me.btnFilter1)
        Me.Controls.Add(Me.lblDataSummary)
        Me.Controls.Add(Me.tvwDataset)
        Me.Controls.Add(Me.btnApplyFilter)
        Me.Controls.Add(Me.btnClearBinding)
        Me.Controls.Add(Me.btnBindSource)
        Me.Controls.Add(Me.btnBindFilteredData)
        Me.Controls.Add(Me.txtFilter5)
        Me.Controls.Add(Me.txtFilter4)
        Me.Controls.Add(Me.txtFilter3)
        Me.Controls.Add(Me.txtFilter2)
        Me.Controls.Add(Me.txtFilter1)
        Me.Controls.Add(Me.lblFilter5)
        Me.Controls.Add(Me.lblFilter4)
        Me.Controls.Add(Me.lblFilter3)
        Me.Controls.Add(Me.lblFilter2)
        Me.Controls.Add(Me.lblFilter1)
        Me.Controls.Add(Me.lblFilteredRows)
        Me.Controls.Add(Me.lblSourceRows)
        Me.Controls.Add(Me.lblFilteredRowsLabel)
        Me.Controls.Add(Me.lblSourceRowsLabel)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimizeBox = False
        Me.Name = "dlgViewDatasetExtended"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dlgViewDatasetExtended"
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
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuNewSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuClearSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLoad As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnuCopyRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuCopyCell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuDisplayRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuFilterBySelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblSourceRowsLabel As System.Windows.Forms.Label
    Friend WithEvents lblFilteredRowsLabel As System.Windows.Forms.Label
    Friend WithEvents lblFilteredRows As System.Windows.Forms.Label
    Friend WithEvents lblSourceRows As System.Windows.Forms.Label
    Friend WithEvents lblFilter2 As System.Windows.Forms.Label
    Friend WithEvents lblFilter1 As System.Windows.Forms.Label
    Friend WithEvents lblFilter4 As System.Windows.Forms.Label
    Friend WithEvents lblFilter3 As System.Windows.Forms.Label
    Friend WithEvents lblFilter5 As System.Windows.Forms.Label
    Friend WithEvents txtFilter1 As System.Windows.Forms.TextBox
    Friend WithEvents txtFilter2 As System.Windows.Forms.TextBox
    Friend WithEvents txtFilter3 As System.Windows.Forms.TextBox
    Friend WithEvents txtFilter4 As System.Windows.Forms.TextBox
    Friend WithEvents txtFilter5 As System.Windows.Forms.TextBox
    Friend WithEvents btnBindSource As System.Windows.Forms.Button
    Friend WithEvents btnBindFilteredData As System.Windows.Forms.Button
    Friend WithEvents btnClearBinding As System.Windows.Forms.Button
    Friend WithEvents lblDataSummary As System.Windows.Forms.Label
    Friend WithEvents btnApplyFilter As System.Windows.Forms.Button
    Friend WithEvents btnFilter1 As System.Windows.Forms.Button
    Friend WithEvents btnFilter2 As System.Windows.Forms.Button
    Friend WithEvents btnFilter3 As System.Windows.Forms.Button
    Friend WithEvents btnFilter4 As System.Windows.Forms.Button
    Friend WithEvents btnFilter5 As System.Windows.Forms.Button
End Class
