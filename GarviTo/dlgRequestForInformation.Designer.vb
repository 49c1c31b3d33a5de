Partial Class dlgRequestForInformation
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  Friend WithEvents btnOK As PelnoRa.LANLARELButton
  Friend WithEvents btnCancel As PelnoRa.LANLARELButton
  Friend WithEvents tabRFI As PelnoRa.LANLARELTabControl
  Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
  Friend WithEvents tabNotes As System.Windows.Forms.TabPage
  Friend WithEvents lblSubject As System.Windows.Forms.Label
  Friend WithEvents lblImportance As System.Windows.Forms.Label
  Friend WithEvents lblDateCreated As System.Windows.Forms.Label
  Friend WithEvents lblQuestion As System.Windows.Forms.Label
  Friend WithEvents lblSuggestion As System.Windows.Forms.Label
  Friend WithEvents lblComments As System.Windows.Forms.Label
  Public WithEvents cmbImportance As System.Windows.Forms.ComboBox
  Public WithEvents txtDateCreated As System.Windows.Forms.TextBox
  Public WithEvents txtQuestion As System.Windows.Forms.TextBox
  Public WithEvents txtSuggestion As System.Windows.Forms.TextBox
  Public WithEvents lblDrawingValues As System.Windows.Forms.Label
  Friend WithEvents lblDrawing As System.Windows.Forms.Label
  Friend WithEvents lblReq As System.Windows.Forms.Label
  Friend WithEvents btnAddAdditionalItem As PelnoRa.LANLARELButton
  Public WithEvents txtSubject As System.Windows.Forms.TextBox
  Public WithEvents txtComments As System.Windows.Forms.TextBox

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.btnOK = New PelnoRa.LANLARELButton
    Me.btnCancel = New PelnoRa.LANLARELButton
    Me.tabRFI = New PelnoRa.LANLARELTabControl
    Me.tabGeneral = New System.Windows.Forms.TabPage
    Me.txtQuestion = New System.Windows.Forms.TextBox
    Me.lblQuestion = New System.Windows.Forms.Label
    Me.txtDateCreated = New System.Windows.Forms.TextBox
    Me.cmbImportance = New System.Windows.Forms.ComboBox
    Me.lblDateCreated = New System.Windows.Forms.Label
    Me.lblImportance = New System.Windows.Forms.Label
    Me.txtSubject = New System.Windows.Forms.TextBox
    Me.lblSubject = New System.Windows.Forms.Label
    Me.lblReq = New System.Windows.Forms.Label
    Me.tabNotes = New System.Windows.Forms.TabPage
    Me.btnAddAdditionalItem = New PelnoRa.LANLARELButton
    Me.lblDrawingValues = New System.Windows.Forms.Label
    Me.lblDrawing = New System.Windows.Forms.Label
    Me.txtComments = New System.Windows.Forms.TextBox
    Me.lblComments = New System.Windows.Forms.Label
    Me.txtSuggestion = New System.Windows.Forms.TextBox
    Me.lblSuggestion = New System.Windows.Forms.Label
    Me.tabRFI.SuspendLayout()
    Me.tabGeneral.SuspendLayout()
    Me.tabNotes.SuspendLayout()
    Me.SuspendLayout()
    '
    'btnOK
    '
    Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnOK.BackColor = System.Drawing.Color.Transparent
    Me.btnOK.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Colors
    Me.btnOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
    Me.btnOK.Location = New System.Drawing.Point(212, 440)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(70, 21)
    Me.btnOK.TabIndex = 1
    Me.btnOK.Text = "Ok"
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.BackColor = System.Drawing.Color.Transparent
    Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Caption
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
    Me.btnCancel.Location = New System.Drawing.Point(300, 440)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(70, 21)
    Me.btnCancel.TabIndex = 2
    Me.btnCancel.Text = "Cancel"
    '
    'tabRFI
    '
    Me.tabRFI.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tabRFI.Controls.Add(Me.tabGeneral)
    Me.tabRFI.Controls.Add(Me.tabNotes)
    Me.tabRFI.LANLARELBackColor = System.Drawing.SystemColors.Control
    Me.tabRFI.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
    Me.tabRFI.Location = New System.Drawing.Point(8, 8)
    Me.tabRFI.Name = "tabRFI"
    Me.tabRFI.SelectedIndex = 0
    Me.tabRFI.Size = New System.Drawing.Size(360, 424)
    Me.tabRFI.TabIndex = 0
    '
    'tabGeneral
    '
    Me.tabGeneral.BackColor = System.Drawing.Color.WhiteSmoke
    Me.tabGeneral.Controls.Add(Me.txtQuestion)
    Me.tabGeneral.Controls.Add(Me.lblQuestion)
    Me.tabGeneral.Controls.Add(Me.txtDateCreated)
    Me.tabGeneral.Controls.Add(Me.cmbImportance)
    Me.tabGeneral.Controls.Add(Me.lblDateCreated)
    Me.tabGeneral.Controls.Add(Me.lblImportance)
    Me.tabGeneral.Controls.Add(Me.txtSubject)
    Me.tabGeneral.Controls.Add(Me.lblSubject)
    Me.tabGeneral.Controls.Add(Me.lblReq)
    Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
    Me.tabGeneral.Name = "tabGeneral"
    Me.tabGeneral.Size = New System.Drawing.Size(352, 398)
    Me.tabGeneral.TabIndex = 0
    Me.tabGeneral.Text = " General "
    '
    'txtQuestion
    '
    Me.txtQuestion.AcceptsReturn = True
    Me.txtQuestion.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtQuestion.Location = New System.Drawing.Point(8, 138)
    Me.txtQuestion.Multiline = True
    Me.txtQuestion.Name = "txtQuestion"
    Me.txtQuestion.Size = New System.Drawing.Size(336, 254)
    Me.txtQuestion.TabIndex = 7
    Me.txtQuestion.Text = ""
    '
    'lblQuestion
    '
    Me.lblQuestion.AutoSize = True
    Me.lblQuestion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblQuestion.Location = New System.Drawing.Point(8, 116)
    Me.lblQuestion.Name = "lblQuestion"
    Me.lblQuestion.Size = New System.Drawing.Size(58, 17)
    Me.lblQuestion.TabIndex = 6
    Me.lblQuestion.Text = "Question"
    '
    'txtDateCreated
    '
    Me.txtDateCreated.Location = New System.Drawing.Point(184, 30)
    Me.txtDateCreated.Name = "txtDateCreated"
    Me.txtDateCreated.Size = New System.Drawing.Size(121, 20)
    Me.txtDateCreated.TabIndex = 3
    Me.txtDateCreated.Text = ""
    '
    'cmbImportance
    '
    Me.cmbImportance.Items.AddRange(New Object() {"High", "Low", "Normal", "Urgent"})
    Me.cmbImportance.Location = New System.Drawing.Point(8, 30)
    Me.cmbImportance.Name = "cmbImportance"
    Me.cmbImportance.Size = New System.Drawing.Size(121, 21)
    Me.cmbImportance.TabIndex = 1
    '
    'lblDateCreated
    '
    Me.lblDateCreated.AutoSize = True
    Me.lblDateCreated.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblDateCreated.Location = New System.Drawing.Point(187, 8)
    Me.lblDateCreated.Name = "lblDateCreated"
    Me.lblDateCreated.Size = New System.Drawing.Size(81, 17)
    Me.lblDateCreated.TabIndex = 2
    Me.lblDateCreated.Text = "Date Created"
    '
    'lblImportance
    '
    Me.lblImportance.AutoSize = True
    Me.lblImportance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblImportance.Location = New System.Drawing.Point(8, 8)
    Me.lblImportance.Name = "lblImportance"
    Me.lblImportance.Size = New System.Drawing.Size(71, 17)
    Me.lblImportance.TabIndex = 0
    Me.lblImportance.Text = "Importance"
    '
    'txtSubject
    '
    Me.txtSubject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSubject.Location = New System.Drawing.Point(8, 84)
    Me.txtSubject.Name = "txtSubject"
    Me.txtSubject.Size = New System.Drawing.Size(336, 20)
    Me.txtSubject.TabIndex = 5
    Me.txtSubject.Text = ""
    '
    'lblSubject
    '
    Me.lblSubject.AutoSize = True
    Me.lblSubject.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSubject.Location = New System.Drawing.Point(8, 62)
    Me.lblSubject.Name = "lblSubject"
    Me.lblSubject.Size = New System.Drawing.Size(49, 17)
    Me.lblSubject.TabIndex = 4
    Me.lblSubject.Text = "Subject"
    '
    'lblReq
    '
    Me.lblReq.Font = New System.Drawing.Font("Arial", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblReq.ForeColor = System.Drawing.Color.Red
    Me.lblReq.Location = New System.Drawing.Point(178, 4)
    Me.lblReq.Name = "lblReq"
    Me.lblReq.Size = New System.Drawing.Size(15, 16)
    Me.lblReq.TabIndex = 8
    Me.lblReq.Text = "*"
    '
    'tabNotes
    '
    Me.tabNotes.BackColor = System.Drawing.Color.WhiteSmoke
    Me.tabNotes.Controls.Add(Me.btnAddAdditionalItem)
    Me.tabNotes.Controls.Add(Me.lblDrawingValues)
    Me.tabNotes.Controls.Add(Me.lblDrawing)
    Me.tabNotes.Controls.Add(Me.txtComments)
    Me.tabNotes.Controls.Add(Me.lblComments)
    Me.tabNotes.Controls.Add(Me.txtSuggestion)
    Me.tabNotes.Controls.Add(Me.lblSuggestion)
    Me.tabNotes.Location = New System.Drawing.Point(4, 22)
    Me.tabNotes.Name = "tabNotes"
    Me.tabNotes.Size = New System.Drawing.Size(352, 398)
    Me.tabNotes.TabIndex = 1
    Me.tabNotes.Text = " Notes "
    '
    'btnAddAdditionalItem
    '
    Me.btnAddAdditionalItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnAddAdditionalItem.BackColor = System.Drawing.Color.Transparent
    Me.btnAddAdditionalItem.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Caption
    Me.btnAddAdditionalItem.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
    Me.btnAddAdditionalItem.Location = New System.Drawing.Point(100, 368)
    Me.btnAddAdditionalItem.Name = "btnAddAdditionalItem"
    Me.btnAddAdditionalItem.Size = New System.Drawing.Size(152, 21)
    Me.btnAddAdditionalItem.TabIndex = 9
    Me.btnAddAdditionalItem.Text = "Add Additional Drawings"
    '
    'lblDrawingValues
    '
    Me.lblDrawingValues.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblDrawingValues.Location = New System.Drawing.Point(8, 300)
    Me.lblDrawingValues.Name = "lblDrawingValues"
    Me.lblDrawingValues.Size = New System.Drawing.Size(336, 60)
    Me.lblDrawingValues.TabIndex = 8
    Me.lblDrawingValues.Text = "A101   -   R6"
    '
    'lblDrawing
    '
    Me.lblDrawing.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lblDrawing.AutoSize = True
    Me.lblDrawing.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblDrawing.Location = New System.Drawing.Point(8, 278)
    Me.lblDrawing.Name = "lblDrawing"
    Me.lblDrawing.Size = New System.Drawing.Size(53, 17)
    Me.lblDrawing.TabIndex = 7
    Me.lblDrawing.Text = "Drawing"
    '
    'txtComments
    '
    Me.txtComments.AcceptsReturn = True
    Me.txtComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtComments.Location = New System.Drawing.Point(8, 206)
    Me.txtComments.Multiline = True
    Me.txtComments.Name = "txtComments"
    Me.txtComments.Size = New System.Drawing.Size(336, 60)
    Me.txtComments.TabIndex = 6
    Me.txtComments.Text = ""
    '
    'lblComments
    '
    Me.lblComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lblComments.AutoSize = True
    Me.lblComments.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblComments.Location = New System.Drawing.Point(8, 184)
    Me.lblComments.Name = "lblComments"
    Me.lblComments.Size = New System.Drawing.Size(68, 17)
    Me.lblComments.TabIndex = 5
    Me.lblComments.Text = "Comments"
    '
    'txtSuggestion
    '
    Me.txtSuggestion.AcceptsReturn = True
    Me.txtSuggestion.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSuggestion.Location = New System.Drawing.Point(8, 30)
    Me.txtSuggestion.Multiline = True
    Me.txtSuggestion.Name = "txtSuggestion"
    Me.txtSuggestion.Size = New System.Drawing.Size(336, 142)
    Me.txtSuggestion.TabIndex = 4
    Me.txtSuggestion.Text = ""
    '
    'lblSuggestion
    '
    Me.lblSuggestion.AutoSize = True
    Me.lblSuggestion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSuggestion.Location = New System.Drawing.Point(8, 8)
    Me.lblSuggestion.Name = "lblSuggestion"
    Me.lblSuggestion.Size = New System.Drawing.Size(72, 17)
    Me.lblSuggestion.TabIndex = 3
    Me.lblSuggestion.Text = "Suggestion"
    '
    'dlgRequestForInformation
    '
    Me.AcceptButton = Me.btnOK
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.BackColor = System.Drawing.Color.WhiteSmoke
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(376, 470)
    Me.Controls.Add(Me.tabRFI)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnOK)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "dlgRequestForInformation"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "dlgRequestForInformation"
    Me.tabRFI.ResumeLayout(False)
    Me.tabGeneral.ResumeLayout(False)
    Me.tabNotes.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
