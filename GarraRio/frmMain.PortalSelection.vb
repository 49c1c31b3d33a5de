' When a portal is picked while online, the portal's project ids are fetched from the remote
' service and the projects combo is rebuilt from the cached project list. A project is kept only
' if it is in that portal and passes the status and release/expire date filters. Status filtering
' uses the checked status menu entries when that menu is visible, and a fixed set of statuses
' otherwise. Progress text goes to the connecting form when one exists, else to the status bar.
' Afterwards the project named by sCommandProjectID is selected, or the first item.
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices.Marshal
Imports GarviTo.DFM_Loose
Imports System.Data.SqlTypes
Imports System.Diagnostics.FileVersionInfo


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '** Loose Client Members
#Region "Loose Client Members"

#End Region

#Region "Windows Form Designer generated code "

#End Region


#Region "Client Actions"

    Private Sub cboPortals_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboPortals.SelectedIndexChanged

        Dim oPortals As PelnoRa.DORVODOR_LANLAREL_NameIdCollection
        Dim iItem As DevExpress.XtraEditors.Controls.ImageComboBoxItem
        Dim oProject As PelnoRa.DORVODOR_LANLAREL_ProductInfo
        Dim bNoPortalList As Boolean

        Dim iRow As Integer
        Dim iList As DevExpress.XtraEditors.Controls.ImageComboBoxItemCollection
        Dim bShowProduct As Boolean
        Dim iCounter As Integer
        ' When offline nothing happens, and the current project list stays as it is.
        If oDFM.Online Then
            bNoPortalList = False
            oPortals = Nothing
            oProject = Nothing
            iRow = 0
            bShowProduct = False
            iCounter = 1
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            DFMcore.DFM_Core.Functions.UI.HandleImageComboBoxEvent_SelectedIndexChanged(CType(sender, DevExpress.XtraEditors.ImageComboBoxEdit))

            Try
                ' If the server lacks GetProductListForPortal, or the chosen portal has an empty
                ' ID, bNoPortalList lets every cached project pass the portal check, so the empty
                ' collection is never searched.
                If oDFM.Remote.FunctionalityExists("GetProductListForPortal") Then
                    If CType(Me.cboPortals.EditValue, PelnoRa.DORVODOR_LANLAREL_PortalInfo).ID = "" Then
                        bNoPortalList = True
                        oPortals = New PelnoRa.DORVODOR_LANLAREL_NameIdCollection
                    Else
                        sCommandPortalID = CType(Me.cboPortals.EditValue, PelnoRa.DORVODOR_LANLAREL_PortalInfo).ID
                        ' The chosen portal ID is stored with SaveSetting under LastPortalGUID.
                        SaveSetting("Garvador DFM", "DFM_LooseFileClient", "LastPortalGUID", sCommandPortalID)
                        If Not m_frmConnecting Is Nothing Then
                            m_frmConnecting.lblStatus.Text = "Retrieving Portal-Project List"
                            m_frmConnecting.Refresh()
                        Else
                            Me.staStatus.Text = "Retrieving Portal-Project List"
                            Me.staStatus.Refresh()
                        End If
                        oPortals = oDFM.Remote.GetProductListForPortal(sCommandPortalID, False, False)
                    End If
                Else
                    bNoPortalList = True
                    oPortals = New PelnoRa.DORVODOR_LANLAREL_NameIdCollection
                End If


            Catch ex As Exception

                ' On any failure the error is shown and the handler returns before the projects
                ' combo is cleared, so the earlier project list remains.
                Me.Cursor = System.Windows.Forms.Cursors.Default
                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Can Not Connect to Server", Me.oDFM.DFMex.FormatMessage(ex.Message), Now.ToString & vbCrLf & ex.ToString, True, 0, True)
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Exit Sub
            End Try


            ' Items are cleared first, and BeginUpdate/EndUpdate batch the additions below into
            ' one update of the control.
            cboProjects.Properties.Items.Clear()
            iList = Me.cboProjects.Properties.Items

            iList.BeginUpdate()
            For Each oProject In oDFM.ProjectCache

                bShowProduct = False
                If Not m_frmConnecting Is Nothing Then
                    ' iCounter starts at 1, so the first cached project of twelve reads
                    ' "Processing Project 1 of 12".
                    m_frmConnecting.lblStatus.Text = "Processing Project " & iCounter.ToString & " of " & oDFM.ProjectCache.Count
                    m_frmConnecting.Refresh()
                Else
                    Me.staStatus.Text = "Processing Project " & iCounter.ToString & " of " & oDFM.ProjectCache.Count
                    Me.staStatus.Refresh()
                End If
                ' OrElse skips oPortals.Contains when bNoPortalList is True.
                If bNoPortalList = True OrElse oPortals.Contains(oProject.Id) Then
                    If mnuStatus.Visible Then
                        ' A status is shown only if its matching menu entry is checked, and any
                        ' status not listed here is hidden.
                        Select Case oProject.Status
                            Case "Active"
                                If mnuActiveProject.Checked = True Then
                                    bShowProduct = True
                                End If

                            Case "Deleted"

                                If mnuDeletedProject.Checked = True Then
                                    bShowProduct = True
                                End If

                            Case "Draft"

                                If mnuDraftProject.Checked = True Then
                                    bShowProduct = True
                                End If

                            Case "InActive"

                                If mnuInactiveProject.Checked = True Then
                                    bShowProduct = True
                                End If

                            Case "UnderChange_Available"
                                If mnuUnderChangeAvailableProject.Checked = True Then
                                    bShowProduct = True
                                End If

                            Case "UnderChange_Unavailable"

                                If mnuUnderChangeUnAvailableProject.Checked = True Then
                                    bShowProduct = True
                                End If


                            Case Else
                                bShowProduct = False

                        End Select

                        ' The date window applies only when this menu entry is checked.
                        If mnuObserveReleaseExpireDate.Checked Then

                            ' An empty date counts as open-ended. A release date in the past with
                            ' an empty expire date passes, while a release date still in the
                            ' future hides the project. The date strings are compared against Now
                            ' by implicit conversion.
                            If If(oProject.ReleaseDate <> "", Now > oProject.ReleaseDate, True) And If(oProject.ExpireDate <> "", Now < oProject.ExpireDate, True) Then
                                'Cool
                            Else
                                bShowProduct = False

                            End If

                        End If
                    Else
                        ' Without the status menu, only Active, Draft and UnderChange_Available
                        ' qualify, and the date window is always enforced.
                        Select Case oProject.Status
                            Case "Active", "Draft", "UnderChange_Available"
                                bShowProduct = True
                        End Select

                        If If(oProject.ReleaseDate <> "", Now > oProject.ReleaseDate, True) And If(oProject.ExpireDate <> "", Now < oProject.ExpireDate, True) Then
                            'Cool
                        Else
                            bShowProduct = False

                        End If

                    End If
                End If


                If bShowProduct = True Then

                    ' The ProductInfo is stored as the item value, which the selection loop below
                    ' casts back to read Id. Add returns the new index, used to format that item's
                    ' image.
                    iRow = iList.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(oProject.DisplayName, oProject))


                    DFMcore.DFM_Core.Functions.UI.FormatImageComboBoxEditImage(iList.Item(iRow))


                End If
                iCounter = iCounter + 1
            Next
            iList.EndUpdate()
            iList = Nothing


            If cboProjects.Properties.Items.Count > 0 Then

                ' With no requested project ID the first item is chosen. Otherwise the matching
                ' item is chosen, falling back to index 0 when no Id matches.
                If sCommandProjectID.Trim = "" Then
                    cboProjects.SelectedIndex = 0
                Else
                    For Each iItem In cboProjects.Properties.Items
                        If sCommandProjectID = CType(iItem.Value, PelnoRa.DORVODOR_LANLAREL_ProductInfo).Id Then
                            cboProjects.SelectedItem = iItem
                            Exit For
                        End If
                    Next
                    If cboProjects.SelectedIndex = -1 Then
                        cboProjects.SelectedIndex = 0
                    End If
                End If

            End If
            ' Focus moves to the folder tree and the wait cursor set at the start is cleared.
            Me.tvwFolders.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default

            oPortals = Nothing
            oProject = Nothing
        End If
    End Sub

#End Region

End Class
