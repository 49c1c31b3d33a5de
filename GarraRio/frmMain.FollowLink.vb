Option Strict Off
Imports System.Web
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports PelnoRa
Imports GarviTo
Imports DFMcore.DFM_Enums
Imports LANLAREL.UITools.Common
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Private Functions/Subs "

    Private Sub FollowCommandLine(ByVal PercentOne As String, ByVal CommandMode As String, ByVal bForceProjectSwitch As Boolean)
        Dim URL_Elements() As String

        ' Filled from the manifest's dorvodor_name tag or the URL's dorvodor_name parameter, and
        ' URL-decoded in both cases; it is read only when choosing and calling ManageSettings.
        Dim Current_LANLAREL_Name As String = ""
        ' Set True only when the LANLAREL_ID setting is changed; the Finally block then calls
        ' ConnectRemote instead of selecting portal and project in the current connection.
        Dim ConnectRemoteToBeCalled As Boolean = False

        If CommandMode = "DORVODOR_LANLAREL" Then
            ' A manifest file was opened
            '<FSClientCommand>
            '<Server>LANLAREL_ID</Server>
            '<LibraryID>21C395C6-789E-49DF-9305-7151EF089E99</LibraryID>
            '<FolderID>666F2010-CE76-469C-80C1-01124985B092</FolderID>
            '<ItemID>09FDC4B1-BDDD-45FE-845A-22F81ADC6B1E</ItemID>
            '<PortalID>F12B7928-0DB2-405D-8C52-21F86B4A9A0E</PortalID>
            '</FSClientCommand>
            '1) Parse the file for the information.
            Try
                ' A missing manifest ends the call at once, before any field or setting changes
                ' and before the Try whose Finally does the selection.
                If Not System.IO.File.Exists(PercentOne) Then
                    DFMcore.DFM_Core.Functions.ShowAlert("File " & PercentOne & " passed on the command line does not exist.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Return
                End If
                Dim oStreamReader As IO.StreamReader
                oStreamReader = IO.File.OpenText(PercentOne)
                ' Reads line by line, so each tag must sit whole on its own line. A tag split
                ' across lines, or two tags on one line, will not parse as intended.
                Dim sLine As String = oStreamReader.ReadLine
                While sLine IsNot Nothing
                    ' The value ends where its closing tag starts.
                    If sLine.IndexOf("</") > -1 Then sLine = sLine.Substring(0, sLine.IndexOf("</"))
                    ' Each offset skips the tag name plus its closing '>'. For example,
                    ' "<LibraryID>ABC</LibraryID>" is cut to "<LibraryID>ABC".
                    ' IndexOf("libraryid") returns 1, and 1 + 10 = 11 yields "ABC". The match is
                    ' case-insensitive and ignores leading indentation.
                    If sLine.ToLower.IndexOf("libraryid") > -1 Then
                        ' <LibraryID>21C395C6-789E-49DF-9305-7151EF089E99</LibraryID>
                        sCommandLibraryID = sLine.Substring(sLine.ToLower.IndexOf("libraryid") + 10)
                    End If
                    If sLine.ToLower.IndexOf("projectid") > -1 Then
                        ' <ProjectID>21C395C6-789E-49DF-9305-7151EF089E99</ProjectID>
                        sCommandProjectID = sLine.Substring(sLine.ToLower.IndexOf("projectid") + 10)
                    End If
                    ' 9 is the length of "folderid>", so for "<FolderID>X" the value starts right
                    ' after the '>'.
                    If sLine.ToLower.IndexOf("folderid") > -1 Then
                        ' <FolderID>666F2010-CE76-469C-80C1-01124985B092</FolderID>
                        sCommandFolderID = sLine.Substring(sLine.ToLower.IndexOf("folderid") + 9)
                    End If
                    ' 7 covers "itemid>". The same pattern gives 9 for portalid, 13 for
                    ' dorvodor_url and 14 for dorvodor_name.
                    If sLine.ToLower.IndexOf("itemid") > -1 Then
                        ' <ItemID>09FDC4B1-BDDD-45FE-845A-22F81ADC6B1E</ItemID>
                        sCommandItemID = sLine.Substring(sLine.ToLower.IndexOf("itemid") + 7)
                    End If
                    If sLine.ToLower.Contains("portalid") Then
                        ' <PortalID>F12B7928-0DB2-405D-8C52-21F86B4A9A0E</PortalID>
                        sCommandPortalID = sLine.Substring(sLine.ToLower.IndexOf("portalid") + 9)
                    End If
                    If sLine.ToLower.Contains("dorvodor_url") Then
                        ' <dorvodor_url>http://server/ssadev</dorvodor_url>
                        sCommandDORVODOR_URL = sLine.Substring(sLine.ToLower.IndexOf("dorvodor_url") + 13)
                    End If
                    If sLine.ToLower.Contains("dorvodor_name") Then
                        ' <dorvodor_name>http://server/ssadev</dorvodor_name>
                        Current_LANLAREL_Name = sLine.Substring(sLine.ToLower.IndexOf("dorvodor_name") + 14)
                        ' The manifest may carry the name percent-encoded; decoding turns, for
                        ' example, "A%20B" into "A B".
                        Current_LANLAREL_Name = HttpUtility.UrlDecode(Current_LANLAREL_Name)
                    End If
                    sLine = oStreamReader.ReadLine
                End While
            Catch ex1 As Exception
                ' A read error is reported, but the method carries on with whatever fields were
                ' already set. A library ID found before the failure still leads to the server
                ' switch below.
                DFMcore.DFM_Core.Functions.ShowMessage("File IO Error", "Error Reading File", "The file " & PercentOne & vbCrLf & "is not valid.  Return to the LANLAREL portal and download again.", Now.ToString & vbCrLf & ex1.ToString, True, 0, True)
            End Try
        End If

        If CommandMode = "DORVODOR_URL" Then
            ' We opened a document whose association is DORVODOR_URL with the document URL
            ' 1) Parse the file for the information.
            Try
                '
                '     ?ownerid=21C395C6-789E-49DF-9305-7151EF089E99
                '  &itemid=666F2010-CE76-469C-80C1-01124985B092
                '  &folderid=09FDC4B1-BDDD-45FE-845A-22F81ADC6B1E
                '  &companyid=F12B7928-0DB2-405D-8C52-21F86B4A9A0E
                '  &portalid=AE3E2CF9-9835-4D74-A8E3-08CCE63D89AB


                If Not PercentOne.ToLower.StartsWith("dfm://") Then
                    ' Returning here leaves every setting unchanged and skips the Finally-based
                    ' selection, because that Try is never entered.
                    DFMcore.DFM_Core.Functions.ShowAlert("DFM URL's must start with dfm://" & vbCrLf & "The default connection information from Environment Settings will be used." & vbCrLf & vbCrLf & Environment.CommandLine, "Invalid URL", "OK", "", "", 1, 0, False)
                    Return
                End If

                ' The Uri constructor throws on a malformed string; the Catch below reports that
                ' and execution continues to the library check.
                Dim ParsedURI As New Uri(PercentOne)
                ' GetComponents returns the query without its leading '?'. Splitting on '?'
                ' therefore expects parameters separated by '?' rather than '&'. For example,
                ' "portalid=P?itemid=I" gives {"portalid=P", "itemid=I"}.
                Dim url_parts() As String = Split(ParsedURI.GetComponents(UriComponents.Query, UriFormat.SafeUnescaped), "?")
                Dim sToken As String = String.Empty
                Dim sDecrypedToken As String = String.Empty
                ' The gateway is chosen in order. The configured gateway is used if its URL
                ' contains this host and port. Otherwise the host's remote-calls WSDL is probed
                ' first over http, then over https. The first match sets sCommandDORVODOR_URL.
                If oDFM.Settings.Core.DORVODOR_URL.ToLower.Contains(ParsedURI.Authority.ToLower) Then
                    sCommandDORVODOR_URL = oDFM.Settings.Core.DORVODOR_URL
                ElseIf oDFM.Remote.TestDORVODORPresence("http://" & ParsedURI.Authority & "/DORVODOR/DORVODORRemoteCalls.rem?wsdl", True) Then
                    sCommandDORVODOR_URL = "http://" & ParsedURI.Authority.ToLower
                ElseIf oDFM.Remote.TestDORVODORPresence("https://" & ParsedURI.Authority & "/DORVODOR/DORVODORRemoteCalls.rem?wsdl", True) Then
                    sCommandDORVODOR_URL = "https://" & ParsedURI.Authority.ToLower
                Else
                    ' An unreachable or unknown host ends the call without touching any settings.
                    DFMcore.DFM_Core.Functions.ShowAlert("Host: " & ParsedURI.Host & " is not a valid DFM Gateway." & vbCrLf & "The default connection information from Environment Settings will be used." & vbCrLf & vbCrLf & Environment.CommandLine, "Invalid URL", "OK", "", "", 1, 0, False)
                    Return
                End If
                ' AbsolutePath is "/" when no library is given; the length test keeps
                ' sCommandLibraryID unchanged in that case. A path of "/ABC" yields "ABC".
                If ParsedURI.AbsolutePath.Length > 1 Then
                    sCommandLibraryID = ParsedURI.AbsolutePath.Substring(1)
                End If
                ' Each test uses Contains but then cuts at a fixed offset equal to the parameter
                ' name plus '='. The value is therefore read correctly only when the part starts
                ' with that name. For example, "folderid=F" with Substring(9) gives "F".
                For Each one As String In url_parts
                    If one.Length > 9 AndAlso one.ToLower.Contains("portalid=") Then
                        sCommandPortalID = one.Substring(9)
                    End If
                    If one.Length > 10 AndAlso one.ToLower.Contains("projectid=") Then
                        sCommandProjectID = one.Substring(10)
                    End If
                    If one.Length > 9 AndAlso one.ToLower.Contains("folderid=") Then
                        sCommandFolderID = one.Substring(9)
                    End If
                    If one.Length > 7 AndAlso one.ToLower.Contains("itemid=") Then
                        sCommandItemID = one.Substring(7)
                    End If
                    If one.Length > 10 AndAlso one.ToLower.Contains("companyid=") Then
                        sCommandCompanyID = one.Substring(10)
                    End If
                    If one.Length > 8 AndAlso one.ToLower.Contains("ownerid=") Then
                        sCommandOwnerID = one.Substring(8)
                    End If
                    If one.Length > 9 AndAlso one.ToLower.Contains("entityid=") Then
                        sCommandEntityID = one.Substring(9)
                    End If
                    If one.Length > 9 AndAlso one.ToLower.Contains("dorvodor_name=") Then
                        Current_LANLAREL_Name = one.Substring(14)
                        Current_LANLAREL_Name = HttpUtility.UrlDecode(Current_LANLAREL_Name)
                    End If
                    ' The token is decrypted and split on '|'. URL_Elements is used later only
                    ' when its length is above 2, and then only elements 1 and 2 are passed to
                    ' ManageSettings.
                    If one.Length > 6 AndAlso one.ToLower.Contains("token=") Then
                        sToken = one.Substring(6)
                        If sToken.Length > 0 Then
                            sDecrypedToken = LANLAREL.UITools.Common.Cryptography.AES.Decrypt("", sToken)
                            URL_Elements = sDecrypedToken.Split("|")
                        End If
                    End If
                Next
                '----- Test for PDMS = True in DORVODOR_URL -----
                If PercentOne.ToLower.Contains("?pdms=true") AndAlso Not bLookLikeContractor Then
                    LookLikeContractor = True
                ElseIf Not PercentOne.ToLower.Contains("?pdms=true") AndAlso bLookLikeContractor Then
                    LookLikeContractor = False
                End If
            Catch ex1 As Exception
                DFMcore.DFM_Core.Functions.ShowMessage("URL Parse Error", "Error Parsing URL", "The URL " & vbCrLf & PercentOne & vbCrLf & "is not valid.", Now.ToString & vbCrLf & ex1.ToString, True, 0, True)
            End Try
        End If

        ' 2) make a call to DORVODOR to get the datasource for name.
        ' 3) if exists, set to it.
        ' 4) if not exist, bring up create a new design gateway UI
        If sCommandLibraryID = "" Then
            Return
        End If

        ' An empty gateway URL skips the whole switch and falls straight to the closing alert.
        If sCommandDORVODOR_URL <> "" Then
            Dim oLANLAREL_Servers As DORVODOR_LANLAREL_Servers
            Try
                ' 1) check for focus.  If already focused on the proper LANLAREL, done.
                ' Look for Server Change
                If oDFM.Settings.Core.DORVODOR_URL.ToLower = sCommandDORVODOR_URL.ToLower Then
                    Try
                        oLANLAREL_Servers = oDFM.Remote.GetLANLARELServersForUser
                        For Each oDFSinfo As DORVODOR_LANLAREL_Servers_Row In oLANLAREL_Servers
                            ' Library IDs are compared here without regard to case. The same ID in
                            ' upper and lower case counts as a match.
                            If String.Equals(oDFSinfo.LANLAREL_ID, sCommandLibraryID, StringComparison.OrdinalIgnoreCase) Then
                                If (String.Equals(oDFM.Settings.Core.LANLAREL_ID, oDFSinfo.LANLAREL_ID, StringComparison.OrdinalIgnoreCase)) Then
                                    ConnectRemoteToBeCalled = False
                                    ' The library is already the active one, so no reconnect is
                                    ' needed. The Finally block still runs and, when
                                    ' bForceProjectSwitch is set, selects the portal, project,
                                    ' folder and item in the current connection.
                                    Return ' We just need to do a force project switch.
                                End If
                                ConnectRemoteToBeCalled = True
                                ' LANLAREL Namespace
                                oDFM.Settings.Core.LANLAREL_ID = oDFSinfo.LANLAREL_ID
                                ' Is in same DORVODOR namespace.
                                oDFM.Settings.Core.LANLAREL_Display_Name = oDFSinfo.Display_Name
                                ' Changing LANLAREL_ID and the display name together keeps them
                                ' consistent. Returning with ConnectRemoteToBeCalled True makes
                                ' the Finally block call ConnectRemote when bForceProjectSwitch is
                                ' set.
                                Return
                            End If
                        Next oDFSinfo
                    Catch ex1 As Exception
                        DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Can Not Connect to Current Design Server", oDFM.DFMex.FormatMessage(ex1.Message), Now.ToString & vbCrLf & ex1.ToString, True, 0, True)
                        Return
                    End Try
                    ' This is reached when the current gateway lists no matching library. Leaving
                    ' the Try runs the Finally block and then falls through to the closing alert.
                    Exit Try
                End If
                ' 2) look at existing DFM's for a match in DORVODOR_URL
                ' 3) if match, switch to that DFM
                Dim bFound As Boolean = False
                Dim DFMserversName As String = ""
                ' Saved gateways are searched next. On a match, URL, display name and credentials
                ' are all copied into the core settings before GetLANLARELServersForUser is called
                ' below.
                For Each oDORVODOR_Info As DORVODOR_Servers_Row In oDFM.Settings.Core.DORVODOR_Servers
                    If oDORVODOR_Info.DORVODOR_URL.ToLower = sCommandDORVODOR_URL Then
                        bFound = True
                        DFMserversName = oDORVODOR_Info.Display_Name
                        oDFM.Settings.Core.DORVODOR_URL = oDORVODOR_Info.DORVODOR_URL
                        oDFM.Settings.Core.DORVODOR_Display_Name = oDORVODOR_Info.Display_Name
                        oDFM.Settings.Core.UserName = oDORVODOR_Info.UserName
                        oDFM.Settings.Core.UserPassword = oDORVODOR_Info.UserPassword
                        ' Check to see if on the right LANLAREL Server.  If not update it.
                        Try
                            oLANLAREL_Servers = oDFM.Remote.GetLANLARELServersForUser
                            For Each oDFSinfo As DORVODOR_LANLAREL_Servers_Row In oLANLAREL_Servers
                                ' This comparison is an ordinary string equality. It is
                                ' case-sensitive, unlike the one used for the current gateway
                                ' above.
                                If oDFSinfo.LANLAREL_ID = sCommandLibraryID Then
                                    ' Same DORVODOR namespace, proper LANLAREL, done
                                    oDFM.Settings.Core.LANLAREL_ID = oDFSinfo.LANLAREL_ID
                                    oDFM.Settings.Core.LANLAREL_Display_Name = oDFSinfo.Display_Name
                                    ConnectRemoteToBeCalled = True
                                    ' Returning with ConnectRemoteToBeCalled True lets the Finally
                                    ' block reconnect to the newly chosen gateway and library.
                                    Return
                                End If
                            Next oDFSinfo
                        Catch ex1 As Exception
                            DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Can Not Connect to Design Server " & oDORVODOR_Info.Display_Name, oDFM.DFMex.FormatMessage(ex1.Message), Now.ToString & vbCrLf & ex1.ToString, True, 0, True)
                            Return
                        End Try
                    End If
                Next oDORVODOR_Info
                ' No saved gateway matched, so the branches pick which ManageSettings call to make
                ' from the data available. The most complete set, contractor mode plus at least
                ' three token elements, is tried first. A True result ends the method, and the
                ' Finally block still runs.
                If bFound = False Then
                    If sCommandDORVODOR_URL.Trim <> "" AndAlso Current_LANLAREL_Name.Trim <> "" AndAlso sCommandLibraryID.Trim <> "" _
                        AndAlso bLookLikeContractor AndAlso URL_Elements IsNot Nothing AndAlso URL_Elements.Length > 2 Then
                        ' URL_Elements(1) and URL_Elements(2) come from the decrypted token;
                        ' element 0 is not passed.
                        If oDFM.ManageSettings(False, sCommandDORVODOR_URL, Current_LANLAREL_Name, sCommandLibraryID, URL_Elements(1), URL_Elements(2)) = True Then Exit Sub
                    ElseIf sCommandDORVODOR_URL.Trim <> "" AndAlso Current_LANLAREL_Name.Trim <> "" AndAlso sCommandLibraryID.Trim <> "" Then
                        If oDFM.ManageSettings(False, sCommandDORVODOR_URL, Current_LANLAREL_Name, sCommandLibraryID, "", "") = True Then Exit Sub
                    ElseIf sCommandDORVODOR_URL.Trim <> "" AndAlso Current_LANLAREL_Name.Trim <> "" Then
                        ' Here sCommandLibraryID is known to be blank after Trim, yet it is still
                        ' passed as the library argument.
                        If oDFM.ManageSettings(False, sCommandDORVODOR_URL, Current_LANLAREL_Name, sCommandLibraryID, "", "") = True Then Exit Sub
                    ElseIf sCommandDORVODOR_URL.Trim <> "" AndAlso bLookLikeContractor Then
                        ' If ManageSettings does not return True here, the End statement that
                        ' follows terminates the whole application.
                        If oDFM.ManageSettings(False, sCommandDORVODOR_URL, "", sCommandLibraryID, "", "") = True Then Exit Sub
                        End

                    Else
                        DFMcore.DFM_Core.Functions.ShowAlert("The correct LANLAREL system was not found and the information to create one was not specified." & vbCrLf & _
                            "The default connection information from Environment Settings will be used.  Contact your DFM Administrator if you need further assistance.", "LANLAREL Server not found on Gateway", "OK", "", "", 1, 0, False)
                        Return
                    End If
                Else
                    ' The gateway was found and switched to, but its server list lacks the
                    ' requested library. The message names that gateway so the user can check its
                    ' credentials.
                    DFMcore.DFM_Core.Functions.ShowAlert("The correct LANLAREL system was not found on the gateway specified." & vbCrLf & _
                        "Click on menu Manage | Environment Settings, Change to the DFM Gateway called '" & DFMserversName & "' then click the Manage Gateway button.  Check your User Name and User Password.  Contact your DFM Administrator if you need further assistance.", "LANLAREL Server not found on Gateway", "OK", "", "", 1, 0, False)
                    Return
                End If
            Finally
                ' Finally runs on every exit from the Try, including each Return and Exit Sub
                ' above. The selection below therefore follows any earlier outcome whenever
                ' bForceProjectSwitch is set.
                If bForceProjectSwitch Then
                    If ConnectRemoteToBeCalled = True Then
                        ConnectRemote()
                    ElseIf sCommandPortalID <> "" Then
                        ' Portals are matched by ID on the DORVODOR_LANLAREL_PortalInfo held in
                        ' each combo item. Items holding other value types are skipped.
                        For Each portal As ImageComboBoxItem In cboPortals.Properties.Items
                            If TypeOf portal.Value Is DORVODOR_LANLAREL_PortalInfo AndAlso _
                        sCommandPortalID = CType(portal.Value, DORVODOR_LANLAREL_PortalInfo).ID Then
                                cboPortals.SelectedItem = portal
                                Exit For
                            End If
                        Next
                        ' An index of -1 means nothing is selected. The first portal becomes the
                        ' fallback, so the project list below is filled from some portal.
                        If cboPortals.SelectedIndex = -1 Then cboPortals.SelectedIndex = 0
                        ' The project is changed only when the current selection differs. If it
                        ' already matches, control goes to the Else branch and focuses the folder
                        ' and item instead.
                        If TypeOf cboProjects.EditValue Is DORVODOR_LANLAREL_ProductInfo AndAlso CType(cboProjects.EditValue, DORVODOR_LANLAREL_ProductInfo).Id <> sCommandProjectID Then
                            For Each project As ImageComboBoxItem In cboProjects.Properties.Items
                                If TypeOf project.Value Is DORVODOR_LANLAREL_ProductInfo AndAlso _
                                    sCommandProjectID = CType(project.Value, DORVODOR_LANLAREL_ProductInfo).Id Then
                                    cboProjects.SelectedItem = project
                                    Exit For
                                End If
                            Next
                            If cboProjects.SelectedIndex = -1 Then cboProjects.SelectedIndex = 0
                        Else
                            ' The folder must be found and focused before its items are searched,
                            ' because tvwItems is searched only after tvwFolders has focus.
                            ' Clearing each selection first leaves only the target node selected.
                            Dim nodeFolder As TreeListNode = tvwFolders.FindNodeByKeyID(sCommandFolderID)
                            If nodeFolder IsNot Nothing Then
                                tvwFolders.Selection.Clear()
                                tvwFolders.FocusedNode = nodeFolder
                                Dim nodeItem As TreeListNode = tvwItems.FindNodeByKeyID(sCommandItemID)
                                If nodeItem IsNot Nothing Then
                                    tvwItems.Selection.Clear()
                                    tvwItems.FocusedNode = nodeItem
                                End If
                            End If
                        End If
                    Else
                        ' Without a portal ID, only the project is reselected. An unknown project
                        ' ID falls back to the first entry.
                        If sCommandProjectID <> "" Then
                            For Each project As ImageComboBoxItem In cboProjects.Properties.Items
                                If TypeOf project.Value Is DORVODOR_LANLAREL_ProductInfo AndAlso _
                                    sCommandProjectID = CType(project.Value, DORVODOR_LANLAREL_ProductInfo).Id Then
                                    cboProjects.SelectedItem = project
                                    Exit For
                                End If
                            Next
                            If cboProjects.SelectedIndex = -1 Then cboProjects.SelectedIndex = 0
                        End If
                    End If
                End If
            End Try
        End If
        ' This is reached only when the Try ended without returning. That covers an empty gateway
        ' URL, the Exit Try above, and a ManageSettings call that did not return True.
        DFMcore.DFM_Core.Functions.ShowAlert("No valid Design Server could be located to connect to this LANLAREL system." & vbCrLf & _
            "If you purchased a local Design Server, contact the Administrator of that Design Server" & vbCrLf & _
            "and ask them to add this new LANLAREL server.  If you are connecting using the LANLAREL owners Design Server," & vbCrLf & _
            "then go to menu Manage | Environment Settings, and click on the Add Server button.  Contact the" & vbCrLf & _
            "LANLAREL Owner to get the information for the Design Server.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)

    End Sub

    ''' <summary>
    ''' Both combos delegate drawing to the same helper, so portal and project entries render the
    ''' same way.
    ''' </summary>
    Private Sub cboPortals_DrawItem(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.ListBoxDrawItemEventArgs) Handles cboPortals.DrawItem
        DFMcore.DFM_Core.Functions.UI.HandleImageComboBoxEvent_DrawItem(e)
    End Sub

    Private Sub cboProjects_DrawItem(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.ListBoxDrawItemEventArgs) Handles cboProjects.DrawItem
        DFMcore.DFM_Core.Functions.UI.HandleImageComboBoxEvent_DrawItem(e)
    End Sub

#End Region

#Region " Menu Command Functions "
    ''' <summary>
    ''' Adds a user-chosen file as the Markup format of the item under oHitInfoItem. The item's
    ''' status is checked first, then server support and markup permission, and only after that is a
    ''' file chosen and sent.
    ''' </summary>
    Private Sub cmnuAddMarkup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuAddMarkup.Click
        Try
            Dim FormatInfo As New DORVODOR_Manifest_AddFormat()
            Dim Attributes As New DORVODOR_Manifest_Attributes
            Dim AttributeInfo As DORVODOR_Manifest_Attributes_Row
            Dim FileList As New DORVODOR_Manifest
            ' The item object comes from the "Item_Object" column of the hit-tested node. A node
            ' that is not a DORVODOR_LANLAREL_FolderItem3 makes CType throw, and the outer Catch
            ' reports that.
            Dim ItemInfo As DORVODOR_LANLAREL_FolderItem3 = CType(oHitInfoItem.Node.GetValue("Item_Object"), DORVODOR_LANLAREL_FolderItem3)
            Dim regKey As Microsoft.Win32.RegistryKey
            Dim sAddFormatFileLocation As String = ""
            ' This is a one-element array; only index 0 is ever filled or read.
            Dim sSelectedFiles(0) As String
            Dim sVersion As String
            Dim sLevel As String = ""
            Dim sUserRole As String = ""
            ' Pending and Edit items do not yet exist as LANLAREL documents, so no format can be
            ' attached to them.
            If ItemInfo.Status = "Pending" Then
                DFMcore.DFM_Core.Functions.ShowAlert("Formats can not be added to this document because it is pending." & vbCrLf & _
                    "Pending items are on the design server waiting to be processed into the LANLAREL system.", "Cannot Add Format to " & ItemInfo.DisplayName, "OK", "", "", 1, 0, False)
                Exit Sub
            End If
            If ItemInfo.Status = "Edit" Then
                DFMcore.DFM_Core.Functions.ShowAlert("Formats can not be added to this document because it is an Edit document." & vbCrLf & _
                    "Edit documents do not exist yet in the LANLAREL system.", "Cannot Add Format to " & ItemInfo.DisplayName, "OK", "", "", 1, 0, False)
                Exit Sub
            End If
            ' Support is checked in two steps. The server must expose GetLANLARELDatabaseVersion,
            ' and the version must compare at least equal to "2.3.8" through
            ' VersionNumberForCompare. Failing either check ends the handler.
            If oDFM.Remote.FunctionalityExists("GetLANLARELDatabaseVersion") Then
                sVersion = oDFM.Remote.GetLANLARELDatabaseVersion
                If DFMcore.DFM_Core.Functions.VersionNumberForCompare(sVersion) < DFMcore.DFM_Core.Functions.VersionNumberForCompare("2.3.8") Then
                    DFMcore.DFM_Core.Functions.ShowAlert("This LANLAREL server does not support Markup functionality." & vbCrLf & _
                    "You need a LANLAREL database >= 2.3.8 and a Gateway Processor >= 2.3.1902" & vbCrLf & _
                    "Your LANLAREL database version is " & sVersion, oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                    Exit Sub
                End If
            Else
                DFMcore.DFM_Core.Functions.ShowAlert("This LANLAREL server does not support Markup functionality." & vbCrLf & _
                    "DORVODOR Virtual Directory must be '2.3.1902' or later.", oDFM.ApplicationName, "OK", "", "", 1, 0, False)
                Exit Sub
            End If
            Try
                ' When markup is disallowed, the message is chosen from the sLevel and sUserRole
                ' values read after the call. Both empty means markup was never enabled; an empty
                ' role means it was disabled at a level. The exact text "User not found in
                ' specified roles." means the user lacks an allowed role, and any other role names
                ' the disabled role.
                If Not oDFM.GetFileShareDefaultYesNo("ALLOWMARKUP", sLevel, sUserRole, ItemInfo.ParentInfo) Then
                    If sLevel = "" AndAlso sUserRole = "" Then
                        DFMcore.DFM_Core.Functions.ShowAlert("Add Markup has not been enabled by the LANLAREL Administrator.", "Add Markup not allowed", "OK", "", "", 1, 0, False)
                        Exit Sub
                    ElseIf sUserRole = "" Then
                        DFMcore.DFM_Core.Functions.ShowAlert("Add Markup has been disabled by the LANLAREL Administrator (at the " & sLevel & " level).", "Add Markup has been disabled", "OK", "", "", 1, 0, False)
                        Exit Sub
                    ElseIf sUserRole = "User not found in specified roles." Then
                        DFMcore.DFM_Core.Functions.ShowAlert("You are not in any of the Roles that allow adding Markups.  Allow by Role is set at the " & sLevel & " level.", "Add Markup has been disabled", "OK", "", "", 1, 0, False)
                        Exit Sub
                    Else
                        DFMcore.DFM_Core.Functions.ShowAlert("Add Markup has been disabled by the LANLAREL Administrator for User Role " & sUserRole & " (at the " & sLevel & " level).", "Add Markup has been disabled", "OK", "", "", 1, 0, False)
                        Exit Sub
                    End If
                End If
            Catch ex1 As Exception
                ' A failure while reading the permission aborts the add rather than assuming
                ' markup is allowed.
                DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Error getting Default Value", oDFM.DFMex.FormatMessage(ex1.Message), Now.ToString & vbCrLf & ex1.ToString, True, 0, True)
                Exit Sub
            End Try
            ' The last markup folder is remembered per user in HKCU. A missing key leaves the
            ' start location empty, and a missing value makes GetValue return Nothing.
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")
            If regKey IsNot Nothing Then
                sAddFormatFileLocation = CType(regKey.GetValue("LastAddMarkupLocation"), String)
                regKey.Close()
                regKey = Nothing
            End If
            sSelectedFiles(0) = DFMcore.DFM_Core.Functions.GetFile(sAddFormatFileLocation, "Pick a file that is the Markup of " & ItemInfo.DisplayName, "File (*.*)|*.*", False)

            ' An empty result means the picker was cancelled. Nothing is uploaded and the
            ' remembered folder stays unchanged.
            If sSelectedFiles(0) <> "" Then
                ' Of the default flags, only SetDefaultMarkUp is set; the electronic, printable
                ' and viewable defaults and the thumbnail are left as they were.
                FormatInfo.FormatType = "MarkUp"
                FormatInfo.SetDefaultMarkUp = True
                FormatInfo.SetDefaultElectronic = False
                FormatInfo.SetDefaultPrintable = False
                FormatInfo.SetDefaultViewable = False
                FormatInfo.ClearThumbnail = False
                FormatInfo.DisplayName = "Markup Format"
                ' The item's current attributes are fetched from the server and copied one by one
                ' into the manifest, so the upload carries the same attribute IDs and values.
                Dim ItemDetails As DORVODOR_LANLAREL_Item_Heavy = oDFM.Remote.GetItemDetails(ItemInfo.ID)
                For Each ar As DORVODOR_LANLAREL_Attribute In ItemDetails.Attributes
                    AttributeInfo = New DORVODOR_Manifest_Attributes_Row
                    AttributeInfo.DisplayName = ar.DisplayName
                    AttributeInfo.ID = ar.ID
                    AttributeInfo.Value = ar.Value
                    Attributes.Add(AttributeInfo)
                    AttributeInfo = Nothing
                Next
                FileList.Design_ID = ItemInfo.ID
                FileList.Item_Name = ItemInfo.DisplayName
                FileList.ParentInfo = ItemInfo.ParentInfo
                FileList.AddFormat = FormatInfo
                FileList.Attributes = Attributes
                oDFM.AddFormat(sSelectedFiles(0), FileList)

                ' CreateSubKey opens the key or creates it if absent. The folder is saved only
                ' after AddFormat returns, so a failed upload leaves the previous location in
                ' place.
                regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")
                regKey.SetValue("LastAddMarkupLocation", IO.Path.GetDirectoryName(sSelectedFiles(0)))
                regKey.Close()
                regKey = Nothing
            End If
        Catch ex1 As Exception
            DFMcore.DFM_Core.Functions.ShowMessage("Server Error", "Cannot Add Markup", oDFM.DFMex.FormatMessage(ex1.Message), Now.ToString & vbCrLf & ex1.ToString, True, 0, True)
            ' The exception is also logged on the server. Any failure while logging is swallowed,
            ' so the message already shown stays the only visible error.
            Try
                oDFM.Remote.CreateExceptionLogEntry(DFMcore.DFM_Core.Functions.BuildExceptionMessage(ex1, vbCrLf), ex1.ToString, "Unhandled exception in cmnuAddMarkup_Click", Application.ProductName, Application.ProductVersion, "", "")
            Catch externalEx As Exception
            End Try
            Return
        End Try
    End Sub
#End Region

End Class
