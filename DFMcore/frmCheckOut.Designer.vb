<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckOut
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCancel As PelnoRa.LANLARELButton
    Friend WithEvents btnFinish As PelnoRa.LANLARELButton
    Friend WithEvents btnNext As PelnoRa.LANLARELButton
    Friend WithEvents btnPrevious As PelnoRa.LANLARELButton
    Friend WithEvents grpBrowse As System.Windows.Forms.GroupBox
    Friend WithEvents grpLANLAREL As System.Windows.Forms.GroupBox
    Friend WithEvents txtProject As System.Windows.Forms.TextBox
    Friend WithEvents lblProject As System.Windows.Forms.Label
    Friend WithEvents btnBrowseLANLAREL As PelnoRa.LANLARELButton
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblFolder As System.Windows.Forms.Label
    Friend WithEvents txtItem As System.Windows.Forms.TextBox
    Friend WithEvents lblItem As System.Windows.Forms.Label
    Friend WithEvents grpDFSserver As System.Windows.Forms.GroupBox
    Friend WithEvents txtDFSserver As System.Windows.Forms.TextBox
    Friend WithEvents lblDFSserver As System.Windows.Forms.Label
    Friend WithEvents grpUnderChangeInfo As System.Windows.Forms.GroupBox
    Friend WithEvents grpChangeInfo As System.Windows.Forms.GroupBox
    Friend WithEvents txtUnderChangeComment As System.Windows.Forms.TextBox
    Friend WithEvents txtUnderChangeCommentInstructions As System.Windows.Forms.TextBox
    Friend WithEvents grpType As System.Windows.Forms.GroupBox
    Friend WithEvents rdoUnderChangeUnavailable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoUnderChangeAvailable As System.Windows.Forms.RadioButton
    Friend WithEvents lblRequired As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCheckOut))
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.btnFinish = New PelnoRa.LANLARELButton
        Me.btnNext = New PelnoRa.LANLARELButton
        Me.btnPrevious = New PelnoRa.LANLARELButton
        Me.grpBrowse = New System.Windows.Forms.GroupBox
        Me.grpLANLAREL = New System.Windows.Forms.GroupBox
        Me.txtProject = New System.Windows.Forms.TextBox
        Me.lblProject = New System.Windows.Forms.Label
        Me.btnBrowseLANLAREL = New PelnoRa.LANLARELButton
        Me.txtFolder = New System.Windows.Forms.TextBox
        Me.lblFolder = New System.Windows.Forms.Label
        Me.txtItem = New System.Windows.Forms.TextBox
        Me.lblItem = New System.Windows.Forms.Label
        Me.grpDFSserver = New System.Windows.Forms.GroupBox
        Me.txtDFSserver = New System.Windows.Forms.TextBox
        Me.lblDFSserver = New System.Windows.Forms.Label
        Me.grpUnderChangeInfo = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblRequired = New System.Windows.Forms.Label
        Me.grpChangeInfo = New System.Windows.Forms.GroupBox
        Me.txtUnderChangeComment = New System.Windows.Forms.TextBox
        Me.txtUnderChangeCommentInstructions = New System.Windows.Forms.TextBox
        Me.grpType = New System.Windows.Forms.GroupBox
        Me.rdoUnderChangeUnavailable = New System.Windows.Forms.RadioButton
        Me.rdoUnderChangeAvailable = New System.Windows.Forms.RadioButton
        Me.grpBrowse.SuspendLayout()
        Me.grpLANLAREL.SuspendLayout()
        Me.grpDFSserver.SuspendLayout()
        Me.grpUnderChangeInfo.SuspendLayout()
        Me.grpChangeInfo.SuspendLayout()
        Me.grpType.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Microsoft
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(312, 392)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 21)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnFinish
        '
        Me.btnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFinish.BackColor = System.Drawing.SystemColors.Control
        Me.btnFinish.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.DrawingAndDesign
        Me.btnFinish.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnFinish.Location = New System.Drawing.Point(216, 368)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(90, 21)
        Me.btnFinish.TabIndex = 2
        Me.btnFinish.Text = "Finish"
        Me.btnFinish.UseVisualStyleBackColor = False
        Me.btnFinish.Visible = False
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.DrawingAndDesign
        Me.btnNext.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnNext.Location = New System.Drawing.Point(216, 392)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(90, 21)
        Me.btnNext.TabIndex = 1
        Me.btnNext.Text = "Next >"
        Me.btnNext.UseVisualStyleBackColor = False
        Me.btnNext.Visible = False
        '
        'btnPrevious
        '
        Me.btnPrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrevious.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrevious.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Microsoft
        Me.btnPrevious.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnPrevious.Location = New System.Drawing.Point(120, 392)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(90, 21)
        Me.btnPrevious.TabIndex = 0
        Me.btnPrevious.Text = "< Previous"
        Me.btnPrevious.UseVisualStyleBackColor = False
        Me.btnPrevious.Visible = False
        '
        'grpBrowse
        '
        Me.grpBrowse.BackColor = System.Drawing.Color.Transparent
        Me.grpBrowse.Controls.Add(Me.grpLANLAREL)
        Me.grpBrowse.Controls.Add(Me.grpDFSserver)
        Me.grpBrowse.Location = New System.Drawing.Point(8, 8)
        Me.grpBrowse.Name = "grpBrowse"
        Me.grpBrowse.Size = New System.Drawing.Size(392, 368)
        Me.grpBrowse.TabIndex = 7
        Me.grpBrowse.TabStop = False
        Me.grpBrowse.Text = "Select LANLAREL Item"
        '
        'grpLANLAREL
        '
        Me.grpLANLAREL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLANLAREL.BackColor = System.Drawing.Color.WhiteSmoke
        Me.grpLANLAREL.Controls.Add(Me.txtProject)
        Me.grpLANLAREL.Controls.Add(Me.lblProject)
        Me.grpLANLAREL.Controls.Add(Me.btnBrowseLANLAREL)
        Me.grpLANLAREL.Controls.Add(Me.txtFolder)
        Me.grpLANLAREL.Controls.Add(Me.lblFolder)
        Me.grpLANLAREL.Controls.Add(Me.txtItem)
        Me.grpLANLAREL.Controls.Add(Me.lblItem)
        Me.grpLANLAREL.Location = New System.Drawing.Point(16, 160)
        Me.grpLANLAREL.Name = "grpLANLAREL"
        Me.grpLANLAREL.Size = New System.Drawing.Size(360, 168)
        Me.grpLANLAREL.TabIndex = 1
        Me.grpLANLAREL.TabStop = False
        Me.grpLANLAREL.Text = "LANLAREL Parents"
        '
        'txtProject
        '
        Me.txtProject.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProject.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtProject.Location = New System.Drawing.Point(96, 88)
        Me.txtProject.Name = "txtProject"
        Me.txtProject.ReadOnly = True
        Me.txtProject.Size = New System.Drawing.Size(246, 20)
        Me.txtProject.TabIndex = 2
        Me.txtProject.TabStop = False
        '
        'lblProject
        '
        Me.lblProject.AutoSize = True
        Me.lblProject.Location = New System.Drawing.Point(8, 93)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.Size = New System.Drawing.Size(70, 13)
        Me.lblProject.TabIndex = 6
        Me.lblProject.Text = "LANLAREL Project :"
        '
        'btnBrowseLANLAREL
        '
        Me.btnBrowseLANLAREL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseLANLAREL.BackColor = System.Drawing.SystemColors.Control
        Me.btnBrowseLANLAREL.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.DrawingAndDesign
        Me.btnBrowseLANLAREL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnBrowseLANLAREL.Location = New System.Drawing.Point(248, 128)
        Me.btnBrowseLANLAREL.Name = "btnBrowseLANLAREL"
        Me.btnBrowseLANLAREL.Size = New System.Drawing.Size(90, 21)
        Me.btnBrowseLANLAREL.TabIndex = 3
        Me.btnBrowseLANLAREL.Text = "Browse"
        Me.btnBrowseLANLAREL.UseVisualStyleBackColor = False
        '
        'txtFolder
        '
        Me.txtFolder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFolder.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtFolder.Location = New System.Drawing.Point(96, 56)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.ReadOnly = True
        Me.txtFolder.Size = New System.Drawing.Size(246, 20)
        Me.txtFolder.TabIndex = 1
        Me.txtFolder.TabStop = False
        '
        'lblFolder
        '
        Me.lblFolder.AutoSize = True
        Me.lblFolder.Location = New System.Drawing.Point(8, 61)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(66, 13)
        Me.lblFolder.TabIndex = 4
        Me.lblFolder.Text = "LANLAREL Folder :"
        '
        'txtItem
        '
        Me.txtItem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtItem.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtItem.Location = New System.Drawing.Point(96, 24)
        Me.txtItem.Name = "txtItem"
        Me.txtItem.ReadOnly = True
        Me.txtItem.Size = New System.Drawing.Size(246, 20)
        Me.txtItem.TabIndex = 0
        Me.txtItem.TabStop = False
        '
        'lblItem
        '
        Me.lblItem.AutoSize = True
        Me.lblItem.Location = New System.Drawing.Point(8, 29)
        Me.lblItem.Name = "lblItem"
        Me.lblItem.Size = New System.Drawing.Size(86, 13)
        Me.lblItem.TabIndex = 2
        Me.lblItem.Text = "LANLAREL Document :"
        '
        'grpDFSserver
        '
        Me.grpDFSserver.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDFSserver.BackColor = System.Drawing.Color.WhiteSmoke
        Me.grpDFSserver.Controls.Add(Me.txtDFSserver)
        Me.grpDFSserver.Controls.Add(Me.lblDFSserver)
        Me.grpDFSserver.Location = New System.Drawing.Point(16, 40)
        Me.grpDFSserver.Name = "grpDFSserver"
        Me.grpDFSserver.Size = New System.Drawing.Size(360, 88)
        Me.grpDFSserver.TabIndex = 0
        Me.grpDFSserver.TabStop = False
        Me.grpDFSserver.Text = "LANLAREL Server"
        '
        'txtDFSserver
        '
        Me.txtDFSserver.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDFSserver.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtDFSserver.Location = New System.Drawing.Point(96, 24)
        Me.txtDFSserver.Name = "txtDFSserver"
        Me.txtDFSserver.ReadOnly = True
        Me.txtDFSserver.Size = New System.Drawing.Size(248, 20)
        Me.txtDFSserver.TabIndex = 0
        Me.txtDFSserver.TabStop = False
        '
        'lblDFSserver
        '
        Me.lblDFSserver.AutoSize = True
        Me.lblDFSserver.Location = New System.Drawing.Point(16, 29)
        Me.lblDFSserver.Name = "lblDFSserver"
        Me.lblDFSserver.Size = New System.Drawing.Size(62, 13)
        Me.lblDFSserver.TabIndex = 0
        Me.lblDFSserver.Text = "LANLAREL Server"
        '
        'grpUnderChangeInfo
        '
        Me.grpUnderChangeInfo.BackColor = System.Drawing.Color.Transparent
        Me.grpUnderChangeInfo.Controls.Add(Me.Label1)
        Me.grpUnderChangeInfo.Controls.Add(Me.lblRequired)
        Me.grpUnderChangeInfo.Controls.Add(Me.grpChangeInfo)
        Me.grpUnderChangeInfo.Controls.Add(Me.grpType)
        Me.grpUnderChangeInfo.Location = New System.Drawing.Point(8, 8)
        Me.grpUnderChangeInfo.Name = "grpUnderChangeInfo"
        Me.grpUnderChangeInfo.Size = New System.Drawing.Size(392, 368)
        Me.grpUnderChangeInfo.TabIndex = 8
        Me.grpUnderChangeInfo.TabStop = False
        Me.grpUnderChangeInfo.Text = "Required Information"
        Me.grpUnderChangeInfo.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(4, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(12, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "*"
        '
        'lblRequired
        '
        Me.lblRequired.AutoSize = True
        Me.lblRequired.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRequired.ForeColor = System.Drawing.Color.Red
        Me.lblRequired.Location = New System.Drawing.Point(4, 32)
        Me.lblRequired.Name = "lblRequired"
        Me.lblRequired.Size = New System.Drawing.Size(12, 13)
        Me.lblRequired.TabIndex = 10
        Me.lblRequired.Text = "*"
        '
        'grpChangeInfo
        '
        Me.grpChangeInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpChangeInfo.BackColor = System.Drawing.Color.WhiteSmoke
        Me.grpChangeInfo.Controls.Add(Me.txtUnderChangeComment)
        Me.grpChangeInfo.Controls.Add(Me.txtUnderChangeCommentInstructions)
        Me.grpChangeInfo.Location = New System.Drawing.Point(16, 136)
        Me.grpChangeInfo.Name = "grpChangeInfo"
        Me.grpChangeInfo.Size = New System.Drawing.Size(364, 206)
        Me.grpChangeInfo.TabIndex = 1
        Me.grpChangeInfo.TabStop = False
        Me.grpChangeInfo.Text = "Under Change Comment"
        '
        'txtUnderChangeComment
        '
        Me.txtUnderChangeComment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUnderChangeComment.Location = New System.Drawing.Point(16, 88)
        Me.txtUnderChangeComment.MaxLength = 1024
        Me.txtUnderChangeComment.Multiline = True
        Me.txtUnderChangeComment.Name = "txtUnderChangeComment"
        Me.txtUnderChangeComment.Size = New System.Drawing.Size(332, 102)
        Me.txtUnderChangeComment.TabIndex = 0
        '
        'txtUnderChangeCommentInstructions
        '
        Me.txtUnderChangeCommentInstructions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUnderChangeCommentInstructions.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtUnderChangeCommentInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtUnderChangeCommentInstructions.Location = New System.Drawing.Point(16, 24)
        Me.txtUnderChangeCommentInstructions.Multiline = True
        Me.txtUnderChangeCommentInstructions.Name = "txtUnderChangeCommentInstructions"
        Me.txtUnderChangeCommentInstructions.ReadOnly = True
        Me.txtUnderChangeCommentInstructions.Size = New System.Drawing.Size(332, 56)
        Me.txtUnderChangeCommentInstructions.TabIndex = 12
        Me.txtUnderChangeCommentInstructions.TabStop = False
        Me.txtUnderChangeCommentInstructions.Text = resources.GetString("txtUnderChangeCommentInstructions.Text")
        '
        'grpType
        '
        Me.grpType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpType.BackColor = System.Drawing.Color.WhiteSmoke
        Me.grpType.Controls.Add(Me.rdoUnderChangeUnavailable)
        Me.grpType.Controls.Add(Me.rdoUnderChangeAvailable)
        Me.grpType.Location = New System.Drawing.Point(16, 29)
        Me.grpType.Name = "grpType"
        Me.grpType.Size = New System.Drawing.Size(364, 88)
        Me.grpType.TabIndex = 0
        Me.grpType.TabStop = False
        Me.grpType.Text = "Under Change Status"
        '
        'rdoUnderChangeUnavailable
        '
        Me.rdoUnderChangeUnavailable.Location = New System.Drawing.Point(24, 56)
        Me.rdoUnderChangeUnavailable.Name = "rdoUnderChangeUnavailable"
        Me.rdoUnderChangeUnavailable.Size = New System.Drawing.Size(312, 24)
        Me.rdoUnderChangeUnavailable.TabIndex = 1
        Me.rdoUnderChangeUnavailable.TabStop = True
        Me.rdoUnderChangeUnavailable.Text = "Under Change, Unavailable"
        '
        'rdoUnderChangeAvailable
        '
        Me.rdoUnderChangeAvailable.Location = New System.Drawing.Point(24, 24)
        Me.rdoUnderChangeAvailable.Name = "rdoUnderChangeAvailable"
        Me.rdoUnderChangeAvailable.Size = New System.Drawing.Size(312, 24)
        Me.rdoUnderChangeAvailable.TabIndex = 0
        Me.rdoUnderChangeAvailable.TabStop = True
        Me.rdoUnderChangeAvailable.Text = "Under Change, Available"
        '
        'frmCheckOut
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(408, 422)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnPrevious)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnFinish)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpBrowse)
        Me.Controls.Add(Me.grpUnderChangeInfo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCheckOut"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.grpBrowse.ResumeLayout(False)
        Me.grpLANLAREL.ResumeLayout(False)
        Me.grpLANLAREL.PerformLayout()
        Me.grpDFSserver.ResumeLayout(False)
        Me.grpDFSserver.PerformLayout()
        Me.grpUnderChangeInfo.ResumeLayout(False)
        Me.grpUnderChangeInfo.PerformLayout()
        Me.grpChangeInfo.ResumeLayout(False)
        Me.grpChangeInfo.PerformLayout()
        Me.grpType.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


End Class
