' Fills a document manifest's attribute rows before upload, optionally shows them in a dialog for
' editing, and adds two reachability checks against the DORVODOR server.
' PopulateManifestAttributes reads the USEPREVIOUSATTRIBUTES, REMEMBERATTRIBUTES and
' ENTERATTRIBUTES options for the manifest's library, company, owner, product and folder. It may
' switch the document type to that of the previous version, then drops manifest rows the type no
' longer defines. It fills each defined attribute from the manifest, the previous version,
' computed upload facts or values remembered from earlier dialogs, then pushes dialog edits back
' into the manifest and its item fields. PopulateManifestPropertiesToAttributes copies the four
' item fields into their SYS_ATTR rows, and the two Test functions probe the server over HTTP with
' the current Windows credentials.
Option Strict Off
Option Explicit On

Imports System.IO
Imports PelnoRa.CoreRemoteCalls
Imports PelnoRa
Imports System.Net
Imports DFMcore.DFM_Core.Functions

Partial Public Class DFM_Remote

    ''' <summary>
    ''' Returns "OK" when the dialog was confirmed, "CANCEL" when it was dismissed, and "NOPROMPT"
    ''' when no dialog was needed or no editable field exists. In the last case Default_Status is
    ''' set straight from sStatus. Any error, including a missing previous-version type, ends in a
    ''' thrown exception rather than a return value. oDocumentType is ByRef because the previous
    ''' version's type can replace it for the caller. oLookupLists is ByVal, so a replacement only
    ''' reaches the dialog's combo lists.
    ''' </summary>
    Public Function PopulateManifestAttributes(ByVal sApplication As String, ByVal sStatus As String, ByVal bForceStatus As Boolean, ByRef oDocumentType As DORVODOR_LANLAREL_ItemType, ByVal oLookupLists As DORVODOR_LANLAREL_ListList, ByRef oManifest As DORVODOR_Manifest) As String
        '************
        'PROJECT SPECIFIC FUNCTIONALITY
        '***********

        Dim oProperties As dlgAttributes = Nothing
        Dim i As Integer
        Dim oDef As DORVODOR_LANLAREL_AttributeDef = Nothing
        Dim sValue As String
        Dim ent As DORVODOR_LANLAREL_Entity = Nothing
        Dim oTypes As DORVODOR_LANLAREL_ItemTypeList = Nothing

        ' Static, so it keeps its contents across calls on the same DFM_Remote object. It maps
        ' attribute ID to the text the user last confirmed in the dialog, and it is read back only
        ' when REMEMBERATTRIBUTES is YES and the previous version is not used.
        Static htSysAttVersion As Hashtable = New Hashtable
        Dim sAttValue As String

        sValue = ""

        oDef = Nothing
        Dim oAttribute As DORVODOR_Manifest_Attributes_Row = Nothing

        ent = Nothing

        Dim sDocMessage As String

        Dim sAttributeDontShow As String

        Dim sUsePrevAttribute As String
        Dim sRememberAttribute As String

        Dim ex As Exception = Nothing
        Dim bAttributeDontShowError As Boolean
        Dim sErrorMessage As String
        Dim sInit As String = ""
        Dim sReturn As String = ""
        Dim oPreviousDoc As DORVODOR_LANLAREL_Item_Heavy = Nothing
        Dim bUsePrevious As Boolean = False
        Dim bRemember As Boolean

        Dim total As String

        bAttributeDontShowError = False
        sErrorMessage = ""

        sDocMessage = ""

        Try
            '***PREVIOUS VERSION
            'look at the previous version on manifest
            'if SYS_ATTRs have values..load attributes from previous version
            'else
            '***Remember Attribs..NO VALUES in SYS_ATTRs
            'load up last hash table modified values if any

            'if manifest has previous version, use previous version in 
            'item properties entry

            If Not oManifest.Previous_Version_ID = "" Then
                ' Only the exact text "YES" turns on use of the previous version. The option is
                ' looked up for the manifest's library, company, owner, product and folder IDs.
                sUsePrevAttribute = GetDefaultValueYesNo(sApplication, "USEPREVIOUSATTRIBUTES", sInit, sReturn, oManifest.ParentInfo.Library_ID, oManifest.ParentInfo.Company_ID, oManifest.ParentInfo.Owner_ID, oManifest.ParentInfo.Product_ID, oManifest.ParentInfo.Folder_ID)

                If sUsePrevAttribute = "YES" Then
                    bUsePrevious = True

                    oPreviousDoc = GetItemDetails(oManifest.Previous_Version_ID)
                    ' Exactly one matching type is required; both a missing list and several
                    ' matches take the error path below.
                    oTypes = GetItemTypes(oManifest.ParentInfo.Owner_ID, 4, 2, oPreviousDoc.TypeID)
                    If IsNothing(oTypes) OrElse oTypes.Count <> 1 Then
                        'Document Type for previous version does not exist
                        sErrorMessage = "Document type " & oPreviousDoc.ItemTypeName & " from Previous Version Named " & oPreviousDoc.DisplayName & " was not found." & vbCrLf
                        sErrorMessage = sErrorMessage & "This document can not be processed with Default Option USEPREVIOUSATTRIBUTES turned on.  Please contact your LANLAREL Administrator."

                        sErrorMessage = sErrorMessage & "Document Type from Previous Version does not exist."
                        ' Leaving the Try by GoTo still runs the Finally block first. FuncExit
                        ' then throws because sErrorMessage is not empty.
                        GoTo FuncExit

                    End If


                    ' Row is 1-based here. The previous version's type replaces the caller's
                    ' document type, so the pruning and filling below follow that type.
                    oDocumentType = oTypes.Row(1)
                    oLookupLists = oTypes.LookupLists
                    'These lines are used to update the item type on the Manifest.
                    'To help facilitate a user that modifies the item type into a
                    'new item type and then attempts to again modify the item type
                    'back to the original item type.  When the user modifies the
                    'item type and then attempts to modify it back without these lines
                    'of code, the item gets flagged as a New Document to be created,
                    'but, it actually should get flaged as an Existing Document 
                    'requiring a New Revision
                    oManifest.ParentInfo.Type_ID = oDocumentType.ID
                    oManifest.ParentInfo.Type_DisplayName = oDocumentType.DisplayName
                Else
                    bUsePrevious = False
                    oPreviousDoc = Nothing
                    oTypes = Nothing
                End If
            End If

            ' Walks backwards from Count to 1 so that removing a row does not shift the rows still
            ' to be visited. The lookup returns an item with an empty ID when the type has no such
            ' attribute, and such manifest rows are dropped.
            For i = oManifest.Attributes.Count To 1 Step -1
                If oDocumentType.Attributes.Item(oManifest.Attributes.Row(i).ID).ID = "" Then
                    oManifest.Attributes.Remove(oManifest.Attributes.Row(i))
                End If
            Next

            ' As with the previous-version option, only "YES" enables remembered values.
            sRememberAttribute = GetDefaultValueYesNo(sApplication, "REMEMBERATTRIBUTES", sInit, sReturn, oManifest.ParentInfo.Library_ID, oManifest.ParentInfo.Company_ID, oManifest.ParentInfo.Owner_ID, oManifest.ParentInfo.Product_ID, oManifest.ParentInfo.Folder_ID)

            If sRememberAttribute = "YES" Then
                bRemember = True
            Else
                bRemember = False
            End If

            ' sValue is reset for each definition. An empty result at the end of the loop body
            ' leaves the manifest row untouched, so values already on the manifest survive.
            For Each oDef In oDocumentType.Attributes
                sValue = ""
                Select Case oDef.ID.ToUpper.Trim
                    Case "SYS_ATTR7"
                        'if manifest is not pop'd with item name and user has
                        'option to use Previous
                        'leave item name as what it is and try to pop from previous
                        'The reason is iteM name has logic that it will not pop
                        'with winpath or netpath

                        'if item name is pop'd in manifest
                        'leave it and don't pop from previous

                        If oManifest.Item_Name = "" Then
                            If bUsePrevious Then
                                ' The previous version's display name is used only when the
                                ' manifest has no name yet.
                                oManifest.Item_Name = oPreviousDoc.DisplayName
                            End If
                        End If

                        sValue = oManifest.Item_Name

                    Case "SYS_ATTR8"
                        If oManifest.Item_Number = "" Then
                            If bUsePrevious Then
                                ' With the previous version off, an empty item number is filled
                                ' with the item name. With it on, the previous version's stored
                                ' SYS_ATTR8 value is used.
                                oManifest.Item_Number = oPreviousDoc.Attributes.Item("SYS_ATTR8").Value
                                'Even though we have the IU_ITEM_NUMBER from the Design file
                                '(or ITEM_NUMBER if the DESIGN_FILE did not have available
                                'information - then DFM uses the dGuid CRC value for a dGuid,
                                'we want to override the value on the manifest with the
                                'value from the previous file from the server which may
                                'have been manually modified.
                            Else
                                'if previous version not selected
                                'restore item number
                                oManifest.Item_Number = oManifest.Item_Name
                            End If
                        End If

                        sValue = oManifest.Item_Number
                    Case "SYS_ATTR10"
                        'usemanifest revision passed in from dlgManifestdetails
                        sValue = oManifest.Item_Revision
                    Case "SYS_ATTR9"

                        'Set version to string if file sharing
                        'SimpleDate=#ModifiedDate#, ComplexDate=#ModifiedDateTime#
                        If oManifest.Item_Version = "" Then
                            If bUsePrevious Then
                                'get item detail from previous document
                                If IsFileSharingDate(oPreviousDoc.Version) Then
                                    oManifest.Item_Version = FormatTimeForVersion()
                                Else
                                    oManifest.Item_Version = oPreviousDoc.Version
                                End If
                            Else
                                ' Remembered and fresh versions apply only to "Share File" and
                                ' "Share Folder" sources. Other sources leave Item_Version empty.
                                If bRemember AndAlso htSysAttVersion.ContainsKey(oDef.ID) Then
                                    Select Case oManifest.Design_Source
                                        Case "Share File", "Share Folder"
                                            oManifest.Item_Version = CType(htSysAttVersion(oDef.ID), String)
                                        Case Else
                                    End Select
                                Else
                                    Select Case oManifest.Design_Source
                                        Case "Share File", "Share Folder"
                                            oManifest.Item_Version = FormatTimeForVersion()
                                        Case Else
                                    End Select

                                End If

                            End If
                        End If

                        sValue = oManifest.Item_Version
                    Case Else
                        Select Case oDef.DisplayName.ToUpper.Trim
                            Case "DOCUMENT TYPE NAME"
                                sValue = oManifest.ParentInfo.Type_DisplayName
                            Case "FOLDER NAME"
                                sValue = oManifest.ParentInfo.Folder_DisplayName
                            Case "PROJECT NAME"
                                sValue = oManifest.ParentInfo.Product_DisplayName
                            Case "UPLOADED BY DISPLAY NAME"
                                Try
                                    ' The third argument is then used as the key for GetEntity,
                                    ' and the entity's display name is shown. Any failure in
                                    ' either call falls back to the login name from
                                    ' ParentSettingsCore.
                                    GetLANLARELCreationInfo(Nothing, Nothing, sValue)
                                    ent = GetEntity(sValue)
                                    sValue = ent.DisplayName
                                Catch exEntity As Exception
                                    sValue = ParentSettingsCore.UserName
                                Finally
                                    ent = Nothing
                                End Try
                            Case "UPLOADED BY LOGIN"
                                sValue = ParentSettingsCore.UserName
                            Case "UPLOADED FROM MACHINE"
                                sValue = ParentSettingsCore.MachineName
                            Case "UPLOADED FROM USER"
                                sValue = ParentSettingsCore.NetworkUserName
                            Case "UPLOADED DATE"
                                ' The "r" format is RFC1123 text, the same format the dialog uses
                                ' when it writes dates back.
                                sValue = Now.ToString("r")
                            Case Else
                                ' Only an empty manifest value is replaced. It comes from the
                                ' previous version when that option is on, otherwise from the
                                ' remembered table when remembering is on.
                                sAttValue = oManifest.Attributes.Item(oDef.ID).Value

                                If sAttValue = "" Then
                                    If bUsePrevious Then
                                        ' An empty ID from the lookup means the previous version
                                        ' has no such attribute, and the value stays empty.
                                        If Not oPreviousDoc.Attributes.Item(oDef.ID).ID = "" Then
                                            'POPULATE DATE TYPE FIELD CORRECTLY
                                            With oDef
                                                If .TypeDisplayName = "Date" Then
                                                    'File Sharing and AutoCAD documents may carry date values
                                                    'with a trailing time and zone part which is cut off here
                                                    If oPreviousDoc.SourceApplication = "File Sharing" OrElse oPreviousDoc.SourceApplication = "AutoCAD" Then
                                                        total = oPreviousDoc.Attributes.Item(oDef.ID).Value

                                                        If total.EndsWith("00:00:00 GMT") Then
                                                            ' The cut stops one character before the time, which
                                                            ' also removes the space in front of it. The
                                                            ' remaining day text is then converted with the
                                                            ' current culture.
                                                            total = total.Substring(0, total.IndexOf("00:00:00 GMT") - 1)
                                                        End If

                                                        ' The result is converted to a Date and stored as a
                                                        ' short date string. Text that cannot be read as a
                                                        ' date raises an exception that ends the whole
                                                        ' method through the outer Catch.
                                                        sValue = CType(total, Date).ToShortDateString
                                                    Else
                                                        sValue = oPreviousDoc.Attributes.Item(oDef.ID).Value
                                                    End If
                                                Else
                                                    sValue = oPreviousDoc.Attributes.Item(oDef.ID).Value
                                                End If
                                            End With
                                        End If
                                    Else
                                        If bRemember AndAlso htSysAttVersion.ContainsKey(oDef.ID) Then
                                            sValue = CType(htSysAttVersion(oDef.ID), String)
                                        End If
                                    End If
                                End If

                        End Select
                End Select

                ' VB Left clips to MaxLength characters and returns the whole string when it is
                ' shorter. For example, MaxLength 5 turns "ABCDEFG" into "ABCDE", and MaxLength 0
                ' yields "", which skips the write below.
                sValue = Left(sValue, oDef.MaxLength)

                If sValue <> "" Then
                    If oManifest.Attributes.Contains(oDef.ID) Then
                        ' The display name is refreshed from the definition, so a renamed
                        ' attribute shows its current name on existing rows.
                        oManifest.Attributes.Item(oDef.ID).DisplayName = oDef.DisplayName
                        oManifest.Attributes.Item(oDef.ID).Value = sValue
                    Else
                        oAttribute = New DORVODOR_Manifest_Attributes_Row
                        oAttribute.ID = oDef.ID
                        oAttribute.DisplayName = oDef.DisplayName
                        oAttribute.Value = sValue

                        oManifest.Attributes.Add(oAttribute)
                        oAttribute = Nothing
                    End If
                End If
            Next

            'the values for ENTERATTRIBUTES are ALWAYS, NEVER or any other value
            'ALWAYS shows the dialog, NEVER never shows it, otherwise the dialog
            'is shown if the document type has required attributes
            sAttributeDontShow = GetDefaultValueString(sApplication, "ENTERATTRIBUTES", sInit, oManifest.ParentInfo.Library_ID, oManifest.ParentInfo.Company_ID, oManifest.ParentInfo.Owner_ID, oManifest.ParentInfo.Product_ID, oManifest.ParentInfo.Folder_ID)

            ' Upper-casing makes the option comparison case-insensitive, so "always" and "Always"
            ' behave alike.
            sAttributeDontShow = sAttributeDontShow.ToUpper
            If sAttributeDontShow = "ALWAYS" OrElse (Not (sAttributeDontShow = "NEVER") And oDocumentType.HasRequiredAttributes) Then
                oProperties = New dlgAttributes()
                oProperties.AttributeDefinition = oDocumentType.Attributes
                ' These are the lookup lists from the previous version's type when that type
                ' replaced the caller's, otherwise the lists passed in.
                oProperties.ComboList = oLookupLists
                oProperties.Text = "Attributes for " & oManifest.Item_Name

                'when the status is forced by the calling function
                'the active / draft choice is not shown

                If bForceStatus Then
                    oProperties.ShowActiveDraft = False
                Else
                    oProperties.ShowActiveDraft = True 'allow the show of active draft radio button
                End If

                'we have to show the value passed by the calling function.

                If sStatus = "Active" Then
                    ' Any status other than exactly "Active" preselects Draft.
                    oProperties.rdoActive.Checked = True
                Else
                    oProperties.rdoDraft.Checked = True
                End If

                ' Must run after AttributeDefinition and ComboList are set. The panel's controls
                ' are read only afterwards, and each one whose Tag holds a definition is matched
                ' to the manifest by attribute ID.
                oProperties.ConfigureForm()
                bAttributeDontShowError = False
                ' Controls without a Tag keep the throwaway new definition and are skipped.
                For Each ctrolItemProperty As Windows.Forms.Control In oProperties.pnlAttributes.Controls
                    oDef = New DORVODOR_LANLAREL_AttributeDef
                    If Not ctrolItemProperty.Tag Is Nothing Then
                        oDef = ctrolItemProperty.Tag
                        Select Case oDef.ID.ToUpper.Trim
                            Case "SYS_ATTR7"
                                ctrolItemProperty.Text = oManifest.Item_Name
                            Case "SYS_ATTR8"
                                ctrolItemProperty.Text = oManifest.Item_Number
                                'if the design source is DESIGN then be sure to make
                                'the ITEM_NUMBER field not editable
                                Select Case oManifest.Design_Source
                                    Case "Design", "xRef"
                                        ' For "Design" and "xRef" sources the number, version and
                                        ' revision come from the design file, so these boxes are
                                        ' made read-only and grey. The DirectCast assumes a
                                        ' TextBox; any other control type throws and ends the
                                        ' method through the outer Catch.
                                        DirectCast(ctrolItemProperty, Windows.Forms.TextBox).ReadOnly = True
                                        ctrolItemProperty.TabStop = False
                                        ctrolItemProperty.BackColor = Color.WhiteSmoke
                                        DirectCast(ctrolItemProperty, TextBox).BorderStyle = BorderStyle.FixedSingle

                                End Select
                            Case "SYS_ATTR9"
                                ctrolItemProperty.Text = oManifest.Item_Version
                                Select Case oManifest.Design_Source
                                    Case "Design", "xRef"
                                        DirectCast(ctrolItemProperty, Windows.Forms.TextBox).ReadOnly = True
                                        ctrolItemProperty.TabStop = False
                                        ctrolItemProperty.BackColor = Color.WhiteSmoke
                                        DirectCast(ctrolItemProperty, TextBox).BorderStyle = BorderStyle.FixedSingle

                                End Select

                            Case "SYS_ATTR10"
                                ctrolItemProperty.Text = oManifest.Item_Revision
                                Select Case oManifest.Design_Source
                                    Case "Design", "xRef"
                                        DirectCast(ctrolItemProperty, Windows.Forms.TextBox).ReadOnly = True
                                        ctrolItemProperty.TabStop = False
                                        ctrolItemProperty.BackColor = Color.WhiteSmoke
                                        DirectCast(ctrolItemProperty, TextBox).BorderStyle = BorderStyle.FixedSingle

                                End Select
                            Case Else
                                Select Case oDef.DisplayName.ToUpper.Trim
                                    Case "PROJECT NAME", "DOCUMENT TYPE NAME", "FOLDER NAME", "UPLOADED BY DISPLAY NAME", "UPLOADED BY LOGIN", "UPLOADED FROM MACHINE", "UPLOADED FROM USER", "UPLOADED DATE"
                                        ' The computed upload facts filled above are shown but
                                        ' locked against editing.
                                        ctrolItemProperty.Text = oManifest.Attributes.Item(oDef.ID).Value
                                        DirectCast(ctrolItemProperty, Windows.Forms.TextBox).ReadOnly = True
                                        ctrolItemProperty.TabStop = False
                                        ctrolItemProperty.BackColor = Color.WhiteSmoke
                                        DirectCast(ctrolItemProperty, TextBox).BorderStyle = BorderStyle.FixedSingle
                                    Case Else
                                        ctrolItemProperty.Text = oManifest.Attributes.Item(oDef.ID).Value
                                End Select
                        End Select
                    End If
                    oDef = Nothing
                Next

                For Each ctrolItemProperty As Windows.Forms.Control In oProperties.pnlAttributes.Controls
                    ' The flag becomes true at the first TextBox or ComboBox that is still a tab
                    ' stop, and that control gets the focus. The flag therefore means at least one
                    ' field can be edited.
                    If TypeOf ctrolItemProperty Is Windows.Forms.TextBox Or TypeOf ctrolItemProperty Is Windows.Forms.ComboBox Then
                        If ctrolItemProperty.TabStop AndAlso Not bAttributeDontShowError Then
                            ctrolItemProperty.Focus()
                            bAttributeDontShowError = True
                        End If
                    End If
                Next

                ' ShowDialog refuses a form that is already visible, so the form is hidden before
                ' it is shown modally.
                oProperties.Visible = False
                ' If every field is read-only, no dialog appears and the NOPROMPT branch below
                ' applies.
                If bAttributeDontShowError Then
                    If oProperties.ShowDialog = Windows.Forms.DialogResult.OK Then
                        oDef = New DORVODOR_LANLAREL_AttributeDef
                        For Each ctrolItemProperty As Windows.Forms.Control In oProperties.pnlAttributes.Controls
                            If Not ctrolItemProperty.Tag Is Nothing Then
                                oDef = ctrolItemProperty.Tag
                                Select Case oDef.ID.ToUpper.Trim
                                    ' The four SYS_ATTR fields go back to the item properties
                                    ' rather than to rows. PopulateManifestPropertiesToAttributes
                                    ' copies them into rows.
                                    Case "SYS_ATTR7"
                                        oManifest.Item_Name = ctrolItemProperty.Text
                                    Case "SYS_ATTR8"
                                        oManifest.Item_Number = ctrolItemProperty.Text
                                    Case "SYS_ATTR9"
                                        oManifest.Item_Version = ctrolItemProperty.Text
                                    Case "SYS_ATTR10"
                                        oManifest.Item_Revision = ctrolItemProperty.Text
                                    Case Else
                                        'don't write the project name since it already has an entry
                                        Select Case oDef.DisplayName.ToUpper.Trim
                                            Case "PROJECT NAME"
                                                'do not save entry - value is already in the manifest
                                            Case Else
                                                If oManifest.Attributes.Contains(oDef.ID) Then
                                                    Select Case oDef.Type
                                                        Case "Combo", "List"
                                                            ' List attributes store the selected item's
                                                            ' SaveValue, which can differ from the text shown.
                                                            ' Having no selection stores an empty string.
                                                            If CType(ctrolItemProperty, ComboBox).SelectedItem Is Nothing Then
                                                                oManifest.Attributes.Item(oDef.ID).Value = ""
                                                            Else
                                                                oManifest.Attributes.Item(oDef.ID).Value = CType(CType(ctrolItemProperty, ComboBox).SelectedItem, DORVODOR_LANLAREL_ListItem).SaveValue
                                                            End If
                                                        Case "Date"
                                                            If ctrolItemProperty.Text.Trim <> "" Then
                                                                ' Dialog dates are parsed with the current culture
                                                                ' and stored as RFC1123 text. A blank box stores an
                                                                ' empty string, and unparsable text throws into the
                                                                ' outer Catch.
                                                                oManifest.Attributes.Item(oDef.ID).Value = CType(ctrolItemProperty.Text, DateTime).ToString("r")
                                                            Else
                                                                oManifest.Attributes.Item(oDef.ID).Value = ""
                                                            End If
                                                        Case Else
                                                            oManifest.Attributes.Item(oDef.ID).Value = ctrolItemProperty.Text
                                                    End Select
                                                Else
                                                    oAttribute = New DORVODOR_Manifest_Attributes_Row
                                                    oAttribute.ID = oDef.ID
                                                    oAttribute.DisplayName = oDef.DisplayName
                                                    Select Case oDef.Type
                                                        Case "Combo", "List"
                                                            If CType(ctrolItemProperty, ComboBox).SelectedItem Is Nothing Then
                                                                oAttribute.Value = ""
                                                            Else
                                                                oAttribute.Value = CType(CType(ctrolItemProperty, ComboBox).SelectedItem, DORVODOR_LANLAREL_ListItem).SaveValue
                                                            End If
                                                        Case "Date"
                                                            If ctrolItemProperty.Text.Trim <> "" Then
                                                                oAttribute.Value = CType(ctrolItemProperty.Text, DateTime).ToString("r")
                                                            Else
                                                                oAttribute.Value = ""
                                                            End If
                                                        Case Else
                                                            oAttribute.Value = ctrolItemProperty.Text
                                                    End Select
                                                    ' New rows get ID, display name and value, matching
                                                    ' the rows built in the filling loop.
                                                    oManifest.Attributes.Add(oAttribute)

                                                    oAttribute = Nothing
                                                End If

                                        End Select

                                End Select
                                ' Every confirmed control's text is remembered by attribute ID for
                                ' the next call, including the project name and read-only fields.
                                ' A version that is a file-sharing date is forgotten instead, so
                                ' the next Share File or Share Folder upload gets a fresh
                                ' timestamp at the version step above.
                                If oDef.ID = "SYS_ATTR9" AndAlso IsFileSharingDate(ctrolItemProperty.Text) Then
                                    If htSysAttVersion.ContainsKey(oDef.ID) Then
                                        htSysAttVersion.Remove(oDef.ID)
                                    End If
                                Else
                                    If htSysAttVersion.ContainsKey(oDef.ID) Then
                                        htSysAttVersion(oDef.ID) = ctrolItemProperty.Text
                                    Else
                                        htSysAttVersion.Add(oDef.ID, ctrolItemProperty.Text)
                                    End If
                                End If
                            End If
                        Next
                        ' A forced status ignores the radio buttons, which were hidden above.
                        If bForceStatus Then
                            oManifest.Default_Status = sStatus
                        Else
                            If oProperties.rdoActive.Checked Then
                                oManifest.Default_Status = "Active"
                            Else
                                oManifest.Default_Status = "Draft"
                            End If
                        End If
                        oDef = Nothing
                        sDocMessage = "OK"
                    Else
                        sDocMessage = "CANCEL"
                    End If
                Else
                    oManifest.Default_Status = sStatus
                    sDocMessage = "NOPROMPT"
                End If

            Else
                oManifest.Default_Status = sStatus
                sDocMessage = "NOPROMPT"
            End If

        Catch exWhile As Exception
            ' The message is kept so that FuncExit rethrows after the Finally block has disposed
            ' the dialog.
            sErrorMessage = exWhile.Message
            ex = exWhile
        Finally
            ' The return value is set in Finally, but any error still ends in a throw at FuncExit,
            ' so callers only see it on success.
            PopulateManifestAttributes = sDocMessage

            If Not IsNothing(oProperties) Then
                ' The dialog is disposed on every path, including errors and cancellation.
                oProperties.Dispose()
            End If
            oDef = Nothing
            oAttribute = Nothing
        End Try
