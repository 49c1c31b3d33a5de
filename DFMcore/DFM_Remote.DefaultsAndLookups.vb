Imports System
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility
Imports DevExpress.Data
Imports System.IO
Imports PelnoRa

Partial Public Class DFM_Remote

#Region "Member Variables"
#End Region


#Region "Get data"

#Region "GetDefaultValueList"

    ''' <summary>
    ''' Get a full list of default values from the DORVODOR for an application, a scope, and default name prefix.  Also returns scope.
    ''' </summary>
    ''' <param name="sApplication">Application that the default is written for.</param>
    ''' <param name="sDefaultNamePrefix">Default variable name prefix (DFM_%).</param>
    ''' <param name="sScope">Scope hierarchy level (LANLAREL_SYSTEM to LANLAREL_FOLDER).  Returns default scope passed in or the scope at which the default was found.</param>
    ''' <param name="sLibraryID">Library at which to look for the default.</param>
    ''' <param name="sCompanyID">Company at which to look for the default.</param>
    ''' <param name="sOwnerID">Owner at which to look for the default.</param>
    ''' <param name="sProductID">Product at which to look for the default.</param>
    ''' <param name="sFolderID">Folder at which to look for the default.</param>
    ''' <returns>DORVODOR_LANLAREL_NameValueCollection -- List of default values.</returns>
    ''' <remarks></remarks>
    Public Function GetDefaultValueList(ByVal sApplication As String, _
                                     ByVal sDefaultNamePrefix As String, _
                                     ByRef sScope As String, _
                                     Optional ByVal sLibraryID As String = "", _
                                     Optional ByVal sCompanyID As String = "", _
                                     Optional ByVal sOwnerID As String = "", _
                                     Optional ByVal sProductID As String = "", _
                                     Optional ByVal sFolderID As String = "") As DORVODOR_LANLAREL_NameValueCollection

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim oDefaultList As New DORVODOR_LANLAREL_NameValueCollection

        Try
            ' Every method builds its own client from the ParentSettingsCore URL, timeout,
            ' transport format and proxy settings, and disposes it before leaving. No client is
            ' kept between calls.
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' sScope is ByRef and is forwarded unchanged, so the level the server reports comes
            ' back to the caller.
            oDefaultList = oLANLAREL.LANLAREL.GetDefaultValueList(ParentSettingsCore.LANLAREL_ID, sApplication, sDefaultNamePrefix, ParentSettingsCore.oUser, sScope, sLibraryID, sCompanyID, sOwnerID, sProductID, sFolderID)
            ' The client is disposed here on success. The Catch repeats the disposal so that a
            ' failed server call also releases it.
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            ' Each method wraps failures with its own DFM_ number followed by the inner message,
            ' and keeps the original as InnerException. The numbers differ per method, so the
            ' prefix identifies the failing call.
            DFMex.ThrowEx(New Exception("DFM_042, Error while getting default value list." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        ' This starts as an empty collection. If control gets past the Catch without a server
        ' result, the caller receives an empty list, not Nothing.
        Return oDefaultList

    End Function

#End Region


#Region "GetDefaultValueString"

    ''' <summary>
    ''' Get a default value string from the DORVODOR for an application, default name, and scope.  Also returns scope.
    ''' </summary>
    ''' <param name="sApplication">Application that the default is written for.</param>
    ''' <param name="sDefaultName">Default variable name (DFM_%).</param>
    ''' <param name="sScope">Scope hierarchy level (LANLAREL_SYSTEM to LANLAREL_FOLDER).  Returns default scope passed in or the scope at which the default was found.</param>
    ''' <param name="sLibraryID">Library at which to look for the default.</param>
    ''' <param name="sCompanyID">Company at which to look for the default.</param>
    ''' <param name="sOwnerID">Owner at which to look for the default.</param>
    ''' <param name="sProductID">Product at which to look for the default.</param>
    ''' <param name="sFolderID">Folder at which to look for the default.</param>
    ''' <returns>String -- Default value string.</returns>
    ''' <remarks></remarks>
    Public Function GetDefaultValueString(ByVal sApplication As String, _
                                       ByVal sDefaultName As String, _
                                       ByRef sScope As String, _
                                       Optional ByVal sLibraryID As String = "", _
                                       Optional ByVal sCompanyID As String = "", _
                                       Optional ByVal sOwnerID As String = "", _
                                       Optional ByVal sProductID As String = "", _
                                       Optional ByVal sFolderID As String = "") As String

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim oDefaultList As New DFM_List
        Dim sDefault As String = ""
        Dim sResult As String = ""

        Try

            ' These are local fallbacks, used only when the server returns an empty value. The
            ' first argument is the value handed back and the second is the default name it is
            ' keyed by; for example, an empty VIEWABLERESOLUTION yields "96" and an empty
            ' VIEWABLEMAXSIZE yields "200000". Entries with an empty fallback give the same result
            ' as names that are not listed.
            oDefaultList.Add("ALL", "ALLOWUPLOADBYEXTENSION")
            oDefaultList.Add("", "BLOCKUPLOADBYEXTENSION")
            oDefaultList.Add("", "DOCUMENTTYPE")
            oDefaultList.Add("VIEW", "DOUBLECLICKACTION")
            oDefaultList.Add("WHENREQUIRED", "ENTERATTRIBUTES")
            oDefaultList.Add("Request For Information", "RFIFOLDERNAME")
            oDefaultList.Add("PROMPT", "STATUS")
            oDefaultList.Add("", "BLOCKELECTRONICBYEXTENSION")
            oDefaultList.Add("", "BLOCKVIEWABLEBYEXTENSION")
            oDefaultList.Add("", "UPDATEPREVIOUSVERSIONSTATUS")
            oDefaultList.Add("NONE", "ORIGINALIMAGEROTATION")
            oDefaultList.Add("96", "VIEWABLERESOLUTION")
            oDefaultList.Add("200000", "VIEWABLEMAXSIZE")
            oDefaultList.Add("NONE", "VIEWABLEROTATION")


            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            sDefault = oLANLAREL.LANLAREL.GetDefaultValue(ParentSettingsCore.LANLAREL_ID, sApplication, sDefaultName, ParentSettingsCore.oUser, sScope, sLibraryID, sCompanyID, sOwnerID, sProductID, sFolderID)
            ' Only emptiness is tested here. A non-empty server value is returned as is, with its
            ' own casing. A Nothing result would make ToUpper throw and surface as DFM_066.
            Select Case sDefault.ToUpper
                Case ""
                    ' The lookup uses the name exactly as the caller passed it, without
                    ' upper-casing.
                    If oDefaultList.Contains(sDefaultName) Then
                        sResult = oDefaultList.Item(sDefaultName).DisplayName
                    Else
                        sResult = ""
                    End If
                Case Else
                    sResult = sDefault
            End Select

        Catch ex As Exception
            DFMex.ThrowEx(New Exception("DFM_066, Error while getting default value." & vbCrLf & ex.Message & vbCrLf, ex))
        Finally
            ' Disposal is in Finally here, so it runs on success and on failure alike. The other
            ' methods get the same effect by disposing in both the Try and the Catch.
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            If Not IsNothing(oDefaultList) Then
                oDefaultList = Nothing
            End If
        End Try

        Return sResult
    End Function

