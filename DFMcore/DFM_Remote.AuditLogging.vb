' Forwards Under Change updates, admin checks, download queueing, audit and exception logging, and
' server and log lookups to a remote DORVODOR service, one remote call per method. Each method
' builds a DFM_RemoteDORVODORClient from ParentSettingsCore, calls through its LANLAREL or
' DORVODOR member, disposes the client and returns the reply as received. Many calls also send
' LANLAREL_ID and oUser from ParentSettingsCore, so the target and identity come from shared
' settings rather than from arguments. On failure the client is disposed and the error goes to
' DFMex.ThrowEx, wrapped with a method-specific DFM_ code. FunctionalityExists is the one method
' that keeps state between calls, in moFunctionalityCache.
Imports PelnoRa

Partial Public Class DFM_Remote

    ''' <summary>
    ''' Marks items as Under Change with optional comment
    ''' </summary>
    ''' <param name="sItemID"> DFM Item ID </param>
    ''' <param name="bUnderChange">  True if under change, false if not. </param>
    ''' <param name="bAvailable"> True if available for new version creation, false if not. </param>
    ''' <param name="sUnderChangeComment">Optional comment about change </param>
    ''' <param name="bEnforceSecurity">Optional user level security enforcement.  True (default) if we go by User rules configured in AD/IIS. False if the application using the internal DORVODOR service takes care of item level security.</param>
    ''' <param name="sLogComment">Optional comment about change to be logged in the audit log </param>
    ''' <returns>Under Change Item ID (GUID) from DORVODOR Database </returns>
    ''' <remarks>Under Change, when applied to items will prevent future new versions from being created before this version history expires.</remarks>
    Public Function UpdateItemUnderChange(ByVal sItemID As String, _
                                     ByVal bUnderChange As Boolean, _
                                     ByVal bAvailable As Boolean, _
                                     ByVal sUnderChangeComment As String, _
                                     Optional ByVal bEnforceSecurity As Boolean = True, _
                                     Optional ByVal sLogComment As String = "") As String
        ' oSvr starts as Nothing so the Catch block can tell whether the constructor got far
        ' enough to leave a client that needs disposing.
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Dim strRet As String = ""

        ' Both length checks run before the Try, so a Nothing sUnderChangeComment or sLogComment
        ' fails on .Length with an exception that is not wrapped as DFM_019. For example, a
        ' 1500-character comment is sent as its first 1024 characters, and one of exactly 1024 is
        ' sent unchanged.
        If sUnderChangeComment.Length > 1024 Then
            ' send first 1024 chars only...
            sUnderChangeComment = sUnderChangeComment.Substring(0, 1024)
        End If

        ' TRR 18372 - Truncate log comment to 150 characters
        If sLogComment.Length > 150 Then
            ' The marker is appended after the cut, so the text sent can be longer than 150: a
            ' 200-character log comment becomes 153 characters, while one of exactly 150 is left
            ' as is.
            sLogComment = sLogComment.Substring(0, 150) + "..."
        End If

        Try
            ' Each call builds its own client from the current settings, so changes to DORVODOR_URL,
            ' Timeout, transport format or proxy take effect on the next call.
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' This call goes through the client's LANLAREL member, whereas the other methods in
            ' this file use DORVODOR. LANLAREL_ID and oUser come from settings, and the returned
            ' ID string is handed straight back to the caller.
            strRet = oSvr.LANLAREL.UpdateItemUnderChange(ParentSettingsCore.LANLAREL_ID, sItemID, bUnderChange, bAvailable, sUnderChangeComment, ParentSettingsCore.oUser, bEnforceSecurity, sLogComment)

            ' Disposing here covers only the success path. If the remote call throws, this line is
            ' skipped and the Catch block disposes instead, a split that every method below
            ' repeats.
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            ' oSvr is still Nothing when the constructor itself throws, and this check keeps the
            ' handler from failing a second time in that case.
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If

            ' The new exception's text holds a fixed DFM_ code followed by the original message,
            ' and ex is kept as InnerException, so callers can still inspect the remote error.
            ' Every method below uses the same shape with its own code.
            DFMex.ThrowEx(New Exception("DFM_019, Error updating Under Change information for item." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        ' strRet starts as an empty string and is replaced only when the remote call returns.
        Return strRet
    End Function
    ''' <summary>
    ''' The answer is for ParentSettingsCore.oUser on the configured LANLAREL_ID. False is returned only
    ''' when the server says so, because failures go to ThrowEx.
    ''' </summary>
    Public Function UserIsAdmin() As Boolean
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing

        Dim bRet As Boolean = False
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            bRet = oSvr.LANLAREL.UserIsAdmin(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If

            DFMex.ThrowEx(New Exception("DFM_020, Error getting user roles.  Make sure user account is valid and check error details." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return bRet

    End Function
    ''' <summary>
    ''' Queues a single file by its ID and returns the server's string reply unchanged, starting
    ''' from an empty string.
    ''' </summary>
    Public Function AddLANLARELFileToDownloadQueue(ByVal sFileID As String) As String
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Dim strRet As String = ""
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The fourth argument is a fixed False that is not exposed to callers, so every
            ' request made through this method sends the same value for it.
            strRet = oSvr.DORVODOR.AddLANLARELFileToDownloadQueue(ParentSettingsCore.LANLAREL_ID, sFileID, ParentSettingsCore.oUser, False)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If

            DFMex.ThrowEx(New Exception("DFM_056, Error adding file to download queue." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return strRet
    End Function
    ''' <summary>
    ''' Queues by format ID and returns the server's string. AddLANLARELFilesToDownloadQueue2 returns the
    ''' queued files as a collection instead.
    ''' </summary>
    Public Function AddLANLARELFilesToDownloadQueue(ByVal sFormatID As String) As String
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Dim strRet As String = ""
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' Unlike the single-file method above, this call takes a format ID and sends no fixed
            ' fourth argument.
            strRet = oSvr.DORVODOR.AddLANLARELFilesToDownloadQueue(ParentSettingsCore.LANLAREL_ID, sFormatID, ParentSettingsCore.oUser)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If

            DFMex.ThrowEx(New Exception("DFM_021, Error adding files to download queue." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return strRet
    End Function
    ''' <summary>
    ''' Makes the same kind of request as AddLANLARELFilesToDownloadQueue, through a separate remote
    ''' method that returns a DORVODOR_LANLAREL_QueueFileCollection.
    ''' </summary>
    Public Function AddLANLARELFilesToDownloadQueue2(ByVal sFormatID As String) As DORVODOR_LANLAREL_QueueFileCollection
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        ' FilesAdded starts as an empty collection, which is discarded once the server's
        ' collection is assigned.
        Dim FilesAdded As New DORVODOR_LANLAREL_QueueFileCollection
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            FilesAdded = oSvr.DORVODOR.AddLANLARELFilesToDownloadQueue2(ParentSettingsCore.LANLAREL_ID, sFormatID, ParentSettingsCore.oUser)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If

            DFMex.ThrowEx(New Exception("DFM_094, Error adding files to download queue." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return FilesAdded
    End Function
    ''' <summary>
    ''' Optional login name and map row ID default to empty strings and are passed on as-is. LANLAREL_ID
    ''' and the user always come from settings, not from the caller.
    ''' </summary>
    Public Sub CreateAuditLogEntry(ByVal sMessage As String, ByVal sComment As String, ByVal sAction As String, _
                                   ByVal sApplication As String, ByVal sObjectID As String, ByVal sObjectType As String, _
                                   ByVal sEntityID As String, Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "") '- TRR 25798
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The server's argument order differs from this Sub's: the seven caller fields come
            ' first, then LANLAREL_ID and oUser from settings, then the optional login name and
            ' map row ID. Keep this order when editing either signature.
            oSvr.DORVODOR.CreateAuditLogEntry(sMessage, sComment, sAction, sApplication, sObjectID, sObjectType, sEntityID, ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, sLANLAREL_LoginName, sMapRowId)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
            DFMex.ThrowEx(New Exception("DFM_035, Error while creating Audit log entry." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
    End Sub
    ''' <summary>
    ''' Takes the same arguments as CreateAuditLogEntry plus assembly name and version, both
    ''' defaulting to empty strings, which are appended after the map row ID in the remote call.
    ''' </summary>
    Public Sub CreateAuditLogEntryExtended(ByVal sMessage As String, ByVal sComment As String, ByVal sAction As String, _
                                   ByVal sApplication As String, ByVal sObjectID As String, ByVal sObjectType As String, _
                                   ByVal sEntityID As String, Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "", Optional ByVal sAssembly_Name As String = "", Optional ByVal sAssembly_Version As String = "") '- TRR 25799
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oSvr.DORVODOR.CreateAuditLogEntryExtended(sMessage, sComment, sAction, sApplication, sObjectID, sObjectType, sEntityID, ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, sLANLAREL_LoginName, sMapRowId, sAssembly_Name, sAssembly_Version)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
            DFMex.ThrowEx(New Exception("DFM_072, Error while creating extended Audit log entry." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
    End Sub
    Public Sub CreateAuditLogEntryExtended2(ByVal sMessage As String, ByVal sComment As String, ByVal sAction As String, _
                                   ByVal sApplication As String, ByVal sObjectID As String, ByVal sObjectType As String, _
                                   ByVal sEntityID As String, Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "", Optional ByVal sAssembly_Name As String = "", Optional ByVal sAssembly_Version As String = "") '- TRR 25799
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' oSvr.ClientIP is read from the client built for this call and is the only argument
            ' added beyond CreateAuditLogEntryExtended. It therefore reflects the client object
            ' created just above.
            oSvr.DORVODOR.CreateAuditLogEntryExtended2(sMessage, sComment, sAction, sApplication, sObjectID, sObjectType, sEntityID, ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, sLANLAREL_LoginName, sMapRowId, sAssembly_Name, sAssembly_Version, oSvr.ClientIP)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
            DFMex.ThrowEx(New Exception("DFM_109, Error while creating extended Audit log entry." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
    End Sub
    Public Sub CreateExceptionLogEntry(ByVal sMessage As String, ByVal sStackTrace As String, ByVal sComment As String, _
                                       ByVal sAssemblyName As String, ByVal sAssemblyVersion As String, _
                                       Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "")
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' Unlike the audit entries, this call sends no action, application or object fields.
            ' ParentSettingsCore.MachineName is inserted after the assembly version, ahead of
            ' LANLAREL_ID and oUser.
            oSvr.DORVODOR.CreateExceptionLogEntry(sMessage, sStackTrace, sComment, sAssemblyName, sAssemblyVersion, ParentSettingsCore.MachineName, ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, sLANLAREL_LoginName, sMapRowId)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
            DFMex.ThrowEx(New Exception("DFM_036, Error while creating Exception log entry." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
    End Sub
    ''' <summary>
    ''' Answers whether the server supports a feature key by consulting moFunctionalityCache first
    ''' and contacting the server only on a miss.
    ''' </summary>
    Public Function FunctionalityExists(ByVal sKey As String) As Boolean
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Dim sFunctionalityID As String = ""
        Dim bRet As Boolean = False
        Dim bReturnValue As Boolean = False

        ' The cache key joins the feature key with the server URL, so an answer from one DORVODOR
        ' server is never reused after DORVODOR_URL points elsewhere. For sKey "Search" and DORVODOR_URL U
        ' the key is "Search_on_" followed by U. Hashtable keys compare case-sensitively by
        ' default, so "Search" and "search" are cached and asked for separately.
        sFunctionalityID = sKey & "_on_" & ParentSettingsCore.DORVODOR_URL

        ' A cached answer, whether True or False, is returned without creating a client. After the
        ' first successful check for a key and URL, no further remote call is made for that pair.
        If moFunctionalityCache.Contains(sFunctionalityID) Then
            bRet = CBool(moFunctionalityCache.Item(sFunctionalityID))
            bReturnValue = bRet
        Else
            Try
                oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
                ' Only sKey is sent, with no user or LANLAREL_ID, and the cache key has no user
                ' part either. A stored answer is therefore shared by every caller of this
                ' instance that uses the same URL.
                bRet = oSvr.DORVODOR.FunctionalityExists(sKey)
                ' The answer is stored only after the remote call returns, so a failed check
                ' leaves nothing cached and the next call asks the server again. Add would throw
                ' on an existing key, and the Contains test above limits this branch to keys not
                ' yet present.
                moFunctionalityCache.Add(sFunctionalityID, bRet)
                bReturnValue = bRet
                If Not IsNothing(oSvr) Then
                    oSvr.Dispose()
                End If
            Catch ex As Exception
                If Not IsNothing(oSvr) Then
                    oSvr.Dispose()
                End If

                DFMex.ThrowEx(New Exception("DFM_046, Error while checking functionality on remote server." & vbCrLf & ex.Message & vbCrLf, ex))
            End Try
        End If



        Return bReturnValue
    End Function
    ''' <summary>
    ''' The three ByRef arguments are outputs filled in by the remote call for the current user and
    ''' LANLAREL_ID.
    ''' </summary>
    Public Sub GetLANLARELCreationInfo(ByRef sCreation_UserName As String, ByRef sCreation_UserPassword As String, ByRef sCreation_EntityID As String)
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oSvr.DORVODOR.GetLANLARELCreationInfo(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, sCreation_UserName, sCreation_UserPassword, sCreation_EntityID)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
            DFMex.ThrowEx(New Exception("DFM_022, Error while getting LANLAREL user information.  Make sure user account is valid and check error details." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
    End Sub
    ''' <summary>
    ''' Both Booleans are ByRef and are passed straight into the remote call for the configured
    ''' LANLAREL_ID and user. The Sub returns nothing itself.
    ''' </summary>
    Public Sub GetPromptSettings(ByRef bUserNamePrompting As Boolean, ByRef bUserPasswordPrompting As Boolean)
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oSvr.DORVODOR.GetPromptSettings(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, bUserNamePrompting, bUserPasswordPrompting)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
            DFMex.ThrowEx(New Exception("DFM_052, Error while getting Prompt settings for LANLAREL server." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
    End Sub
    ''' <summary>
    ''' Lists servers for the current user. It is not limited to the configured LANLAREL_ID.
    ''' </summary>
    Public Function GetLANLARELServersForUser() As DORVODOR_LANLAREL_Servers
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        ' oDFSs starts as an empty collection that is replaced by the server's result.
        Dim oDFSs As New DORVODOR_LANLAREL_Servers
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oDFSs = oSvr.DORVODOR.GetLANLARELServersForUser(ParentSettingsCore.oUser)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If

            DFMex.ThrowEx(New Exception("DFM_023, Error while getting LANLAREL servers for user.  Make sure user account is valid and check error details." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
        Return oDFSs
    End Function
    Public Function GetMinimumFileSharingVersionForLANLAREL() As String
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Dim sMinVersion As String = ""
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The version comes back as a string and is returned as received; no parsing or
            ' comparison is done here.
            sMinVersion = oSvr.DORVODOR.GetMinimumFileSharingVersionForLANLAREL(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
            DFMex.ThrowEx(New Exception("DFM_047, Error while getting minimum File Sharing version." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try

        Return sMinVersion
    End Function
    ''' <summary>
    ''' Optional DateTime parameters declared as Nothing arrive as DateTime's default value
    ''' (DateTime.MinValue), and the integer limits default to -1. All of them are forwarded
    ''' unchanged, so how those defaults are read is up to the server. iTotalRecords is ByRef, so a
    ''' count written back by the remote call reaches the caller's variable, while callers that omit
    ''' it get a temporary.
    ''' </summary>
    Public Function GetDORVODORAuditLogEntries(Optional ByVal dAfterDate As DateTime = Nothing, Optional ByVal dBeforeDate As DateTime = Nothing, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByVal iBottomRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1) As DataSet
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Dim oDS As New DataSet
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' No LANLAREL_ID or oUser is sent, unlike the logging calls above, so nothing on this
            ' side limits the query to the configured server or user.
            oDS = oSvr.DORVODOR.GetDORVODORAuditLogEntries(dAfterDate, dBeforeDate, iStartRecord, iMaxRecords, iBottomRecords, iTotalRecords)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If

            DFMex.ThrowEx(New Exception("DFM_090, Error while getting audit log entries." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
        Return oDS
    End Function
    ''' <summary>
    ''' Same paging arguments as GetDORVODORAuditLogEntries, plus bShowAdminFields, which defaults to
    ''' False.
    ''' </summary>
    Public Function GetDORVODORAuditLogEntriesExtended(Optional ByVal dAfterDate As DateTime = Nothing, Optional ByVal dBeforeDate As DateTime = Nothing, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByVal iBottomRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1, Optional ByVal bShowAdminFields As Boolean = False) As DataSet
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Dim oDS As New DataSet
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oDS = oSvr.DORVODOR.GetDORVODORAuditLogEntriesExtended(dAfterDate, dBeforeDate, iStartRecord, iMaxRecords, iBottomRecords, iTotalRecords, bShowAdminFields) '- TRR 26338
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
            DFMex.ThrowEx(New Exception("DFM_110, Error while getting audit log entries." & vbCrLf & ex.Message & vbCrLf, ex)) '- TRR 25801
        End Try
        Return oDS
    End Function
    ''' <summary>
    ''' Same optional arguments and ByRef iTotalRecords behaviour as GetDORVODORAuditLogEntries, but for
    ''' the exception log.
    ''' </summary>
    Public Function GetDORVODORExceptionLogEntries(Optional ByVal dAfterDate As DateTime = Nothing, Optional ByVal dBeforeDate As DateTime = Nothing, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByVal iBottomRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1) As DataSet
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Dim oDS As New DataSet
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oDS = oSvr.DORVODOR.GetDORVODORExceptionLogEntries(dAfterDate, dBeforeDate, iStartRecord, iMaxRecords, iBottomRecords, iTotalRecords)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
            DFMex.ThrowEx(New Exception("DFM_091, Error while getting exception log entries." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
        Return oDS
    End Function
    ''' <summary>
    ''' Only the report name and two paging limits, both defaulting to -1, are sent. Neither the
    ''' user nor LANLAREL_ID goes with the request.
    ''' </summary>
    Public Function GetDORVODORReportEntries(ByVal sReportName As String, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1) As DataSet
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Dim oDS As New DataSet
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oDS = oSvr.DORVODOR.GetDORVODORReportEntries(sReportName, iStartRecord, iMaxRecords)
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
            DFMex.ThrowEx(New Exception("DFM_095, Error while getting report entries." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
        Return oDS
    End Function
    ''' <summary>
    ''' strMachineName defaults to an empty string that is forwarded as is. The check is answered by
    ''' the remote server, so what an empty machine name means is decided there.
    ''' </summary>
    Public Function ProcessExists(ByVal strProcessName As String, Optional ByVal strMachineName As String = "") As Boolean
        Dim oSvr As DFM_RemoteDORVODORClient = Nothing
        Dim bProcessExists As Boolean = False
        Dim bReturnValue As Boolean = False
        Try
            oSvr = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            bProcessExists = oSvr.DORVODOR.ProcessExists(strProcessName, strMachineName)
            bReturnValue = bProcessExists
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
        Catch ex As Exception
            If Not IsNothing(oSvr) Then
                oSvr.Dispose()
            End If
            DFMex.ThrowEx(New Exception("DFM_111, Error while getting remote process information." & vbCrLf & ex.Message & vbCrLf, ex))
        End Try
        Return bReturnValue
    End Function
End Class