FuncExit:
        If sErrorMessage <> "" Then
            If IsNothing(ex) Then
                ' This branch is reached only through the GoTo for a missing previous-version
                ' type, since caught exceptions always set ex.
                DFMex.ThrowEx(New Exception("DFM_049, " & "Error while populating manifest attributes." & vbCrLf & sErrorMessage & vbCrLf))
                Throw New System.Exception(sErrorMessage)
            Else
                ' The inner exception carries the original exception's full text, including its
                ' stack trace, rather than the original object.
                Throw New System.Exception(sErrorMessage, New Exception(ex.ToString))
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes Item_Name, Item_Number, Item_Version and Item_Revision into rows SYS_ATTR7 to
    ''' SYS_ATTR10, clipped to each definition's MaxLength. Existing rows keep their display name.
    ''' New rows get only an ID and value. The document type must define all four attributes,
    ''' because their MaxLength is read unconditionally.
    ''' </summary>
    Public Sub PopulateManifestPropertiesToAttributes(ByVal oDocumentType As DORVODOR_LANLAREL_ItemType, ByRef oManifest As DORVODOR_Manifest)
        Dim oAttribute As DORVODOR_Manifest_Attributes_Row = Nothing

        Try
            If oManifest.Attributes.Contains("SYS_ATTR7") Then
                oManifest.Attributes.Item("SYS_ATTR7").Value = Left(oManifest.Item_Name, oDocumentType.Attributes.Item("SYS_ATTR7").MaxLength)
            Else
                oAttribute = New DORVODOR_Manifest_Attributes_Row
                oAttribute.ID = "SYS_ATTR7"
                oAttribute.Value = Left(oManifest.Item_Name, oDocumentType.Attributes.Item("SYS_ATTR7").MaxLength)

                oManifest.Attributes.Add(oAttribute)
                oAttribute = Nothing
            End If
            If oManifest.Attributes.Contains("SYS_ATTR8") Then
                oManifest.Attributes.Item("SYS_ATTR8").Value = Left(oManifest.Item_Number, oDocumentType.Attributes.Item("SYS_ATTR8").MaxLength)
            Else
                oAttribute = New DORVODOR_Manifest_Attributes_Row
                oAttribute.ID = "SYS_ATTR8"
                oAttribute.Value = Left(oManifest.Item_Number, oDocumentType.Attributes.Item("SYS_ATTR8").MaxLength)

                oManifest.Attributes.Add(oAttribute)
                oAttribute = Nothing
            End If
            If oManifest.Attributes.Contains("SYS_ATTR9") Then
                oManifest.Attributes.Item("SYS_ATTR9").Value = Left(oManifest.Item_Version, oDocumentType.Attributes.Item("SYS_ATTR9").MaxLength)
            Else
                oAttribute = New DORVODOR_Manifest_Attributes_Row
                oAttribute.ID = "SYS_ATTR9"
                oAttribute.Value = Left(oManifest.Item_Version, oDocumentType.Attributes.Item("SYS_ATTR9").MaxLength)

                oManifest.Attributes.Add(oAttribute)
                oAttribute = Nothing
            End If
            If oManifest.Attributes.Contains("SYS_ATTR10") Then
                oManifest.Attributes.Item("SYS_ATTR10").Value = Left(oManifest.Item_Revision, oDocumentType.Attributes.Item("SYS_ATTR10").MaxLength)
            Else
                oAttribute = New DORVODOR_Manifest_Attributes_Row
                oAttribute.ID = "SYS_ATTR10"
                oAttribute.Value = Left(oManifest.Item_Revision, oDocumentType.Attributes.Item("SYS_ATTR10").MaxLength)

                oManifest.Attributes.Add(oAttribute)
                oAttribute = Nothing
            End If
        Catch ex As Exception
            ' Any failure, such as a missing definition, is handed to DFMex.ThrowEx with code
            ' DFM_050 and the original exception as its inner exception.
            DFMex.ThrowEx(New Exception("DFM_050, " & "Error while populating basic manifest attributes." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only for an OK reply, or for a proxy-authentication reply when that is allowed.
    ''' Any other failure, including an unreachable host, returns False.
    ''' </summary>
    Public Function TestDORVODORPresence(Optional ByVal sURL As String = "", Optional ByVal bIgnoreProxyAuthenticationError As Boolean = True) As Boolean
        Dim wrq As WebRequest = Nothing
        Dim whr As HttpWebResponse = Nothing
        Dim sSignature As String = ""

        ' An empty or blank argument falls back to the service-description path under
        ' ParentSettingsCore.DORVODOR_URL. Otherwise the trimmed argument is used as the full
        ' address.
        If sURL.Trim = "" Then
            sSignature = ParentSettingsCore.DORVODOR_URL & "/DORVODOR/DORVODORRemoteCalls.rem?wsdl"
        Else
            sSignature = sURL.Trim
        End If

        Try

            wrq = WebRequest.Create(sSignature)
            ' DefaultCredentials sends the current Windows user's credentials, so servers using
            ' integrated authentication can answer with OK.
            wrq.Credentials = CredentialCache.DefaultCredentials
            ' For HTTP requests, GetResponse raises a WebException on error status codes. A 407
            ' therefore normally arrives through the WebException handler below rather than
            ' through this Select.
            whr = wrq.GetResponse
            Select Case whr.StatusCode
                Case HttpStatusCode.OK
                    TestDORVODORPresence = True
                Case HttpStatusCode.ProxyAuthenticationRequired
                    If bIgnoreProxyAuthenticationError = True Then
                        TestDORVODORPresence = True
                    Else
                        TestDORVODORPresence = False
                    End If
                Case Else
                    TestDORVODORPresence = False
            End Select
            whr.Close()
        Catch wex As WebException
            ' A failure with no HTTP reply, such as an unreachable host or a DNS error, leaves
            ' Response empty. TryCast then yields Nothing and the result is False.
            whr = TryCast(wex.Response, HttpWebResponse)
            If Not IsNothing(whr) AndAlso whr.StatusCode = HttpStatusCode.ProxyAuthenticationRequired Then
                ' A proxy-authentication reply is reported as present when the caller allows it,
                ' and the default allows it.
                TestDORVODORPresence = bIgnoreProxyAuthenticationError
            Else
                TestDORVODORPresence = False
            End If
            If Not IsNothing(whr) Then
                whr.Close()
            End If
        Catch ex As Exception
            ' Any other error, such as a malformed address, counts as absent.
            TestDORVODORPresence = False
        Finally
            wrq = Nothing
            whr = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Downloads a small test page from the server and returns its body text. An empty string means
    ''' the download failed. An empty or blank argument selects the default test page under
    ''' ParentSettingsCore.DORVODOR_URL.
    ''' </summary>
    Public Function TestDORVODORPresenceIP(Optional ByVal sURL As String = "") As String
        Dim sResponse As String
        Dim wcl As New WebClient()
        Dim sSignature As String = ""

        If sURL.Trim = "" Then
            sSignature = ParentSettingsCore.DORVODOR_URL & "/DORVODOR/test.asp"
        Else
            sSignature = sURL.Trim
        End If


        Try
            ' The current Windows user's credentials are sent, as in TestDORVODORPresence.
            wcl.Credentials = CredentialCache.DefaultCredentials

            sResponse = wcl.DownloadString(sSignature)

            wcl.Dispose()

        Catch ex As Exception
            ' Every failure, whether a network error, an HTTP error status or a bad address,
            ' collapses to an empty string.
            sResponse = ""
        Finally
            wcl.Dispose()
            wcl = Nothing
        End Try
        Return sResponse
    End Function
End Class
