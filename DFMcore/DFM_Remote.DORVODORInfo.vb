' Three of the functions each build a short-lived DFM_RemoteDORVODORClient from
' ParentSettingsCore's URL, timeout, transport format and proxy settings, make their remote calls,
' dispose the client, and pass failures to DFMex.ThrowEx as a numbered DFM message that wraps the
' original exception. GetRemoteFileHash first asks for an authorization hash for the stored user
' and places it on that user object before requesting the file hash, so those two calls must run
' in that order. GetApplicationDefaultList turns a scope word into a single parent ID handed to
' GetDefaultValueList, and logs an unknown scope instead of throwing.
' PopulateManifestHeaderBasicOnly fills a manifest's identity and transaction fields from the same
' settings.
Option Strict On
Option Explicit On
Imports System.IO
Imports DFMcore.DFM_Core

Partial Public Class DFM_Remote

#Region "Declarations"
#End Region

#Region "DORVODOR Information"

    ''' <summary>
    ''' Returns the version string reported by the server; the empty starting value comes back only
    ''' if DFMex.ThrowEx returns instead of raising.
    ''' </summary>
    Public Function DORVODORCoreVersion() As String

        ' Starts as Nothing so the Catch block can tell whether the constructor succeeded before
        ' it tries to dispose.
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        Dim sTempString As String = ""
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, _
                                                ParentSettingsCore.Timeout, _
                                                ParentSettingsCore.TransportFormat, _
                                                ParentSettingsCore.ProxySettings)
            sTempString = oDORVODORClient.DORVODOR.DORVODORCoreVersion()

            If Not IsNothing(oDORVODORClient) Then
                oDORVODORClient.Dispose()
            End If

        Catch ex As Exception
            ' When the constructor itself threw, the variable is still Nothing and no Dispose is
            ' attempted.
            If Not IsNothing(oDORVODORClient) Then
                oDORVODORClient.Dispose()
            End If

            ' The original exception is kept as the inner exception, and its message is appended
            ' after the DFM_045 text.
            DFMex.ThrowEx(New Exception("DFM_045, Error while getting DORVODOR Core Version." & vbCrLf & _
                                        ex.Message & vbCrLf, ex))
        End Try
        Return sTempString

    End Function

    ''' <summary>
    ''' Returns whatever the server's TestConnection call reports; any failure, including a bad URL
    ''' or proxy, surfaces as DFM_024.
    ''' </summary>
    Public Function TestDORVODORConnection() As String

        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        Dim sTest As String = ""

        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, _
                                                ParentSettingsCore.Timeout, _
                                                ParentSettingsCore.TransportFormat, _
                                                ParentSettingsCore.ProxySettings)
            ' The connection test is this single remote call, so a reachable server that answers
            ' counts as success.
            sTest = oDORVODORClient.DORVODOR.TestConnection()

            If Not IsNothing(oDORVODORClient) Then
                oDORVODORClient.Dispose()
            End If

        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then
                oDORVODORClient.Dispose()
            End If

            ' The message directs the user to the DORVODOR connection settings because the URL,
            ' timeout, format and proxy are the only inputs here.
            DFMex.ThrowEx(New Exception("DFM_024, Error while trying to connect to server.  Check DORVODOR connection information." & vbCrLf & _
                                        ex.Message & vbCrLf, ex))
        End Try
        Return sTest

    End Function

#End Region

    'to deliver the remote file hash from the distribution standpoint
    Public Function GetRemoteFileHash(ByVal sRemoteFileName As String) As String

        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        ' Holds the user info taken from the settings, which carries the authorization hash into
        ' the file hash request.
        Dim oUserInfo As PelnoRa.DORVODOR_UserInfo = Nothing
        Dim sTempString As String = ""

        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, _
                                            ParentSettingsCore.Timeout, _
                                            ParentSettingsCore.TransportFormat, _
                                            ParentSettingsCore.ProxySettings)
            oUserInfo = ParentSettingsCore.oUser

            ' Get AuthorizationSessionHash
            oUserInfo.AuthorizationHash = oDORVODORClient.FileDownload.GetAuthorizationHash(oUserInfo)
            ' GetFileHash receives the same oUserInfo whose AuthorizationHash was just set, so
            ' reordering these calls would send the request without that hash.
            sTempString = oDORVODORClient.FileDownload.GetFileHash(sRemoteFileName, oUserInfo)

            If Not IsNothing(oDORVODORClient) Then
                oDORVODORClient.Dispose()
            End If

        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then
                oDORVODORClient.Dispose()
            End If

            ' Reported as DFM_064 with the remote file name left out of the message; only the
            ' inner exception may carry details.
            DFMex.ThrowEx(New Exception("DFM_064, Error getting remote file hash." & vbCrLf & _
                                        ex.Message & vbCrLf, ex))
        End Try

        Return sTempString

    End Function

