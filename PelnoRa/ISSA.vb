' Declares a service contract covering download queueing, audit and exception logging, settings
' lookups, and paged retrieval of logs and reports as DataSets. Several results come back through
' ByRef parameters rather than return values. The logging and log-query members come in variants
' that repeat the base parameters and add optional ones at the end.
Imports System.Data.SqlClient

''' <summary>
''' Unlike IDFS, several members here take no sLANLAREL_ID or DORVODOR_UserInfo at all.
''' </summary>
Public Interface ISSA

#Region "Methods"

    Function TestConnection() As String

    Function AddLANLARELFileToDownloadQueue(ByVal sLANLAREL_ID As String, ByVal sFileID As String, _
                                       ByVal oUser As DORVODOR_UserInfo, _
                                       Optional ByVal bUseOriginalFileName As Boolean = False) As String

    ''' <summary>
    ''' Queues by a format ID rather than a single file ID, and reports the result as a String.
    ''' </summary>
    Function AddLANLARELFilesToDownloadQueue(ByVal sLANLAREL_ID As String, ByVal sFormatID As String, _
                                        ByVal oUser As DORVODOR_UserInfo) As String

    ''' <summary>
    ''' Same arguments as AddLANLARELFilesToDownloadQueue, but it returns a typed collection instead of a
    ''' String.
    ''' </summary>
    Function AddLANLARELFilesToDownloadQueue2(ByVal sLANLAREL_ID As String, ByVal sFormatID As String, _
                                       ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_QueueFileCollection

    Sub CreateAuditLogEntry(ByVal sMessage As String, ByVal sComment As String, ByVal sAction As String, _
                            ByVal sApplication As String, ByVal sObjectID As String, ByVal sObjectType As String, _
                            ByVal sEntityID As String, ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, _
                            Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "")

    ''' <summary>
    ''' Takes the same parameters as CreateAuditLogEntry plus an optional assembly name and version,
    ''' both defaulting to empty strings.
    ''' </summary>
    Sub CreateAuditLogEntryExtended(ByVal sMessage As String, ByVal sComment As String, ByVal sAction As String, _
                            ByVal sApplication As String, ByVal sObjectID As String, ByVal sObjectType As String, _
                            ByVal sEntityID As String, ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, _
                            Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "", _
                            Optional ByVal sAssembly_Name As String = "", Optional ByVal sAssembly_Version As String = "")

    ''' <summary>
    ''' Adds one more optional parameter, sIpAddress, after those of CreateAuditLogEntryExtended.
    ''' </summary>
    Sub CreateAuditLogEntryExtended2(ByVal sMessage As String, ByVal sComment As String, ByVal sAction As String, _
                            ByVal sApplication As String, ByVal sObjectID As String, ByVal sObjectType As String, _
                            ByVal sEntityID As String, ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, _
                            Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "", _
                            Optional ByVal sAssembly_Name As String = "", Optional ByVal sAssembly_Version As String = "", _
                            Optional ByVal sIpAddress As String = "")

    ''' <summary>
    ''' Unlike the audit entries, this takes a stack trace and a computer name but no action, object
    ''' or entity fields.
    ''' </summary>
    Sub CreateExceptionLogEntry(ByVal sMessage As String, ByVal sStackTrace As String, ByVal sComment As String, _
                                ByVal sAssemblyName As String, ByVal sAssemblyVersion As String, ByVal sComputerName As String, _
                                ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, _
                                Optional ByVal sLANLAREL_LoginName As String = "", Optional ByVal sMapRowId As String = "")

    Function FunctionalityExists(ByVal sKey As String) As Boolean

    ''' <summary>
    ''' Returns no value; the creation user name, password and entity ID come back through the three
    ''' ByRef parameters, so callers must pass variables rather than expressions to see them.
    ''' </summary>
    Sub GetLANLARELCreationInfo(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByRef sCreation_UserName As String, _
                           ByRef sCreation_UserPassword As String, ByRef sCreation_EntityID As String)
    ''' <summary>
    ''' Both prompting flags are returned through ByRef Boolean arguments.
    ''' </summary>
    Sub GetPromptSettings(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByRef bUserNamePrompting As Boolean, ByRef bUserPasswordPrompting As Boolean)

    Function GetLANLARELServersForUser(ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Servers

    Function GetMinimumFileSharingVersionForLANLAREL(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As String

    ''' <summary>
    ''' A DateTime parameter defaulted to Nothing receives DateTime.MinValue, and the integer
    ''' options default to -1. iTotalRecords is ByRef so an implementation can hand back a total,
    ''' which a caller that omits it cannot read.
    ''' </summary>
    Function GetDORVODORAuditLogEntries(Optional ByVal dAfterDate As DateTime = Nothing, Optional ByVal dBeforeDate As DateTime = Nothing, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByVal iBottomRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1) As Data.DataSet

    ''' <summary>
    ''' Same parameters as GetDORVODORAuditLogEntries plus bShowAdminFields, which defaults to
    ''' False.
    ''' </summary>
    Function GetDORVODORAuditLogEntriesExtended(Optional ByVal dAfterDate As DateTime = Nothing, Optional ByVal dBeforeDate As DateTime = Nothing, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByVal iBottomRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1, Optional ByVal bShowAdminFields As Boolean = False) As Data.DataSet

    Function GetDORVODORExceptionLogEntries(Optional ByVal dAfterDate As DateTime = Nothing, Optional ByVal dBeforeDate As DateTime = Nothing, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByVal iBottomRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1) As Data.DataSet

    ''' <summary>
    ''' Takes no date range and no ByRef total, only a report name and the start and maximum record
    ''' options.
    ''' </summary>
    Function GetDORVODORReportEntries(ByVal sReportName As String, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1) As Data.DataSet

    ''' <summary>
    ''' strMachineName defaults to an empty string when omitted.
    ''' </summary>
    Function ProcessExists(ByVal strProcessName As String, Optional ByVal strMachineName As String = "") As Boolean

    Function DORVODORCoreVersion() As String

#End Region

End Interface
