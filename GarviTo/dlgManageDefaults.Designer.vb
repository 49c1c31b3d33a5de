<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgManageDefaults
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
        Me.tabManageDefaults = New PelnoRa.LANLARELTabControl
        Me.tabPreferences = New System.Windows.Forms.TabPage
        Me.chkAllowServerOverRide = New System.Windows.Forms.CheckBox
        Me.chkShowAllDocuments = New System.Windows.Forms.CheckBox
        Me.chkAutoExpandFolders = New System.Windows.Forms.CheckBox
        Me.tabContextMenus = New System.Windows.Forms.TabPage
        Me.chkView = New System.Windows.Forms.CheckBox
        Me.chkRevise = New System.Windows.Forms.CheckBox
        Me.chkUndoCheckout = New System.Windows.Forms.CheckBox
        Me.chkSubmitChanges = New System.Windows.Forms.CheckBox
        Me.chkExtract = New System.Windows.Forms.CheckBox
        Me.chkEdit = New System.Windows.Forms.CheckBox
        Me.chkOpen = New System.Windows.Forms.CheckBox
        Me.tabLocal = New System.Windows.Forms.TabPage
        Me.btnDelete = New PelnoRa.LANLARELButton
        Me.lblTempFiles = New System.Windows.Forms.Label
        Me.tabPDM = New System.Windows.Forms.TabPage
        Me.chkPromptToSaveSyncs = New System.Windows.Forms.CheckBox
        Me.pnlSynchronizeFormats = New System.Windows.Forms.GroupBox
        Me.chkDesignFormat = New System.Windows.Forms.CheckBox
        Me.chkPrintableFormat = New System.Windows.Forms.CheckBox
        Me.chkViewableFormat = New System.Windows.Forms.CheckBox
        Me.pnlViewableAction = New System.Windows.Forms.GroupBox
        Me.chkAdvancedViewAction = New System.Windows.Forms.CheckBox
        Me.cboViewableAction = New System.Windows.Forms.ComboBox
        Me.lblThumbnailSize = New System.Windows.Forms.Label
        Me.cboThumbnailSize = New System.Windows.Forms.ComboBox
        Me.btnOk = New PelnoRa.LANLARELButton
        Me.btnCancel = New PelnoRa.LANLARELButton
        Me.btnRestoreDefaults = New PelnoRa.LANLARELButton
        Me.pnlSynchronizeErrors = New System.Windows.Forms.GroupBox
        Me.chkDeferErrors = New System.Windows.Forms.CheckBox
        Me.cboErrorAbortLevel = New System.Windows.Forms.ComboBox
        Me.txtErrorAbortLevel = New System.Windows.Forms.Label
        Me.tabManageDefaults.SuspendLayout()
        Me.tabPreferences.SuspendLayout()
        Me.tabContextMenus.SuspendLayout()
        Me.tabLocal.SuspendLayout()
        Me.tabPDM.SuspendLayout()
        Me.pnlSynchronizeFormats.SuspendLayout()
        Me.pnlViewableAction.SuspendLayout()
        Me.pnlSynchronizeErrors.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabManageDefaults
        '
        Me.tabManageDefaults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabManageDefaults.Controls.Add(Me.tabPreferences)
        Me.tabManageDefaults.Controls.Add(Me.tabContextMenus)
        Me.tabManageDefaults.Controls.Add(Me.tabLocal)
        Me.tabManageDefaults.Controls.Add(Me.tabPDM)
        Me.tabManageDefaults.LANLARELBackColor = System.Drawing.Color.WhiteSmoke
        Me.tabManageDefaults.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabManageDefaults.Location = New System.Drawing.Point(12, 12)
        Me.tabManageDefaults.Name = "tabManageDefaults"
        Me.tabManageDefaults.SelectedIndex = 0
        Me.tabManageDefaults.Size = New System.Drawing.Size(381, 376)
        Me.tabManageDefaults.TabIndex = 0
        '
        'tabPreferences
        '
        Me.tabPreferences.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabPreferences.Controls.Add(Me.chkAllowServerOverRide)
        Me.tabPreferences.Controls.Add(Me.chkShowAllDocuments)
        Me.tabPreferences.Controls.Add(Me.chkAutoExpandFolders)
        Me.tabPreferences.Location = New System.Drawing.Point(4, 22)
        Me.tabPreferences.Name = "tabPreferences"
        Me.tabPreferences.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPreferences.Size = New System.Drawing.Size(373, 307)
        Me.tabPreferences.TabIndex = 0
        Me.tabPreferences.Text = " Preferences "
        Me.tabPreferences.UseVisualStyleBackColor = True
        '
        'chkAllowServerOverRide
        '
        Me.chkAllowServerOverRide.AutoSize = True
        Me.chkAllowServerOverRide.BackColor = System.Drawing.Color.Transparent
        Me.chkAllowServerOverRide.Checked = True
        Me.chkAllowServerOverRide.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllowServerOverRide.Location = New System.Drawing.Point(24, 62)
        Me.chkAllowServerOverRide.Name = "chkAllowServerOverRide"
        Me.chkAllowServerOverRide.Size = New System.Drawing.Size(166, 17)
        Me.chkAllowServerOverRide.TabIndex = 2
        Me.chkAllowServerOverRide.Text = "Check Server for Preferences"
        Me.chkAllowServerOverRide.UseVisualStyleBackColor = False
        '
        'chkShowAllDocuments
        '
        Me.chkShowAllDocuments.AutoSize = True
        Me.chkShowAllDocuments.BackColor = System.Drawing.Color.Transparent
        Me.chkShowAllDocuments.Location = New System.Drawing.Point(24, 39)
        Me.chkShowAllDocuments.Name = "chkShowAllDocuments"
        Me.chkShowAllDocuments.Size = New System.Drawing.Size(124, 17)
        Me.chkShowAllDocuments.TabIndex = 1
        Me.chkShowAllDocuments.Text = "Show All Documents"
        Me.chkShowAllDocuments.UseVisualStyleBackColor = False
        '
        'chkAutoExpandFolders
        '
        Me.chkAutoExpandFolders.AutoSize = True
        Me.chkAutoExpandFolders.BackColor = System.Drawing.Color.Transparent
        Me.chkAutoExpandFolders.Location = New System.Drawing.Point(24, 16)
        Me.chkAutoExpandFolders.Name = "chkAutoExpandFolders"
        Me.chkAutoExpandFolders.Size = New System.Drawing.Size(124, 17)
        Me.chkAutoExpandFolders.TabIndex = 0
        Me.chkAutoExpandFolders.Text = "Auto Expand Folders"
        Me.chkAutoExpandFolders.UseVisualStyleBackColor = False
        '
        'tabContextMenus
        '
        Me.tabContextMenus.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabContextMenus.Controls.Add(Me.chkView)
        Me.tabContextMenus.Controls.Add(Me.chkRevise)
        Me.tabContextMenus.Controls.Add(Me.chkUndoCheckout)
        Me.tabContextMenus.Controls.Add(Me.chkSubmitChanges)
        Me.tabContextMenus.Controls.Add(Me.chkExtract)
        Me.tabContextMenus.Controls.Add(Me.chkEdit)
        Me.tabContextMenus.Controls.Add(Me.chkOpen)
        Me.tabContextMenus.Location = New System.Drawing.Point(4, 22)
        Me.tabContextMenus.Name = "tabContextMenus"
        Me.tabContextMenus.Size = New System.Drawing.Size(373, 307)
        Me.tabContextMenus.TabIndex = 1
        Me.tabContextMenus.Text = " Context Menus "
        Me.tabContextMenus.UseVisualStyleBackColor = True
        '
        'chkView
        '
        Me.chkView.AutoSize = True
        Me.chkView.Location = New System.Drawing.Point(141, 86)
        Me.chkView.Name = "chkView"
        Me.chkView.Size = New System.Drawing.Size(49, 17)
        Me.chkView.TabIndex = 8
        Me.chkView.Text = "View"
        Me.chkView.UseVisualStyleBackColor = True
        '
        'chkRevise
        '
        Me.chkRevise.AutoSize = True
        Me.chkRevise.Location = New System.Drawing.Point(141, 63)
        Me.chkRevise.Name = "chkRevise"
        Me.chkRevise.Size = New System.Drawing.Size(59, 17)
        Me.chkRevise.TabIndex = 7
        Me.chkRevise.Text = "Revise"
        Me.chkRevise.UseVisualStyleBackColor = True
        '
        'chkUndoCheckout
        '
        Me.chkUndoCheckout.AutoSize = True
        Me.chkUndoCheckout.Checked = True
        Me.chkUndoCheckout.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUndoCheckout.Location = New System.Drawing.Point(24, 109)
        Me.chkUndoCheckout.Name = "chkUndoCheckout"
        Me.chkUndoCheckout.Size = New System.Drawing.Size(106, 17)
        Me.chkUndoCheckout.TabIndex = 4
        Me.chkUndoCheckout.Text = "Undo Check Out"
        Me.chkUndoCheckout.UseVisualStyleBackColor = True
        '
        'chkSubmitChanges
        '
        Me.chkSubmitChanges.AutoSize = True
        Me.chkSubmitChanges.Checked = True
        Me.chkSubmitChanges.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSubmitChanges.Location = New System.Drawing.Point(24, 86)
        Me.chkSubmitChanges.Name = "chkSubmitChanges"
        Me.chkSubmitChanges.Size = New System.Drawing.Size(103, 17)
        Me.chkSubmitChanges.TabIndex = 3
        Me.chkSubmitChanges.Text = "Submit Changes"
        Me.chkSubmitChanges.UseVisualStyleBackColor = True
        '
        'chkExtract
        '
        Me.chkExtract.AutoSize = True
        Me.chkExtract.Checked = True
        Me.chkExtract.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExtract.Location = New System.Drawing.Point(24, 63)
        Me.chkExtract.Name = "chkExtract"
        Me.chkExtract.Size = New System.Drawing.Size(59, 17)
        Me.chkExtract.TabIndex = 2
        Me.chkExtract.Text = "Extract"
        Me.chkExtract.UseVisualStyleBackColor = True
        '
        'chkEdit
        '
        Me.chkEdit.AutoSize = True
        Me.chkEdit.Checked = True
        Me.chkEdit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEdit.Location = New System.Drawing.Point(24, 40)
        Me.chkEdit.Name = "chkEdit"
        Me.chkEdit.Size = New System.Drawing.Size(44, 17)
        Me.chkEdit.TabIndex = 1
        Me.chkEdit.Text = "Edit"
        Me.chkEdit.UseVisualStyleBackColor = True
        '
        'chkOpen
        '
        Me.chkOpen.AutoSize = True
        Me.chkOpen.Checked = True
        Me.chkOpen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOpen.Location = New System.Drawing.Point(24, 17)
        Me.chkOpen.Name = "chkOpen"
        Me.chkOpen.Size = New System.Drawing.Size(52, 17)
        Me.chkOpen.TabIndex = 0
        Me.chkOpen.Text = "Open"
        Me.chkOpen.UseVisualStyleBackColor = True
        '
        'tabLocal
        '
        Me.tabLocal.Controls.Add(Me.btnDelete)
        Me.tabLocal.Controls.Add(Me.lblTempFiles)
        Me.tabLocal.Location = New System.Drawing.Point(4, 22)
        Me.tabLocal.Name = "tabLocal"
        Me.tabLocal.Size = New System.Drawing.Size(373, 307)
        Me.tabLocal.TabIndex = 2
        Me.tabLocal.Text = " Local "
        Me.tabLocal.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.BackColor = System.Drawing.Color.Transparent
        Me.btnDelete.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.LANLAREL_Cancel
        Me.btnDelete.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnDelete.Location = New System.Drawing.Point(23, 39)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(70, 21)
        Me.btnDelete.TabIndex = 8
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'lblTempFiles
        '
        Me.lblTempFiles.AutoSize = True
        Me.lblTempFiles.Location = New System.Drawing.Point(20, 13)
        Me.lblTempFiles.Name = "lblTempFiles"
        Me.lblTempFiles.Size = New System.Drawing.Size(118, 13)
        Me.lblTempFiles.TabIndex = 0
        Me.lblTempFiles.Text = "Delete all local content."
        '
        'tabPDM
        '
        Me.tabPDM.Controls.Add(Me.pnlSynchronizeErrors)
        Me.tabPDM.Controls.Add(Me.chkPromptToSaveSyncs)
        Me.tabPDM.Controls.Add(Me.pnlSynchronizeFormats)
        Me.tabPDM.Controls.Add(Me.pnlViewableAction)
        Me.tabPDM.Controls.Add(Me.lblThumbnailSize)
        Me.tabPDM.Controls.Add(Me.cboThumbnailSize)
        Me.tabPDM.Location = New System.Drawing.Point(4, 22)
        Me.tabPDM.Name = "tabPDM"
        Me.tabPDM.Size = New System.Drawing.Size(373, 350)
        Me.tabPDM.TabIndex = 3
        Me.tabPDM.Text = "PDM"
        Me.tabPDM.UseVisualStyleBackColor = True
        '
        'chkPromptToSaveSyncs
        '
        Me.chkPromptToSaveSyncs.AutoSize = True
        Me.chkPromptToSaveSyncs.Location = New System.Drawing.Point(37, 314)
        Me.chkPromptToSaveSyncs.Name = "chkPromptToSaveSyncs"
        Me.chkPromptToSaveSyncs.Size = New System.Drawing.Size(186, 17)
        Me.chkPromptToSaveSyncs.TabIndex = 12
        Me.chkPromptToSaveSyncs.Text = "Prompt To Save Synchronizations"
        Me.chkPromptToSaveSyncs.UseVisualStyleBackColor = True
        '
        'pnlSynchronizeFormats
        '
        Me.pnlSynchronizeFormats.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSynchronizeFormats.Controls.Add(Me.chkDesignFormat)
        Me.pnlSynchronizeFormats.Controls.Add(Me.chkPrintableFormat)
        Me.pnlSynchronizeFormats.Controls.Add(Me.chkViewableFormat)
        Me.pnlSynchronizeFormats.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlSynchronizeFormats.Location = New System.Drawing.Point(12, 113)
        Me.pnlSynchronizeFormats.Name = "pnlSynchronizeFormats"
        Me.pnlSynchronizeFormats.Size = New System.Drawing.Size(345, 113)
        Me.pnlSynchronizeFormats.TabIndex = 11
        Me.pnlSynchronizeFormats.TabStop = False
        Me.pnlSynchronizeFormats.Text = "Synchronize Formats"
        '
        'chkDesignFormat
        '
        Me.chkDesignFormat.AutoSize = True
        Me.chkDesignFormat.Checked = True
        Me.chkDesignFormat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDesignFormat.Location = New System.Drawing.Point(25, 65)
        Me.chkDesignFormat.Name = "chkDesignFormat"
        Me.chkDesignFormat.Size = New System.Drawing.Size(94, 17)
        Me.chkDesignFormat.TabIndex = 2
        Me.chkDesignFormat.Text = "Design Format"
        Me.chkDesignFormat.UseVisualStyleBackColor = True
        '
        'chkPrintableFormat
        '
        Me.chkPrintableFormat.AutoSize = True
        Me.chkPrintableFormat.Location = New System.Drawing.Point(25, 42)
        Me.chkPrintableFormat.Name = "chkPrintableFormat"
        Me.chkPrintableFormat.Size = New System.Drawing.Size(102, 17)
        Me.chkPrintableFormat.TabIndex = 1
        Me.chkPrintableFormat.Text = "Printable Format"
        Me.chkPrintableFormat.UseVisualStyleBackColor = True
        '
        'chkViewableFormat
        '
        Me.chkViewableFormat.AutoSize = True
        Me.chkViewableFormat.Checked = True
        Me.chkViewableFormat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkViewableFormat.Location = New System.Drawing.Point(25, 19)
        Me.chkViewableFormat.Name = "chkViewableFormat"
        Me.chkViewableFormat.Size = New System.Drawing.Size(104, 17)
        Me.chkViewableFormat.TabIndex = 0
        Me.chkViewableFormat.Text = "Viewable Format"
        Me.chkViewableFormat.UseVisualStyleBackColor = True
        '
        'pnlViewableAction
        '
        Me.pnlViewableAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlViewableAction.Controls.Add(Me.chkAdvancedViewAction)
        Me.pnlViewableAction.Controls.Add(Me.cboViewableAction)
        Me.pnlViewableAction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlViewableAction.Location = New System.Drawing.Point(12, 53)
        Me.pnlViewableAction.Name = "pnlViewableAction"
        Me.pnlViewableAction.Size = New System.Drawing.Size(345, 54)
        Me.pnlViewableAction.TabIndex = 10
        Me.pnlViewableAction.TabStop = False
        Me.pnlViewableAction.Text = "Viewable Action"
        '
        'chkAdvancedViewAction
        '
        Me.chkAdvancedViewAction.AutoSize = True
        Me.chkAdvancedViewAction.CheckAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkAdvancedViewAction.Location = New System.Drawing.Point(279, 9)
        Me.chkAdvancedViewAction.Name = "chkAdvancedViewAction"
        Me.chkAdvancedViewAction.Size = New System.Drawing.Size(60, 31)
        Me.chkAdvancedViewAction.TabIndex = 11
        Me.chkAdvancedViewAction.Text = "Advanced"
        Me.chkAdvancedViewAction.UseVisualStyleBackColor = True
        '
        'cboViewableAction
        '
        Me.cboViewableAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboViewableAction.FormattingEnabled = True
        Me.cboViewableAction.Items.AddRange(New Object() {"Automatic"})
        Me.cboViewableAction.Location = New System.Drawing.Point(25, 19)
        Me.cboViewableAction.Name = "cboViewableAction"
        Me.cboViewableAction.Size = New System.Drawing.Size(248, 21)
        Me.cboViewableAction.TabIndex = 10
        '
        'lblThumbnailSize
        '
        Me.lblThumbnailSize.AutoSize = True
        Me.lblThumbnailSize.Location = New System.Drawing.Point(18, 10)
        Me.lblThumbnailSize.Name = "lblThumbnailSize"
        Me.lblThumbnailSize.Size = New System.Drawing.Size(79, 13)
        Me.lblThumbnailSize.TabIndex = 6
        Me.lblThumbnailSize.Text = "Thumbnail Size"
        '
        'cboThumbnailSize
        '
        Me.cboThumbnailSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboThumbnailSize.FormattingEnabled = True
        Me.cboThumbnailSize.Items.AddRange(New Object() {" 50%", " 66%", " 80%", "100%", "125%", "150%", "200%"})
        Me.cboThumbnailSize.Location = New System.Drawing.Point(37, 26)
        Me.cboThumbnailSize.Name = "cboThumbnailSize"
        Me.cboThumbnailSize.Size = New System.Drawing.Size(166, 21)
        Me.cboThumbnailSize.TabIndex = 5
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.LANLAREL_Ok
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnOk.Location = New System.Drawing.Point(238, 398)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(70, 21)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.LANLAREL_Cancel
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(323, 398)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(70, 21)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnRestoreDefaults
        '
        Me.btnRestoreDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRestoreDefaults.BackColor = System.Drawing.Color.Transparent
        Me.btnRestoreDefaults.ColorMode = PelnoRa.LANLARELButton.ColorModeEnum.LANLAREL_Cancel
        Me.btnRestoreDefaults.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnRestoreDefaults.Location = New System.Drawing.Point(111, 398)
        Me.btnRestoreDefaults.Name = "btnRestoreDefaults"
        Me.btnRestoreDefaults.Size = New System.Drawing.Size(108, 21)
        Me.btnRestoreDefaults.TabIndex = 7
        Me.btnRestoreDefaults.Text = "Restore Defaults"
        Me.btnRestoreDefaults.UseVisualStyleBackColor = True
        '
        'pnlSynchronizeErrors
        '
        Me.pnlSynchronizeErrors.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSynchronizeErrors.Controls.Add(Me.txtErrorAbortLevel)
        Me.pnlSynchronizeErrors.Controls.Add(Me.cboErrorAbortLevel)
        Me.pnlSynchronizeErrors.Controls.Add(Me.chkDeferErrors)
        Me.pnlSynchronizeErrors.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlSynchronizeErrors.Location = New System.Drawing.Point(12, 232)
        Me.pnlSynchronizeErrors.Name = "pnlSynchronizeErrors"
        Me.pnlSynchronizeErrors.Size = New System.Drawing.Size(345, 76)
        Me.pnlSynchronizeErrors.TabIndex = 14
        Me.pnlSynchronizeErrors.TabStop = False
        Me.pnlSynchronizeErrors.Text = "Synchronize Errors"
        '
        'chkDeferErrors
        '
        Me.chkDeferErrors.AutoSize = True
        Me.chkDeferErrors.Checked = True
        Me.chkDeferErrors.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDeferErrors.Location = New System.Drawing.Point(25, 19)
        Me.chkDeferErrors.Name = "chkDeferErrors"
        Me.chkDeferErrors.Size = New System.Drawing.Size(112, 17)
        Me.chkDeferErrors.TabIndex = 0
        Me.chkDeferErrors.Text = "Accumulate Errors"
        Me.chkDeferErrors.UseVisualStyleBackColor = True
        '
        'cboErrorAbortLevel
        '
        Me.cboErrorAbortLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboErrorAbortLevel.FormattingEnabled = True
        Me.cboErrorAbortLevel.Items.AddRange(New Object() {"1", "5", "25", "100", "500", "1000", "2000", "5000"})
        Me.cboErrorAbortLevel.Location = New System.Drawing.Point(25, 42)
        Me.cboErrorAbortLevel.Name = "cboErrorAbortLevel"
        Me.cboErrorAbortLevel.Size = New System.Drawing.Size(60, 21)
        Me.cboErrorAbortLevel.TabIndex = 14
        '
        'txtErrorAbortLevel
        '
        Me.txtErrorAbortLevel.AutoSize = True
        Me.txtErrorAbortLevel.Location = New System.Drawing.Point(91, 50)
        Me.txtErrorAbortLevel.Name = "txtErrorAbortLevel"
        Me.txtErrorAbortLevel.Size = New System.Drawing.Size(204, 13)
        Me.txtErrorAbortLevel.TabIndex = 15
        Me.txtErrorAbortLevel.Text = "Quit Synchronization after this many errors"
        '
        'dlgManageDefaults
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(405, 431)
        Me.Controls.Add(Me.btnRestoreDefaults)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.tabManageDefaults)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "dlgManageDefaults"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Manage File Sharing Preferences"
        Me.tabManageDefaults.ResumeLayout(False)
        Me.tabPreferences.ResumeLayout(False)
        Me.tabPreferences.PerformLayout()
        Me.tabContextMenus.ResumeLayout(False)
        Me.tabContextMenus.PerformLayout()
        Me.tabLocal.ResumeLayout(False)
        Me.tabLocal.PerformLayout()
        Me.tabPDM.ResumeLayout(False)
        Me.tabPDM.PerformLayout()
        Me.pnlSynchronizeFormats.ResumeLayout(False)
        Me.pnlSynchronizeFormats.PerformLayout()
        Me.pnlViewableAction.ResumeLayout(False)
        Me.pnlViewableAction.PerformLayout()
        Me.pnlSynchronizeErrors.ResumeLayout(False)
        Me.pnlSynchronizeErrors.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabPreferences As System.Windows.Forms.TabPage
    Friend WithEvents btnOk As PelnoRa.LANLARELButton
    Friend WithEvents btnCancel As PelnoRa.LANLARELButton
    Friend WithEvents tabContextMenus As System.Windows.Forms.TabPage
    Friend WithEvents btnRestoreDefaults As PelnoRa.LANLARELButton
    Friend WithEvents chkAllowServerOverRide As System.Windows.Forms.CheckBox
    Friend WithEvents chkOpen As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubmitChanges As System.Windows.Forms.CheckBox
    Friend WithEvents chkExtract As System.Windows.Forms.CheckBox
    Friend WithEvents chkEdit As System.Windows.Forms.CheckBox
    Friend WithEvents chkUndoCheckout As System.Windows.Forms.CheckBox
    Friend WithEvents chkRevise As System.Windows.Forms.CheckBox
    Public WithEvents chkShowAllDocuments As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoExpandFolders As System.Windows.Forms.CheckBox
    Friend WithEvents chkView As System.Windows.Forms.CheckBox
    Friend WithEvents tabLocal As System.Windows.Forms.TabPage
    Friend WithEvents lblTempFiles As System.Windows.Forms.Label
    Friend WithEvents btnDelete As PelnoRa.LANLARELButton
    Friend WithEvents lblThumbnailSize As System.Windows.Forms.Label
    Friend WithEvents pnlViewableAction As System.Windows.Forms.GroupBox
    Friend WithEvents pnlSynchronizeFormats As System.Windows.Forms.GroupBox
    Friend WithEvents chkViewableFormat As System.Windows.Forms.CheckBox
    Friend WithEvents chkAdvancedViewAction As System.Windows.Forms.CheckBox
    Friend WithEvents chkDesignFormat As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintableFormat As System.Windows.Forms.CheckBox
    Public WithEvents tabPDM As System.Windows.Forms.TabPage
    Friend WithEvents cboViewableAction As System.Windows.Forms.ComboBox
    Public WithEvents cboThumbnailSize As System.Windows.Forms.ComboBox
    Public WithEvents tabManageDefaults As PelnoRa.LANLARELTabControl
    Friend WithEvents chkPromptToSaveSyncs As System.Windows.Forms.CheckBox
    Friend WithEvents pnlSynchronizeErrors As System.Windows.Forms.GroupBox
    Friend WithEvents chkDeferErrors As System.Windows.Forms.CheckBox
    Friend WithEvents txtErrorAbortLevel As System.Windows.Forms.Label
    Public WithEvents cboErrorAbortLevel As System.Windows.Forms.ComboBox
End Class
