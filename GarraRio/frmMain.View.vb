Imports DFMcore
Imports DFMcore.DFM_Core
Imports DFMcore.DFM_Core.Functions
Imports DFMcore.DFM_Core.DFM_Security.DFM_System
Imports GarviTo
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports System.IO
Imports LANLAREL.UITools.Common.XMLtools

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Explorer Page Processing"

    ''' <summary>
    ''' Hands the clicked folder node to UploadFiles, with Nothing as the first argument, so the
    ''' files go into the folder under the mouse and not into the selected one.
    ''' </summary>
    Private Sub cmnuUploadFiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuUploadFiles.Click
        UploadFiles(Nothing, Me.oHitInfoFolder.Node)
    End Sub

    Private Sub cmnuViewFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuViewFolder.Click
        Dim oFolder As PelnoRa.DORVODOR_LANLAREL_Folder

        Try
            ' No view URL means this action quietly does nothing here. The online item view at the
            ' Medium/Best fallback shows an alert for the same case instead.
            If sViewURL = "" Then Exit Sub

            ' The folder node must carry an DORVODOR_LANLAREL_Folder in its "Folder_Object" column. Any
            ' other value makes CType throw, and the outer handler only logs it.
            oFolder = CType(oHitInfoFolder.Node.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)

            Try

                ' The URL is plain concatenation: sViewURL, then "?FolderID=", then the folder ID.
                ' sViewURL must therefore hold no query string of its own.
                Process.Start(sViewURL & "?FolderID=" & oFolder.ID)

            Catch ex As Exception
                'this is going to throw an exception all the time.  need to catch to prevent an unhandled exception window
            End Try

        Catch ex As Exception
            Try
                ' Logging failures are swallowed as well, so a menu click never ends in an
                ' unhandled exception window.
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, _
                                      "Unhandled exception in cmnuViewFolder_Click", Application.ProductName, Application.ProductVersion)
            Catch exLog As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Opens the document under the mouse in the format chosen in DFM_Settings.ViewAction. Offline
    ''' it uses only the cached Design.xml. Online it first rejects Pending, Edit and locked items,
    ''' then reuses a local file only when its hash matches the server, else fetches it.
    ''' </summary>
    Private Sub cmnuViewInLANLAREL_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuViewInLANLAREL.Click
        ' Replaced by the node's item in the online branch. This empty instance is never used for
        ' a view.
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = New PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Dim sFullPath As String = ""

        Try
            If mnuLocal.Checked Then

                Dim oDoc As DFM_TablesDocumentsRow = CType(oHitInfoItem.Node.GetValue("Item_Object"), DFM_TablesDocumentsRow)

                'need to become the item's design and set the design properties 
                'ready for the create checking functions.  Make sure the data
                'is not loaded already or the create functions will think they
                'are online and evaluate the locations differently than should be
                'done when offline
                oDFM.Tables.Design.ClearAll()

                ' Assigned right after ClearAll and before DesignPath is read, so the Design.xml
                ' check looks at this document's design.
                CType(oDFM.Tables.Design, DFM_CoreTablesDesignsRow).Design_ID = oDoc.Design_ID

                If File.Exists(oDFM.Tables.Design.DesignPath & "\Design.xml") Then

                    'get the metadata
                    oDFM.FileOps.LoadDesignXML(oDoc.Design_ID)

                Else
                    ' Without Design.xml there is no offline metadata and so no format paths.
                    ' Nothing can be opened.
                    ShowAlert("There is no offline content available for " & oDoc.Design_Name & ".", oDFM.ApplicationName)
                    Exit Sub
                End If

                'check to see if this dfm in Edit status.  If it is, don't open it... tell user to continue editing or go online to open it
                If CType(oDFM.Tables.Design, DFM_CoreTablesDesignsRow).Design_Status = "Edit" AndAlso DFM_Settings.ViewAction <> DFM_Settings.ViewActionType.Design_Format Then
                    ' Edit documents can still be opened offline when ViewAction is DesignFormat.
                    ' Every other view action stops here.
                    ShowAlert("Can not view this document because it is an Edit document that does not yet exist in LANLAREL." & vbNewLine & _
                    "Please use the Open or Edit commands on this document", "View not available for Edit document")
                    Exit Sub
                End If

                'now that we're the design, find out what format to use
                Select Case DFM_Settings.ViewAction
                    Case DFM_Settings.ViewActionType.Automatic
                        ' Each format is resolved only when its field is non-blank.
                        ' ChooseComponent can still return "", which leads into the chooser below.
                        If Not oDFM.Tables.Design.ViewableFormat.Trim = "" Then sFullPath = ChooseComponent(oDFM.Tables.Design.ViewableFormat)
                    Case DFM_Settings.ViewActionType.Printable_Format
                        If Not oDFM.Tables.Design.PrintableFormat.Trim = "" Then sFullPath = ChooseComponent(oDFM.Tables.Design.PrintableFormat)
                    Case DFM_Settings.ViewActionType.Design_Format
                        If Not oDFM.Tables.Design.DesignFormatFullPath.Trim = "" Then sFullPath = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                End Select

                'if the format to open is empty then assume there is a format in the dfm, but the user wants something not there yet.  Give them an option
                'to open the formats here
                If sFullPath.Trim = "" AndAlso (oDFM.Tables.Design.PrintableFormat <> "" = True Or oDFM.Tables.Design.PrintableSmall <> "" = True Or oDFM.Tables.Design.ViewableFormat <> "" = True Or oDFM.Tables.Design.DesignFormatFullPath <> "" = True) Then
                    ' Shown only when the requested format gave no path but at least one of the
                    ' four format fields is filled. PrintableSmall is reachable only through this
                    ' list.
                    Dim frmList As dlgListChooser
                    frmList = New dlgListChooser
                    frmList.Text = "Offline Formats for " & CType(oDFM.Tables.Design, DFM_CoreTablesDesignsRow).Design_Name

                    frmList.lblListTitle.Text = "The requested Format is not available offline.  " & _
                            "Would you like to open one of these formats?"

                    If oDFM.Tables.Design.PrintableFormat.Trim <> "" Then frmList.lstList.Items.Add("Printable Format")
                    If oDFM.Tables.Design.PrintableSmall.Trim <> "" Then frmList.lstList.Items.Add("Printable Small")
                    If oDFM.Tables.Design.ViewableFormat.Trim <> "" Then frmList.lstList.Items.Add("Viewable Format")
                    If oDFM.Tables.Design.DesignFormatFullPath.Trim <> "" Then frmList.lstList.Items.Add("Design Format")

                    'show dialog and open selected format
                    If frmList.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' These strings must match the texts added to the list above exactly. If
                        ' OK is pressed with nothing selected, SelectedItem is Nothing, and the
                        ' throw ends in the outer log entry.
                        Select Case frmList.lstList.SelectedItem.ToString
                            Case "Printable Format"
                                sFullPath = ChooseComponent(oDFM.Tables.Design.PrintableFormat)
                            Case "Printable Small"
                                sFullPath = ChooseComponent(oDFM.Tables.Design.PrintableSmall)
                            Case "Viewable Format"
                                sFullPath = ChooseComponent(oDFM.Tables.Design.ViewableFormat)
                            Case "Design Format"
                                sFullPath = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                        End Select
                    End If

                    ' ShowDialog does not dispose a form, so it is released here.
                    frmList.Dispose()
                End If


                If Not sFullPath.Trim = "" Then
                    Try
                        Using oProcess As Process = New Process
                        oProcess.StartInfo.FileName = sFullPath

                        'make sure process will throw an exception if it fails
                        If oProcess.StartInfo.Verbs.Length() = 0 Then
                            ' ErrorDialog applies only when the shell starts the file. With it
                            ' set, Windows shows its own error dialog, because the Catch below
                            ' stays silent.
                            oProcess.StartInfo.ErrorDialog = True
                        End If

                        ' UseShellExecute is left at its .NET Framework default of True. The path
                        ' therefore opens in the application Windows associates with its
                        ' extension.
                        oProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                        oProcess.Start()
                        End Using
                    Catch ex As Exception

                    End Try
                    ' The offline branch always ends here. An empty path returns with no message.
                    Exit Sub
                End If

            Else
                ' Only DORVODOR_LANLAREL_FolderItem3 nodes are viewable. A LinkInfo node falls through and
                ' nothing happens.
                If TypeOf oHitInfoItem.Node.GetValue("Item_Object") Is PelnoRa.DORVODOR_LANLAREL_FolderItem3 Then

                    oItem = CType(oHitInfoItem.Node.GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3)

                    ' Blocked only for the design format. Viewable and printable formats of
                    ' AutoCAD documents continue.
                    If oItem.SourceApplication = "AutoCAD" AndAlso DFM_Settings.ViewAction = DFM_Settings.ViewActionType.Design_Format Then
                        ShowAlert("Can not View " & oItem.DisplayName & " because it is a Managed AutoCAD Document." & vbNewLine & _
                        "Managed AutoCAD Formats are encrypted and password protected, so retrieving the Compressed Document would not be useful.", oDFM.ApplicationName)
                        Exit Sub
                    End If

                    'Check to see if this is pending and don't show format 
                    If oItem.Status = "Pending" Then
                        ShowAlert("This document cannot be viewed because it is pending." & vbNewLine & _
                        "Pending items are on the design server waiting to be processed into the LANLAREL system.", "Cannot View " & oItem.DisplayName)
                        Exit Sub
                    End If

                    'Check to see if this item is an Edit and don't show that format 
                    If oItem.Status = "Edit" Then
                        ShowAlert("This document cannot be viewed because it is an Edit document." & vbNewLine & _
                        "Edit documents do not exist yet in the LANLAREL system." & vbNewLine & vbNewLine & _
                        "Please use the Open or Edit commands on this document", "Cannot View " & oItem.DisplayName)
                        Exit Sub
                    End If

                    'Get all the item details 
                    Dim itm As PelnoRa.DORVODOR_LANLAREL_Item_Heavy = oDFM.Remote.GetItemDetails(oItem.ID)

                    'If this item is under change 
                    If itm.UnderChangeStatus = "UnderChangeUnavailable" Then
                        'check to see if it is under change by this user. If not, throw exception 
                        Dim sLANLARELEntity As String = ""
                        ' sLANLARELEntity is passed in to be filled and then compared with the lock
                        ' holder's ID. Only a holder other than this entity blocks the view.
                        oDFM.Remote.GetLANLARELCreationInfo(Nothing, Nothing, sLANLARELEntity)
                        If itm.UnderChangeEntityId <> sLANLARELEntity Then
                            Dim sMsg As String = "Document '" & itm.DisplayName & "' is being changed and has been marked unavailable by " & itm.UnderChangeEntityName & "." & vbNewLine & vbNewLine & _
                            "Details:" & vbNewLine & "-----------" & vbNewLine
                            sMsg &= "Under Change By: " & itm.UnderChangeEntityName & vbNewLine

                            'get the entity information.
                            If itm.UnderChangeEntityId.Trim <> "" AndAlso oDFM.Remote.FunctionalityExists("GetEntity") Then
                                Dim oEntity As PelnoRa.DORVODOR_LANLAREL_Entity = oDFM.Remote.GetEntity(itm.UnderChangeEntityId)

                                If Not oEntity Is Nothing Then
                                    ' Each contact line is added only when that field is
                                    ' non-blank, so the details block may list only the holder and
                                    ' the comment.
                                    If oEntity.WorkPhone.Trim <> "" Then sMsg &= "     Work Phone: " & oEntity.WorkPhone & vbNewLine
                                    If oEntity.CellPhone.Trim <> "" Then sMsg &= "     Mobile Phone: " & oEntity.CellPhone & vbNewLine
                                    If oEntity.Fax.Trim <> "" Then sMsg &= "     Fax: " & oEntity.Fax & vbNewLine
                                    If oEntity.EmailAddress.Trim <> "" Then sMsg &= "     email: " & oEntity.EmailAddress & vbNewLine
                                End If
                            End If

                            sMsg &= vbNewLine & "Under Change Comment: " & itm.UnderChangeComment
                            ShowAlert(sMsg, oDFM.ApplicationName)
                            Exit Sub
                        End If
                    End If

                    'need to become the item's design and set the design properties 
                    'ready for the create checking functions.  Make sure the data
                    'is not loaded already or the create functions will think they
                    'are online and evaluate the locations differently than should be
                    'done when offline
                    sFullPath = ""
                    ' sFullPath is reset and the design cleared so fields left from the previous
                    ' document cannot decide whether a download is needed.
                    oDFM.Tables.Design.ClearAll()

                    CType(oDFM.Tables.Design, DFM_CoreTablesDesignsRow).Design_ID = oItem.ID

                    ' Unlike offline, a missing Design.xml does not stop the view. The format
                    ' fields stay empty, which leads to the download branches below.
                    If File.Exists(oDFM.Tables.Design.DesignPath & "\Design.xml") Then

                        'get the metadata
                        oDFM.FileOps.LoadDesignXML(oItem.ID)

                    End If


                    'now that we're the design, find out what format to use
                    Select Case DFM_Settings.ViewAction
                        Case DFM_Settings.ViewActionType.Automatic
                            ' Medium and Best servers open a local file. Basic servers can only
                            ' send the user to the web viewer.
                            If oDFM.Medium_Functionality OrElse oDFM.Best_Functionality Then
                                ' Either format is accepted here. The viewable format is tried
                                ' first, and the design format only when there is no viewable one.
                                If itm.DefaultDesignFormatId = "" AndAlso itm.DefaultViewableFormatId = "" Then
                                    ShowAlert(itm.DisplayName & " does not have a Viewable or Design Format.  Please choose another Format from the Options Dialog Box then try again.", oDFM.ApplicationName)
                                    Exit Sub
                                End If

                                'now that we're the design, find out what format to use and open it
                                If itm.DefaultViewableFormatId <> "" Then

                                    'make sure there is a file to open
                                    If oDFM.Tables.Design.ViewableFormat = "" Then
                                        ' Best servers use the View_Print actions and Medium
                                        ' servers the DFM_Open/DFM_Check_Out actions. The path is
                                        ' read again afterwards; if it is still empty, nothing
                                        ' opens.
                                        If oDFM.Best_Functionality Then
                                            ReferenceOutHelper(oItem, DFM_Loose.GetAction.View_Print_Open, False, itm)
                                        Else
                                            ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Open, False, itm)
                                        End If

                                        sFullPath = ChooseComponent(oDFM.Tables.Design.ViewableFormat)
                                    Else
                                        'see if there is an attribute
                                        Dim sHash As String = itm.Formats.Item(itm.DefaultViewableFormatId).Components.Row(1).Attributes.Item("DFM_ATTR002").Value

                                        'get the file 
                                        Dim fi As FileInfo = New FileInfo(ChooseComponent(oDFM.Tables.Design.ViewableFormat))

                                        'see if it exists
                                        If fi.Exists AndAlso sHash = GetFileHash(fi.FullName) Then
                                            sFullPath = fi.FullName
                                        Else
                                            If oDFM.Best_Functionality Then
                                                ReferenceOutHelper(oItem, DFM_Loose.GetAction.View_Print_Open, False, itm)
                                            Else
                                                ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Open, False, itm)
                                            End If

                                            sFullPath = ChooseComponent(oDFM.Tables.Design.ViewableFormat)
                                        End If
                                    End If

                                    'if this item has no viewable format, try to open the Design format
                                ElseIf itm.DefaultDesignFormatId <> "" Then

                                    'make sure there is a file to open
                                    If oDFM.Tables.Design.DesignFormatFullPath = "" Then
                                        If oDFM.Best_Functionality Then
                                            ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Check_Out_2, False, itm)
                                        Else
                                            ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Check_Out, False, itm)
                                        End If

                                        sFullPath = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                                    Else
                                        'see if there is an attribute
                                        Dim sHash As String = itm.Formats.Item(itm.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value

                                        'get the file 
                                        Dim fi As FileInfo = New FileInfo(ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath))

                                        'see if it exists
                                        If fi.Exists AndAlso sHash = GetFileHash(fi.FullName) Then
                                            sFullPath = fi.FullName
                                        Else
                                            If oDFM.Best_Functionality Then
                                                ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Check_Out_2, False, itm)
                                            Else
                                                ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Check_Out, False, itm)
                                            End If

                                            sFullPath = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                                        End If
                                    End If

                                End If

                            Else
                                'fall back to the Web

                                'see if the url was provided during project setup.  If not, the connection string is saved only 
                                ' on servers with Medium or Best functionality. For servers with only basic functionality, we
                                'need to inform the user that the URL was not set up.  Only FileShare has this problem which is 
                                'new to DFM 8.5 and didn't exist as a concept before except at companies that had Medium or
                                'best functionality. sUrl
                                If sViewURL = "" Then
                                    ShowAlert("View has not been set up for this server.  Please contact the DFM Administrator", oDFM.ApplicationName)
                                    Exit Sub
                                End If

                                ' ProjectID comes from the selected project. cboProjects.EditValue
                                ' must be an DORVODOR_LANLAREL_ProductInfo, or the CType throws and the
                                ' error is only logged.
                                Dim sURL As String = sViewURL & "?ItemId=" & oItem.ID & "&ProjectID=" & CType(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo).Id
                                ' A URL is started like a file below, so it opens in the default
                                ' browser.
                                sFullPath = sURL
                            End If

                        ' The design format has no web fallback and no functionality check. It
                        ' requires a default design format ID on every server.
                        Case DFM_Settings.ViewActionType.Design_Format
                            'if this item has no design format, throw an exception 
                            If itm.DefaultDesignFormatId = "" Then
                                ShowAlert(itm.DisplayName & " does not have a Design Format.  Please choose another Format from the Options Dialog Box then try again.", oDFM.ApplicationName)
                                Exit Sub
                            End If

                            'make sure there is a file to open
                            If oDFM.Tables.Design.DesignFormatFullPath = "" Then
                                If oDFM.Best_Functionality Then
                                    ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Check_Out_2, False, itm)
                                Else
                                    ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Check_Out, False, itm)
                                End If

                                sFullPath = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                            Else
                                'see if there is an attribute
                                Dim sHash As String = itm.Formats.Item(itm.DefaultDesignFormatId).Attributes.Item("SYS_ATTR202").Value

                                'get the file 
                                Dim fi As FileInfo = New FileInfo(ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath))

                                'see if it exists
                                If fi.Exists AndAlso sHash = GetFileHash(fi.FullName) Then
                                    sFullPath = fi.FullName
                                Else
                                    If oDFM.Best_Functionality Then
                                        ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Check_Out_2, False, itm)
                                    Else
                                        ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Check_Out, False, itm)
                                    End If

                                    sFullPath = ChooseComponent(oDFM.Tables.Design.DesignFormatFullPath)
                                End If
                            End If


                        Case DFM_Settings.ViewActionType.Printable_Format
                            'if this item has no printable format, throw an exception 
                            If itm.DefaultPrintableFormatId = "" Then
                                ShowAlert(itm.DisplayName & " does not have a Printable Format.  Please choose another Format from the Options Dialog Box then try again.", oDFM.ApplicationName)
                                Exit Sub
                            End If

                            'make sure there is a file to open
                            If oDFM.Tables.Design.PrintableFormat = "" Then
                                If oDFM.Best_Functionality Then
                                    ' Printing uses its own actions: View_Print_Open_2 on Best
                                    ' servers and DFM_Check_Out_Print otherwise.
                                    ReferenceOutHelper(oItem, DFM_Loose.GetAction.View_Print_Open_2, False, itm)
                                Else
                                    ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Check_Out_Print, False, itm)
                                End If

                                sFullPath = ChooseComponent(oDFM.Tables.Design.PrintableFormat)
                            Else
                                'see if there is an attribute
                                Dim sHash As String = itm.Formats.Item(itm.DefaultPrintableFormatId).Components.Row(1).Attributes.Item("DFM_ATTR002").Value

                                'get the file 
                                Dim fi As FileInfo = New FileInfo(ChooseComponent(oDFM.Tables.Design.PrintableFormat))

                                'see if it exists
                                If fi.Exists AndAlso sHash = GetFileHash(fi.FullName) Then
                                    sFullPath = fi.FullName
                                Else
                                    If oDFM.Best_Functionality Then
                                        ReferenceOutHelper(oItem, DFM_Loose.GetAction.View_Print_Open_2, False, itm)
                                    Else
                                        ReferenceOutHelper(oItem, DFM_Loose.GetAction.DFM_Check_Out_Print, False, itm)
                                    End If

                                    sFullPath = ChooseComponent(oDFM.Tables.Design.PrintableFormat)
                                End If
                            End If
                    End Select

                    ' An empty path here means the fetch gave no file. The view ends without a
                    ' message, unlike the markup view.
                    If sFullPath <> "" Then
                        Try
                            Using oProcess As Process = New Process
                            oProcess.StartInfo.FileName = sFullPath

                            'make sure process will throw an exception if it fails
                            If oProcess.StartInfo.Verbs.Length() = 0 Then
                                oProcess.StartInfo.ErrorDialog = True
                            End If

                            oProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                            oProcess.Start()
                            End Using
                        Catch ex As Exception

                        End Try
                    End If

                ElseIf TypeOf oHitInfoItem.Node.GetValue("Item_Object") Is PelnoRa.DORVODOR_LANLAREL_LinkInfo Then
                    'link target 
                End If
            End If

        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, _
                                       "Unhandled exception in cmnuViewInLANLAREL_Click", Application.ProductName, Application.ProductVersion)
            Catch exLog As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Opens the markup file. Offline it takes whatever the cached Design.xml names. Online it
    ''' checks only the Pending status, then validates the local copy against the server's hash
    ''' before opening it.
    ''' </summary>
    Private Sub cmnuViewMarkup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmnuViewMarkup.Click
        Dim oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Dim sFullPath As String = ""

        Try
            'load the correct design 
            If mnuLocal.Checked Then
                Dim oDoc As DFM_TablesDocumentsRow = CType(oHitInfoItem.Node.GetValue("Item_Object"), DFM_TablesDocumentsRow)
                ' Loaded without the ClearAll, the Design_ID assignment or the Design.xml check
                ' used by the offline view.
                oDFM.FileOps.LoadDesignXML(oDoc.Design_ID)

                ' An empty MarkupFormat or unresolved component gives "", which leads to the "try
                ' again when online" alert.
                sFullPath = ChooseComponent(oDFM.Tables.Design.MarkupFormat)

                'open if the format exists 
                If Not sFullPath.Trim = "" Then
                    Try
                        Using oProcess As Process = New Process
                        oProcess.StartInfo.FileName = sFullPath

                        'make sure process will throw an exception if it fails
                        If oProcess.StartInfo.Verbs.Length() = 0 Then
                            oProcess.StartInfo.ErrorDialog = True
                        End If

                        oProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                        oProcess.Start()
                        End Using
                    Catch ex As Exception

                    End Try
                Else
                    ShowAlert("A markup format for this document is not available.  Please try again when online.", "Markup format unavailable")
                End If

                Exit Sub
            Else
                If TypeOf oHitInfoItem.Node.GetValue("Item_Object") Is PelnoRa.DORVODOR_LANLAREL_FolderItem3 Then

                    oItem = CType(oHitInfoItem.Node.GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3)

                    'Check to see if this is pending and don't show format 
                    If oItem.Status = "Pending" Then
                        ShowAlert("The Markup Format can not be viewed for this document because it is pending." & vbNewLine & _
                        "Pending items are on the design server waiting to be processed into the LANLAREL system.", "Cannot View Markup Format of  " & oItem.DisplayName)
                        Exit Sub
                    End If

                    'need to become the item's design and set the design properties 
                    'ready for the create checking functions.  Make sure the data
                    'is not loaded already or the create functions will think they
                    'are online and evaluate the locations differently than should be
                    'done when offline
                    sFullPath = ""
                    oDFM.Tables.Design.ClearAll()

                    CType(oDFM.Tables.Design, DFM_CoreTablesDesignsRow).Design_ID = oItem.ID

                    If File.Exists(oDFM.Tables.Design.DesignPath & "\Design.xml") Then

                        'get the metadata
                        oDFM.FileOps.LoadDesignXML(oItem.ID)

                    End If

                    ' ReferenceOutHelper gets Nothing for the item details, since no
                    ' GetItemDetails call is made for markup.
                    If oDFM.Tables.Design.MarkupFormat = "" Then
                        If oDFM.Best_Functionality Then
                            ReferenceOutHelper(oItem, DFM_Loose.GetAction.Open_Markup, False, Nothing)
                        Else
                            ReferenceOutHelper(oItem, DFM_Loose.GetAction.Check_Out_Markupt, False, Nothing)
                        End If

                        sFullPath = ChooseComponent(oDFM.Tables.Design.MarkupFormat)
                    Else
                        'make sure the format is up to date by adding it to the DL queue
                        oDFM.Remote.AddLANLARELFilesToDownloadQueue(oItem.DefaultMarkupFormatID)

                        'get the file 
                        Dim fi As FileInfo = New FileInfo(ChooseComponent(oDFM.Tables.Design.MarkupFormat))

                        'see if it exists
                        If fi.Exists AndAlso oDFM.Remote.GetRemoteFileHash(fi.Name) = GetFileHash(fi.FullName) Then
                            sFullPath = fi.FullName
                        Else
                            If oDFM.Best_Functionality Then
                                ReferenceOutHelper(oItem, DFM_Loose.GetAction.Open_Markup, False, Nothing)
                            Else
                                ReferenceOutHelper(oItem, DFM_Loose.GetAction.Check_Out_Markupt, False, Nothing)
                            End If

                            sFullPath = ChooseComponent(oDFM.Tables.Design.MarkupFormat)
                        End If
                    End If

                    If sFullPath <> "" Then
                        Try
                            Using oProcess As Process = New Process
                            oProcess.StartInfo.FileName = sFullPath

                            'make sure process will throw an exception if it fails
                            If oProcess.StartInfo.Verbs.Length() = 0 Then
                                oProcess.StartInfo.ErrorDialog = True
                            End If

                            oProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                            oProcess.Start()
                            End Using
                        Catch ex As Exception

                        End Try
                    Else
                        ' Unlike the item view, an empty markup path is reported with a hint to
                        ' refresh, since a markup added since the last load may not be listed yet.
                        ShowAlert("A markup format for this document was not found." & vbNewLine & _
                        "If you just added the markup, refresh the folder by pressing F5", "Markup format unavailable")
                    End If

                End If
            End If

        Catch ex As Exception
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbNewLine), ex.ToString, _
                                       "Unhandled exception in cmnuViewMarkup_Click", Application.ProductName, Application.ProductVersion)
            Catch exLog As Exception
            End Try
        End Try

    End Sub

#End Region

#Region " Form-level Variables "
    'used to hold the selected node/row so the grid mouse click works

    'used to hold selected sViewUrl

#End Region

#Region "Controls"

#End Region

End Class
