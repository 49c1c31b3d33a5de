' Wraps the LANLAREL calls of the DORVODOR service: library and web-app path lookup, owners,
' portals, products, folder trees, folder items, roles, the audit log and status updates. Every
' method builds a fresh DFM_RemoteDORVODORClient from the URL, timeout, transport format and proxy
' settings in ParentSettingsCore, makes one LANLAREL call, and disposes the client.
' ParentSettingsCore is the only shared state, and it also supplies oUser and usually LANLAREL_ID;
' it is read on every call, so a settings change applies to the next call. No method depends on
' another having run first.
Imports System.IO
Imports System.Web
Imports System.Web.Mail
Imports System.Security.Cryptography
Imports DFMcore.DFM_RemoteDORVODORClient
Imports DFMcore.DFM_RemoteDSAClient
Imports DFMcore.DFM_RemoteCheckinManagerClient
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Data.SqlServerCe
Imports System.Threading

Partial Public Class DFM_Remote

#Region "LANLAREL, PDS, Library, and Project stuff"

    ''' <summary>
    ''' Both ByRef strings are cleared to "" before the Try, so values left in the caller's
    ''' variables from an earlier call never pass for this call's answer.
    ''' </summary>
    Public Sub GetLibraryIDAndWebAppPath(ByRef sLibraryID As String, ByRef sWebAppPath As String)
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        sLibraryID = ""
        sWebAppPath = ""
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The two strings are handed on as the output arguments of the service call, after
            ' LANLAREL_ID and oUser. Unlike the other methods, this one reports its result through
            ' parameters instead of a return value.
            oDORVODORClient.LANLAREL.GetLibraryIDAndWebAppPath(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, sLibraryID, sWebAppPath)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            ' The client is disposed on both the success path and the failure path, before the
            ' error is reported. The IsNothing test matters here because the constructor itself
            ' may be what failed, which leaves oDORVODORClient as Nothing.
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            ' Each method has its own DFM_ code, so a logged error points to the call that failed.
            ' The new message repeats ex.Message, and ex is also passed as the inner exception, so
            ' the original stack trace survives the wrap.
            DFMex.ThrowEx(New Exception("DFM_081, Error getting library ID and Web App Path." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Sub
    ''' <summary>
    ''' The result is pre-set to an empty OwnerList so the function holds a non-Nothing value until
    ''' the reply replaces it. When sCompanyID is left at its default, "" is sent as is; the client
    ''' does no filtering of its own.
    ''' </summary>
    Public Function GetOwnerList(Optional ByVal sCompanyID As String = "") As PelnoRa.DORVODOR_LANLAREL_OwnerList
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        GetOwnerList = New PelnoRa.DORVODOR_LANLAREL_OwnerList
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' Whatever the service returns, even Nothing, overwrites the empty list built above.
            GetOwnerList = oDORVODORClient.LANLAREL.GetOwnerList(ParentSettingsCore.LANLAREL_ID, sCompanyID, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_097, Error while getting owner list." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' Both flags are set to False before anything else. A True left in the caller's variable from
    ''' an earlier call therefore can't survive into this call's result.
    ''' </summary>
    Public Sub GetOwnerPermissions(ByVal sOwner_ID As String, ByRef bAccessPermission As Boolean, ByRef bEditPermission As Boolean)
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        bAccessPermission = False
        bEditPermission = False
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The order is LANLAREL_ID, owner ID, the two output flags, and then oUser last. That
            ' differs from GetOwnerList, where the optional ID comes before oUser with nothing
            ' after it.
            oDORVODORClient.LANLAREL.GetOwnerPermissions(ParentSettingsCore.LANLAREL_ID, sOwner_ID, bAccessPermission, bEditPermission, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_099, Error while getting owner permissions.  Check user account, access permissions, and error details." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Sub
    ''' <summary>
    ''' Looks up one portal by sPortalID within LANLAREL_ID. The empty Portal built first is what
    ''' remains as the result only if the service call never assigns it.
    ''' </summary>
    Public Function GetPortalDetails(ByVal sPortalID As String) As PelnoRa.DORVODOR_LANLAREL_Portal
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        GetPortalDetails = New PelnoRa.DORVODOR_LANLAREL_Portal
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            GetPortalDetails = oDORVODORClient.LANLAREL.GetPortalDetails(ParentSettingsCore.LANLAREL_ID, sPortalID, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_080, Error while getting Portal Details from the LANLAREL server." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' Same shape as GetProductList. An omitted sOwnerID is sent as "", and the service decides
    ''' what an empty owner means.
    ''' </summary>
    Public Function GetPortalList(Optional ByVal sOwnerID As String = "") As PelnoRa.DORVODOR_LANLAREL_PortalList
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        GetPortalList = New PelnoRa.DORVODOR_LANLAREL_PortalList
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            GetPortalList = oDORVODORClient.LANLAREL.GetPortalList(ParentSettingsCore.LANLAREL_ID, sOwnerID, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_079, Error while getting portal list." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' Takes the product as a ProductInfo object, not an ID string, and returns its folder tree.
    ''' GetProductDetails, by contrast, takes sProductID and returns a different type, Product.
    ''' </summary>
    Public Function GetProductFolderTree(ByVal oProduct As PelnoRa.DORVODOR_LANLAREL_ProductInfo) As PelnoRa.DORVODOR_LANLAREL_FolderTree
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        GetProductFolderTree = New PelnoRa.DORVODOR_LANLAREL_FolderTree
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' Unlike most calls here, no LANLAREL_ID is sent; the product object alone names the
            ' target. The folder and item calls below work the same way. ReSequenceFolders differs
            ' and sends LANLAREL_ID alongside the collection.
            GetProductFolderTree = oDORVODORClient.LANLAREL.GetProductFolderTree(oProduct, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_013, Error while getting product folder tree." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' Pairs sProductID with LANLAREL_ID and returns a Product. This is a different type from the
    ''' ProductInfo that GetProductFolderTree consumes, so a caller can't pass this result there
    ''' directly.
    ''' </summary>
    Public Function GetProductDetails(ByVal sProductID As String) As PelnoRa.DORVODOR_LANLAREL_Product
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        GetProductDetails = New PelnoRa.DORVODOR_LANLAREL_Product
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            GetProductDetails = oDORVODORClient.LANLAREL.GetProductDetails(ParentSettingsCore.LANLAREL_ID, sProductID, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_054, Error while getting Project Details from the LANLAREL server." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' Lists products, optionally for one owner. The empty ProductList is the starting value and is
    ''' replaced by the service's reply.
    ''' </summary>
    Public Function GetProductList(Optional ByVal sOwnerID As String = "") As PelnoRa.DORVODOR_LANLAREL_ProductList
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        GetProductList = New PelnoRa.DORVODOR_LANLAREL_ProductList
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            GetProductList = oDORVODORClient.LANLAREL.GetProductList(ParentSettingsCore.LANLAREL_ID, sOwnerID, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_014, Error while getting project list." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' Returns only name/ID pairs, not full product records. A caller that passes just sPortalID
    ''' sends False for both flags. In the service call, oUser comes before sPortalID, unlike most
    ''' calls here, where the object ID follows LANLAREL_ID directly.
    ''' </summary>
    Public Function GetProductListForPortal(ByVal sPortalID As String, Optional ByVal bObserveReleaseAndExppireDates As Boolean = False, Optional ByVal bIncludeArchivedProducts As Boolean = False) As PelnoRa.DORVODOR_LANLAREL_NameIdCollection
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        GetProductListForPortal = New PelnoRa.DORVODOR_LANLAREL_NameIdCollection
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            GetProductListForPortal = oDORVODORClient.LANLAREL.GetProductListForPortal(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser, sPortalID, bObserveReleaseAndExppireDates, bIncludeArchivedProducts)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_086, Error while getting project list for Portal." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' Takes no user argument. The roles asked for always belong to ParentSettingsCore.oUser, so
    ''' looking up another user means changing the settings object first.
    ''' </summary>
    Public Function GetRolesForUser() As PelnoRa.DORVODOR_LANLAREL_EntityRoleCollection
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        GetRolesForUser = New PelnoRa.DORVODOR_LANLAREL_EntityRoleCollection
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            GetRolesForUser = oDORVODORClient.LANLAREL.GetRolesForUser(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_039, Error while getting roles for user." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' Starts at -1 so a result that was never assigned can't be mistaken for a real counter value.
    ''' The Long returned is whatever the service reports after incrementing sAttributeID on
    ''' sProductID.
    ''' </summary>
    Public Function IncrementProductAttribute(ByVal sProductID As String, ByVal sAttributeID As String) As Long
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        IncrementProductAttribute = -1
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            IncrementProductAttribute = oDORVODORClient.LANLAREL.IncrementProductAttribute(ParentSettingsCore.LANLAREL_ID, sProductID, sAttributeID, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_055, Error while incrementing Project attribute on the LANLAREL server." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' The -1 starting value keeps a result that was never assigned apart from a real empty folder.
    ''' For example, a folder with no items yields 0 from the service, while reaching the end
    ''' without an assignment leaves -1.
    ''' </summary>
    Public Function NumberOfItemsInFolder(ByVal oFolder As PelnoRa.DORVODOR_LANLAREL_Folder) As Integer
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        NumberOfItemsInFolder = -1
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            NumberOfItemsInFolder = oDORVODORClient.LANLAREL.NumberOfItemsInFolder(oFolder, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_015, Error while getting number of items in folder." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' This is the only method here that converts its argument before sending it. The FolderItem3
    ''' is passed through TransformDerivedFolderItemIntoBaseFolderItem, and that result, not oItem
    ''' itself, goes to the service.
    ''' </summary>
    Public Sub RemoveItemFromFolder(ByVal oItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3)
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The conversion runs inside the Try, so a failure in
            ' TransformDerivedFolderItemIntoBaseFolderItem is reported as DFM_016 just like a
            ' failed server call.
            oDORVODORClient.LANLAREL.RemoveItemFromFolder(TransformDerivedFolderItemIntoBaseFolderItem(oItem), ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_016, Error removing item from folder." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Sub
    ''' <summary>
    ''' Nothing here checks whether another folder already has sNewFolderName. SubFolderExists is a
    ''' separate round trip that a caller can make against the parent beforehand.
    ''' </summary>
    Public Sub RenameFolder(ByVal oFolder As PelnoRa.DORVODOR_LANLAREL_Folder, ByVal sNewFolderName As String)
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oDORVODORClient.LANLAREL.RenameFolder(oFolder, sNewFolderName, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_037, Error while renaming folder." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Sub
    ''' <summary>
    ''' The whole collection goes in one call, and the service applies it as received. The order is
    ''' decided by the caller before this method is reached.
    ''' </summary>
    Public Sub ReSequenceFolderItems(ByVal oFolderItems As PelnoRa.DORVODOR_LANLAREL_FolderItemCollection)
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oDORVODORClient.LANLAREL.ReSequenceFolderItems(oFolderItems, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_017, Error resequencing folder items." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Sub
    ''' <summary>
    ''' Takes a ChildFolderCollection, a separate type from the FolderItemCollection that
    ''' ReSequenceFolderItems sends. Folders and items are therefore reordered by separate calls,
    ''' with separate error codes.
    ''' </summary>
    Public Sub ReSequenceFolders(ByVal oFolders As PelnoRa.DORVODOR_LANLAREL_ChildFolderCollection)
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oDORVODORClient.LANLAREL.ReSequenceFolders(ParentSettingsCore.LANLAREL_ID, oFolders, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_104, Error while resequencing folders." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Sub
    ''' <summary>
    ''' An omitted sEntityID is sent as "". The result starts as an empty AuditLogCollection, which
    ''' the service's reply replaces.
    ''' </summary>
    Public Function SearchAuditLog(ByVal sObjectID As String, Optional ByVal sEntityID As String = "") As PelnoRa.DORVODOR_LANLAREL_AuditLogCollection
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        SearchAuditLog = New PelnoRa.DORVODOR_LANLAREL_AuditLogCollection
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The optional entity ID goes last, after oUser, while the object ID follows LANLAREL_ID.
            SearchAuditLog = oDORVODORClient.LANLAREL.SearchAuditLog(ParentSettingsCore.LANLAREL_ID, sObjectID, ParentSettingsCore.oUser, sEntityID)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_051, Error while Searching LANLAREL Audit Log." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' Starts at False. If the service call never assigns the result, a failure can't be told apart
    ''' from "no such sub-folder" by the return value alone.
    ''' </summary>
    Public Function SubFolderExists(ByVal oParentFolder As PelnoRa.DORVODOR_LANLAREL_Folder, ByVal sSubFolderName As String) As Boolean
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        SubFolderExists = False
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            SubFolderExists = oDORVODORClient.LANLAREL.SubFolderExists(oParentFolder, sSubFolderName, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_018, Error while looking for sub-folder." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' The client is constructed inside the Try. A bad DORVODOR_URL, proxy setting or transport
    ''' format therefore surfaces as DFM_032, the same as an unreachable server, and is not raised
    ''' bare from the constructor.
    ''' </summary>
    Public Function TestLANLARELConnection() As String
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        TestLANLARELConnection = ""
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The returned string is the service's own reply to TestConnection, passed back
            ' unchanged. "" remains only if no reply was assigned.
            TestLANLARELConnection = oDORVODORClient.LANLAREL.TestConnection(ParentSettingsCore.LANLAREL_ID, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_032, Error while testing connection to server." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Function
    ''' <summary>
    ''' Identifies the folder by an ID string plus LANLAREL_ID. RenameFolder and SubFolderExists
    ''' instead take a Folder object and send no LANLAREL_ID.
    ''' </summary>
    Public Sub UpdateFolderContentChangeStyle(ByVal sFolderID As String, ByVal sContentChangeStyle As String)
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oDORVODORClient.LANLAREL.UpdateFolderContentChangeStyle(ParentSettingsCore.LANLAREL_ID, sFolderID, sContentChangeStyle, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_062, Error updating Content Change Style for folder." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Sub
    ''' <summary>
    ''' Same call pattern as UpdateFolderContentChangeStyle. sStatus is sent as a raw string and
    ''' isn't checked against any list here.
    ''' </summary>
    Public Sub UpdateFolderStatus(ByVal sFolderID As String, ByVal sStatus As String)
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            oDORVODORClient.LANLAREL.UpdateFolderStatus(ParentSettingsCore.LANLAREL_ID, sFolderID, sStatus, ParentSettingsCore.oUser)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_061, Error updating Status for folder." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Sub
    ''' <summary>
    ''' By default bEnforceSecurity is False and sLogComment is "". A caller that wants the service
    ''' to enforce security, or to record a comment, must pass them explicitly.
    ''' </summary>
    Public Sub UpdateItemStatus(ByVal sItemID As String, ByVal sStatus As String, Optional ByVal bEnforceSecurity As Boolean = False, Optional ByVal sLogComment As String = "")
        Dim oDORVODORClient As DFM_RemoteDORVODORClient = Nothing
        Try
            oDORVODORClient = New DFM_RemoteDORVODORClient(ParentSettingsCore.DORVODOR_URL, ParentSettingsCore.Timeout, ParentSettingsCore.TransportFormat, ParentSettingsCore.ProxySettings)
            ' The order is LANLAREL_ID, item ID, status, oUser, and then both optional arguments
            ' after oUser, in the same order they appear in this method's signature.
            oDORVODORClient.LANLAREL.UpdateItemStatus(ParentSettingsCore.LANLAREL_ID, sItemID, sStatus, ParentSettingsCore.oUser, bEnforceSecurity, sLogComment)
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
        Catch ex As Exception
            If Not IsNothing(oDORVODORClient) Then oDORVODORClient.Dispose()
            DFMex.ThrowEx(New Exception("DFM_043, Error updating Status for item." & vbNewLine & ex.Message & vbNewLine, ex))
        End Try
    End Sub


#End Region

End Class
