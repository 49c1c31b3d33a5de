' Builds an attribute-entry dialog at run time from a list of attribute definitions and named
' value lists that the caller supplies through write-only properties before calling ConfigureForm.
' ConfigureForm lays out one row per definition: a bold name label, a "(type)" label, a red
' asterisk when the value is required, and a ComboBox or TextBox whose Tag holds that definition.
' Date, Integer and Double text boxes get Validating handlers that tint bad input and cancel the
' focus change. The OK handler walks the tagged controls and returns OK only when every required
' field has text.
Imports PelnoRa
Partial Public Class dlgAttributes

    ' Class Variables
    Const LANLAREL_Attrib_Desc_Id As String = "PROPDESC"
    ''' <summary>
    ''' Enumerated by ConfigureForm to build the rows; if it is still Nothing there, ConfigureForm
    ''' alerts, sets Cancel and builds nothing.
    ''' </summary>
    Dim oAttDef As DORVODOR_LANLAREL_AttributeDefList
    ''' <summary>
    ''' Indexed by each attribute's ListID to fill the combo boxes, so it must be set even when no
    ''' Combo or List attributes exist.
    ''' </summary>
    Dim oList As DORVODOR_LANLAREL_ListList
    ''' <summary>
    ''' Defaults to True, so the status frame stays visible unless the caller turns it off.
    ''' </summary>
    Dim bActiveDraft As Boolean = True

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

  Public WriteOnly Property AttributeDefinition() As DORVODOR_LANLAREL_AttributeDefList
    Set(ByVal Value As DORVODOR_LANLAREL_AttributeDefList)
      oAttDef = Value
    End Set
  End Property

  Public WriteOnly Property ComboList() As DORVODOR_LANLAREL_ListList
    Set(ByVal Value As DORVODOR_LANLAREL_ListList)
      oList = Value
    End Set
  End Property

  Public WriteOnly Property ShowActiveDraft() As Boolean
    Set(ByVal Value As Boolean)
      bActiveDraft = Value
    End Set
  End Property

  ''' <summary>
  ''' Positions the form, then caps its height at the working area of the screen holding its
  ''' top-left corner, e.g. a 1200 px form on a 1040 px working area becomes 1040 px.
  ''' </summary>
  Private Sub dlgAttributes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
    Dim m_objScreen As System.Windows.Forms.Screen

    'Position the form
    DFM_Core.Functions.UI.ValidateFormPosition(Me)

    'Shrink this window if needed
    m_objScreen = System.Windows.Forms.Screen.FromPoint(New Point(Me.Left, Me.Top))
    If Me.Height > m_objScreen.WorkingArea.Height Then
      Me.Height = m_objScreen.WorkingArea.Height
    End If

  End Sub

  ''' <summary>
  ''' Only controls with a Tag are checked, and ConfigureForm tags only the input controls, so the
  ''' labels are skipped. The first blank required field, with whitespace counting as blank, gets an
  ''' alert and focus. DialogResult is then left unset, so the dialog stays open.
  ''' </summary>
  Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
    For Each ctl As Control In pnlAttributes.Controls
      If ctl.Tag IsNot Nothing _
      AndAlso ctl.Text.Trim() = "" _
      AndAlso CType(ctl.Tag, DORVODOR_LANLAREL_AttributeDef).Required Then
        DFM_Core.Functions.ShowAlert("Required fields must contain values.  Please enter a value.", "Invalid Input", "OK", "", "", 1, 0, False)
        ctl.Focus()
        Exit Sub
      End If
    Next
    ' Setting DialogResult closes a modally shown form and hands OK back to the caller.
    Me.DialogResult = Windows.Forms.DialogResult.OK
  End Sub

  Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
  End Sub

  ''' <summary>
  ''' Builds the rows top-down, using iPos as the running y coordinate and starting 15 px from the
  ''' panel top.
  ''' </summary>
  Public Sub ConfigureForm()
    'Verify that the caller has set the Attibute Definitions
    If oAttDef Is Nothing Then
      DFM_Core.Functions.ShowAlert("Invalid use of AttributeDefinition property.", "Invalid Input", "OK", "", "", 1, 0, False)
      ' Returning Cancel with an empty panel tells the caller the dialog was misused.
      Me.DialogResult = Windows.Forms.DialogResult.Cancel
      Exit Sub
    End If

    If oList Is Nothing Then
      DFM_Core.Functions.ShowAlert("Invalid use of ComboList property.", "Invalid Input", "OK", "", "", 1, 0, False)
      Me.DialogResult = Windows.Forms.DialogResult.Cancel
      Exit Sub
    End If

    '------------------------------------------------------
    'Setup vars for layout
    '------------------------------------------------------
    Dim iPos As Integer = 15
    ' These fonts are created once and shared by every label and input control built in the loop.
    Dim lblAttribFont As New Font("Arial", 9, FontStyle.Bold)
    Dim lblTypeFont As New Font("Arial", 8.25, FontStyle.Regular)
    Dim lblRequiredFont As New Font("Arial", 13, FontStyle.Bold)
    Dim txtFont As New Font("Microsoft Sans Serif", 8.25, FontStyle.Regular)

    '------------------------------------------------------
    'Loop through one time for each attribute
    '------------------------------------------------------
    Dim builder As Graphics = pnlAttributes.CreateGraphics

    ' The panel Graphics object made just before this loop measures label text so each label is
    ' sized to fit its text. It is disposed once the loop ends.
    For Each oAttrib As DORVODOR_LANLAREL_AttributeDef In oAttDef

      '------------------------------------------------------
      'Add in the label: DisplayName
      '------------------------------------------------------
      Dim lblAttrib = New Label
      With lblAttrib
        .Top = iPos
        .Left = 9
        .Height = 20
        .Text = oAttrib.DisplayName.Trim()
        .TextAlign = ContentAlignment.MiddleLeft
        .Font = lblAttribFont
        ' Padding of 4 px is added to the measured width, e.g. 83.6 becomes 87.6 and is stored as
        ' the integer 88.
        .Width = builder.MeasureString(.Text, .Font).Width + 4
        .Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        .BackColor = System.Drawing.Color.Transparent
        .Visible = True
      End With
      pnlAttributes.Controls.Add(lblAttrib)

      '------------------------------------------------------
      'Add in the label: Type (Follows DisplayName)
      '------------------------------------------------------
      Dim lblType = New Label
      With lblType
        .Top = lblAttrib.Top
        ' The type label starts exactly where the name label ends, so its Left must be recomputed
        ' whenever the name label moves.
        .Left = lblAttrib.Left + lblAttrib.Width
        .Height = 20
        .TextAlign = ContentAlignment.MiddleLeft
        .Font = lblTypeFont
        .Text = "(" & oAttrib.Type.Trim() & ")"
        .Width = builder.MeasureString(.Text, .Font).Width + 10
        .Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        .BackColor = System.Drawing.Color.Transparent
        .BringToFront()
      End With
      pnlAttributes.Controls.Add(lblType)

      '------------------------------------------------------
      'Add in the label:  Required *
      '------------------------------------------------------
      If oAttrib.Required Then
        ' The asterisk goes 6 px left of the name label, and the label is moved 9 px right of it.
        ' For a label at (9,15) that puts the asterisk at (3,15), raised to Top 11 so the larger
        ' font lines up, and the label at (12,15). The type label is then pushed right to follow
        ' it.
        Dim lblFiltered = New Label
        With lblFiltered
          .Height = 16
          .Width = 15
          .Text = "*"
          .ForeColor = Color.Red
          .Font = lblRequiredFont
          .Location = New System.Drawing.Point(lblAttrib.Location.X - 6, lblAttrib.Location.Y)
          lblAttrib.Location = Nothing
          lblAttrib.Location = New System.Drawing.Point(lblFiltered.Location.X + 9, lblFiltered.Location.Y)
          lblType.Left = lblAttrib.Left + lblAttrib.Width
          .Top = lblAttrib.Top - 4
        End With
        pnlAttributes.Controls.Add(lblFiltered)
      End If

      '------------------------------------------------------
      'iPos is the next line in the dialog
      '------------------------------------------------------
      iPos += 22


      '------------------------------------------------------
      'Do we build a Text or Combo element?
      '------------------------------------------------------
      Select Case oAttrib.Type
        ' iPos has already advanced 22 px past the label row. "Combo" gives an editable drop-down
        ' and "List" allows only listed items. Type is compared untrimmed here while the label
        ' shows it trimmed, so a padded type falls through to the text box branch.
        Case "Combo", "List"

          '------------------------------------------------------
          'Dynamically add a combo box and set properties
          '------------------------------------------------------
          Dim cboField = New ComboBox
          With cboField
            .Top = iPos
            .Left = 9
            ' With Left at 9, subtracting 18 leaves a 9 px margin on each side, and the right
            ' anchor keeps that margin on resize.
            .Width = pnlAttributes.Width - 18
            .Height = 20
            .Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            .Font = txtFont
            .MaxLength = oAttrib.MaxLength
            .BackColor = System.Drawing.Color.White
            .BringToFront()
            .Visible = True

            If oAttrib.Type = "Combo" Then
              .DropDownStyle = ComboBoxStyle.DropDown
            Else
              .DropDownStyle = ComboBoxStyle.DropDownList
            End If

            '------------------------------------------------------
            'Load the items into the combo
            '------------------------------------------------------
            Dim items As DORVODOR_LANLAREL_ListItem
            ' Items are displayed through their ToString. Every item flagged DefaultItem is
            ' selected in turn, so the last flagged item ends up selected.
            For Each items In oList.Item(oAttrib.ListID)
              cboField.Items.Add(items)
              If items.DefaultItem Then
                cboField.SelectedItem = items
              End If
            Next
            ' The Tag marks this as an input control for btnOK_Click and carries the Required
            ' flag.
            .Tag = oAttrib
          End With
          pnlAttributes.Controls.Add(cboField)
        Case Else

          '------------------------------------------------------
          'Dynamically add a text box and set properties
          '------------------------------------------------------
          Dim txtField As New TextBox
          With txtField
            .Top = iPos
            .Left = 9
            ' The PROPDESC attribute gets a 57 px multiline box, and the row spacing below allows
            ' for that extra height.
            If oAttrib.ID = LANLAREL_Attrib_Desc_Id Then
              .Multiline = True
              .Size = New Size(pnlAttributes.Width - 18, 57)
            Else
              .Multiline = False
              .Size = New Size(pnlAttributes.Width - 18, 20)
            End If
            .BorderStyle = BorderStyle.Fixed3D
            .Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            .Font = txtFont
            .MaxLength = oAttrib.MaxLength
            .ReadOnly = False
            .BackColor = System.Drawing.Color.White
            .BringToFront()
            .Visible = True
            .Tag = oAttrib
          End With
          pnlAttributes.Controls.Add(txtField)

          '------------------------------------------------------
          'Add a Validation Event if needed
          '------------------------------------------------------
          Select Case oAttrib.Type
            ' Validators are attached only for these three types; any other type accepts free
            ' text.
            Case "Date"
              AddHandler txtField.Validating, AddressOf ValidateDate
            Case "Integer"
              AddHandler txtField.Validating, AddressOf ValidateInteger
            Case "Double"
              AddHandler txtField.Validating, AddressOf ValidateNumber
          End Select
      End Select

      '------------------------------------------------------
      'iPos is the next line in the dialog
      '------------------------------------------------------
      If oAttrib.ID = LANLAREL_Attrib_Desc_Id Then
        ' The row advance is the control height plus a 12 px gap: 57+12 for the description, 20+12
        ' otherwise. A normal row therefore takes 54 px in all.
        iPos += 69
      Else
        iPos += 32
      End If
    Next
    builder.Dispose()

    '------------------------------------------------------
    'do we need to add the draft/active radio buttons?
    '------------------------------------------------------
    If bActiveDraft = True Then
      ' When shown, the status frame keeps its designer position below the panel.
      fraStatus.Visible = True
    Else
      fraStatus.Visible = False
      ' Growing the panel down to the frame's bottom lets the fields use the space the hidden
      ' frame left.
      pnlAttributes.Height = fraStatus.Top + fraStatus.Height
    End If

    '------------------------------------------------------
    'The height of this form is set in the Form Designer
    '  I'd really like for this form to fill the ENTIRE
    '  screen, so check for the monitors height, and
    '  just set the form to the max size.
    '------------------------------------------------------
    Dim scr As System.Windows.Forms.Screen = Screen.FromControl(pnlAttributes)
    ' With the panel 300 px tall and eight normal rows (iPos 447), the form grows by 147 px if it
    ' stays below the screen height minus 50. Any other case, including fields that already fit,
    ' sets the form to the screen height minus 50.
    If iPos > pnlAttributes.Height AndAlso Me.Height + iPos - pnlAttributes.Height < (scr.Bounds.Height - 50) Then
      Me.Height = Me.Height + (iPos - pnlAttributes.Height)
    Else
      Me.Height = (scr.Bounds.Height - 50)
    End If

    'Let the panel scroll when the fields don't fit
    pnlAttributes.AutoScroll = True

  End Sub

  ''' <summary>
  ''' Blank text or anything IsDate accepts restores the normal window colour. Otherwise the text is
  ''' selected, the box is tinted and the cancel keeps focus in the box.
  ''' </summary>
  Private Sub ValidateDate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    If CType(sender, Control).Text = "" Or IsDate(CType(sender, Control).Text) Then
      CType(sender, Control).BackColor = Color.FromKnownColor(KnownColor.Window)
    Else
      CType(sender, TextBox).SelectAll()
      CType(sender, Control).BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
      e.Cancel = True
    End If
  End Sub

  ''' <summary>
  ''' The text must be numeric with no fractional part: "12.0" passes and stays as typed, while
  ''' "12.5" fails. Blank passes.
  ''' </summary>
  Private Sub ValidateInteger(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Dim sText As String = CType(sender, Control).Text
    If sText = "" OrElse (IsNumeric(sText) AndAlso CDbl(sText) = Math.Truncate(CDbl(sText))) Then
      CType(sender, Control).BackColor = Color.FromKnownColor(KnownColor.Window)
    Else
      CType(sender, TextBox).SelectAll()
      CType(sender, Control).BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
      e.Cancel = True
    End If
  End Sub

  ''' <summary>
  ''' A value that passes and begins with "." gets a leading zero, so ".5" becomes "0.5"; "-.5" is
  ''' left unchanged.
  ''' </summary>
  Private Sub ValidateNumber(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    If CType(sender, Control).Text = "" Or IsNumeric(CType(sender, Control).Text) Then
      If CType(sender, Control).Text.StartsWith(".") Then
        CType(sender, Control).Text = "0" & CType(sender, Control).Text
      End If
      CType(sender, Control).BackColor = Color.FromKnownColor(KnownColor.Window)
    Else
      CType(sender, TextBox).SelectAll()
      CType(sender, Control).BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
      e.Cancel = True
    End If
  End Sub

End Class