#End Region


#Region "GetDefaultValueYesNo"

    ''' <summary>
    ''' Get default value from the DORVODOR for an application, default name, and scope.  First encounter of ByRole object 
    ''' will be matched to the roles of the currently logged in user whether a list of roles was passed or not to determine
    ''' what the ByRole's success default returns.
    ''' </summary>
    ''' <param name="sApplication">Application that the default is written for.</param>
    ''' <param name="sDefaultName">Default variable name (DFM_%).</param>
    ''' <param name="sScope">Scope hierarchy level (LANLAREL_SYSTEM to LANLAREL_FOLDER).  Returns default scope passed in or the scope at which the default was found.</param>
    ''' <param name="sRoleNameMatched">Returns the first role matched or the reason the default is either success or fail due to several conditions that can exist.</param>
    ''' <param name="sLibraryID">Library at which to look for the default.</param>
    ''' <param name="sCompanyID">Company at which to look for the default.</param>
    ''' <param name="sOwnerID">Owner at which to look for the default.</param>
    ''' <param name="sProductID">Product at which to look for the default.</param>
    ''' <param name="sFolderID">Folder at which to look for the default.</param>
    ''' <returns>String -- "YES" or "NO" only.</returns>
    ''' <remarks></remarks>
    ''' <example>
    '''             Dim sDORVODORDefault As String = ""
    '''             Dim sRole As String = ""
    '''             Dim oUAL As New UALcore.UAL_UserGroupControl()
    '''             oUAL.ConnectToDORVODOR = False
    '''             oUAL.LibID = sLibrary
    '''             oUAL.ConnectDB()
    '''             sRolesList = oUAL.UGspecRoles
    '''             oUAL.Dispose()
    '''             oUAL = Nothing
    '''             sDORVODORDefault = dfmRemote.GetDefaultValueYesNo("LANLAREL_DMS", "DFM_ALLOW_FOLDER_EDIT", sScope, sRole, sLibrary, , , , sFolderID)
    ''' </example>
    Public Function GetDefaultValueYesNo(ByVal sApplication As String, _
                                         ByVal sDefaultName As String, _
                                         ByRef sScope As String, ByRef sRoleNameMatched As String, _
                                         Optional ByVal sLibraryID As String = "", _
                                         Optional ByVal sCompanyID As String = "", _
                                         Optional ByVal sOwnerID As String = "", _
                                         Optional ByVal sProductID As String = "", _
                                         Optional ByVal sFolderID As String = "") As String

        'Function should only return YES or NO.  Check default type in switchboard to determine combobox values.


        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim sDefault As String = ""
        Dim oFoundDefault As DORVODOR_LANLAREL_NameValueCollection = Nothing
        Dim oRoleList As DORVODOR_LANLAREL_EntityRoleCollection = Nothing
        Dim oParentItemInfo As New PelnoRa.DORVODOR_ParentInfo
        Dim iRoleIndex As Integer = -1
        Dim sDefaultValue As String = ""
        Dim oSpecificRoleValueList As New ArrayList
        Dim sSpecificOpposite As String = ""
        Dim sSpecificRoleDefault As String = ""
        Dim sByRoleDefault As String = ""
        Dim sYes As String = "YES"
        Dim sNo As String = "NO"
        Dim sByRole As String = "BYROLE"

        Try
            ' The caller's incoming scope is cleared before the server call, so the lookup always
            ' starts with an empty scope. The ByRef argument then brings back the level at which
            ' the default was found, and that level is also quoted in the ByRole configuration
            ' error.
            sScope = ""
            sRoleNameMatched = ""
            sDefaultValue = ""

            oSpecificRoleValueList.Add("SUPPORTALLSTATUSOPTIONS")
            oSpecificRoleValueList.Add("ALLOWALLITEMVERSIONS")
            oSpecificRoleValueList.Add("ALLOWFOLDEREDIT")
            oSpecificRoleValueList.Add("REMEMBERATTRIBUTES")
            oSpecificRoleValueList.Add("USEPREVIOUSATTRIBUTES")
            oSpecificRoleValueList.Add("CREATEPRINTABLEHALFSIZE")
            oSpecificRoleValueList.Add("USEELECTRONICFORVIEWABLEPDF")
            oSpecificRoleValueList.Add("USEELECTRONICFORVIEWABLERASTER")
            oSpecificRoleValueList.Add("VIEWABLEPDFALLOWCOPY")
            oSpecificRoleValueList.Add("VIEWABLEPDFALLOWEDIT")
            oSpecificRoleValueList.Add("VIEWABLEPDFALLOWPRINT")
            oSpecificRoleValueList.Add("VIEWABLEPDFALLOWMODIFY")
            oSpecificRoleValueList.Add("AUTOEXPANDFOLDERS")
            oSpecificRoleValueList.Add("SHOWALLDOCUMENTS")
            oSpecificRoleValueList.Add("CMENU_GET")
            oSpecificRoleValueList.Add("CMENU_CHECKOUT")
            oSpecificRoleValueList.Add("CMENU_REVISE")
            oSpecificRoleValueList.Add("CMENU_VIEW")

            'Determine specific role opposite boolean default.
            If oSpecificRoleValueList.Contains(sDefaultName.ToUpper) Then
                ' Names in the list above flip the polarity. For them an empty or unrecognised
                ' value means NO, and the ByRole lists are looked up with the _NO suffix first.
                ' Example: ALLOWFOLDEREDIT gives opposite NO and role default YES, while a name
                ' not in the list gives opposite YES and role default NO. The test uses the whole
                ' upper-cased name, so any prefix or extra character sends a name to the Else
                ' branch.
                sSpecificOpposite = sNo
                sSpecificRoleDefault = sYes
            Else
                sSpecificOpposite = sYes
                sSpecificRoleDefault = sNo
            End If

            'Get the default's value.
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            sDefault = oLANLAREL.LANLAREL.GetDefaultValue(ParentSettingsCore.LANLAREL_ID, sApplication, sDefaultName, ParentSettingsCore.oUser, sScope, sLibraryID, sCompanyID, sOwnerID, sProductID, sFolderID)
            ' Matching ignores case because the value is upper-cased and the constants are upper
            ' case. The result is always one of the constants, never the server's own spelling. A
            ' Nothing result would make ToUpper throw and surface as DFM_065.
            Select Case sDefault.ToUpper
                Case sYes
                    sDefaultValue = sYes
                Case sNo
                    sDefaultValue = sNo
                Case ""
                    sDefaultValue = sSpecificOpposite
                ' ByRole tries two server lists in a fixed order. For ALLOWFOLDEREDIT it first
                ' reads "ALLOWFOLDEREDIT_NO": if that list has entries, membership in any listed
                ' role gives NO and no membership gives YES. Only when that list is missing or
                ' empty is "ALLOWFOLDEREDIT_YES" read: membership gives YES and none gives NO. If
                ' both are empty an exception is thrown, reported as DFM_065.
                Case sByRole
                    'Check that server the LANLAREL supports new version of DORVODOR with role handling.
                    If Not FunctionalityExists("GetRolesForUser") Then Throw New Exception("The target LANLAREL server does not support GetRolesForUser().  ByRole defaults can not be used.")

                    'Get the roles for the logged in user.
                    oRoleList = GetRolesForUser()

                    'Set folder location of item in question for folder level defaults.
                    oParentItemInfo.Library_ID = sLibraryID
                    oParentItemInfo.Company_ID = sCompanyID
                    oParentItemInfo.Owner_ID = sOwnerID
                    oParentItemInfo.Product_ID = sProductID
                    oParentItemInfo.Folder_ID = sFolderID

                    'Get specific Role based default list other than All Roles list.
                    oFoundDefault = GetApplicationDefaultList(sApplication, sDefaultName & "_" & sSpecificOpposite, sScope, oParentItemInfo)

                    'Check whether specific Role list has any entires.
                    If Not IsNothing(oFoundDefault) AndAlso oFoundDefault.Count > 0 Then
                        'Check whether the user is in at least one role.
                        sRoleNameMatched = ""
                        For Each oEntry As PelnoRa.DORVODOR_LANLAREL_NameValue In oFoundDefault
                            ' An entry's Value may hold a role ID or a role display name. The ID
                            ' is tried first, and the display name only when the ID lookup gives
                            ' no index above zero.
                            iRoleIndex = oRoleList.RowIndexByID(oEntry.Value)
                            If iRoleIndex > 0 Then
                                ' The loop stops at the first matching entry, so after the loop
                                ' this holds the first match in list order.
                                sRoleNameMatched = oRoleList.Row(iRoleIndex).DisplayName
                            Else
                                iRoleIndex = oRoleList.RowIndexByDisplayName(oEntry.Value)
                                If iRoleIndex > 0 Then sRoleNameMatched = oRoleList.Row(iRoleIndex).DisplayName
                            End If
                            If sRoleNameMatched <> "" Then Exit For
                        Next
                        ' This was reset just before the loop, so an empty value still means none
                        ' of the listed roles belongs to the user.
                        If sRoleNameMatched = "" Then
                            'No found role matches the user's roles; bad admin, so use the default role's opposite boolean default.
                            sDefaultValue = sSpecificRoleDefault
                            ' This reason text goes back through the ByRef role argument in place
                            ' of a role name, so a non-empty value does not by itself mean a role
                            ' matched.
                            sRoleNameMatched = "User not found in specified roles."
                        Else
                            'At least one role matches the user's roles.
                            sDefaultValue = sSpecificOpposite
                        End If
                    Else
                        'Get the default role's opposite boolean default from the ALL Role list.
                        oFoundDefault = GetApplicationDefaultList(sApplication, sDefaultName & "_" & sSpecificRoleDefault, sScope, oParentItemInfo)

                        ' This is reached only when the opposite list is missing or empty. The
                        ' polarity is reversed here, so a match now yields the role default rather
                        ' than the opposite.
                        If Not IsNothing(oFoundDefault) AndAlso oFoundDefault.Count > 0 Then
                            'Determine whether the user exists in the roles indicated by the admin or used as a default.
                            'A found role in this list indicates that the roll exists for the default's opposite boolean default specified.  But we need to override with the document's opposite boolean default.
                            sRoleNameMatched = ""
                            For Each oEntry As PelnoRa.DORVODOR_LANLAREL_NameValue In oFoundDefault
                                iRoleIndex = oRoleList.RowIndexByID(oEntry.Value)
                                If iRoleIndex > 0 Then
                                    sRoleNameMatched = oRoleList.Row(iRoleIndex).DisplayName
                                Else
                                    iRoleIndex = oRoleList.RowIndexByDisplayName(oEntry.Value)
                                    If iRoleIndex > 0 Then sRoleNameMatched = oRoleList.Row(iRoleIndex).DisplayName
                                End If
                                If sRoleNameMatched <> "" Then Exit For
                            Next
                            If sRoleNameMatched <> "" Then
                                'At least one role exists, so return the opposite of the default's opposite boolean default.
                                sDefaultValue = sSpecificRoleDefault
                            Else
                                'No found role exists, so return the role opposite boolean default.
                                sDefaultValue = sSpecificOpposite
                                ' This is the same reason text as for the first list, returned
                                ' here together with the opposite value.
                                sRoleNameMatched = "User not found in specified roles."
                            End If
                        Else
                            'No found opposite of the default's opposite boolean defaults for the specific roles exist.  Administrator has set the defaults incorrectly.
                            Throw New Exception("The administrator has configured ByRole defaults incorrectly for " & sDefaultName & " at the " & sScope & " level.")
                        End If
                    End If
                Case Else
                    'Any other value that is not'BYROLE, "YES", or "NO"--treat as the default's opposite boolean default.
                    sDefaultValue = sSpecificOpposite
            End Select

        Catch ex As Exception
            DFMex.ThrowEx(New Exception("DFM_065, Error while getting default value." & vbCrLf & ex.Message & vbCrLf, ex))
        Finally
            ' Disposal sits in Finally, so it also runs when a ByRole configuration exception or
            ' an unsupported-server exception is thrown above.
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            If Not IsNothing(oSpecificRoleValueList) Then
                oSpecificRoleValueList = Nothing
            End If
            oParentItemInfo = Nothing
            oFoundDefault = Nothing
            oRoleList = Nothing
        End Try

        Return sDefaultValue
    End Function