#Region "Application Defaults"

    ''' <summary>
    ''' Returns the DORVODOR_LANLAREL_NameValueCollection of application defaults as Key/Value pairs.
    ''' Inputs are three bound values that point to the current node in the hierarchy
    ''' </summary>
    ''' <param name="sApplication">Specifies Application name to which the Default section applies (for example "DesignFileManager")</param>
    ''' <param name="sPrefix">Specifies first few letters of the key that identify groups of key/values.</param>
    ''' <param name="sScope">"Library","Company","Owner","Project", or "Folder".</param>
    ''' <param name="oParentInfo">parent information (library, company, owner, project, folder)</param>
    ''' <returns>DORVODOR_LANLAREL_NameValueCollection of application defaults</returns>
    ''' PUBLIC
    Public Function GetApplicationDefaultList(ByVal sApplication As String, _
                                     ByVal sPrefix As String, _
                                     ByVal sScope As String, _
                                     ByVal oParentInfo As PelnoRa.DORVODOR_ParentInfo) _
                                     As PelnoRa.DORVODOR_LANLAREL_NameValueCollection

        ' Begins as a new empty collection, so an unrecognised scope returns an empty collection
        ' rather than Nothing.
        Dim oNameValueCollection As New PelnoRa.DORVODOR_LANLAREL_NameValueCollection

        Select Case sScope
            Case "Library" 'returns application values, library and company overrides (company overrides library).
                ' Each scope fills exactly one of the five positional ID slots (library, company,
                ' owner, project, folder) and passes empty strings for the rest; for example
                ' "Owner" sends Owner_ID as the third ID.
                oNameValueCollection = GetDefaultValueList(sApplication, sPrefix, sScope, _
                                                            oParentInfo.Library_ID, _
                                                            "", _
                                                            "", _
                                                            "", _
                                                            "")
            Case "Company" 'returns application values, library and company overrides (company overrides library).
                oNameValueCollection = GetDefaultValueList(sApplication, sPrefix, sScope, _
                                                            "", _
                                                            oParentInfo.Company_ID, _
                                                            "", _
                                                            "", _
                                                            "")
            Case "Owner" 'returns application values, and owner overrides.
                oNameValueCollection = GetDefaultValueList(sApplication, sPrefix, sScope, _
                                                            "", _
                                                            "", _
                                                            oParentInfo.Owner_ID, _
                                                            "", _
                                                            "")
            Case "Project" 'returns application, company and owner overrides. NO library defaults
                ' The fourth (project) slot is filled from oParentInfo.Product_ID.
                oNameValueCollection = GetDefaultValueList(sApplication, sPrefix, sScope, _
                                                            "", _
                                                            "", _
                                                            "", _
                                                            oParentInfo.Product_ID, _
                                                            "")
            Case "Folder" 'returns application, company and owner and project overrides. NO library defaults
                oNameValueCollection = GetDefaultValueList(sApplication, sPrefix, sScope, _
                                                            "", _
                                                            "", _
                                                            "", _
                                                            "", _
                                                            oParentInfo.Folder_ID)
            Case Else 'this should never occur.
                ' For any other scope value, a log entry is written with the scope text, the
                ' current stack trace and the executing assembly's file name and version; any
                ' failure while logging is swallowed so the caller still gets the empty
                ' collection.
                Try
                    Dim fileVersion As System.Diagnostics.FileVersionInfo = _
                            System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
                    CreateExceptionLogEntry("Unexpected Scope String = " & sScope, _
                                            System.Environment.StackTrace, _
                                            "Unhandled exception in GetApplicationDefaultList", _
                                            fileVersion.FileName, _
                                            fileVersion.FileVersion, "", "")
                Catch ex As System.Exception

                End Try
        End Select

        ' Holds whatever GetDefaultValueList produced for the matched scope, or the empty
        ' collection from the start.
        Return oNameValueCollection

    End Function

#End Region

#Region "Manifest Header Population"
    'makes certain elements of a manifest to be populated before it is used.
    'passed in
    'returns the oManifest
    Public Sub PopulateManifestHeaderBasicOnly(ByRef oManifest As PelnoRa.DORVODOR_Manifest)

        ' Receives the third value passed to GetLANLARELCreationInfo; nothing in this method reads
        ' it afterwards.
        Dim sTempString As String = ""
        Try
            'verify the document info as needed by the Core
            With oManifest
                ' The manifest's creation name and password fields are handed straight to
                ' GetLANLARELCreationInfo together with the scratch string.
                GetLANLARELCreationInfo(.Creation_UserName, .Creation_UserPassword, sTempString)
                .MachineName = ParentSettingsCore.MachineName
                .NetworkUserName = ParentSettingsCore.NetworkUserName
                .UserName = ParentSettingsCore.UserName
                ' The password goes into the manifest encrypted with msKey, not as the plain
                ' settings value.
                .UserPassword = Functions.EncryptText(ParentSettingsCore.UserPassword, msKey)
                ' Combines the parsed user name with the network login in parentheses, e.g. a
                ' parsed name of "user1" and network name "NET1" give "user1(NET1)".
                .Transaction_User = Functions.ParseUserName(ParentSettingsCore.UserName) & "(" & ParentSettingsCore.NetworkUserName & ")"
                ' Uses local machine time, not UTC.
                .Transaction_Date = System.DateTime.Now
                ' The manifest records the same DORVODOR URL that the client calls in this class use.
                .DORVODOR_Server = ParentSettingsCore.DORVODOR_URL
            End With
        Catch ex As Exception
            ' Any failure while filling the header, including encryption or name parsing, is
            ' reported as DFM_048 with the original exception wrapped.
            DFMex.ThrowEx(New Exception("DFM_048, Error while populating manifest header information." & vbCrLf & _
                            ex.Message & vbCrLf, ex))
        End Try

    End Sub

#End Region


End Class
