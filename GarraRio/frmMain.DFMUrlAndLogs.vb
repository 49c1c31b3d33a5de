Imports DFMcore, System.IO, GarviTo, PelnoRa, LANLAREL.UITools.Common, DevExpress.XtraTreeList, DevExpress.XtraEditors, DevExpress.XtraEditors.Controls
Imports System.Web
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Nodes.Operations
Imports System.Text
Imports DevExpress.XtraTab

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "URLDFM"

    ''' <summary>
    ''' One handler serves four menu items, and the sender decides between the folder and the
    ''' document link and between clipboard and mail. A cast or focused-node failure anywhere below
    ''' lands in the outer Catch, which logs it and asks the user to refresh.
    ''' </summary>
    Private Sub cmnuURLDFM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuURLDFMFolder.Click, cmnuURLDFMItem.Click, cmnuURLDFMItemMail.Click, cmnuURLDFMFolderMail.Click
        Dim oDO As New DataObject, oCurrentPortal As PelnoRa.DORVODOR_LANLAREL_PortalInfo, oCurrentProject As PelnoRa.DORVODOR_LANLAREL_ProductInfo
        Dim sHTML As String, sFullURL As String

        Try
            If oDFM.Online Then
                oCurrentPortal = DirectCast(cboPortals.EditValue, PelnoRa.DORVODOR_LANLAREL_PortalInfo)
                oCurrentProject = DirectCast(cboProjects.EditValue, PelnoRa.DORVODOR_LANLAREL_ProductInfo)

                sFullURL = "DFM://"
                If oDFM.Settings.Core.DORVODOR_URL.ToLower.StartsWith("http://") Then
                    sFullURL = sFullURL & oDFM.Settings.Core.DORVODOR_URL.Substring(7)
                ElseIf oDFM.Settings.Core.DORVODOR_URL.ToLower.StartsWith("https://") Then
                    sFullURL = sFullURL & oDFM.Settings.Core.DORVODOR_URL.Substring(8)
                Else
                    DFM_Core.Functions.ShowAlert("A valid Design Server is not selected.  Design server URL's must start with http:// or https://", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Exit Sub
                End If

                sFullURL = sFullURL & "/" & oDFM.Settings.Core.LANLAREL_ID

                ' Each non-empty value appends its own segment, and the display name is
                ' URL-encoded so spaces and symbols survive in the link.
                If oCurrentPortal.ID <> "" Then sFullURL = sFullURL & "?PortalID=" & oCurrentPortal.ID
                If oCurrentProject.Id <> "" Then sFullURL = sFullURL & "?ProjectID=" & oCurrentProject.Id
                If oDFM.Settings.Core.DORVODOR_Display_Name.Trim <> "" Then sFullURL = sFullURL & "?DORVODOR_Name=" & HttpUtility.UrlEncode(oDFM.Settings.Core.DORVODOR_Display_Name)

                ' Folder links need only the focused folder node, while item links below also read
                ' the focused node of tvwItems.
                If sender Is cmnuURLDFMFolder OrElse sender Is cmnuURLDFMFolderMail Then
                    Dim folder As PelnoRa.DORVODOR_LANLAREL_Folder = DirectCast(tvwFolders.FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder)
                    If folder.ID <> "" Then sFullURL = sFullURL & "?FolderID=" & folder.ID

                    sHTML = "<U>GarraRio Folder Link</U>" & _
                            "<BR>Project: " & oCurrentProject.DisplayName & _
                            "<BR>Folder: " & GetFolderFullPath() & _
                            "<BR><a href='" & sFullURL & "'>" & folder.DisplayName & "</a>"

                    ' Both HTML and plain text are placed in one DataObject so the paste target
                    ' can pick rich or plain form, and the mail variants also leave the link on
                    ' the clipboard.
                    sHTML = MakeFragment(sHTML)
                    oDO.SetData(DataFormats.Html, sHTML)
                    oDO.SetData(DataFormats.Text, sFullURL)
                    Clipboard.SetDataObject(oDO)
                    If sender Is cmnuURLDFMFolderMail Then
                        ' A failure to launch the mail handler is reported on its own, so the
                        ' copied link stays usable and the outer handler is not reached.
                        Try
                            System.Diagnostics.Process.Start("mailto:?subject=Emailing: " & folder.DisplayName & "&body=" & sFullURL)
                        Catch ex As Exception
                            oDFM.DFMex.ShowException(ex.Message, ex.ToString)
                        End Try
                    Else
                        DFM_Core.Functions.ShowAlert("Shortcut for '" & folder.DisplayName & "' was copied to the clipboard.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    End If
                End If

                If sender Is cmnuURLDFMItem OrElse sender Is cmnuURLDFMItemMail Then
                    Dim folder As PelnoRa.DORVODOR_LANLAREL_Folder = DirectCast(tvwFolders.FocusedNode.GetValue("Folder_Object"), PelnoRa.DORVODOR_LANLAREL_Folder), item As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = DirectCast(tvwItems.FocusedNode.GetValue("Item_Object"), PelnoRa.DORVODOR_LANLAREL_FolderItem3)

                    If folder.ID <> "" Then sFullURL = sFullURL & "?FolderID=" & folder.ID
                    If item.ID <> "" Then sFullURL = sFullURL & "?ItemID=" & item.ID

                    sHTML = "<U>GarraRio Document Link</U>" & _
                            "<BR>Project: " & oCurrentProject.DisplayName & _
                            "<BR>Folder: " & GetFolderFullPath() & _
                            "<BR>Document: <a href='" & sFullURL & "'>" & item.DisplayName & "</a>"
                    sHTML = MakeFragment(sHTML)
                    oDO.SetData(DataFormats.Html, sHTML)
                    oDO.SetData(DataFormats.Text, sFullURL)
                    Clipboard.SetDataObject(oDO)
                    If sender Is cmnuURLDFMItemMail Then
                        Try
                            System.Diagnostics.Process.Start("mailto:?subject=Emailing: " & item.DisplayName & "&body=" & sFullURL)
                        Catch ex As Exception
                            oDFM.DFMex.ShowException(ex.Message, ex.ToString)
                        End Try
                    Else
                        DFM_Core.Functions.ShowAlert("Shortcut for '" & item.DisplayName & "' was copied to the clipboard.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    End If
                End If
            Else
                DFM_Core.Functions.ShowAlert("Can not create Shortcut at this time because your mode is set to Local.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                Exit Sub
            End If
        Catch ex As Exception
            ' Finally makes sure the user sees the message even when remote logging of the
            ' exception itself throws.
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in cmnuURLDFM_Click", Application.ProductName, Application.ProductVersion, "", "")
            Finally
                DFM_Core.Functions.ShowMessage(oDFM.ApplicationName, "Unable to create DFM Link", "Please refresh the folder contents (F5) then try again." & vbCrLf & vbCrLf & ex.Message, Now.ToString & vbCrLf & ex.ToString, True, 0, True)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Wraps an HTML snippet in the clipboard HTML header, whose four offsets locate the document
    ''' and the fragment. The header is 105 characters: 13 for the version line, 44 for the labels,
    ''' and 48 for four 10-digit numbers plus four CRLFs.
    ''' </summary>
    Private Function MakeFragment(ByVal HTML As String) As String
        Const StartFragmentTag As String = "<!--StartFragment-->"
        Const EndFragmentTag As String = "<!--EndFragment-->"

        Dim nEndHTML As Integer, nEndFragment As Integer
        Dim nHeaderLength As Integer = ("Version:1.0" + vbNewLine).Length + "StartHTML:".Length + "EndHTML:".Length + "StartFragment:".Length + "EndFragment:".Length + 48
        ' The fragment starts after the header, the 25-character HTML/BODY prefix and the
        ' 20-character start tag, so nStartFragment is 150.
        Dim nStartFragment As Integer = nHeaderLength + ("<HTML><HEAD></HEAD><BODY>" + StartFragmentTag).Length

        ' Offsets count the UTF-8 bytes of the text built below, as the HTML clipboard format does,
        ' so they match the header only while header and body are built exactly as appended here.
        nEndFragment = nStartFragment + Encoding.UTF8.GetByteCount(HTML)
        ' The end tag and closing tags add 32 characters, so a 10-byte snippet gives EndFragment
        ' 160 and EndHTML 192.
        nEndHTML = nEndFragment + (EndFragmentTag + "</BODY></HTML>").Length

        Dim StrBuilder As New StringBuilder("Version:1.0" + vbNewLine)
        StrBuilder.Append("StartHTML:")
        ' Zero-padding to 10 digits keeps every header line a fixed width, which the 48 in
        ' nHeaderLength relies on.
        StrBuilder.Append(Format(nHeaderLength, "0000000000"))
        StrBuilder.AppendFormat(vbNewLine)
        StrBuilder.Append("EndHTML:")
        StrBuilder.Append(Format(nEndHTML, "0000000000"))
        StrBuilder.Append(vbNewLine)
        StrBuilder.Append("StartFragment:")
        StrBuilder.Append(Format(nStartFragment, "0000000000"))
        StrBuilder.Append(vbNewLine)
        StrBuilder.Append("EndFragment:")
        StrBuilder.Append(Format(nEndFragment, "0000000000"))
        StrBuilder.Append(vbNewLine)
        StrBuilder.Append("<HTML><HEAD></HEAD><BODY>" + StartFragmentTag)
        StrBuilder.Append(HTML)
        StrBuilder.Append(EndFragmentTag + "</BODY></HTML>")

        Return StrBuilder.ToString
    End Function

