''' <summary>
''' Holds the fixed text of each DFM error message as a String constant, and every text starts with
''' a code such as "DFM_001" that matches the number in the constant's name. Callers reach the
''' messages through the class name, because VB Const members are implicitly Shared; the class keeps
''' no state and needs no instance or call order. Const values are compiled into each place that
''' uses them, so a changed message text reaches another assembly only after that assembly is
''' rebuilt. Codes run from 001 to 111 without gaps, and several codes share the same wording, so
''' the code prefix, not the text, tells which operation failed.
''' </summary>
Public Class DFM_ExceptionMessages
    ''' <summary>
    ''' DFM_001 and DFM_002 form a pair: one reports a failure while setting up the remote channel
    ''' and the other a failure while tearing it down, so the code shows which end of the channel's
    ''' lifetime broke.
    ''' </summary>
    Public Const DFM_001_ErrorInitializingRemoteDORVODORChannel As String = "DFM_001, Error while initializing remote DORVODOR channel."
    Public Const DFM_002_ErrorUnInitializingRemoteDORVODORChannel As String = "DFM_002, Error while uninitializing remote DORVODOR channel."
    ''' <summary>
    ''' DFM_003 through DFM_006 differ only in the remote object named in the text, so a logged
    ''' message shows which of the four remote objects failed to initialize.
    ''' </summary>
    Public Const DFM_003_ErrorInitializingRemoteDORVODORObject_iLANLAREL As String = "DFM_003, Error while initializing remote DORVODOR_iLANLAREL object."
    Public Const DFM_004_ErrorInitializingRemoteDORVODORObject_iDORVODOR As String = "DFM_004, Error while initializing remote DORVODOR_iDORVODOR object."
    Public Const DFM_005_ErrorInitializingRemoteDORVODORObject_iFileDownload As String = "DFM_005, Error while initializing remote DORVODOR_iFileDownload object."
    Public Const DFM_006_ErrorInitializingRemoteDORVODORObject_iFileUpload As String = "DFM_006, Error while initializing remote DORVODOR_iFileUpload object."
    Public Const DFM_007_ErrorAddingItemToFolder As String = "DFM_007, Error while adding item to folder."
    Public Const DFM_008_ErrorCreatingSubFolder As String = "DFM_008, Error creating sub-folder."
    Public Const DFM_009_ErrorGettingAllItemVersions As String = "DFM_009, Error while getting all versions of item."
    ''' <summary>
    ''' DFM_010, DFM_060 and DFM_088 carry the same words, "Error while getting folder contents.",
    ''' so only the code prefix separates the three failure points.
    ''' </summary>
    Public Const DFM_010_ErrorGettingFolderContents As String = "DFM_010, Error while getting folder contents."
    ''' <summary>
    ''' DFM_011 tells the user to check the account, access permissions and error details; DFM_098
    ''' and DFM_099 add the same advice for company and owner permissions.
    ''' </summary>
    Public Const DFM_011_ErrorGettingFolderPermissions As String = "DFM_011, Error while getting folder permissions.  Check user account, access permissions, and error details."
    Public Const DFM_012_ErrorGettingItemDetails As String = "DFM_012, Error while getting item details."
    Public Const DFM_013_ErrorGettingProductFolderTree As String = "DFM_013, Error while getting product folder tree."
    ''' <summary>
    ''' The text says "project list" although the name says ProductList; DFM_054, DFM_055 and
    ''' DFM_086 also say "Project" where their names say Product, so a search of logged text should
    ''' use the word "project".
    ''' </summary>
    Public Const DFM_014_ErrorGettingProductList As String = "DFM_014, Error while getting project list."
    Public Const DFM_015_ErrorGettingNumberOfItemsInFolder As String = "DFM_015, Error while getting number of items in folder."
    Public Const DFM_016_ErrorRemovingItemFromFolder As String = "DFM_016, Error removing item from folder."
    Public Const DFM_017_ErrorResequencingFolderItems As String = "DFM_017, Error resequencing folder items."
    ''' <summary>
    ''' The name mentions getting sub-folders, but the text reads "looking for sub-folder" in the
    ''' singular, and a log search must match the text as written.
    ''' </summary>
    Public Const DFM_018_ErrorGettingSubFolders As String = "DFM_018, Error while looking for sub-folder."
    Public Const DFM_019_ErrorUpdatingItemUnderChange As String = "DFM_019, Error updating Under Change information for item."
    ''' <summary>
    ''' DFM_020 and DFM_039 both concern user roles but have different codes and wording; only
    ''' DFM_020 tells the user to check the account and error details.
    ''' </summary>
    Public Const DFM_020_ErrorGettingUserRoles As String = "DFM_020, Error getting user roles.  Make sure user account is valid and check error details."
    ''' <summary>
    ''' DFM_021 and DFM_094 have the same text, "Error adding files to download queue.", while
    ''' DFM_056 is the single-file form.
    ''' </summary>
    Public Const DFM_021_ErrorAddingFilesToDownloadQueue As String = "DFM_021, Error adding files to download queue."
    ''' <summary>
    ''' The name speaks of creation information, but the message reports a failure to get LANLAREL
    ''' user information and asks for the account to be checked.
    ''' </summary>
    Public Const DFM_022_ErrorGettingCreationInformation As String = "DFM_022, Error while getting LANLAREL user information.  Make sure user account is valid and check error details."
    Public Const DFM_023_ErrorGettingLANLARELServerForUser As String = "DFM_023, Error while getting LANLAREL servers for user.  Make sure user account is valid and check error details."
    ''' <summary>
    ''' This points at the DORVODOR connection settings. DFM_032 covers a failed connection test
    ''' separately.
    ''' </summary>
    Public Const DFM_024_ErrorConnectingToServer As String = "DFM_024, Error while trying to connect to server.  Check DORVODOR connection information."
    ''' <summary>
    ''' DFM_025 through DFM_027 end without a period, unlike most messages here, so an exact
    ''' comparison against these strings must leave the period out.
    ''' </summary>
    Public Const DFM_025_DesignIndexXMLNotFound As String = "DFM_025, DesignIndex.XML file not found"
    Public Const DFM_026_DesignXMLNotFound As String = "DFM_026, Design.XML file not found"
    Public Const DFM_027_ParentPropertyNotSet As String = "DFM_027, Parent property not set"
    ''' <summary>
    ''' DFM_028 and DFM_029 send the user to an administrator instead of asking them to check
    ''' details, which sets them apart from the account-related messages above.
    ''' </summary>
    Public Const DFM_028_ErrorCheckingInDocument As String = "DFM_028, Error while checking in document to LANLAREL.  Contact your administrator."
    Public Const DFM_029_ErrorCheckingOutDocument As String = "DFM_029, Error while checking document out of LANLAREL.  Contact your administrator."
    Public Const DFM_030_ErrorGettingItemTypes As String = "DFM_030, Error while getting remote document types."
    ''' <summary>
    ''' The name refers to BinaryFormatter, but the text only reports a missing or incompatible DFM
    ''' version on the remote server.
    ''' </summary>
    Public Const DFM_031_BinaryFormatterVersionIncompatibility As String = "DFM_031, Missing or incompatible DFM version on remote server."
    Public Const DFM_032_ErrorTestingConnection As String = "DFM_032, Error while testing connection to server."
    Public Const DFM_033_ErrorGettingDefaults As String = "DFM_033, Error while getting defaults from remote LANLAREL server."
    Public Const DFM_034_ErrorCreatingLogEntry As String = "DFM_034, Error while logging message to LANLAREL server."
    Public Const DFM_035_ErrorCreatingAuditLogEntry As String = "DFM_035, Error while creating Audit log entry."
    Public Const DFM_036_ErrorCreatingExceptionLogEntry As String = "DFM_036, Error while creating Exception log entry."
    Public Const DFM_037_ErrorRenamingFolder As String = "DFM_037, Error while renaming folder."
    Public Const DFM_038_ErrorDeletingFolder As String = "DFM_038, Error while deleting folder."
    Public Const DFM_039_ErrorGettingUserRoles As String = "DFM_039, Error while getting roles for user."
    ''' <summary>
    ''' DFM_040, DFM_065 and DFM_066 share the text "Error while getting default value."; only the
    ''' code and the name suffix (none, YesNo, String) tell them apart.
    ''' </summary>
    Public Const DFM_040_ErrorGettingDefaultValue As String = "DFM_040, Error while getting default value."
    ''' <summary>
    ''' DFM_041 reports an operation refused because of project or folder defaults, not a failed
    ''' call, so it is the one message in this range that does not begin with "Error".
    ''' </summary>
    Public Const DFM_041_DefaultsRestrictOperation As String = "DFM_041, Project and/or folder defaults restrict this operation."
    Public Const DFM_042_ErrorGettingDefaultValueList As String = "DFM_042, Error while getting default value list."
    Public Const DFM_043_ErrorUpdatingItemStatus As String = "DFM_043, Error updating Status for item."
    Public Const DFM_044_ErrorCheckingForDuplicates As String = "DFM_044, Error while checking for duplicates in LANLAREL."
    Public Const DFM_045_ErrorGettingDORVODORCoreVersion As String = "DFM_045, Error while getting DORVODOR Core Version."
    Public Const DFM_046_ErrorCheckingFunctionality As String = "DFM_046, Error while checking functionality on remote server."
    Public Const DFM_047_ErrorGettingMinimumFileSharingVersion As String = "DFM_047, Error while getting minimum File Sharing version."
    ''' <summary>
    ''' For DFM_048 through DFM_050 the texts and names do not line up word for word: 048's text
    ''' says header information, and 050's text says basic attributes where its name says properties
    ''' to attributes.
    ''' </summary>
    Public Const DFM_048_ErrorPopulatingManifestHeaderBasicOnly As String = "DFM_048, Error while populating manifest header information."
    Public Const DFM_049_ErrorPopulatingManifestAttributes As String = "DFM_049, Error while populating manifest attributes."
    Public Const DFM_050_ErrorPopulatingManifestPropertiesToAttributes As String = "DFM_050, Error while populating basic manifest attributes."
    Public Const DFM_051_ErrorSearchingAuditLog As String = "DFM_051, Error while Searching LANLAREL Audit Log."
    Public Const DFM_052_ErrorGettingPromptSettings As String = "DFM_052, Error while getting Prompt settings for LANLAREL server."
    Public Const DFM_053_ErrorGettingEntitiesLite As String = "DFM_053, Error while getting Entities from the LANLAREL server."
    Public Const DFM_054_ErrorGettingProductDetails As String = "DFM_054, Error while getting Project Details from the LANLAREL server."
    Public Const DFM_055_ErrorIncrementingProductAttribute As String = "DFM_055, Error while incrementing Project attribute on the LANLAREL server."
    Public Const DFM_056_ErrorAddingFileToDownloadQueue As String = "DFM_056, Error adding file to download queue."
    Public Const DFM_057_ErrorGettingAllChildLinks As String = "DFM_057, Error getting all child links."
    Public Const DFM_058_ErrorGettingAllParentLinks As String = "DFM_058, Error getting all parent links."
    Public Const DFM_059_ErrorGettingAllFolderContentLinks As String = "DFM_059, Error getting all folder content links."
    ''' <summary>
    ''' Same text as DFM_010 and DFM_088; the code prefix is the only difference in output.
    ''' </summary>
    Public Const DFM_060_ErrorGettingFolderContents As String = "DFM_060, Error while getting folder contents."
    Public Const DFM_061_ErrorUpdatingFolderStatus As String = "DFM_061, Error updating Status for folder."
    Public Const DFM_062_ErrorUpdatingFolderContentChangeStyle As String = "DFM_062, Error updating Content Change Style for folder."
    Public Const DFM_063_ErrorUpdatingFolderVersionControlType As String = "DFM_063, Error updating Version Control Type for folder."
    Public Const DFM_064_ErrorGettingRemoteFileHash As String = "DFM_064, Error getting remote file hash."
    Public Const DFM_065_ErrorGettingDefaultValueYesNo As String = "DFM_065, Error while getting default value."
    Public Const DFM_066_ErrorGettingDefaultValueString As String = "DFM_066, Error while getting default value."
    Public Const DFM_067_ErrorGettingLibraryID As String = "DFM_067, Error getting library ID."
    ''' <summary>
    ''' DFM_068 is for reading an index that was never loaded, DFM_071 for a version mismatch while
    ''' loading it, and DFM_076 for a general load failure, so each code covers a separate cause.
    ''' </summary>
    Public Const DFM_068_NoDesignIndexLoaded As String = "DFM_068, Error reading Design Index.  Index not loaded."
    Public Const DFM_069_ErrorGettingDatabaseVersion As String = "DFM_069, Error while getting database version."
    ''' <summary>
    ''' The name says saving, but the text reports an attempt to save a Design.XML for another
    ''' design type.
    ''' </summary>
    Public Const DFM_070_ErrorSavingDesignXML As String = "DFM_070, Can not save a Design.XML for another design type."
    Public Const DFM_071_ErrorLoadingDesignIndexXML As String = "DFM_071, Can not load DesignIndex.  Incompatible version detected."
    ''' <summary>
    ''' DFM_072 and DFM_109 have the same text about creating an extended Audit log entry.
    ''' </summary>
    Public Const DFM_072_ErrorCreatingAuditLogEntryExtended As String = "DFM_072, Error while creating extended Audit log entry."
    Public Const DFM_073_ErrorGettingItemWhereUsed As String = "DFM_073, Error while getting item where used."
    Public Const DFM_074_ErrorCreatingAccessLogEntry As String = "DFM_074, Error while creating access log entry."
    ''' <summary>
    ''' DFM_075 states a rule instead of a remote failure: the primary key of a collection item
    ''' cannot be changed.
    ''' </summary>
    Public Const DFM_075_CanNotUpdatePrimaryKey As String = "DFM_075, Can not update the primary key of a collection item."
    Public Const DFM_076_ErrorParsingDesignIndexXML As String = "DFM_076, Can not load DesignIndex."
    Public Const DFM_077_ErrorGettingEntity As String = "DFM_077, Error while getting Entity from the LANLAREL server."
    Public Const DFM_078_ErrorGettingFileIdFromComponentID As String = "DFM_078, Error getting File ID."
    Public Const DFM_079_ErrorGettingPortalList As String = "DFM_079, Error while getting portal list."
    Public Const DFM_080_ErrorGettingPortalDetails As String = "DFM_080, Error while getting Portal Details from the LANLAREL server."
    Public Const DFM_081_ErrorGettingLibraryIDandWebAppPath As String = "DFM_081, Error getting library ID and Web App Path."
    Public Const DFM_082_ErrorCreatingLink As String = "DFM_082, Error Creating Link."
    Public Const DFM_083_ErrorDeletingLink As String = "DFM_083, Error Deleting Link."
    Public Const DFM_084_ErrorDeletingChildLinks As String = "DFM_084, Error Deleting Child Links."
    Public Const DFM_085_ErrorDeletingParentLinks As String = "DFM_085, Error Deleting Parent Links."
    ''' <summary>
    ''' DFM_092 and DFM_093 name LANLAREL in their text, which separates them from the DORVODOR
    ''' exception-log message DFM_091 just above.
    ''' </summary>
    Public Const DFM_086_ErrorGettingProductListForPortal As String = "DFM_086, Error while getting project list for Portal."
    ''' <summary>
    ''' DFM_087 uses the same "Incompatible version detected." wording as DFM_071 but names DFM
    ''' Settings instead of DesignIndex.
    ''' </summary>
    Public Const DFM_087_ErrorLoadingSettingsXML As String = "DFM_087, Can not load DFM Settings.  Incompatible version detected."
    Public Const DFM_088_ErrorGettingFolderContents As String = "DFM_088, Error while getting folder contents."
    Public Const DFM_089_ErrorGettingFolderItem3Shell As String = "DFM_089, Error while building shell folder item."
    Public Const DFM_090_ErrorGettingDORVODORAuditLogEntries As String = "DFM_090, Error while getting audit log entries."
    Public Const DFM_091_ErrorGettingDORVODORExceptionLogEntries As String = "DFM_091, Error while getting exception log entries."
    Public Const DFM_092_ErrorGettingLANLARELExceptionLogEntries As String = "DFM_092, Error while getting exception log entries from LANLAREL."
    Public Const DFM_093_ErrorGettingLANLARELExceptionLogDetails As String = "DFM_093, Error while getting exception log details from LANLAREL."
    ''' <summary>
    ''' Duplicate wording of DFM_021; the prefix decides which one appears.
    ''' </summary>
    Public Const DFM_094_ErrorAddingFilesToDownloadQueue As String = "DFM_094, Error adding files to download queue."
    Public Const DFM_095_ErrorGettingDORVODORReportEntries As String = "DFM_095, Error while getting report entries."
    Public Const DFM_096_ErrorGettingCompanyList As String = "DFM_096, Error while getting company list."
    Public Const DFM_097_ErrorGettingOwnerList As String = "DFM_097, Error while getting owner list."
    Public Const DFM_098_ErrorGettingCompanyPermissions As String = "DFM_098, Error while getting company permissions.  Check user account, access permissions, and error details."
    Public Const DFM_099_ErrorGettingOwnerPermissions As String = "DFM_099, Error while getting owner permissions.  Check user account, access permissions, and error details."
    Public Const DFM_100_ErrorGettingEntityFolderID As String = "DFM_100, Error while getting Entity Folder ID from the LANLAREL server."
    Public Const DFM_101_ErrorCheckingClientPermission As String = "DFM_101, Error while checking the client permissions."
    ''' <summary>
    ''' DFM_101, DFM_102 and DFM_108 all concern permission checks and differ in whether client,
    ''' server or both are named.
    ''' </summary>
    Public Const DFM_102_ErrorCheckingPermissions As String = "DFM_102, Error while checking permissions."
    Public Const DFM_103_ErrorCheckingServerLicenseType As String = "DFM_103, Error while checking server license type."
    Public Const DFM_104_ErrorResequencingFolders As String = "DFM_104, Error while resequencing folders."
    Public Const DFM_105_ErrorGettingChildFolders As String = "DFM_105, Error while getting child folders."
    Public Const DFM_106_ErrorGettingLANLARELEnhancedAuditLog As String = "DFM_106, Error while getting Audit Log from LANLAREL."
    Public Const DFM_107_ErrorGettingLANLARELAccessLogEntries As String = "DFM_107, Error while getting Access log entries from LANLAREL."
    Public Const DFM_108_ErrorCheckingClientAndServerPermission As String = "DFM_108, Error while checking the client and server permissions."
    ''' <summary>
    ''' Same text as DFM_072.
    ''' </summary>
    Public Const DFM_109_ErrorCreatingAuditLogEntryExtended As String = "DFM_109, Error while creating extended Audit log entry."
    ''' <summary>
    ''' Same text as DFM_090; DFM_095 just above covers report entries from the same family.
    ''' </summary>
    Public Const DFM_110_ErrorGettingDORVODORAuditLogEntries As String = "DFM_110, Error while getting audit log entries."
    ''' <summary>
    ''' DFM_111 is the highest code, so the first free code for a new message is DFM_112, and its
    ''' constant name should carry the same number as its text prefix.
    ''' </summary>
    Public Const DFM_111_ErrorGettingRemoteProcessInformation As String = "DFM_111, Error while getting remote process information."
End Class
