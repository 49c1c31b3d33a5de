' Collects a request for information on a form, lets the user attach linked items, and saves the
' request as an XML file. The constructor hands the DFM object to the request before Load runs.
' Load wires date validation and shows any existing links. Each add-item click builds one link,
' through the remote service when online or the local store when offline, appends it and redraws
' the link label. OK checks the date, copies every field into the request, picks an unused file
' name in the RFI folder and saves.
Imports System.ComponentModel
Imports DFMcore
Imports DFMcore.DFM_Core
Imports PelnoRa


Public Class dlgRequestForInformation

  Public Sub New(ByVal DFM As DFM_Loose)

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    ' The field initializer has already created m_RFI by this point, so the DFM can be assigned
    ' here; the add-item and OK handlers read storage and online state from it.
    m_RFI.DFM = DFM
    'Add any initialization after the InitializeComponent() call

  End Sub

  Private m_RFI As New RequestForInformation

  Public Overloads ReadOnly Property RFI() As RequestForInformation
    Get
      Return m_RFI
    End Get
  End Property

  Private Sub dlgRequestForInformation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
    AddHandler txtDateCreated.Validating, AddressOf ValidateDate

    DisplayLinks()
  End Sub

  Private Sub ValidateDate(ByVal sender As Object, ByVal e As CancelEventArgs)

    With CType(sender, TextBox)
      ' Blank text passes here so the user can leave the box; OK rejects a blank date separately.
      ' Cancelling keeps focus in the box until the text parses as a date.
      If .Text = "" Or IsDate(.Text) Then
        .BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Window)
      Else
        .SelectAll()
        .BackColor = System.Drawing.Color.FromKnownColor(KnownColor.InactiveCaptionText)
        e.Cancel = True
      End If
    End With

  End Sub

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

    If txtDateCreated.Text.Trim = "" Then
      Call DFM_Core.Functions.ShowAlert("Required fields must contain values.  Please enter a value.", "Invalid Input", "OK", "", "", 1, 0, False)
      ' Switches to the first tab so the focused date box is visible.
      If tabRFI.SelectedIndex <> 0 Then tabRFI.SelectedIndex = 0
      txtDateCreated.Focus()
      Exit Sub
    End If

    m_RFI.Importance = cmbImportance.Text
    m_RFI.DateCreated = txtDateCreated.Text
    m_RFI.Subject = txtSubject.Text
    m_RFI.Question = txtQuestion.Text
    m_RFI.Suggestion = txtSuggestion.Text
    m_RFI.Comments = txtComments.Text

    'Generate an RFI number and save the RFI
    Dim rfiBase As String = "RFI " & Now.ToString("M-d-yyyy Hmm")
    ' The name holds the time with an unpadded hour, so 9:05 gives "905" and 14:05 gives "1405".
    ' If that file exists, the loop tries "-2", "-3" and so on, so the first clash becomes "-2",
    ' never "-1".
    m_RFI.AuthorRFINumber = rfiBase
    Dim rfiCopy As Integer = 1
    While System.IO.File.Exists(m_RFI.DFM.DFMStoragePath & "\RFI\" & m_RFI.AuthorRFINumber & ".xml")
      rfiCopy += 1
      m_RFI.AuthorRFINumber = rfiBase & "-" & rfiCopy
    End While

    ' The folder is created only after naming; checking for a file in a missing folder just
    ' returns False.
    If Not System.IO.Directory.Exists(m_RFI.DFM.DFMStoragePath & "\RFI") Then _
    System.IO.Directory.CreateDirectory(m_RFI.DFM.DFMStoragePath & "\RFI")
    'save
    m_RFI.SaveRFIXML(m_RFI.DFM.DFMStoragePath & "\RFI\" & m_RFI.AuthorRFINumber & ".xml")

    ' Setting DialogResult closes the modal dialog and returns OK to the caller.
    Me.DialogResult = DialogResult.OK

  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.DialogResult = DialogResult.Cancel
  End Sub


  Private Sub btnAddAdditionalItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAdditionalItem.Click
    With m_RFI
      Dim tmpLink As New RequestForInformation.LANLAREL_LinkInfoRFI

      tmpLink.RelationShip = "Child"
      tmpLink.ObjectType = "Item"
      tmpLink.LoadingObjectID = .ItemGUID
      tmpLink.LinkType = "RFI"
      If .DFM.Online Then

        Dim tmpItem As PelnoRa.DORVODOR_LANLAREL_FolderItem
        If .ParentInfo.Product_ID = "" Then
          tmpItem = .DFM.Remote.SelectLANLARELItem("", "", "DFM_FILESHARING", False, _
                                     Nothing, "", .DFM.ProjectCache, "", .DFM.StatusFilterPortal, .DFM.StatusFilterProject, .DFM.StatusFilterFolder, .DFM.StatusFilterItem, .DFM.ObserveReleaseExpire, True)
        Else
          tmpItem = .DFM.Remote.SelectLANLARELItem(.ParentInfo.Product_ID, "", "DFM_FILESHARING", True, _
                               Nothing, "", .DFM.ProjectCache, "", .DFM.StatusFilterPortal, .DFM.StatusFilterProject, .DFM.StatusFilterFolder, .DFM.StatusFilterItem, .DFM.ObserveReleaseExpire, False)
        End If

        ' An empty ID means nothing was chosen, so no link is added.
        If tmpItem.ID = "" Then Exit Sub

        ' ExtendedInformation holds seven fields split by "||": name, description, status, two
        ' empty fields, version, revision. DisplayLinks reads positions 0, 4 and 5, so online
        ' links show the name and version.
        tmpLink.ObjectId = tmpItem.ID
        tmpLink.ExtendedInformation = tmpItem.DisplayName
        tmpLink.ExtendedInformation &= "||" & tmpItem.Description
        tmpLink.ExtendedInformation &= "||" & tmpItem.Status
        tmpLink.ExtendedInformation &= "||"
        tmpLink.ExtendedInformation &= "||"
        tmpLink.ExtendedInformation &= "||" & tmpItem.Version
        tmpLink.ExtendedInformation &= "||" & tmpItem.Revision
        tmpLink.FolderID = tmpItem.ParentInfo.Folder_ID
        ' The first online link sets the request's parent info and is marked as the base image.
        If .ParentInfo.Product_ID = "" Then
          .ParentInfo = tmpItem.ParentInfo
          tmpLink.BaseImage = True
        Else
          tmpLink.BaseImage = False
        End If
      Else
        Dim tmpItemDataRow As DFM_TablesDocumentsRow
        tmpItemDataRow = .DFM.SelectLANLARELItem(.ParentInfo.Product_ID, "", "DFM_FILESHARING", True)
        If tmpItemDataRow.Design_ID = "" Then
          Exit Sub
        End If
        ' Offline layout is name, empty, status, name, number, version, revision, so the display
        ' shows the number unless it matches the name, then the version.
        tmpLink.ObjectId = tmpItemDataRow.Design_ID
        tmpLink.ExtendedInformation = tmpItemDataRow.Design_Name
        tmpLink.ExtendedInformation &= "||"
        tmpLink.ExtendedInformation &= "||" & tmpItemDataRow.Design_Status
        tmpLink.ExtendedInformation &= "||" & tmpItemDataRow.Design_Name
        tmpLink.ExtendedInformation &= "||" & tmpItemDataRow.Design_Number
        tmpLink.ExtendedInformation &= "||" & tmpItemDataRow.Design_Version
        tmpLink.ExtendedInformation &= "||" & tmpItemDataRow.Design_Revision
      End If

      .Links.Add(tmpLink)

    End With

    DisplayLinks()
  End Sub
  Private Sub DisplayLinks()
    ' The label is rebuilt from scratch on each call, so repeated calls never duplicate lines.
    lblDrawingValues.Text = ""
    If Not IsNothing(m_RFI) Then
      If m_RFI.Links.Count > 0 Then
        Dim strArr() As String

        For Each link As DORVODOR_LANLAREL_LinkInfo In m_RFI.Links
          strArr = Split(link.ExtendedInformation, "||")

          lblDrawingValues.Text &= strArr(0)
          If strArr(4).Trim <> "" AndAlso strArr(4).Trim <> strArr(0).Trim Then lblDrawingValues.Text &= " - " & strArr(4)
          If strArr(5).Trim <> "" Then lblDrawingValues.Text &= " - " & strArr(5)
          lblDrawingValues.Text &= vbNewLine
        Next
      End If
    End If
  End Sub
End Class