#End Region

#Region "Log View"

    ''' <summary>
    ''' Shows one of three server logs in the dataset dialog, or the local log file as an alert, and
    ''' only while online.
    ''' </summary>
    Private Sub mnuLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGatewayActivity.Click, mnuGatewayErrors.Click, mnuLANLARELErrors.Click, mnuLocalActivity.Click
        If oDFM.Online = False Then
            DFM_Core.Functions.ShowAlert("You can not view the logs at this time because your mode is set to Local", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
        Else
            Try
                Me.Cursor = Cursors.WaitCursor

                Dim oContent As New DataSet(), oDS As DataSet = Nothing
                Dim nPageSize As Integer, nMax As Integer, oDR As DataRow, oDialog As New dlgViewDataset, bUseExtendedMethod As Boolean = False, sPath As String
                ' Page size and record cap come from the registry with defaults 100 and 50, and a
                ' cap of 0 means no limit. Such a cap can come only from the registry, because the
                ' Shift prompt exits on anything below 1.
                nPageSize = CInt(GetSetting("Garvador DFM", "DFM_LooseFileClient", "Log_ChunkSize", "100"))
                nMax = CInt(GetSetting("Garvador DFM", "DFM_LooseFileClient", "Log_MaxRecords", "50"))
                If My.Computer.Keyboard.ShiftKeyDown Then
                    Dim sNum As String = ""
                    sNum = DFM_Core.Functions.ShowInputBox("Number of records to retrieve:", oDFM.ApplicationName, nMax.ToString, False, False)
                    ' Exit Sub inside the Try still runs the Finally, so the wait cursor is
                    ' restored when the prompt is cancelled or invalid.
                    If sNum = "" OrElse Not IsNumeric(sNum) Then Exit Sub
                    nMax = CInt(sNum)
                    If nMax < 1 Then Exit Sub
                End If

                ' A page never exceeds the cap, so the defaults fetch pages of 50.
                If nMax <> 0 AndAlso nPageSize > nMax Then nPageSize = nMax
                ' The extended audit call is used only on machines in this fixed list and only
                ' when the server reports that it supports it.
                If "|DEVPC1.EXAMPLE|DEVPC2.EXAMPLE|DEVPC3.EXAMPLE|DEVPC4.EXAMPLE|DEVPC5.EXAMPLE|".Contains("|" & System.Environment.MachineName.ToUpper & "|") AndAlso oDFM.Remote.FunctionalityExists("GetDORVODORAuditLogEntriesExtended") Then bUseExtendedMethod = True

                oDialog.Icon = Me.Icon
                If sender Is mnuGatewayActivity Then
                    If bUseExtendedMethod = True Then
                        ' The first request passes -1 as the start position; later pages pass the
                        ' number of rows already gathered.
                        oDS = oDFM.Remote.GetDORVODORAuditLogEntriesExtended(Nothing, Nothing, -1, nPageSize, -1, -1, True)
                    Else
                        oDS = oDFM.Remote.GetDORVODORAuditLogEntries(Nothing, Nothing, -1, nPageSize, -1, -1)
                    End If
                    oDialog.Text = "Gateway Activity Log: " & oDFM.Settings.Core.DORVODOR_Display_Name
                    oDialog.SourceDatasetType = DFMcore.dlgViewDataset.DatasetType.DORVODOR_Exception
                    ' The copied first table becomes oContent's only table, and later pages are
                    ' imported into it.
                    oContent.Tables.Add(oDS.Tables(0).Copy)
                ElseIf sender Is mnuGatewayErrors Then
                    oDS = oDFM.Remote.GetDORVODORExceptionLogEntries(Nothing, Nothing, -1, nPageSize, -1, -1)
                    oDialog.Text = "Gateway Error Log: " & oDFM.Settings.Core.DORVODOR_Display_Name
                    oDialog.SourceDatasetType = DFMcore.dlgViewDataset.DatasetType.DORVODOR_Exception
                    oContent.Tables.Add(oDS.Tables(0).Copy)
                ElseIf sender Is mnuLANLARELErrors Then
                    oDS = oDFM.Remote.GetLANLARELExceptionLogEntries(-1, nPageSize, -1)
                    oDialog.Text = "LANLAREL Error Log: " & oDFM.Settings.Core.LANLAREL_Display_Name
                    oDialog.SourceDatasetType = DFMcore.dlgViewDataset.DatasetType.LANLAREL_Exception
                    oContent.Tables.Add(oDS.Tables(0).Copy)
                ElseIf sender Is mnuLocalActivity Then
                    oDialog.Text = "DFM Local Log"
                    ' No dataset is fetched for the local log, so oDS stays Nothing and the paging
                    ' loop does not run.
                    nPageSize -= 1
                End If

                ' Paging goes on while the last page came back full and the cap is not reached.
                ' With a cap of 120 and pages of 50, it fetches 50, 50, then a last page trimmed
                ' to 20, and stops at 120.
                Do While oDS IsNot Nothing AndAlso oDS.Tables(0).Rows.Count = nPageSize AndAlso (nMax = 0 OrElse oContent.Tables(0).Rows.Count < nMax)
                    If nMax <> 0 AndAlso nPageSize > nMax - oContent.Tables(0).Rows.Count Then
                        nPageSize = nMax - oContent.Tables(0).Rows.Count
                    End If

                    If sender Is mnuGatewayActivity Then
                        If bUseExtendedMethod = True Then
                            oDS = oDFM.Remote.GetDORVODORAuditLogEntriesExtended(Nothing, Nothing, oContent.Tables(0).Rows.Count, nPageSize, -1, -1, True)
                        Else
                            oDS = oDFM.Remote.GetDORVODORAuditLogEntries(Nothing, Nothing, oContent.Tables(0).Rows.Count, nPageSize, -1, -1)
                        End If
                    ElseIf sender Is mnuGatewayErrors Then
                        oDS = oDFM.Remote.GetDORVODORExceptionLogEntries(Nothing, Nothing, oContent.Tables(0).Rows.Count, nPageSize, -1, -1)
                    ElseIf sender Is mnuLANLARELErrors Then
                        oDS = oDFM.Remote.GetLANLARELExceptionLogEntries(oContent.Tables(0).Rows.Count, nPageSize, -1)
                    ElseIf sender Is mnuLocalActivity Then
                    End If

                    For Each oDR In oDS.Tables(0).Rows
                        oContent.Tables(0).ImportRow(oDR)
                    Next
                Loop

                If sender Is mnuLocalActivity Then
                    sPath = Path.Combine(DirectCast(oDFM.FileOps, DFM_CoreFileOps).DesignSpacePath, "DFMLocalLog.txt")
                    ' Without a local log file nothing is shown.
                    If File.Exists(sPath) Then
                        Dim sContent As String = My.Computer.FileSystem.ReadAllText(sPath)
                        DFM_Core.Functions.ShowAlert(sContent, oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    End If
                Else
                    oDialog.SourceDataset = oContent
                    oDialog.RemoteObject = oDFM.Remote
                    oDialog.ShowDialog(Me)
                End If

                oDialog.Dispose()
                If oDS IsNot Nothing Then oDS.Dispose()
                If oContent IsNot Nothing Then oContent.Dispose()
                oDS = Nothing
                oContent = Nothing
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

#Region "Ctor"

    ''' <summary>
    ''' Builds a backslash-separated path from the root down to the focused folder by walking
    ''' ParentNode while each node holds a folder object. Names are gathered from index 1 upward,
    ''' child first, then joined in reverse into index 0.
    ''' </summary>
    Private Function GetFolderFullPath() As String
        Dim arrFolderPath() As String, nSlashCount As Integer = 1
        ReDim arrFolderPath(0)

        Dim node As TreeListNode = Me.tvwFolders.FocusedNode
        While Not node Is Nothing AndAlso TypeOf node.GetValue("Folder_Object") Is PelnoRa.DORVODOR_LANLAREL_Folder
            ReDim Preserve arrFolderPath(nSlashCount)
            arrFolderPath(nSlashCount) = CType(node.GetValue("Folder"), String)
            node = node.ParentNode
            nSlashCount += 1
        End While
        ' For "Specs" under "Project", slots 1 and 2 hold "Specs" and "Project", and index 0
        ' becomes "\Project\Specs" before the leading backslash is cut off.
        For i As Integer = nSlashCount - 1 To 1 Step -1
            arrFolderPath(0) += "\" & arrFolderPath(i)
        Next

        If arrFolderPath(0).Length > 0 Then
            Return arrFolderPath(0).Substring(1)
        Else
            Return ""
        End If
    End Function


#End Region

    Public Delegate Sub SetTextCallback(ByVal text As String)

    Public Delegate Sub SubmitEditCallback(ByVal text As String)

End Class

#Region "Helper functions"

''' <summary>
''' As a tree list operation, Execute runs once for each node visited, so Nodes ends holding the
''' visited nodes in visit order.
''' </summary>
Public Class TreeListOperationAccumulateNode
    Inherits TreeListOperation

    Dim nodeList As New ArrayList()
    Public Overrides Sub Execute(ByVal node As TreeListNode)
        nodeList.Add(node)
    End Sub
    Public ReadOnly Property Nodes() As ArrayList
        Get
            Return nodeList
        End Get
    End Property
End Class

#End Region

''' <summary>
''' Directories is Shared, so each new FileCopy empties the list seen by every instance, and
''' ParentCreateDir searches that shared list. Files belongs to the instance.
''' </summary>
Public Class FileCopy
    Public Shared Directories As ArrayList
    Public Files As New ArrayList
    Public Sub New()
        Directories = New ArrayList
    End Sub
    Public Class CreateDir
        Public ReadOnly Property ParentCreateDir() As CreateDir
            Get
                ' The parent is the text before the last slash or backslash, found by exact,
                ' case-sensitive match. When no entry matches, an empty CreateDir comes back
                ' instead of Nothing.
                Dim sParentDirectoryName As String = DirectoryName.Substring(0, DirectoryName.LastIndexOfAny("\/".ToCharArray))
                Dim oDir As CreateDir
                For Each oDir In Directories
                    If oDir.DirectoryName = sParentDirectoryName Then Return oDir
                Next
                Return New CreateDir("")
            End Get
        End Property
        Public ReadOnly Property NewFolderName() As String
            Get
                ' The last path segment, e.g. "C:\a\b" gives "b". A name without separators is
                ' returned whole.
                If DirectoryName.LastIndexOfAny("\/".ToCharArray) > -1 Then Return DirectoryName.Substring(DirectoryName.LastIndexOfAny("\/".ToCharArray) + 1)
                Return DirectoryName
            End Get
        End Property
        Public LANLAREL_GUID As String
        Public DirectoryName As String
        Sub New(ByVal _DirectoryName As String)

            DirectoryName = _DirectoryName
        End Sub
    End Class
    ''' <summary>
    ''' Exact, case-sensitive lookup in the shared list. A miss gives an empty CreateDir rather than
    ''' Nothing.
    ''' </summary>
    Public Function GetDirectoryFromName(ByVal sDirName As String) As FileCopy.CreateDir
        Dim oCD As CreateDir
        For Each oCD In Directories
            If oCD.DirectoryName = sDirName Then Return oCD
        Next
        Return New CreateDir("")
    End Function
    Public Class CopyFile
        Public ReadOnly Property NewFolderName() As String
            Get
                ' Directory part of Source, e.g. "C:\a\b.txt" gives "C:\a", while NewFileName
                ' below gives "b.txt".
                If Source.LastIndexOfAny("\/".ToCharArray) > -1 Then Return Source.Substring(0, Source.LastIndexOfAny("\/".ToCharArray))
                Return Source
            End Get
        End Property
        Public ReadOnly Property NewFileName() As String
            Get
                If Source.LastIndexOfAny("\/".ToCharArray) > -1 Then Return Source.Substring(Source.LastIndexOfAny("\/".ToCharArray) + 1)
                Return Source
            End Get
        End Property
        Public Source As String
        Public Dest As String
        Sub New(ByVal _source As String, ByVal _dest As String)

            Source = _source
            Dest = _dest
        End Sub
    End Class
    Public Event CopyProgress(ByVal progress As Integer)
    Private Sub UpdateProgress(ByVal progress As Integer)
        RaiseEvent CopyProgress(progress)
    End Sub
    Public Event Message(ByVal msg As String)
    Private Sub DoMessage(ByVal msg As String)
        RaiseEvent Message(msg)
    End Sub

    Private Sub CreateDirectories()
        Dim i As Integer
        ' Directories are created in the order PrepareInfo added them, and each parent is added
        ' before its children.
        For i = 0 To Directories.Count - 1
            Dim cDir As CreateDir = CType(Directories.Item(i), CreateDir)
            DoMessage("Creating directory " & cDir.DirectoryName)
            IO.Directory.CreateDirectory(cDir.DirectoryName)
        Next

    End Sub
    Private Sub CopyFiles()
        Dim i As Integer
        For i = 0 To Files.Count - 1
            Dim cFile As CopyFile = CType(Files.Item(i), CopyFile)
            DoMessage("Copying " & cFile.Source & " to " & cFile.Dest)
            ' Progress is reported before each copy, e.g. 33, 67 and 100 for three files.
            UpdateProgress(CInt((i + 1) / Files.Count * 100))
            Dim lFile As FileInfo
            lFile = New FileInfo(cFile.Dest)
            ' A read-only destination would make the overwriting File.Copy fail, so the flag is
            ' cleared first. It is cleared again afterwards because the copy can carry a read-only
            ' flag from the source.
            If lFile.Exists Then
                lFile.Attributes = lFile.Attributes And Not FileAttributes.ReadOnly
            End If
            lFile = Nothing
            File.Copy(cFile.Source, cFile.Dest, True)
            lFile = New FileInfo(cFile.Dest)
            If lFile.Exists Then
                lFile.Attributes = lFile.Attributes And Not FileAttributes.ReadOnly
            End If
            lFile = Nothing

        Next
    End Sub
    ''' <summary>
    ''' Recursively adds dest as a directory and every remaining file as a source/destination pair,
    ''' then recurses into each subdirectory. Names are upper-cased before the checks, so "~*.tmp"
    ''' temporaries and the Manifest and Design .xml/.old files are skipped in any case and at every
    ''' level.
    ''' </summary>
    Public Sub PrepareInfo(ByVal src As String, ByVal dest As String)
        Dim strName As String

        Dim newCD As New CreateDir(dest)
        Try
            Directories.Add(newCD)
            Dim srcDir As New DirectoryInfo(src)
            Dim fileList As FileInfo() = srcDir.GetFiles
            Dim file As FileInfo, dir As DirectoryInfo
            For Each file In srcDir.GetFiles
                strName = file.Name.ToUpper
                If strName.StartsWith("~") AndAlso strName.EndsWith(".TMP") Then Continue For
                If String.Compare(strName, "Manifest.xml", True) = 0 OrElse String.Compare(strName, "Manifest.old", True) = 0 Then Continue For
                If String.Compare(strName, "Design.xml", True) = 0 OrElse String.Compare(strName, "Design.old", True) = 0 Then Continue For

                Dim newFile As CopyFile = New CopyFile(file.FullName, dest & "\" & file.Name)
                Files.Add(newFile)
            Next

            For Each dir In srcDir.GetDirectories
                PrepareInfo(src & "\" & dir.Name, dest & "\" & dir.Name)

            Next
        Catch ex As Exception
            ' The failure is wrapped with its cause kept as the inner exception, and the wrap
            ' happens again at each level of recursion it passes through.
            Throw New Exception("Unable to copy", ex)

        Finally
            newCD = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Adds a single file pair with the same skip rules. Here dest is a full file path, and
    ''' Directories is left unchanged.
    ''' </summary>
    Public Sub PrepareInfoAddFile(ByVal src As String, ByVal dest As String)
        Try
            ' Only a backslash separates the name here, unlike the "\/" checks used elsewhere in
            ' this class.
            Dim strName As String = src.Substring(src.LastIndexOf("\") + 1)
            strName = strName.ToUpper
            If strName.StartsWith("~") AndAlso strName.EndsWith(".TMP") Then Exit Sub
            If String.Compare(strName, "Manifest.xml", True) = 0 OrElse String.Compare(strName, "Manifest.old", True) = 0 Then Exit Sub
            If String.Compare(strName, "Design.xml", True) = 0 OrElse String.Compare(strName, "Design.old", True) = 0 Then Exit Sub

            Dim newFile As CopyFile = New CopyFile(src, dest)
            Files.Add(newFile)
        Catch ex As Exception
            Throw New Exception("Unable to copy", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Build the lists, create all directories, then copy files. Any exception is shown in a
    ''' message box and not rethrown, so files copied before a failure remain.
    ''' </summary>
    Public Sub Copy(ByVal src As String, ByVal dest As String)
        Try
            DoMessage("Building work")
            Me.PrepareInfo(src, dest)
            DoMessage("There are " & Directories.Count & " directories being created")
            DoMessage("There are " & Files.Count & " files being copied")
            CreateDirectories()
            CopyFiles()
            DoMessage("Complete")

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub
End Class
