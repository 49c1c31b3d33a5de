Partial Class dlgRequestForInformationDetails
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lvwDrawingValues As System.Windows.Forms.ListView
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton
    Friend WithEvents tabRFI As PelnoRa.LANLARELTabControl
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents tabNotes As System.Windows.Forms.TabPage
    Friend WithEvents lblRFINumber As System.Windows.Forms.Label
    Friend WithEvents txtRFINumber As System.Windows.Forms.TextBox
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents lblImportance As System.Windows.Forms.Label
    Friend WithEvents cmbImportance As System.Windows.Forms.ComboBox
    Friend WithEvents chkOfficial As System.Windows.Forms.CheckBox
    Friend WithEvents chkClosed As System.Windows.Forms.CheckBox
    Friend WithEvents lblDateCreated As System.Windows.Forms.Label
    Friend WithEvents txtDateCreated As System.Windows.Forms.TextBox
    Friend WithEvents txtDateRequired As System.Windows.Forms.TextBox
    Friend WithEvents lblDateRequired As System.Windows.Forms.Label
    Friend WithEvents txtDateAnswered As System.Windows.Forms.TextBox
    Friend WithEvents lblDateAnswered As System.Windows.Forms.Label
    Friend WithEvents cmbDiscipline As System.Windows.Forms.ComboBox
    Friend WithEvents lblDiscipline As System.Windows.Forms.Label
    Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents cmbAuthorCompany As System.Windows.Forms.ComboBox
    Friend WithEvents lblAuthorCompany As System.Windows.Forms.Label
    Friend WithEvents cmbAuthoredBy As System.Windows.Forms.ComboBox
    Friend WithEvents lblAuthoredBy As System.Windows.Forms.Label
    Friend WithEvents cmbAnswerCompany As System.Windows.Forms.ComboBox
    Friend WithEvents lblAnswerCompany As System.Windows.Forms.Label
    Friend WithEvents txtAuthorRFINumber As System.Windows.Forms.TextBox
    Friend WithEvents lblAuthorRFINumber As System.Windows.Forms.Label
    Friend WithEvents cmbAnsweredBy As System.Windows.Forms.ComboBox
    Friend WithEvents lblAnsweredBy As System.Windows.Forms.Label
    Friend WithEvents txtCoRespondent As System.Windows.Forms.TextBox
    Friend WithEvents lblCoRespondent As System.Windows.Forms.Label
    Friend WithEvents txtQuestion As System.Windows.Forms.TextBox
    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents txtAnswer As System.Windows.Forms.TextBox
    Friend WithEvents lblAnswer As System.Windows.Forms.Label
    Friend WithEvents txtSuggestion As System.Windows.Forms.TextBox
    Friend WithEvents lblSuggestion As System.Windows.Forms.Label
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents btnAddAdditionalItem As PelnoRa.LANLARELButton
    Public WithEvents lblDrawingValues As System.Windows.Forms.Label
    Friend WithEvents lblDrawing As System.Windows.Forms.Label
    Friend WithEvents mnuRFI As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents btnSubmit As PelnoRa.LANLARELButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tabRFI = New PelnoRa.LANLARELTabControl
        Me.tabGeneral = New System.Windows.Forms.TabPage
        Me.txtAnswer = New System.Windows.Forms.TextBox
        Me.lblAnswer = New System.Windows.Forms.Label
        Me.txtQuestion = New System.Windows.Forms.TextBox
        Me.lblQuestion = New System.Windows.Forms.Label
        Me.txtCoRespondent = New System.Windows.Forms.TextBox
        Me.lblCoRespondent = New System.Windows.Forms.Label
        Me.cmbAnsweredBy = New System.Windows.Forms.ComboBox
        Me.lblAnsweredBy = New System.Windows.Forms.Label
        Me.txtAuthorRFINumber = New System.Windows.Forms.TextBox
        Me.lblAuthorRFINumber = New System.Windows.Forms.Label
        Me.cmbAnswerCompany = New System.Windows.Forms.ComboBox
        Me.lblAnswerCompany = New System.Windows.Forms.Label
        Me.cmbAuthoredBy = New System.Windows.Forms.ComboBox
        Me.lblAuthoredBy = New System.Windows.Forms.Label
        Me.cmbAuthorCompany = New System.Windows.Forms.ComboBox
        Me.lblAuthorCompany = New System.Windows.Forms.Label
        Me.cmbCategory = New System.Windows.Forms.ComboBox
        Me.lblCategory = New System.Windows.Forms.Label
        Me.cmbDiscipline = New System.Windows.Forms.ComboBox
        Me.lblDiscipline = New System.Windows.Forms.Label
        Me.txtDateAnswered = New System.Windows.Forms.TextBox
        Me.lblDateAnswered = New System.Windows.Forms.Label
        Me.txtDateRequired = New System.Windows.Forms.TextBox
        Me.lblDateRequired = New System.Windows.Forms.Label
        Me.txtDateCreated = New System.Windows.Forms.TextBox
        Me.lblDateCreated = New System.Windows.Forms.Label
        Me.chkClosed = New System.Windows.Forms.CheckBox
        Me.chkOfficial = New System.Windows.Forms.CheckBox
        Me.cmbImportance = New System.Windows.Forms.ComboBox
        Me.lblImportance = New System.Windows.Forms.Label
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.lblSubject = New System.Windows.Forms.Label
        Me.txtRFINumber = New System.Windows.Forms.TextBox
        Me.lblRFINumber = New System.Windows.Forms.Label
        Me.tabNotes = New System.Windows.Forms.TabPage
        Me.lvwDrawingValues = New System.Windows.Forms.ListView
        Me.btnAddAdditionalItem = New PelnoRa.LANLARELButton
        Me.lblDrawingValues = New System.Windows.Forms.Label
        Me.lblDrawing = New System.Windows.Forms.Label
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.lblComments = New System.Windows.Forms.Label
        Me.txtSuggestion = New System.Windows.Forms.TextBox
        Me.lblSuggestion = New System.Windows.Forms.Label
        Me.btnSubmit = New PelnoRa.LANLARELButton
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.mnuRFI = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuOpen = New System.Windows.Forms.MenuItem
        Me.mnuSave = New System.Windows.Forms.MenuItem
        Me.tabRFI.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        Me.tabNotes.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabRFI
        '
        Me.tabRFI.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabRFI.Controls.Add(Me.tabGeneral)
        Me.tabRFI.Controls.Add(Me.tabNotes)
        Me.tabRFI.LANLARELBackColor = System.Drawing.Color.WhiteSmoke
        Me.tabRFI.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabRFI.Location = New System.Drawing.Point(8, 8)
        Me.tabRFI.Name = "tabRFI"
        Me.tabRFI.SelectedIndex = 0
        Me.tabRFI.Size = New System.Drawing.Size(728, 440)
        Me.tabRFI.TabIndex = 0
        '
        'tabGeneral
        '
        Me.tabGeneral.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabGeneral.Controls.Add(Me.txtAnswer)
        Me.tabGeneral.Controls.Add(Me.lblAnswer)
        Me.tabGeneral.Controls.Add(Me.txtQuestion)
        Me.tabGeneral.Controls.Add(Me.lblQuestion)
        Me.tabGeneral.Controls.Add(Me.txtCoRespondent)
        Me.tabGeneral.Controls.Add(Me.lblCoRespondent)
        Me.tabGeneral.Controls.Add(Me.cmbAnsweredBy)
        Me.tabGeneral.Controls.Add(Me.lblAnsweredBy)
        Me.tabGeneral.Controls.Add(Me.txtAuthorRFINumber)
        Me.tabGeneral.Controls.Add(Me.lblAuthorRFINumber)
        Me.tabGeneral.Controls.Add(Me.cmbAnswerCompany)
        Me.tabGeneral.Controls.Add(Me.lblAnswerCompany)
        Me.tabGeneral.Controls.Add(Me.cmbAuthoredBy)
        Me.tabGeneral.Controls.Add(Me.lblAuthoredBy)
        Me.tabGeneral.Controls.Add(Me.cmbAuthorCompany)
        Me.tabGeneral.Controls.Add(Me.lblAuthorCompany)
        Me.tabGeneral.Controls.Add(Me.cmbCategory)
        Me.tabGeneral.Controls.Add(Me.lblCategory)
        Me.tabGeneral.Controls.Add(Me.cmbDiscipline)
        Me.tabGeneral.Controls.Add(Me.lblDiscipline)
        Me.tabGeneral.Controls.Add(Me.txtDateAnswered)
        Me.tabGeneral.Controls.Add(Me.lblDateAnswered)
        Me.tabGeneral.Controls.Add(Me.txtDateRequired)
        Me.tabGeneral.Controls.Add(Me.lblDateRequired)
        Me.tabGeneral.Controls.Add(Me.txtDateCreated)
        Me.tabGeneral.Controls.Add(Me.lblDateCreated)
        Me.tabGeneral.Controls.Add(Me.chkClosed)
        Me.tabGeneral.Controls.Add(Me.chkOfficial)
        Me.tabGeneral.Controls.Add(Me.cmbImportance)
        Me.tabGeneral.Controls.Add(Me.lblImportance)
        Me.tabGeneral.Controls.Add(Me.txtSubject)
        Me.tabGeneral.Controls.Add(Me.lblSubject)
        Me.tabGeneral.Controls.Add(Me.txtRFINumber)
        Me.tabGeneral.Controls.Add(Me.lblRFINumber)
        Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Size = New System.Drawing.Size(720, 414)
        Me.tabGeneral.TabIndex = 0
        Me.tabGeneral.Text = "General"
        '
        'txtAnswer
        '
        Me.txtAnswer.AcceptsReturn = True
        Me.txtAnswer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtAnswer.Location = New System.Drawing.Point(328, 184)
        Me.txtAnswer.Multiline = True
        Me.txtAnswer.Name = "txtAnswer"
        Me.txtAnswer.Size = New System.Drawing.Size(376, 216)
        Me.txtAnswer.TabIndex = 33
        '
        'lblAnswer
        '
        Me.lblAnswer.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnswer.Location = New System.Drawing.Point(328, 168)
        Me.lblAnswer.Name = "lblAnswer"
        Me.lblAnswer.Size = New System.Drawing.Size(120, 16)
        Me.lblAnswer.TabIndex = 32
        Me.lblAnswer.Text = "Answer"
        '
        'txtQuestion
        '
        Me.txtQuestion.AcceptsReturn = True
        Me.txtQuestion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtQuestion.Location = New System.Drawing.Point(328, 64)
        Me.txtQuestion.Multiline = True
        Me.txtQuestion.Name = "txtQuestion"
        Me.txtQuestion.Size = New System.Drawing.Size(376, 100)
        Me.txtQuestion.TabIndex = 31
        '
        'lblQuestion
        '
        Me.lblQuestion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQuestion.Location = New System.Drawing.Point(328, 48)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(120, 16)
        Me.lblQuestion.TabIndex = 30
        Me.lblQuestion.Text = "Question"
        '
        'txtCoRespondent
        '
        Me.txtCoRespondent.Location = New System.Drawing.Point(136, 264)
        Me.txtCoRespondent.Name = "txtCoRespondent"
        Me.txtCoRespondent.Size = New System.Drawing.Size(184, 20)
        Me.txtCoRespondent.TabIndex = 29
        '
        'lblCoRespondent
        '
        Me.lblCoRespondent.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCoRespondent.Location = New System.Drawing.Point(136, 248)
        Me.lblCoRespondent.Name = "lblCoRespondent"
        Me.lblCoRespondent.Size = New System.Drawing.Size(120, 16)
        Me.lblCoRespondent.TabIndex = 28
        Me.lblCoRespondent.Text = "Co-Respondent"
        '
        'cmbAnsweredBy
        '
        Me.cmbAnsweredBy.Enabled = False
        Me.cmbAnsweredBy.Location = New System.Drawing.Point(136, 224)
        Me.cmbAnsweredBy.Name = "cmbAnsweredBy"
        Me.cmbAnsweredBy.Size = New System.Drawing.Size(184, 21)
        Me.cmbAnsweredBy.TabIndex = 27
        Me.cmbAnsweredBy.Visible = False
        '
        'lblAnsweredBy
        '
        Me.lblAnsweredBy.Enabled = False
        Me.lblAnsweredBy.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnsweredBy.Location = New System.Drawing.Point(136, 208)
        Me.lblAnsweredBy.Name = "lblAnsweredBy"
        Me.lblAnsweredBy.Size = New System.Drawing.Size(136, 16)
        Me.lblAnsweredBy.TabIndex = 26
        Me.lblAnsweredBy.Text = "Answered By"
        Me.lblAnsweredBy.Visible = False
        '
        'txtAuthorRFINumber
        '
        Me.txtAuthorRFINumber.Location = New System.Drawing.Point(136, 144)
        Me.txtAuthorRFINumber.Name = "txtAuthorRFINumber"
        Me.txtAuthorRFINumber.Size = New System.Drawing.Size(184, 20)
        Me.txtAuthorRFINumber.TabIndex = 25
        '
        'lblAuthorRFINumber
        '
        Me.lblAuthorRFINumber.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAuthorRFINumber.Location = New System.Drawing.Point(136, 128)
        Me.lblAuthorRFINumber.Name = "lblAuthorRFINumber"
        Me.lblAuthorRFINumber.Size = New System.Drawing.Size(120, 16)
        Me.lblAuthorRFINumber.TabIndex = 24
        Me.lblAuthorRFINumber.Text = "Author RFI Number"
        '
        'cmbAnswerCompany
        '
        Me.cmbAnswerCompany.Enabled = False
        Me.cmbAnswerCompany.Location = New System.Drawing.Point(136, 184)
        Me.cmbAnswerCompany.Name = "cmbAnswerCompany"
        Me.cmbAnswerCompany.Size = New System.Drawing.Size(184, 21)
        Me.cmbAnswerCompany.TabIndex = 23
        Me.cmbAnswerCompany.Visible = False
        '
        'lblAnswerCompany
        '
        Me.lblAnswerCompany.Enabled = False
        Me.lblAnswerCompany.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnswerCompany.Location = New System.Drawing.Point(136, 168)
        Me.lblAnswerCompany.Name = "lblAnswerCompany"
        Me.lblAnswerCompany.Size = New System.Drawing.Size(136, 16)
        Me.lblAnswerCompany.TabIndex = 22
        Me.lblAnswerCompany.Text = "Answer Company"
        Me.lblAnswerCompany.Visible = False
        '
        'cmbAuthoredBy
        '
        Me.cmbAuthoredBy.Enabled = False
        Me.cmbAuthoredBy.Location = New System.Drawing.Point(136, 104)
        Me.cmbAuthoredBy.Name = "cmbAuthoredBy"
        Me.cmbAuthoredBy.Size = New System.Drawing.Size(184, 21)
        Me.cmbAuthoredBy.TabIndex = 21
        Me.cmbAuthoredBy.Visible = False
        '
        'lblAuthoredBy
        '
        Me.lblAuthoredBy.Enabled = False
        Me.lblAuthoredBy.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAuthoredBy.Location = New System.Drawing.Point(136, 88)
        Me.lblAuthoredBy.Name = "lblAuthoredBy"
        Me.lblAuthoredBy.Size = New System.Drawing.Size(136, 16)
        Me.lblAuthoredBy.TabIndex = 20
        Me.lblAuthoredBy.Text = "Authored By"
        Me.lblAuthoredBy.Visible = False
        '
        'cmbAuthorCompany
        '
        Me.cmbAuthorCompany.Enabled = False
        Me.cmbAuthorCompany.Location = New System.Drawing.Point(136, 64)
        Me.cmbAuthorCompany.Name = "cmbAuthorCompany"
        Me.cmbAuthorCompany.Size = New System.Drawing.Size(184, 21)
        Me.cmbAuthorCompany.TabIndex = 19
        Me.cmbAuthorCompany.Visible = False
        '
        'lblAuthorCompany
        '
        Me.lblAuthorCompany.Enabled = False
        Me.lblAuthorCompany.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAuthorCompany.Location = New System.Drawing.Point(136, 48)
        Me.lblAuthorCompany.Name = "lblAuthorCompany"
        Me.lblAuthorCompany.Size = New System.Drawing.Size(136, 16)
        Me.lblAuthorCompany.TabIndex = 18
        Me.lblAuthorCompany.Text = "Author Company"
        Me.lblAuthorCompany.Visible = False
        '
        'cmbCategory
        '
        Me.cmbCategory.Location = New System.Drawing.Point(8, 225)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(120, 21)
        Me.cmbCategory.TabIndex = 17
        '
        'lblCategory
        '
        Me.lblCategory.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCategory.Location = New System.Drawing.Point(8, 209)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(72, 16)
        Me.lblCategory.TabIndex = 16
        Me.lblCategory.Text = "Category"
        '
        'cmbDiscipline
        '
        Me.cmbDiscipline.Location = New System.Drawing.Point(8, 184)
        Me.cmbDiscipline.Name = "cmbDiscipline"
        Me.cmbDiscipline.Size = New System.Drawing.Size(120, 21)
        Me.cmbDiscipline.TabIndex = 15
        '
        'lblDiscipline
        '
        Me.lblDiscipline.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDiscipline.Location = New System.Drawing.Point(8, 168)
        Me.lblDiscipline.Name = "lblDiscipline"
        Me.lblDiscipline.Size = New System.Drawing.Size(72, 16)
        Me.lblDiscipline.TabIndex = 14
        Me.lblDiscipline.Text = "Discipline"
        '
        'txtDateAnswered
        '
        Me.txtDateAnswered.Location = New System.Drawing.Point(8, 144)
        Me.txtDateAnswered.Name = "txtDateAnswered"
        Me.txtDateAnswered.Size = New System.Drawing.Size(120, 20)
        Me.txtDateAnswered.TabIndex = 13
        '
        'lblDateAnswered
        '
        Me.lblDateAnswered.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateAnswered.Location = New System.Drawing.Point(8, 128)
        Me.lblDateAnswered.Name = "lblDateAnswered"
        Me.lblDateAnswered.Size = New System.Drawing.Size(120, 16)
        Me.lblDateAnswered.TabIndex = 12
        Me.lblDateAnswered.Text = "Date Answered"
        '
        'txtDateRequired
        '
        Me.txtDateRequired.Location = New System.Drawing.Point(8, 104)
        Me.txtDateRequired.Name = "txtDateRequired"
        Me.txtDateRequired.Size = New System.Drawing.Size(120, 20)
        Me.txtDateRequired.TabIndex = 11
        '
        'lblDateRequired
        '
        Me.lblDateRequired.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateRequired.Location = New System.Drawing.Point(8, 88)
        Me.lblDateRequired.Name = "lblDateRequired"
        Me.lblDateRequired.Size = New System.Drawing.Size(120, 16)
        Me.lblDateRequired.TabIndex = 10
        Me.lblDateRequired.Text = "Date Required"
        '
        'txtDateCreated
        '
        Me.txtDateCreated.Location = New System.Drawing.Point(8, 64)
        Me.txtDateCreated.Name = "txtDateCreated"
        Me.txtDateCreated.Size = New System.Drawing.Size(120, 20)
        Me.txtDateCreated.TabIndex = 9
        '
        'lblDateCreated
        '
        Me.lblDateCreated.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateCreated.Location = New System.Drawing.Point(8, 48)
        Me.lblDateCreated.Name = "lblDateCreated"
        Me.lblDateCreated.Size = New System.Drawing.Size(120, 16)
        Me.lblDateCreated.TabIndex = 8
        Me.lblDateCreated.Text = "Date Created"
        '
        'chkClosed
        '
        Me.chkClosed.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkClosed.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkClosed.Location = New System.Drawing.Point(616, 8)
        Me.chkClosed.Name = "chkClosed"
        Me.chkClosed.Size = New System.Drawing.Size(56, 32)
        Me.chkClosed.TabIndex = 7
        Me.chkClosed.Text = "Closed"
        Me.chkClosed.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'chkOfficial
        '
        Me.chkOfficial.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkOfficial.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOfficial.Location = New System.Drawing.Point(560, 8)
        Me.chkOfficial.Name = "chkOfficial"
        Me.chkOfficial.Size = New System.Drawing.Size(56, 32)
        Me.chkOfficial.TabIndex = 6
        Me.chkOfficial.Text = "Official"
        Me.chkOfficial.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmbImportance
        '
        Me.cmbImportance.Location = New System.Drawing.Point(448, 24)
        Me.cmbImportance.Name = "cmbImportance"
        Me.cmbImportance.Size = New System.Drawing.Size(96, 21)
        Me.cmbImportance.TabIndex = 5
        '
        'lblImportance
        '
        Me.lblImportance.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportance.Location = New System.Drawing.Point(448, 8)
        Me.lblImportance.Name = "lblImportance"
        Me.lblImportance.Size = New System.Drawing.Size(72, 16)
        Me.lblImportance.TabIndex = 4
        Me.lblImportance.Text = "Importance"
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(136, 24)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(304, 20)
        Me.txtSubject.TabIndex = 3
        '
        'lblSubject
        '
        Me.lblSubject.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubject.Location = New System.Drawing.Point(136, 8)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(120, 16)
        Me.lblSubject.TabIndex = 2
        Me.lblSubject.Text = "Subject"
        '
        'txtRFINumber
        '
        Me.txtRFINumber.Location = New System.Drawing.Point(8, 24)
        Me.txtRFINumber.Name = "txtRFINumber"
        Me.txtRFINumber.Size = New System.Drawing.Size(120, 20)
        Me.txtRFINumber.TabIndex = 1
        '
        'lblRFINumber
        '
        Me.lblRFINumber.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRFINumber.Location = New System.Drawing.Point(8, 8)
        Me.lblRFINumber.Name = "lblRFINumber"
        Me.lblRFINumber.Size = New System.Drawing.Size(120, 16)
        Me.lblRFINumber.TabIndex = 0
        Me.lblRFINumber.Text = "Project RFI Number"
        '
        'tabNotes
        '
        Me.tabNotes.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabNotes.Controls.Add(Me.lvwDrawingValues)
        Me.tabNotes.Controls.Add(Me.btnAddAdditionalItem)
        Me.tabNotes.Controls.Add(Me.lblDrawingValues)
        Me.tabNotes.Controls.Add(Me.lblDrawing)
        Me.tabNotes.Controls.Add(Me.txtComments)
        Me.tabNotes.Controls.Add(Me.lblComments)
        Me.tabNotes.Controls.Add(Me.txtSuggestion)
        Me.tabNotes.Controls.Add(Me.lblSuggestion)
        Me.tabNotes.Location = New System.Drawing.Point(4, 22)
        Me.tabNotes.Name = "tabNotes"
        Me.tabNotes.Size = New System.Drawing.Size(720, 414)
        Me.tabNotes.TabIndex = 1
        Me.tabNotes.Text = "Notes"
        '
        'lvwDrawingValues
        '
        Me.lvwDrawingValues.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwDrawingValues.Location = New System.Drawing.Point(8, 312)
        Me.lvwDrawingValues.Name = "lvwDrawingValues"
        Me.lvwDrawingValues.Size = New System.Drawing.Size(704, 60)
        Me.lvwDrawingValues.TabIndex = 39
        Me.lvwDrawingValues.UseCompatibleStateImageBehavior = False
        '
        'btnAddAdditionalItem
        '
        Me.btnAddAdditionalItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddAdditionalItem.BackColor = System.Drawing.Color.Transparent
        Me.btnAddAdditionalItem.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.DrawingPrintColor
        Me.btnAddAdditionalItem.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnAddAdditionalItem.Location = New System.Drawing.Point(284, 384)
        Me.btnAddAdditionalItem.Name = "btnAddAdditionalItem"
        Me.btnAddAdditionalItem.Size = New System.Drawing.Size(152, 21)
        Me.btnAddAdditionalItem.TabIndex = 38
        Me.btnAddAdditionalItem.Text = "Add Additional Drawings"
        Me.btnAddAdditionalItem.UseVisualStyleBackColor = False
        '
        'lblDrawingValues
        '
        Me.lblDrawingValues.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDrawingValues.Enabled = False
        Me.lblDrawingValues.Location = New System.Drawing.Point(16, 224)
        Me.lblDrawingValues.Name = "lblDrawingValues"
        Me.lblDrawingValues.Size = New System.Drawing.Size(704, 60)
        Me.lblDrawingValues.TabIndex = 37
        Me.lblDrawingValues.Visible = False
        '
        'lblDrawing
        '
        Me.lblDrawing.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDrawing.AutoSize = True
        Me.lblDrawing.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDrawing.Location = New System.Drawing.Point(8, 288)
        Me.lblDrawing.Name = "lblDrawing"
        Me.lblDrawing.Size = New System.Drawing.Size(54, 15)
        Me.lblDrawing.TabIndex = 36
        Me.lblDrawing.Text = "Drawing"
        '
        'txtComments
        '
        Me.txtComments.AcceptsReturn = True
        Me.txtComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComments.Location = New System.Drawing.Point(360, 24)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(348, 256)
        Me.txtComments.TabIndex = 35
        '
        'lblComments
        '
        Me.lblComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblComments.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComments.Location = New System.Drawing.Point(360, 8)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(120, 16)
        Me.lblComments.TabIndex = 34
        Me.lblComments.Text = "Comments"
        '
        'txtSuggestion
        '
        Me.txtSuggestion.AcceptsReturn = True
        Me.txtSuggestion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSuggestion.Location = New System.Drawing.Point(8, 24)
        Me.txtSuggestion.Multiline = True
        Me.txtSuggestion.Name = "txtSuggestion"
        Me.txtSuggestion.Size = New System.Drawing.Size(348, 256)
        Me.txtSuggestion.TabIndex = 33
        '
        'lblSuggestion
        '
        Me.lblSuggestion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSuggestion.Location = New System.Drawing.Point(8, 8)
        Me.lblSuggestion.Name = "lblSuggestion"
        Me.lblSuggestion.Size = New System.Drawing.Size(120, 16)
        Me.lblSuggestion.TabIndex = 32
        Me.lblSuggestion.Text = "Suggestion"
        '
        'btnSubmit
        '
        Me.btnSubmit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSubmit.BackColor = System.Drawing.Color.Transparent
        Me.btnSubmit.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.Submit
        Me.btnSubmit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnSubmit.Location = New System.Drawing.Point(584, 456)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(70, 21)
        Me.btnSubmit.TabIndex = 1
        Me.btnSubmit.Text = "Submit"
        Me.btnSubmit.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.DrawingPrintColor
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(664, 456)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(70, 21)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'mnuRFI
        '
        Me.mnuRFI.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpen, Me.mnuSave})
        Me.mnuFile.Text = "&File"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 0
        Me.mnuOpen.Text = "&Open"
        '
        'mnuSave
        '
        Me.mnuSave.Index = 1
        Me.mnuSave.Text = "&Save"
        '
        'dlgRequestForInformationDetails
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(744, 486)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSubmit)
        Me.Controls.Add(Me.tabRFI)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Menu = Me.mnuRFI
        Me.MinimizeBox = False
        Me.Name = "dlgRequestForInformationDetails"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Request for Information"
        Me.tabRFI.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.tabGeneral.PerformLayout()
        Me.tabNotes.ResumeLayout(False)
        Me.tabNotes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
