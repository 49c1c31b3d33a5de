' Wraps calls to a remote LANLAREL service for log entries, folders, links between objects,
' duplicate checks, item versions, company data and permissions, defaults, and audit, access and
' exception logs. Each method follows one pattern. It builds a fresh DFM_RemoteDORVODORClient from
' the endpoint, timeout, transport format and proxy in ParentSettingsCore, and forwards its
' arguments through the client's LANLAREL member. It then disposes the client. On any exception it
' disposes the client and passes a wrapped exception carrying a DFM_ code to DFMex.ThrowEx. Every
' call sends ParentSettingsCore.oUser, and most also send ParentSettingsCore.LANLAREL_ID, so these
' settings are read anew on each call and no client is kept between calls.
Option Explicit On

Imports System.Runtime.Remoting
Imports Microsoft.VisualBasic
Imports System.Data.SqlServerCe
Imports PelnoRa

Partial Public Class DFM_Remote
#Region "Class variables"

#End Region

#Region "New methods"

    ''' <summary>
    ''' Writes sMessage against sItem_ID on the server under the current LANLAREL_ID and user.
    ''' Nothing comes back, so success shows only as the absence of an exception.
    ''' </summary>
    Public Sub CreateLogEntry(ByVal sItem_ID As String, ByVal sMessage As String)

        ' Starts as Nothing so the catch block can tell whether construction got far enough to
        ' need disposing.
        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        Try

            ' The client is rebuilt from the current settings on each call, so a changed URL,
            ' timeout, transport format or proxy takes effect on the next call without any reset.
            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            ' Here the server argument order is ID, item, message, user. The order differs from
            ' one remote method to another, so keep each call's order as written.
            LANLAREL.LANLAREL.CreateLogEntry(ParentSettingsCore.LANLAREL_ID, sItem_ID, sMessage, ParentSettingsCore.oUser)

            ' Disposal happens inside the Try after the call rather than in a Finally, which is
            ' why the catch block repeats it.
            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            ' If the constructor itself threw, LANLAREL is still Nothing and this guard skips
            ' disposal; otherwise the client is released before the error is raised.
            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_034, Error while logging message to LANLAREL server." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Sub

    ''' <summary>
    ''' Asks the server to create sNewSubFolderName beneath oParentFolder and returns the folder
    ''' object the server sends back.
    ''' </summary>
    Public Function CreateSubFolder(ByVal oParentFolder As DORVODOR_LANLAREL_Folder, ByVal sNewSubFolderName As String) As DORVODOR_LANLAREL_Folder

        ' A new empty folder is the fallback result. If the remote call fails, the assignment
        ' below never happens, so should DFMex.ThrowEx return rather than throw, the caller
        ' receives this blank object instead of Nothing.
        CreateSubFolder = New DORVODOR_LANLAREL_Folder

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            ' Unlike most calls here, no LANLAREL_ID is sent. The server gets only the parent folder
            ' object, the new name and the user.
            CreateSubFolder = LANLAREL.LANLAREL.CreateSubFolder(oParentFolder, sNewSubFolderName, ParentSettingsCore.oUser)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_008, Error creating sub-folder." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Creates a link of type sLinkType between a parent and a child object, each given as an ID
    ''' plus a type string, and returns the server's Boolean answer.
    ''' </summary>
    Public Function CreateLink(ByVal sChildObjectID As String, ByVal sChildObjectType As String, _
                            ByVal sLinkType As String, ByVal sParentObjectID As String, _
                            ByVal sParentObjectType As String) As Boolean

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        ' False is what the caller sees unless the remote call completes and reports otherwise.
        CreateLink = False

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            ' The user goes second here, before the object arguments, and the child pair comes
            ' before the link type and the parent pair. Swapping the child and parent arguments
            ' would send each object in the other's role.
            CreateLink = LANLAREL.LANLAREL.CreateLink(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, _
                            sChildObjectID, sChildObjectType, sLinkType, _
                            sParentObjectID, sParentObjectType)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_082, Error Creating Link." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Removes the single link named by sLinkID and returns the server's Boolean answer, which
    ''' stays False if the call does not complete.
    ''' </summary>
    Public Function DeleteLink(ByVal sLinkID As String) As Boolean

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        DeleteLink = False

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            DeleteLink = LANLAREL.LANLAREL.DeleteLink(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, sLinkID)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_083, Error Deleting Link." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Asks the server to remove the child links of sParentObjectID for sLinkType in one remote
    ''' call rather than one DeleteLink per link.
    ''' </summary>
    Public Function DeleteAllChildLinks(ByVal sParentObjectID As String, _
                                        ByVal sLinkType As String) As Boolean

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        DeleteAllChildLinks = False

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            ' Argument order matches DeleteLink: ID, then user, then the object and link type.
            DeleteAllChildLinks = LANLAREL.LANLAREL.DeleteAllChildLinks(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, _
                                                                sParentObjectID, sLinkType)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_084, Error Deleting Child Links." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Counterpart of DeleteAllChildLinks keyed on the child. It asks the server to remove the
    ''' parent links of sChildObjectID for sLinkType, and has its own DFM_085 code.
    ''' </summary>
    Public Function DeleteAllParentLinks(ByVal sChildObjectID As String, ByVal sLinkType As String) As Boolean

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        DeleteAllParentLinks = False

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            DeleteAllParentLinks = LANLAREL.LANLAREL.DeleteAllParentLinks(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, _
                                                                   sChildObjectID, sLinkType)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_085, Error Deleting Parent Links." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Deletes oFolder on the server. As a Sub it returns nothing, so callers learn of a failure
    ''' only through the DFM_038 error.
    ''' </summary>
    Public Sub DeleteFolder(ByVal oFolder As DORVODOR_LANLAREL_Folder)

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            ' No LANLAREL_ID is sent. The folder object and the user are all the server receives.
            LANLAREL.LANLAREL.DeleteFolder(oFolder, ParentSettingsCore.oUser)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_038, Error while deleting folder." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Sub

    ''' <summary>
    ''' Asks the server whether an item already matches sOwnerID, sItemTypeID and oAttributes.
    ''' </summary>
    Public Function DuplicateExists(ByVal sOwnerID As String, ByVal sItemTypeID As String, _
                                    ByVal oAttributes As DORVODOR_Manifest_Attributes) As Boolean

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        ' Preset to False, so unless the server answers, the result reads as no duplicate.
        DuplicateExists = False

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            ' The attributes object is passed as it is. The user goes last here, unlike in the
            ' link calls.
            DuplicateExists = LANLAREL.LANLAREL.DuplicateExists(ParentSettingsCore.LANLAREL_ID, sOwnerID, sItemTypeID, oAttributes, _
                                                          ParentSettingsCore.oUser)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_044, Error while checking for duplicates in LANLAREL." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Returns the server's list of versions for sItem_ID.
    ''' </summary>
    Public Function GetAllItemVersions(ByVal sItem_ID As String) As DORVODOR_LANLAREL_ItemList

        ' An empty DORVODOR_LANLAREL_ItemList is preset, so the result is not Nothing when the
        ' remote call does not complete.
        GetAllItemVersions = New DORVODOR_LANLAREL_ItemList

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            GetAllItemVersions = LANLAREL.LANLAREL.GetAllItemVersions(ParentSettingsCore.LANLAREL_ID, sItem_ID, ParentSettingsCore.oUser)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_009, Error while getting all versions of item." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Lists links of type sLinkType below sLoadingObjectID. bIncludeExtendedInformation is
    ''' forwarded unchanged to the server.
    ''' </summary>
    Public Function GetAllChildLinks(ByVal sLoadingObjectID As String, ByVal sLinkType As String, _
                                     ByVal bIncludeExtendedInformation As Boolean) As DORVODOR_LANLAREL_LinkList

        GetAllChildLinks = New DORVODOR_LANLAREL_LinkList

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            ' ID, object, link type and flag come first and the user last, the reverse of the link
            ' create and delete calls.
            GetAllChildLinks = LANLAREL.LANLAREL.GetAllChildLinks(ParentSettingsCore.LANLAREL_ID, sLoadingObjectID, sLinkType, _
                                                           bIncludeExtendedInformation, ParentSettingsCore.oUser)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_057, Error getting all child links." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Same request as GetAllChildLinks in the parent direction, with its own DFM_058 code so the
    ''' two failures can be told apart.
    ''' </summary>
    Public Function GetAllParentLinks(ByVal sLoadingObjectID As String, ByVal sLinkType As String, _
                                      ByVal bIncludeExtendedInformation As Boolean) As DORVODOR_LANLAREL_LinkList

        GetAllParentLinks = New DORVODOR_LANLAREL_LinkList

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            GetAllParentLinks = LANLAREL.LANLAREL.GetAllParentLinks(ParentSettingsCore.LANLAREL_ID, sLoadingObjectID, sLinkType, _
                                                             bIncludeExtendedInformation, ParentSettingsCore.oUser)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_058, Error getting all parent links." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Lists the links held by oFolder, filtered by sLinkType, with the same extended-information
    ''' switch as the child and parent queries.
    ''' </summary>
    Public Function GetAllFolderContentLinks(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal sLinkType As String, _
                                             ByVal bIncludeExtendedInformation As Boolean) As DORVODOR_LANLAREL_LinkList

        GetAllFolderContentLinks = New DORVODOR_LANLAREL_LinkList

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            ' No LANLAREL_ID is sent. The folder object identifies what to list.
            GetAllFolderContentLinks = LANLAREL.LANLAREL.GetAllFolderContentLinks(oFolder, sLinkType, _
                                                                           bIncludeExtendedInformation, ParentSettingsCore.oUser)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_059, Error getting all folder content links." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Fetches the companies for sLibraryID as a DORVODOR_LANLAREL_CompanyList, preset to an empty
    ''' list.
    ''' </summary>
    Public Function GetCompanyList(ByVal sLibraryID As String) As DORVODOR_LANLAREL_CompanyList

        GetCompanyList = New DORVODOR_LANLAREL_CompanyList

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            GetCompanyList = LANLAREL.LANLAREL.GetCompanyList(ParentSettingsCore.LANLAREL_ID, sLibraryID, ParentSettingsCore.oUser)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_096, Error while getting company list." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Reports two permissions for sCompany_ID through its ByRef flags rather than through a return
    ''' value.
    ''' </summary>
    Public Sub GetCompanyPermissions(ByVal sCompany_ID As String, ByRef bAccessPermission As Boolean, ByRef bEditPermission As Boolean)

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        ' Both flags are cleared before the remote call, so a failed call never leaves the
        ' caller's earlier values in place.
        bAccessPermission = False
        bEditPermission = False

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            ' The caller's flag variables are handed straight to the remote method, between the
            ' company ID and the user.
            LANLAREL.LANLAREL.GetCompanyPermissions(ParentSettingsCore.LANLAREL_ID, sCompany_ID, bAccessPermission, bEditPermission, ParentSettingsCore.oUser)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_098, Error while getting company permissions.  Check user account, access permissions, and error details." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Sub

    ''' <summary>
    ''' Returns the database version string reported by the server. An empty string is preset as the
    ''' result for when the call does not complete.
    ''' </summary>
    Public Function GetLANLARELDatabaseVersion() As String

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        GetLANLARELDatabaseVersion = ""

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            GetLANLARELDatabaseVersion = LANLAREL.LANLAREL.GetLANLARELDatabaseVersion(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            'Throw an error...
            DFMex.ThrowEx(New Exception("DFM_069, Error while getting database version." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Loads the defaults object for sObjectID within sScope for sApplication, starting from an
    ''' empty DORVODOR_LANLAREL_Defaults.
    ''' </summary>
    Public Function GetDefaults(ByVal sObjectID As String, ByVal sScope As String, ByVal sApplication As String) As DORVODOR_LANLAREL_Defaults

        GetDefaults = New DORVODOR_LANLAREL_Defaults

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            GetDefaults = LANLAREL.LANLAREL.GetDefaults(ParentSettingsCore.LANLAREL_ID, sObjectID, sScope, sApplication, ParentSettingsCore.oUser)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            ' The inner exception is kept, so the server-side cause stays reachable alongside the
            ' DFM_033 text.
            DFMex.ThrowEx(New Exception("DFM_033, Error while getting defaults from remote LANLAREL server." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Looks up one named default for sApplication. sScope is ByRef and passed on to the server,
    ''' and the five optional IDs default to empty strings that are sent as they are. For example, a
    ''' caller giving only sLibraryID sends it with four empty IDs.
    ''' </summary>
    Public Function GetDefaultValue(ByVal sApplication As String, ByVal sDefaultName As String, ByRef sScope As String, Optional ByVal sLibraryID As String = "", Optional ByVal sCompanyID As String = "", Optional ByVal sOwnerID As String = "", Optional ByVal sProductID As String = "", Optional ByVal sFolderID As String = "") As String

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        GetDefaultValue = ""

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            ' After the user and scope, the IDs go in the order library, company, owner, product,
            ' folder. This matches the optional parameter order, so keep the two in step when
            ' adding an ID.
            GetDefaultValue = LANLAREL.LANLAREL.GetDefaultValue(ParentSettingsCore.LANLAREL_ID, sApplication, sDefaultName, ParentSettingsCore.oUser, sScope, sLibraryID, sCompanyID, sOwnerID, sProductID, sFolderID)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            DFMex.ThrowEx(New Exception("DFM_040, Error while getting default value." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Returns the audit log for sItemID as a DataSet, with sFilterName passed to the server. An
    ''' empty DataSet is the preset result.
    ''' </summary>
    Public Function GetLANLARELEnhancedAuditLog(ByVal sItemID As String, ByVal sFilterName As String) As DataSet

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        GetLANLARELEnhancedAuditLog = New DataSet

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            'Call the LANLAREL SOAP function...
            GetLANLARELEnhancedAuditLog = LANLAREL.LANLAREL.GetLANLARELEnhancedAuditLog(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, sItemID, sFilterName)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            DFMex.ThrowEx(New Exception("DFM_106, Error while getting Audit Log from LANLAREL." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Same shape as the audit log call. It returns access log entries for sItemID as a DataSet
    ''' under its own DFM_107 code.
    ''' </summary>
    Public Function GetLANLARELAccessLogByItem(ByVal sItemID As String, ByVal sFilterName As String) As DataSet

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        GetLANLARELAccessLogByItem = New DataSet

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            'Call the LANLAREL SOAP function...
            GetLANLARELAccessLogByItem = LANLAREL.LANLAREL.GetLANLARELAccessLogByItem(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, sItemID, sFilterName)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            DFMex.ThrowEx(New Exception("DFM_107, Error while getting Access log entries from LANLAREL." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Pages through exception log entries. All three numbers default to -1 when omitted and are
    ''' forwarded unchanged, so the server decides what -1 means. iTotalRecords is ByRef, the
    ''' channel through which a total can come back to the caller.
    ''' </summary>
    Public Function GetLANLARELExceptionLogEntries(Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1) As DataSet

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        GetLANLARELExceptionLogEntries = New DataSet

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            ' Unlike the other list calls, the paging values follow the user rather than preceding
            ' it.
            GetLANLARELExceptionLogEntries = LANLAREL.LANLAREL.GetLANLARELExceptionLogEntries(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, iStartRecord, iMaxRecords, iTotalRecords)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            ' The message holds the DFM code and text, a line break, the original message and a
            ' trailing line break, with the original exception attached as the inner one.
            DFMex.ThrowEx(New Exception("DFM_092, Error while getting exception log entries from LANLAREL." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

    ''' <summary>
    ''' Fetches the details of one exception log entry, keyed by sExceptionID, as a DataSet preset
    ''' to empty.
    ''' </summary>
    Public Function GetLANLARELExceptionLogDetails(ByVal sExceptionID As String) As DataSet

        Dim LANLAREL As DFM_RemoteDORVODORClient = Nothing

        GetLANLARELExceptionLogDetails = New DataSet

        Try

            With ParentSettingsCore
                LANLAREL = New DFM_RemoteDORVODORClient(.DORVODOR_URL, .Timeout, .TransportFormat, .ProxySettings)
            End With

            'Call the LANLAREL SOAP function...
            GetLANLARELExceptionLogDetails = LANLAREL.LANLAREL.GetLANLARELExceptionLogDetails(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, sExceptionID)

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

        Catch ex As Exception

            If Not IsNothing(LANLAREL) Then LANLAREL.Dispose()

            DFMex.ThrowEx(New Exception("DFM_093, Error while getting exception log details from LANLAREL." & vbCrLf & ex.Message & vbCrLf, ex))

        End Try

    End Function

#End Region

End Class
