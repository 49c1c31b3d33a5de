''' <summary>
''' Contract for calls against a document distribution server. Every member takes a
''' DORVODOR_UserInfo, so credentials go with each request. Most members name the target server by
''' sLANLAREL_ID; folder members take a folder object instead.
''' </summary>
Public Interface IDFS

    ''' <summary>
    ''' Unlike most members it takes no sLANLAREL_ID. The item object, the folder object, the
    ''' Boolean flag and the user are its only inputs.
    ''' </summary>
    Sub AddItemToFolder(ByVal oItem As DORVODOR_LANLAREL_FolderItem, ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal bRemoveItemFromSourceFolder As Boolean, ByVal oUser As DORVODOR_UserInfo)

    ''' <summary>
    ''' The five licence results come back through ByRef flags, so one call fills all of them and
    ''' the caller must pass variables to read them. sClientEntityID is "" when omitted.
    ''' </summary>
    Sub CheckClientAndServerPermissions(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByRef bValidLicense_DFM As Boolean, _
                                                         ByRef bValidLicense_PDM_Ent_Client As Boolean, ByRef bValidLicense_PDM_Ent_Server As Boolean, _
                                                         ByRef bValidLicense_PDM_Pro_Client As Boolean, ByRef bValidLicense_PDM_Pro_Server As Boolean, Optional ByVal sClientEntityID As String = "")

    ''' <summary>
    ''' sEntityID is Optional ByRef. A caller that leaves it out passes a hidden temporary, so any
    ''' value written back is lost; pass a variable to read it.
    ''' </summary>
    Function CheckClientPermission(ByVal sLANLAREL_ID As String, ByVal sModule As String, _
                                                 ByVal oUser As DORVODOR_UserInfo, Optional ByRef sEntityID As String = "") As Boolean

    ''' <summary>
    ''' Unlike CheckClientPermission, it has no optional entity ID. It returns only the Boolean and
    ''' writes nothing back to the caller.
    ''' </summary>
    Function CheckPermission(ByVal sLANLAREL_ID As String, ByVal sModule As String, _
                             ByVal oUser As DORVODOR_UserInfo) As Boolean

    ''' <summary>
    ''' The result comes back as a String, not as the ByRef Boolean flags that
    ''' CheckClientAndServerPermissions fills, so callers compare text instead of reading flags.
    ''' </summary>
    Function CheckServerLicenseType(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As String

    ''' <summary>
    ''' lFileSize is 0 when omitted, so callers without a size pass 0.
    ''' </summary>
    Sub CreateAccessLogEntry(ByVal sLANLAREL_ID As String, ByVal sItem_ID As String, ByVal sProduct_ID As String, ByVal lAuditLogAction As Long, ByVal sApplication As String, ByVal sMessage As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal lFileSize As Long = 0)

    ''' <summary>
    ''' It takes only an item ID and a message, without the product ID, action code, application and
    ''' file size that CreateAccessLogEntry takes. All four of its arguments are required.
    ''' </summary>
    Sub CreateLogEntry(ByVal sLANLAREL_ID As String, ByVal sItem_ID As String, ByVal sMessage As String, ByVal oUser As DORVODOR_UserInfo)

    ''' <summary>
    ''' Each end of the link is given as an ID plus a type string, with the link type between child
    ''' and parent. Every argument after oUser is a ByVal String, so a swapped child and parent pair
    ''' still compiles.
    ''' </summary>
    Function CreateLink(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sChildObjectID As String, ByVal sChildObjectType As String, ByVal sLinkType As String, ByVal sParentObjectID As String, ByVal sParentObjectType As String) As Boolean

    ''' <summary>
    ''' The new folder comes back as a DORVODOR_LANLAREL_Folder. That object can go straight to
    ''' other members that take folder objects, such as RenameFolder, GetFolderContents or
    ''' SubFolderExists.
    ''' </summary>
    Function CreateSubFolder(ByVal oParentFolder As DORVODOR_LANLAREL_Folder, ByVal sNewSubFolderName As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Folder

    ''' <summary>
    ''' DeleteAllChildLinks and DeleteAllParentLinks share the same shape and differ only in whether
    ''' the ID names the parent side or the child side. Both return a Boolean.
    ''' </summary>
    Function DeleteAllChildLinks(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sParentObjectID As String, ByVal sLinkType As String) As Boolean

    ''' <summary>
    ''' Mirror of DeleteAllChildLinks keyed on the child side. sChildObjectID takes the place of
    ''' sParentObjectID, and sLinkType stays in the last position.
    ''' </summary>
    Function DeleteAllParentLinks(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sChildObjectID As String, ByVal sLinkType As String) As Boolean

    ''' <summary>
    ''' A Sub with no return value. It names the folder by object, whereas UpdateFolderStatus and
    ''' the other folder updates use sLANLAREL_ID plus a folder ID.
    ''' </summary>
    Sub DeleteFolder(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal oUser As DORVODOR_UserInfo)

    ''' <summary>
    ''' Takes a single link ID, whereas the DeleteAll members select by object ID and link type.
    ''' </summary>
    Function DeleteLink(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sLinkID As String) As Boolean

    ''' <summary>
    ''' The attributes are passed as a DORVODOR_Manifest_Attributes object along with owner and
    ''' item-type IDs. Only a Boolean comes back.
    ''' </summary>
    Function DuplicateExists(ByVal sLANLAREL_ID As String, ByVal sOwnerID As String, ByVal sItemTypeID As String, ByVal oAttributes As DORVODOR_Manifest_Attributes, ByVal oUser As DORVODOR_UserInfo) As Boolean

    ''' <summary>
    ''' Takes the same three arguments as GetItemDetails but returns a DORVODOR_LANLAREL_ItemList
    ''' instead of a DORVODOR_LANLAREL_Item_Heavy.
    ''' </summary>
    Function GetAllItemVersions(ByVal sLANLAREL_ID As String, ByVal sItem_ID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_ItemList

    ''' <summary>
    ''' GetAllChildLinks and GetAllParentLinks have identical parameter lists and return types.
    ''' bIncludeExtendedInformation has no default, so every caller must choose it.
    ''' </summary>
    Function GetAllChildLinks(ByVal sLANLAREL_ID As String, ByVal sLoadingObjectID As String, _
                              ByVal sLinkType As String, ByVal bIncludeExtendedInformation As Boolean, _
                              ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_LinkList

    ''' <summary>
    ''' Same argument list as GetAllChildLinks, so calling the wrong one compiles unchanged. Only
    ''' the method name tells the direction.
    ''' </summary>
    Function GetAllParentLinks(ByVal sLANLAREL_ID As String, ByVal sLoadingObjectID As String, _
                               ByVal sLinkType As String, ByVal bIncludeExtendedInformation As Boolean, _
                               ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_LinkList

    ''' <summary>
    ''' Takes a folder object instead of sLANLAREL_ID and an object ID. Otherwise it mirrors
    ''' GetAllChildLinks, including the required bIncludeExtendedInformation flag.
    ''' </summary>
    Function GetAllFolderContentLinks(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal sLinkType As String, _
                               ByVal bIncludeExtendedInformation As Boolean, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_LinkList

    ''' <summary>
    ''' The parent folder is given both as a display name and as an ID. Both are required Strings,
    ''' passed in that order.
    ''' </summary>
    Function GetChildFolders(ByVal sLANLAREL_ID As String, ByVal sParentFolderDisplayName As String, ByVal sParentFolderID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_ChildFolderCollection

    ''' <summary>
    ''' The list lookups step down by ID. GetCompanyList takes a library ID, GetOwnerList a company
    ''' ID, and GetProductList and GetPortalList an owner ID.
    ''' </summary>
    Function GetCompanyList(ByVal sLANLAREL_ID As String, ByVal sLibraryID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_CompanyList

    ''' <summary>
    ''' Access and edit results come back through the two ByRef flags, not a return value.
    ''' </summary>
    Sub GetCompanyPermissions(ByVal sLANLAREL_ID As String, ByVal sCompany_ID As String, _
                                     ByRef bAccessPermission As Boolean, _
                                     ByRef bEditPermission As Boolean, _
                                    ByVal oUser As DORVODOR_UserInfo)

    ''' <summary>
    ''' The version comes back as a String, not a numeric type, so any version comparison is left to
    ''' the caller.
    ''' </summary>
    Function GetLANLARELDatabaseVersion(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As String

    ''' <summary>
    ''' GetLANLARELAccessLogByItem and GetLANLARELEnhancedAuditLog share one parameter list and both
    ''' return an untyped Data.DataSet. Callers must know the table and column layout to read the
    ''' result.
    ''' </summary>
    Function GetLANLARELAccessLogByItem(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sItemID As String, ByVal sFilterName As String) As Data.DataSet

    ''' <summary>
    ''' Here oUser comes second, ahead of the item ID and filter name, unlike most members where it
    ''' follows the IDs.
    ''' </summary>
    Function GetLANLARELEnhancedAuditLog(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sItemID As String, ByVal sFilterName As String) As Data.DataSet

    ''' <summary>
    ''' Omitted paging arguments arrive as -1, not 0. iTotalRecords is Optional ByRef, so leaving it
    ''' out sends the total to a temporary the caller never sees.
    ''' </summary>
    Function GetLANLARELExceptionLogEntries(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal iStartRecord As Integer = -1, Optional ByVal iMaxRecords As Integer = -1, Optional ByRef iTotalRecords As Integer = -1) As Data.DataSet

    ''' <summary>
    ''' Takes one exception ID and returns a DataSet. Unlike GetLANLARELExceptionLogEntries, it has
    ''' no paging arguments.
    ''' </summary>
    Function GetLANLARELExceptionLogDetails(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sExceptionID As String) As Data.DataSet

    ''' <summary>
    ''' Every argument is required here, unlike GetDefaultValue, where the scope IDs are optional
    ''' and sScope is ByRef. The result is a DORVODOR_LANLAREL_Defaults object rather than a String.
    ''' </summary>
    Function GetDefaults(ByVal sLANLAREL_ID As String, ByVal sObjectID As String, ByVal sScope As String, ByVal sApplication As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Defaults

    ''' <summary>
    ''' sScope is ByRef with no default, so the caller must always supply a variable. The five
    ''' optional IDs default to "", so an omitted ID cannot be told apart from an explicitly empty
    ''' one.
    ''' </summary>
    Function GetDefaultValue(ByVal sLANLAREL_ID As String, ByVal sApplication As String, _
                          ByVal sDefaultName As String, ByVal oUser As DORVODOR_UserInfo, _
                          ByRef sScope As String, _
                          Optional ByVal sLibraryID As String = "", Optional ByVal sCompanyID As String = "", Optional ByVal sOwnerID As String = "", Optional ByVal sProductID As String = "", _
                          Optional ByVal sFolderID As String = "") As String

    ''' <summary>
    ''' Takes the same optional IDs as GetDefaultValue, each defaulting to "". It takes a name
    ''' prefix instead of a full name and returns a name/value collection.
    ''' </summary>
    Function GetDefaultValueList(ByVal sLANLAREL_ID As String, ByVal sApplication As String, _
                          ByVal sDefaultNamePrefix As String, ByVal oUser As DORVODOR_UserInfo, _
                          ByRef sScope As String, _
                          Optional ByVal sLibraryID As String = "", Optional ByVal sCompanyID As String = "", Optional ByVal sOwnerID As String = "", Optional ByVal sProductID As String = "", _
                          Optional ByVal sFolderID As String = "") As DORVODOR_LANLAREL_NameValueCollection

    ''' <summary>
    ''' Needs only the server ID and the user and returns a DORVODOR_LANLAREL_EntityLiteCollection.
    ''' GetEntity is the single-entity counterpart and takes an entity ID.
    ''' </summary>
    Function GetEntitiesLite(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_EntityLiteCollection

    Function GetEntity(ByVal sLANLAREL_ID As String, ByVal sEntityID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Entity

    ''' <summary>
    ''' sFolderID and sEntityDisplayName are ByRef, so pass variables for them. sEntityID is
    ''' Optional ByRef, so omitting it discards whatever is written back.
    ''' </summary>
    Sub GetEntityFolderID(ByVal sLANLAREL_ID As String, ByRef sFolderID As String, ByRef sEntityDisplayName As String, ByVal oUser As DORVODOR_UserInfo, Optional ByRef sEntityID As String = "")

    Function GetFileIdFromComponentID(ByVal sLANLAREL_ID As String, ByVal sComponentID As String, ByVal oUser As DORVODOR_UserInfo) As String

    ''' <summary>
    ''' GetFolderContents, GetFolderContents2 and GetFolderContents3 take identical arguments and
    ''' differ only in the collection type returned. Switching between them means changing the
    ''' receiving variable's type too.
    ''' </summary>
    Function GetFolderContents(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderItemCollection

    Function GetFolderContents2(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderItemCollection2

    Function GetFolderContents3(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderItemCollection3

    ''' <summary>
    ''' Addresses the item by sLANLAREL_ID and item ID rather than through a folder object, unlike
    ''' the GetFolderContents members.
    ''' </summary>
    Function GetFolderItem3Shell(ByVal sLANLAREL_ID As String, ByVal sItemID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderItem3

    ''' <summary>
    ''' Like the other permission lookups, results come back through ByRef flags; this one adds
    ''' bLocked.
    ''' </summary>
    Sub GetFolderPermissions(ByVal sLANLAREL_ID As String, ByVal sFolder_ID As String, _
                             ByRef bAccessPermission As Boolean, _
                             ByRef bEditPermission As Boolean, _
                             ByRef bLocked As Boolean, _
                            ByVal oUser As DORVODOR_UserInfo)

    Function GetItemDetails(ByVal sLANLAREL_ID As String, ByVal sItem_ID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Item_Heavy

    ''' <summary>
    ''' iLoadingObjectScope and iStatus are required Integers, and the signature gives no named
    ''' values for them. sItemTypeID becomes "" when omitted.
    ''' </summary>
    Function GetItemTypes(ByVal sLANLAREL_ID As String, ByVal sLoadingObjectID As String, ByVal iLoadingObjectScope As Integer, ByVal iStatus As Integer, ByVal oUser As DORVODOR_UserInfo, Optional ByVal sItemTypeID As String = "") As DORVODOR_LANLAREL_ItemTypeList

    Function GetItemWhereUsed2(ByVal sLANLAREL_ID As String, ByVal sItem_ID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderList

    ''' <summary>
    ''' Returns only the library ID. GetLibraryIDAndWebAppPath returns it together with the web app
    ''' path through two required ByRef Strings, so its caller must pass two variables.
    ''' </summary>
    Function GetLibraryID(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As String

    Sub GetLibraryIDAndWebAppPath(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByRef sLibraryID As String, ByRef sWebAppPath As String)

    Function GetOwnerList(ByVal sLANLAREL_ID As String, ByVal sCompanyID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_OwnerList

    ''' <summary>
    ''' Same ByRef flag pattern as GetCompanyPermissions, keyed on an owner ID. Unlike
    ''' GetFolderPermissions, it has no bLocked flag.
    ''' </summary>
    Sub GetOwnerPermissions(ByVal sLANLAREL_ID As String, ByVal sOwner_ID As String, _
                         ByRef bAccessPermission As Boolean, _
                         ByRef bEditPermission As Boolean, _
                        ByVal oUser As DORVODOR_UserInfo)

    ''' <summary>
    ''' Takes one portal ID and returns a DORVODOR_LANLAREL_Portal. GetPortalList takes an owner ID
    ''' instead and returns the list type.
    ''' </summary>
    Function GetPortalDetails(ByVal sLANLAREL_ID As String, ByVal sPortalID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Portal

    Function GetPortalList(ByVal sLANLAREL_ID As String, ByVal sOwnerID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_PortalList

    ''' <summary>
    ''' Follows the same detail and list pairing as the portal members: this takes a product ID, and
    ''' GetProductList takes an owner ID.
    ''' </summary>
    Function GetProductDetails(ByVal sLANLAREL_ID As String, ByVal sProductID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_Product

    Function GetProductList(ByVal sLANLAREL_ID As String, ByVal sOwnerID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_ProductList

    ''' <summary>
    ''' Both flags are False when omitted.
    ''' </summary>
    Function GetProductListForPortal(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo, ByVal sPortalID As String, Optional ByVal bObserveReleaseAndExpireDates As Boolean = False, Optional bIncludeArchivedProducts As Boolean = False) As DORVODOR_LANLAREL_NameIdCollection

    ''' <summary>
    ''' Takes a DORVODOR_LANLAREL_ProductInfo object rather than sLANLAREL_ID and a product ID.
    ''' </summary>
    Function GetProductFolderTree(ByVal oProduct As DORVODOR_LANLAREL_ProductInfo, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_FolderTree

    ''' <summary>
    ''' There is no separate user ID argument, so oUser is the only user input.
    ''' </summary>
    Function GetRolesForUser(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As DORVODOR_LANLAREL_EntityRoleCollection

    ''' <summary>
    ''' The only member here that returns a Long.
    ''' </summary>
    Function IncrementProductAttribute(ByVal sLANLAREL_ID As String, ByVal sProductID As String, ByVal sAttributeID As String, ByVal oUser As DORVODOR_UserInfo) As Long

    ''' <summary>
    ''' The count is an Integer, so it cannot hold values above Integer.MaxValue.
    ''' </summary>
    Function NumberOfItemsInFolder(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal oUser As DORVODOR_UserInfo) As Integer

    ''' <summary>
    ''' Takes only the item object and the user, with no folder argument, unlike AddItemToFolder.
    ''' </summary>
    Sub RemoveItemFromFolder(ByVal oItem As DORVODOR_LANLAREL_FolderItem, ByVal oUser As DORVODOR_UserInfo)

    Sub RenameFolder(ByVal oFolder As DORVODOR_LANLAREL_Folder, ByVal sNewFolderName As String, ByVal oUser As DORVODOR_UserInfo)

    ''' <summary>
    ''' Takes a DORVODOR_LANLAREL_FolderItemCollection, the type GetFolderContents returns, not the
    ''' 2 or 3 variants. It takes no sLANLAREL_ID.
    ''' </summary>
    Sub ReSequenceFolderItems(ByVal oFolderItems As DORVODOR_LANLAREL_FolderItemCollection, ByVal oUser As DORVODOR_UserInfo)

    ''' <summary>
    ''' Takes sLANLAREL_ID plus a DORVODOR_LANLAREL_ChildFolderCollection, the type GetChildFolders
    ''' returns.
    ''' </summary>
    Sub ReSequenceFolders(ByVal sLANLAREL_ID As String, ByVal oFolders As DORVODOR_LANLAREL_ChildFolderCollection, ByVal oUser As DORVODOR_UserInfo)

    ''' <summary>
    ''' sEntityID becomes "" when omitted and is ByVal here. In CheckClientPermission and
    ''' GetEntityFolderID it is Optional ByRef instead.
    ''' </summary>
    Function SearchAuditLog(ByVal sLANLAREL_ID As String, ByVal sObjectID As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal sEntityID As String = "") As DORVODOR_LANLAREL_AuditLogCollection

    ''' <summary>
    ''' Takes the same parent folder object and name that CreateSubFolder takes, but returns only a
    ''' Boolean.
    ''' </summary>
    Function SubFolderExists(ByVal oParentFolder As DORVODOR_LANLAREL_Folder, ByVal sSubFolderName As String, ByVal oUser As DORVODOR_UserInfo) As Boolean

    ''' <summary>
    ''' The result is a String, not a Boolean.
    ''' </summary>
    Function TestConnection(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As String

    ''' <summary>
    ''' The three folder update Subs share one shape: sLANLAREL_ID, a folder ID, a single String
    ''' value and the user. None of them returns anything.
    ''' </summary>
    Sub UpdateFolderContentChangeStyle(ByVal sLANLAREL_ID As String, ByVal sFolderID As String, ByVal sContentChangeStyle As String, ByVal oUser As DORVODOR_UserInfo)

    Sub UpdateFolderStatus(ByVal sLANLAREL_ID As String, ByVal sFolderID As String, ByVal sStatus As String, ByVal oUser As DORVODOR_UserInfo)

    Sub UpdateFolderVersionControlType(ByVal sLANLAREL_ID As String, ByVal sFolderID As String, ByVal sVersionControlType As String, ByVal oUser As DORVODOR_UserInfo)

    ''' <summary>
    ''' bEnforceSecurity becomes False and sLogComment becomes "" when omitted, so a call without
    ''' them passes False and "".
    ''' </summary>
    Sub UpdateItemStatus(ByVal sLANLAREL_ID As String, ByVal sItemID As String, ByVal sStatus As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal bEnforceSecurity As Boolean = False, Optional ByVal sLogComment As String = "")

    ''' <summary>
    ''' Has the same two optional trailing parameters and defaults as UpdateItemStatus, but returns
    ''' a String. bUnderChange and bAvailable are both required.
    ''' </summary>
    Function UpdateItemUnderChange(ByVal sLANLAREL_ID As String, ByVal sItemID As String, ByVal bUnderChange As Boolean, ByVal bAvailable As Boolean, ByVal sUnderChangeComment As String, ByVal oUser As DORVODOR_UserInfo, Optional ByVal bEnforceSecurity As Boolean = False, Optional ByVal sLogComment As String = "") As String

    ''' <summary>
    ''' Takes no user ID apart from oUser and returns a Boolean.
    ''' </summary>
    Function UserIsAdmin(ByVal sLANLAREL_ID As String, ByVal oUser As DORVODOR_UserInfo) As Boolean

End Interface
