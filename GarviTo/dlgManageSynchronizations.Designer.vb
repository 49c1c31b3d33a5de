<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgManageSynchronizations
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
        Me.components = New System.ComponentModel.Container
        Me.btnSave = New PelnoRa.LANLARELButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnAddFolder = New PelnoRa.LANLARELButton
        Me.btnAddProject = New PelnoRa.LANLARELButton
        Me.btnAddFolderR = New PelnoRa.LANLARELButton
        Me.tvwSynchronizations = New DevExpress.XtraTreeList.TreeList
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.cmnuSyncs = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox1.SuspendLayout()
        CType(Me.tvwSynchronizations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuSyncs.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.Transparent
        Me.btnSave.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Blue
        Me.btnSave.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnSave.Location = New System.Drawing.Point(427, 473)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(90, 21)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnAddFolder)
        Me.GroupBox1.Controls.Add(Me.btnAddProject)
        Me.GroupBox1.Controls.Add(Me.btnAddFolderR)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 473)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(403, 49)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Add"
        '
        'btnAddFolder
        '
        Me.btnAddFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddFolder.BackColor = System.Drawing.Color.Transparent
        Me.btnAddFolder.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.White
        Me.btnAddFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnAddFolder.Location = New System.Drawing.Point(276, 19)
        Me.btnAddFolder.Name = "btnAddFolder"
        Me.btnAddFolder.Size = New System.Drawing.Size(118, 21)
        Me.btnAddFolder.TabIndex = 7
        Me.btnAddFolder.Text = "Folder"
        Me.btnAddFolder.UseVisualStyleBackColor = False
        '
        'btnAddProject
        '
        Me.btnAddProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddProject.BackColor = System.Drawing.Color.Transparent
        Me.btnAddProject.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.White
        Me.btnAddProject.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnAddProject.Location = New System.Drawing.Point(8, 19)
        Me.btnAddProject.Name = "btnAddProject"
        Me.btnAddProject.Size = New System.Drawing.Size(118, 21)
        Me.btnAddProject.TabIndex = 6
        Me.btnAddProject.Text = "Project"
        Me.btnAddProject.UseVisualStyleBackColor = False
        '
        'btnAddFolderR
        '
        Me.btnAddFolderR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddFolderR.BackColor = System.Drawing.Color.Transparent
        Me.btnAddFolderR.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.White
        Me.btnAddFolderR.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnAddFolderR.Location = New System.Drawing.Point(142, 19)
        Me.btnAddFolderR.Name = "btnAddFolderR"
        Me.btnAddFolderR.Size = New System.Drawing.Size(118, 21)
        Me.btnAddFolderR.TabIndex = 5
        Me.btnAddFolderR.Text = "Folder + Subfolders"
        Me.btnAddFolderR.UseVisualStyleBackColor = False
        '
        'tvwSynchronizations
        '
        Me.tvwSynchronizations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwSynchronizations.Location = New System.Drawing.Point(12, 5)
        Me.tvwSynchronizations.Name = "tvwSynchronizations"
        Me.tvwSynchronizations.Size = New System.Drawing.Size(505, 462)
        Me.tvwSynchronizations.TabIndex = 4
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.White
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(427, 500)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 21)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'cmnuSyncs
        '
        Me.cmnuSyncs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuDelete})
        Me.cmnuSyncs.Name = "cmnuSyncs"
        Me.cmnuSyncs.Size = New System.Drawing.Size(153, 48)
        '
        'cmnuDelete
        '
        Me.cmnuDelete.Image = My.Resources.Resources.Delete
        Me.cmnuDelete.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.cmnuDelete.Name = "cmnuDelete"
        Me.cmnuDelete.Size = New System.Drawing.Size(152, 22)
        Me.cmnuDelete.Text = "&Delete"
        '
        'dlgManageSynchronizations
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(529, 534)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.tvwSynchronizations)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSave)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgManageSynchronizations"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dlgManageSynchronizations"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.tvwSynchronizations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuSyncs.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSave As PelnoRa.LANLARELButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAddFolder As PelnoRa.LANLARELButton
    Friend WithEvents btnAddProject As PelnoRa.LANLARELButton
    Friend WithEvents btnAddFolderR As PelnoRa.LANLARELButton
    Friend WithEvents tvwSynchronizations As DevExpress.XtraTreeList.TreeList
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton
    Friend WithEvents cmnuSyncs As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuDelete As System.Windows.Forms.ToolStripMenuItem
End Class