#End Region


#Region "GetEntitiesLite"

    ''' <summary>
    ''' Get a lite list of entities from the DORVODOR.
    ''' </summary>
    ''' 
    ''' <returns>DORVODOR_LANLAREL_EntityLiteCollection -- All the LANLAREL_Entities.</returns>
    ''' <remarks></remarks>
    Public Function GetEntitiesLite() As DORVODOR_LANLAREL_EntityLiteCollection

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim oResult As New DORVODOR_LANLAREL_EntityLiteCollection

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oResult = oLANLAREL.LANLAREL.GetEntitiesLite(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_053, Error while getting Entities from the LANLAREL server." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return oResult
    End Function

#End Region


#Region "GetEntity"

    ''' <summary>
    ''' Get a LANLAREL_Entity object from the DORVODOR.
    ''' </summary>
    ''' <returns>LANLAREL_Entitys -- The LANLAREL_Entity object from the DORVODOR.</returns>
    ''' <remarks></remarks>
    Public Function GetEntity(ByVal sEntityID As String) As DORVODOR_LANLAREL_Entity

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim oResult As New DORVODOR_LANLAREL_Entity

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oResult = oLANLAREL.LANLAREL.GetEntity(ParentSettingsCore.LANLAREL_ID, sEntityID, ParentSettingsCore.oUser)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_077, Error while getting Entity from the LANLAREL server." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return oResult
    End Function

#End Region


#Region "GetEntityFolderID"

    ''' <summary>
    ''' Returns the Folder ID for the agency's Entity Folder.
    ''' </summary>
    ''' 
    ''' <param name="sFolderID">Returned Entity Folder ID.</param>
    ''' <param name="sEntityDisplayName">Entity Display Name of found Entity Folder ID.</param>
    ''' 
    ''' <remarks></remarks>
    Public Sub GetEntityFolderID(ByRef sFolderID As String, ByRef sEntityDisplayName As String, Optional ByRef sEntityID As String = "")

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' Results come back only through the ByRef folder ID and display name handed to the
            ' proxy; this Sub returns nothing itself. sEntityID is optional and ByRef, so an
            ' omitted value is sent as an empty string.
            oLANLAREL.LANLAREL.GetEntityFolderID(ParentSettingsCore.LANLAREL_ID, sFolderID, sEntityDisplayName, ParentSettingsCore.oUser, sEntityID)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_100, Error while getting Entity Folder ID from the LANLAREL server." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
    End Sub

#End Region


#Region "GetFileIdFromComponentID"

    ''' <summary>
    ''' Retrieves the FileID linked to the specified ComponentID
    ''' </summary>
    ''' 
    ''' <param name="sComponentID">ID of the Component/Item Version for which to get the FileID</param>
    ''' 
    ''' <returns>String: FileID linked to the specified ComponentID</returns>
    ''' <remarks></remarks>
    Public Function GetFileIdFromComponentID(ByVal sComponentID As String) As String
        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim sResult As String = ""

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            sResult = oLANLAREL.LANLAREL.GetFileIdFromComponentID(ParentSettingsCore.LANLAREL_ID, sComponentID, ParentSettingsCore.oUser)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_078, Error getting File ID." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return sResult
    End Function

#End Region


#Region "GetFolderContents"

    ''' <summary>
    ''' Returns the folder items in the passed folder.
    ''' </summary>
    ''' 
    ''' <param name="oFolder">The folder for which to get the contents.</param>
    ''' 
    ''' <returns>DORVODOR_LANLAREL_FolderItemCollection -- The LANLAREL_FolderItems in the folder.</returns>
    ''' 
    ''' <remarks></remarks>
    Public Function GetFolderContents(ByVal oFolder As DORVODOR_LANLAREL_Folder) As DORVODOR_LANLAREL_FolderItemCollection

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim oResult As New DORVODOR_LANLAREL_FolderItemCollection

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' Unlike the other calls, this one sends no LANLAREL_ID; the folder object and the user are
            ' the only inputs. The 2 and 3 variants follow the same pattern and differ only in the
            ' item collection type returned.
            oResult = oLANLAREL.LANLAREL.GetFolderContents(oFolder, ParentSettingsCore.oUser)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_010, Error while getting folder contents." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return oResult
    End Function

#End Region


#Region "GetFolderContents2"

    ''' <summary>
    ''' Returns the folder items in the passed folder.
    ''' </summary>
    ''' 
    ''' <param name="oFolder">The folder for which to get the contents.</param>
    ''' 
    ''' <returns>DORVODOR_LANLAREL_FolderItemCollection2 -- The LANLAREL_FolderItem2s in the folder.</returns>
    ''' 
    ''' <remarks></remarks>
    Public Function GetFolderContents2(ByVal oFolder As DORVODOR_LANLAREL_Folder) As DORVODOR_LANLAREL_FolderItemCollection2

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim oResult As New DORVODOR_LANLAREL_FolderItemCollection2

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oResult = oLANLAREL.LANLAREL.GetFolderContents2(oFolder, ParentSettingsCore.oUser)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_060, Error while getting folder contents." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return oResult

    End Function

#End Region


#Region "GetFolderContents3"

    ''' <summary>
    ''' Returns the folder items in the passed folder.
    ''' </summary>
    ''' 
    ''' <param name="oFolder">The folder for which to get the contents.</param>
    ''' 
    ''' <returns>DORVODOR_LANLAREL_FolderItemCollection3 -- The LANLAREL_FolderItem3s in the folder.</returns>
    ''' 
    ''' <remarks></remarks>
    Public Function GetFolderContents3(ByVal oFolder As DORVODOR_LANLAREL_Folder) As DORVODOR_LANLAREL_FolderItemCollection3

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim oResult As New DORVODOR_LANLAREL_FolderItemCollection3

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oResult = oLANLAREL.LANLAREL.GetFolderContents3(oFolder, ParentSettingsCore.oUser)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_088, Error while getting folder contents." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return oResult
    End Function

#End Region


#Region "GetFolderItem3Shell"

    ''' <summary>
    ''' Returns the basic properties of a folder item without component properties.
    ''' </summary>
    ''' 
    ''' <param name="sItemID">The ID of the item for which to get the data.</param>
    ''' 
    ''' <returns>DORVODOR_LANLAREL_FolderItem3 -- The LANLAREL_FolderItem3.</returns>
    ''' 
    ''' <remarks></remarks>
    Public Function GetFolderItem3Shell(ByVal sItemID As String) As DORVODOR_LANLAREL_FolderItem3

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim oResult As New DORVODOR_LANLAREL_FolderItem3

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' This returns only the basic item properties, without component properties; use
            ' GetItemDetails for revisions and components.
            oResult = oLANLAREL.LANLAREL.GetFolderItem3Shell(ParentSettingsCore.LANLAREL_ID, sItemID, ParentSettingsCore.oUser)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_089, Error while building shell folder item." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return oResult
    End Function

#End Region


#Region "GetFolderPermissions"

    ''' <summary>
    ''' Determines whether the user can see and/or edit the passed folder.
    ''' </summary>
    ''' 
    ''' <param name="sFolder_ID">The ID of the folder.</param>
    ''' <param name="bAccessPermission">OUTPUT -- Whether the user has access to the folder.</param>
    ''' <param name="bEditPermission">OUTPUT -- Whether the user has edit permission for the folder.</param>
    ''' <param name="bLocked">OUTPUT -- Whether the folder is locked.</param>
    ''' 
    ''' <remarks></remarks>
    Public Sub GetFolderPermissions(ByVal sFolder_ID As String, ByRef bAccessPermission As Boolean, ByRef bEditPermission As Boolean, ByRef bLocked As Boolean)

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing

        ' The outputs are cleared before the call, so a failed call leaves no access, no edit and
        ' not locked rather than the caller's earlier values.
        bAccessPermission = False
        bEditPermission = False
        bLocked = False

        Try

            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The proxy fills the three flags through ByRef arguments in the order access, edit,
            ' locked, with the user passed last.
            oLANLAREL.LANLAREL.GetFolderPermissions(ParentSettingsCore.LANLAREL_ID, sFolder_ID, bAccessPermission, bEditPermission, bLocked, ParentSettingsCore.oUser)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_011, Error while getting folder permissions.  Check user account, access permissions, and error details." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

    End Sub

#End Region


#Region "GetItemDetails"

    ''' <summary>
    ''' Returns a heavy item object, which includes revisions and components.
    ''' </summary>
    ''' 
    ''' <param name="sItem_ID">The ID of the heavy item.</param>
    ''' 
    ''' <returns>DORVODOR_LANLAREL_Item_Heavy -- The LANLAREL_Item_Heavy</returns>
    ''' 
    ''' <remarks></remarks>
    Public Function GetItemDetails(ByVal sItem_ID As String) As PelnoRa.DORVODOR_LANLAREL_Item_Heavy

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim oResult As New PelnoRa.DORVODOR_LANLAREL_Item_Heavy

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oResult = oLANLAREL.LANLAREL.GetItemDetails(ParentSettingsCore.LANLAREL_ID, sItem_ID, ParentSettingsCore.oUser)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_012, Error while getting item details." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return oResult
    End Function

#End Region


#Region "GetItemTypes"

    ''' <summary>
    ''' Retrieves document types at the level of the DORVODOR passed (Status-specific or generic).  The scope indicates the level at which to return generic, nonstatus-specific types.
    ''' </summary>
    ''' 
    ''' <param name="sLoadingObjectID">ID of the folder or Application for which to retrieve information.</param>
    ''' <param name="iLoadingObjectScope">Scope level of the folder/Application specified.</param>
    ''' <param name="iStatus">Status for which to retrieve the document types.</param>
    ''' <param name="sItemTypeID">Item definintion of which to return the document type. If item is not found, a null object is returned.</param>
    ''' 
    ''' <returns>LANLAREL_ItemTypeList object</returns>
    ''' <remarks></remarks>
    Public Function GetItemTypes(ByVal sLoadingObjectID As String, _
                                 ByVal iLoadingObjectScope As Integer, _
                                 ByVal iStatus As Integer, _
                                 Optional ByVal sItemTypeID As String = "") As PelnoRa.DORVODOR_LANLAREL_ItemTypeList

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim oResult As New PelnoRa.DORVODOR_LANLAREL_ItemTypeList

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The scope and status integers are forwarded unchecked. An omitted sItemTypeID is
            ' sent as an empty string.
            oResult = oLANLAREL.LANLAREL.GetItemTypes(ParentSettingsCore.LANLAREL_ID, sLoadingObjectID, iLoadingObjectScope, iStatus, ParentSettingsCore.oUser, sItemTypeID)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_030, Error while getting remote document types." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return oResult
    End Function

#End Region


#Region "GetItemWhereUsed2"

    ''' <summary>
    ''' Returns non-redundant array of folders that contain the passed item.
    ''' </summary>
    ''' 
    ''' <param name="sItemID">ID of the item to locate.</param>
    ''' 
    ''' <returns>DORVODOR_LANLAREL_FolderList object</returns>
    ''' <remarks></remarks>
    Public Function GetItemWhereUsed2(ByVal sItemID As String) As DORVODOR_LANLAREL_FolderList

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim oResult As New DORVODOR_LANLAREL_FolderList

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oResult = oLANLAREL.LANLAREL.GetItemWhereUsed2(ParentSettingsCore.LANLAREL_ID, sItemID, ParentSettingsCore.oUser)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_073, Error while getting item where used." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return oResult
    End Function

#End Region


#Region "GetLibraryID"

    ''' <summary>
    ''' Returns the 'Create Documents in Library' folder ID for the LANLAREL_ID.
    ''' </summary>
    ''' 
    ''' <returns>String -- The default system folder ID.</returns>
    ''' 
    ''' <remarks></remarks>
    Public Function GetLibraryID() As String

        Dim oLANLAREL As DFM_RemoteDORVODORClient = Nothing
        Dim sResult As String = ""

        Try
            oLANLAREL = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The returned string is passed back unchanged. If control gets past the Catch, the
            ' result stays an empty string.
            sResult = oLANLAREL.LANLAREL.GetLibraryID(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser)
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
        Catch ex As Exception
            If Not IsNothing(oLANLAREL) Then oLANLAREL.Dispose()
            DFMex.ThrowEx(New Exception("DFM_067, Error getting library ID." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return sResult
    End Function

#End Region


#End Region

End Class
