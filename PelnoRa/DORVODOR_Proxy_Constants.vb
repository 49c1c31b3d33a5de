''' <summary>
''' Holds the string and integer constants that the rest of the program uses as attribute keys,
''' default-setting names and their allowed values, log labels, status, scope and folder-type codes,
''' license texts, and filter and report identifiers. The class has only Const members, so it needs
''' no instance and no call order. Each value is compiled into the code that references it, so
''' changing a value here means rebuilding every caller. A Default_Name constant selects a setting,
''' and the Default_Value constants named after it give the texts defined for that setting. Many
''' texts repeat across groups, such as YES, NO, None, Owner and Project, so a value alone does not
''' show which constant produced it.
''' </summary>
Public Class DORVODOR_Proxy_Constants

    '***************************************************************************************************
    'Constants
    '   Attribute
    '      Component
    Public Const Component_Attrib_ParentFormatID As String = "SYS_ATTR112"
    ''' <summary>
    ''' Component attribute keys, from ParentFormatID just above through ClientFileSize, run from
    ''' SYS_ATTR112 to SYS_ATTR119 in declaration order. The SYS_ATTR numbers in this class are not
    ''' grouped by object: format keys sit at 100 to 111, 120 to 122, 172 and 202. A numeric range
    ''' therefore cannot tell which group a key belongs to.
    ''' </summary>
    Public Const Component_Attrib_ParentItemID As String = "SYS_ATTR113"
    ''' <summary>
    ''' The xRef keys follow the order ProductID, ItemID, FormatID (114, 115, 116). The Parent keys
    ''' above follow the order FormatID then ItemID (112, 113).
    ''' </summary>
    Public Const Component_Attrib_xRefProductID As String = "SYS_ATTR114"
    Public Const Component_Attrib_xRefItemID As String = "SYS_ATTR115"
    Public Const Component_Attrib_xRefFormatID As String = "SYS_ATTR116"
    ''' <summary>
    ''' ClientFileName, ClientFileHash and ClientFileSize (117 to 119) follow the same Name, Hash,
    ''' Size order as the DFM_ATTR001 to DFM_ATTR003 keys below. Every key text in this class
    ''' appears only once.
    ''' </summary>
    Public Const Component_Attrib_ClientFileName As String = "SYS_ATTR117"
    Public Const Component_Attrib_ClientFileHash As String = "SYS_ATTR118"
    Public Const Component_Attrib_ClientFileSize As String = "SYS_ATTR119"
    '      DFM Specific - Component
    Public Const Component_Attrib_DFM_File_Name As String = "DFM_ATTR001"
    ''' <summary>
    ''' The DFM-specific keys use their own DFM_ATTR prefix with zero-padded three-digit numbers,
    ''' unlike the unpadded SYS_ATTR numbers. Because the prefixes differ, a DFM_ATTR key never
    ''' equals a SYS_ATTR key, even where the digits match.
    ''' </summary>
    Public Const Component_Attrib_DFM_File_Hash As String = "DFM_ATTR002"
    Public Const Component_Attrib_DFM_File_Size As String = "DFM_ATTR003"
    '      Format
    Public Const Format_Attrib_TransactionUser As String = "SYS_ATTR100"
    ''' <summary>
    ''' Format attribute keys start at SYS_ATTR100, below the component block declared above them,
    ''' so the SYS_ATTR numbers do not follow the order in which the groups are declared.
    ''' </summary>
    Public Const Format_Attrib_TransactionDate As String = "SYS_ATTR101"
    Public Const Format_Attrib_DORVODORServer As String = "SYS_ATTR102"
    Public Const Format_Attrib_DesignContact As String = "SYS_ATTR103"
    Public Const Format_Attrib_EstimatedCompletionDate As String = "SYS_ATTR104"
    Public Const Format_Attrib_RevisedBy As String = "SYS_ATTR105"
    Public Const Format_Attrib_RevisedDate As String = "SYS_ATTR106"
    Public Const Format_Attrib_ApprovedBy As String = "SYS_ATTR107"
    Public Const Format_Attrib_ApprovedDate As String = "SYS_ATTR108"
    Public Const Format_Attrib_DesignApplication As String = "SYS_ATTR109"
    Public Const Format_Attrib_DesignComments As String = "SYS_ATTR110"
    Public Const Format_Attrib_ApplicationComments As String = "SYS_ATTR111"
    ''' <summary>
    ''' Format keys resume at SYS_ATTR120, after the component keys at 112 to 119. A test such as a
    ''' number between 100 and 111 therefore finds only part of the format attributes.
    ''' </summary>
    Public Const Format_Attrib_DesignVersion As String = "SYS_ATTR120"
    Public Const Format_Attrib_DesignSource As String = "SYS_ATTR121"
    Public Const Format_Attrib_DesignType As String = "SYS_ATTR122"
    ''' <summary>
    ''' DesignFileName is SYS_ATTR172 and its hash key is SYS_ATTR202, thirty apart. Look the two
    ''' keys up by their constants; neither can be worked out from the other.
    ''' </summary>
    Public Const Format_Attrib_DesignFileName As String = "SYS_ATTR172"
    Public Const Format_Attrib_DesignFileNameHash As String = "SYS_ATTR202"
    '      Markup
    Public Const Markup_Attrib_LastEditDate As String = "SYS_ATTR173"
    ''' <summary>
    ''' Markup keys take SYS_ATTR173 to SYS_ATTR175. They come directly after DesignFileName at 172
    ''' and before the RFI block, which begins at 176.
    ''' </summary>
    Public Const Markup_Attrib_MarkupApplication As String = "SYS_ATTR174"
    Public Const Markup_Attrib_OriginalFilename As String = "SYS_ATTR175"
    '      RFI
    Public Const RFI_Attrib_DateRequired As String = "SYS_ATTR176"
    ''' <summary>
    ''' RFI keys are contiguous from SYS_ATTR176 (DateRequired, just above) to SYS_ATTR200
    ''' (IsOfficial). That makes twenty-five keys, declared in numeric order.
    ''' </summary>
    Public Const RFI_Attrib_AnswerEntityID As String = "SYS_ATTR177"
    Public Const RFI_Attrib_CoRespondent As String = "SYS_ATTR178"
    Public Const RFI_Attrib_AuthorRFINumber As String = "SYS_ATTR179"
    Public Const RFI_Attrib_AuthorCompany As String = "SYS_ATTR180"
    Public Const RFI_Attrib_DateCreated As String = "SYS_ATTR181"
    Public Const RFI_Attrib_IsClosed As String = "SYS_ATTR182"
    Public Const RFI_Attrib_LastModified As String = "SYS_ATTR183"
    Public Const RFI_Attrib_AuthorDisplayName As String = "SYS_ATTR184"
    ''' <summary>
    ''' RFI_Attrib_Number (185) and RFI_Attrib_AuthorRFINumber (179) are separate keys with
    ''' different texts, so a value stored under one is not found under the other.
    ''' </summary>
    Public Const RFI_Attrib_Number As String = "SYS_ATTR185"
    Public Const RFI_Attrib_AnswerCompany As String = "SYS_ATTR186"
    Public Const RFI_Attrib_Importance As String = "SYS_ATTR187"
    Public Const RFI_Attrib_Question As String = "SYS_ATTR188"
    Public Const RFI_Attrib_Category As String = "SYS_ATTR189"
    Public Const RFI_Attrib_Discipline As String = "SYS_ATTR190"
    Public Const RFI_Attrib_Comments As String = "SYS_ATTR191"
    Public Const RFI_Attrib_AnswerDisplayName As String = "SYS_ATTR192"
    ''' <summary>
    ''' The author and the answer each have an entity ID, company and display name key: 193, 180 and
    ''' 184 for the author, and 177, 186 and 192 for the answer. Their declarations are interleaved
    ''' rather than grouped side by side.
    ''' </summary>
    Public Const RFI_Attrib_AuthorEntityID As String = "SYS_ATTR193"
    Public Const RFI_Attrib_SpecSection As String = "SYS_ATTR194"
    Public Const RFI_Attrib_Answer As String = "SYS_ATTR195"
    Public Const RFI_Attrib_DateResponded As String = "SYS_ATTR196"
    Public Const RFI_Attrib_Subject As String = "SYS_ATTR197"
    Public Const RFI_Attrib_Suggestion As String = "SYS_ATTR198"
    Public Const RFI_Attrib_Sketches As String = "SYS_ATTR199"
    Public Const RFI_Attrib_IsOfficial As String = "SYS_ATTR200"
    '   Default
    '      Application
    Public Const Default_Application_AutoCAD As String = "DFM_AUTOCAD"
    ''' <summary>
    ''' Application identifiers carry a DFM_ prefix and are upper case with underscores. They are
    ''' not the same strings as the Log_Application labels further down, which use spaces and mixed
    ''' case, so one set cannot stand in for the other.
    ''' </summary>
    Public Const Default_Application_AutoCAD_Publish As String = "DFM_AUTOCAD_PUBLISH"
    Public Const Default_Application_AutoCAD_ShareDesign As String = "DFM_AUTOCAD_SHAREDESIGN"
    Public Const Default_Application_FileSharing As String = "DFM_FILESHARING"
    Public Const Default_Application_GatewayProcessor As String = "DFM_GATEWAYPROCESSOR"
    Public Const Default_Application_GatewayAdministrator As String = "DFM_GATEWAYADMINISTRATOR"
    '      Folder Type
    Public Const Default_Scope_Library As String = "Library"
    ''' <summary>
    ''' Scope texts are mixed case. For Library, Company, Owner and Folder they equal, character for
    ''' character, the Log_ObjectType and LANLAREL_Link_Object_Type texts, so a value from any of
    ''' these groups compares equal to the matching value in the others.
    ''' </summary>
    Public Const Default_Scope_Company As String = "Company"
    Public Const Default_Scope_Owner As String = "Owner"
    ''' <summary>
    ''' The value is "Project" although the member says Product. It matches
    ''' Log_ObjectType_Project and LANLAREL_Link_Object_Type_Product, and comparisons use the value,
    ''' not the name.
    ''' </summary>
    Public Const Default_Scope_Product As String = "Project"
    ''' <summary>
    ''' Folder closes the string scopes. The integer ItemType_Scope constants further down have no
    ''' Folder or Project entry but add System, so string and integer scopes do not map one to one.
    ''' </summary>
    Public Const Default_Scope_Folder As String = "Folder"
    '      Name
    Public Const Default_Name_AllowAllItemVersions As String = "ALLOWALLITEMVERSIONS"
    ''' <summary>
    ''' Default names are upper-case keys without spaces. Only the CMENU_ names and the gateway
    ''' price prefixes contain underscores.
    ''' </summary>
    Public Const Default_Name_AllowCheckOut As String = "ALLOWCHECKOUT"
    Public Const Default_Name_AllowFolderCreate As String = "ALLOWFOLDERCREATE"
    Public Const Default_Name_AllowFolderDelete As String = "ALLOWFOLDERDELETE"
    Public Const Default_Name_AllowFolderEdit As String = "ALLOWFOLDEREDIT"
    Public Const Default_Name_AllowFolderRename As String = "ALLOWFOLDERRENAME"
    Public Const Default_Name_AllowGet As String = "ALLOWGET"
    ''' <summary>
    ''' The three Get format settings share the ALLOWGET start with the general ALLOWGET name. A
    ''' prefix match on ALLOWGET therefore also matches ALLOWGETNONDESIGNFORMATS,
    ''' ALLOWGETDESIGNFORMATS and ALLOWGETPRINTFORMATS.
    ''' </summary>
    Public Const Default_Name_AllowGetNonDesignFormats As String = "ALLOWGETNONDESIGNFORMATS"
    Public Const Default_Name_AllowGetDesignFormats As String = "ALLOWGETDESIGNFORMATS"
    Public Const Default_Name_AllowGetPrintFormats As String = "ALLOWGETPRINTFORMATS"
    Public Const Default_Name_AllowItemCopy As String = "ALLOWITEMCOPY"
    Public Const Default_Name_AllowItemRemove As String = "ALLOWITEMREMOVE"
    Public Const Default_Name_AllowItemRevise As String = "ALLOWITEMREVISE"
    Public Const Default_Name_AllowMarkUp As String = "ALLOWMARKUP"
    Public Const Default_Name_AllowStatusChange As String = "ALLOWSTATUSCHANGE"
    Public Const Default_Name_AllowUploadByExtension As String = "ALLOWUPLOADBYEXTENSION"
    Public Const Default_Name_BlockUploadByExtension As String = "BLOCKUPLOADBYEXTENSION"
    Public Const Default_Name_DocumentType As String = "DOCUMENTTYPE"
    Public Const Default_Name_DoubleClickAction As String = "DOUBLECLICKACTION"
    Public Const Default_Name_EnterAttributes As String = "ENTERATTRIBUTES"
    ''' <summary>
    ''' The stored text REMEMBERATTRIBUTES is shorter than the member name, so searching stored
    ''' settings for the member name finds nothing. Use this constant to get the text.
    ''' </summary>
    Public Const Default_Name_RememberPreviousAttributeValues As String = "REMEMBERATTRIBUTES"
    Public Const Default_Name_RFIFolderName As String = "RFIFOLDERNAME"
    Public Const Default_Name_Status As String = "STATUS"
    Public Const Default_Name_SupportAllStatusOptions As String = "SUPPORTALLSTATUSOPTIONS"
    Public Const Default_Name_UseApplicationDefaultsFrom As String = "USEAPPLICATIONDEFAULTSFROM"
    ''' <summary>
    ''' Likewise, the text USEPREVIOUSATTRIBUTES drops the DocType part of the member name.
    ''' </summary>
    Public Const Default_Name_UseDocTypeAndAttributesFromPreviousVersion As String = "USEPREVIOUSATTRIBUTES"
    '      Value
    Public Const Default_Value_AllowAllItemVersions_Yes As String = "YES"
    ''' <summary>
    ''' The permission settings take the same three texts: YES, NO or BYROLE. The per-setting
    ''' constants are equal strings, so Default_Value_AllowCheckOut_Yes = Default_Value_AllowGet_Yes
    ''' is True. A stored value alone does not reveal which setting it came from.
    ''' </summary>
    Public Const Default_Value_AllowAllItemVersions_No As String = "NO"
    ''' <summary>
    ''' BYROLE is a third state beside YES and NO. A test that checks only for YES treats BYROLE
    ''' like NO, and a test that checks only for NO treats it like YES.
    ''' </summary>
    Public Const Default_Value_AllowAllItemVersions_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowCheckOut_Yes As String = "YES"
    Public Const Default_Value_AllowCheckOut_No As String = "NO"
    Public Const Default_Value_AllowCheckOut_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowFolderCreate_Yes As String = "YES"
    Public Const Default_Value_AllowFolderCreate_No As String = "NO"
    Public Const Default_Value_AllowFolderCreate_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowFolderDelete_Yes As String = "YES"
    Public Const Default_Value_AllowFolderDelete_No As String = "NO"
    Public Const Default_Value_AllowFolderDelete_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowFolderEdit_Yes As String = "YES"
    Public Const Default_Value_AllowFolderEdit_No As String = "NO"
    Public Const Default_Value_AllowFolderEdit_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowFolderRename_Yes As String = "YES"
    Public Const Default_Value_AllowFolderRename_No As String = "NO"
    Public Const Default_Value_AllowFolderRename_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowGet_Yes As String = "YES"
    Public Const Default_Value_AllowGet_No As String = "NO"
    Public Const Default_Value_AllowGet_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowGetNonDesignFormats_Yes As String = "YES"
    Public Const Default_Value_AllowGetNonDesignFormats_No As String = "NO"
    Public Const Default_Value_AllowGetNonDesignFormats_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowGetDesignFormats_Yes As String = "YES"
    Public Const Default_Value_AllowGetDesignFormats_No As String = "NO"
    Public Const Default_Value_AllowGetDesignFormats_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowGetPrintFormats_Yes As String = "YES"
    Public Const Default_Value_AllowGetPrintFormats_No As String = "NO"
    Public Const Default_Value_AllowGetPrintFormats_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowItemCopy_Yes As String = "YES"
    Public Const Default_Value_AllowItemCopy_No As String = "NO"
    Public Const Default_Value_AllowItemCopy_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowItemRemove_Yes As String = "YES"
    Public Const Default_Value_AllowItemRemove_No As String = "NO"
    Public Const Default_Value_AllowItemRemove_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowItemRevise_Yes As String = "YES"
    Public Const Default_Value_AllowItemRevise_No As String = "NO"
    Public Const Default_Value_AllowItemRevise_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowMarkUp_Yes As String = "YES"
    Public Const Default_Value_AllowMarkUp_No As String = "NO"
    Public Const Default_Value_AllowMarkUp_ByRole As String = "BYROLE"
    Public Const Default_Value_AllowStatusChange_Yes As String = "YES"
    Public Const Default_Value_AllowStatusChange_No As String = "NO"
    Public Const Default_Value_AllowStatusChange_ByRole As String = "BYROLE"
    'Special system default documenttype values used in a query of the GetDefault method
    Public Const Default_Value_DocumentType_List As String = "USEDOCUMENTTYPELIST"
    ''' <summary>
    ''' The prefix equals Default_Name_DocumentType followed by an underscore, so appending a suffix
    ''' gives names such as DOCUMENTTYPE_ plus A, which is DOCUMENTTYPE_A. DOCUMENTTYPE is itself
    ''' the start of every such name, so a StartsWith test on the plain name also matches these
    ''' entries.
    ''' </summary>
    Public Const Default_Value_DocumentType_List_Prefix As String = "DOCUMENTTYPE_"
    ''' <summary>
    ''' The double-click values EDIT, EXTRACT, GET, OPEN and VIEW share their verbs with the CMENU_
    ''' names below. A name such as CMENU_EDIT never equals the value EDIT, though.
    ''' </summary>
    Public Const Default_Value_DoubleClickAction_Edit As String = "EDIT"
    Public Const Default_Value_DoubleClickAction_Extract As String = "EXTRACT"
    Public Const Default_Value_DoubleClickAction_Get As String = "GET"
    Public Const Default_Value_DoubleClickAction_Open As String = "OPEN"
    Public Const Default_Value_DoubleClickAction_View As String = "VIEW"
    Public Const Default_Value_EnterAttributes_Always As String = "ALWAYS"
    Public Const Default_Value_EnterAttributes_Never As String = "NEVER"
    ''' <summary>
    ''' The Prompt member's text is WHENREQUIRED, not PROMPT. It therefore does not equal
    ''' Default_Value_Status_Prompt or Default_Value_RFIFolderName_Prompt, which both hold PROMPT.
    ''' </summary>
    Public Const Default_Value_EnterAttributes_Prompt As String = "WHENREQUIRED"
    Public Const Default_Value_RememberPreviousAttributeValues_Yes As String = "YES"
    Public Const Default_Value_RememberPreviousAttributeValues_No As String = "NO"
    Public Const Default_Value_RememberPreviousAttributeValues_ByRole As String = "BYROLE"
    Public Const Default_Value_RFIFolderName_Prompt As String = "PROMPT"
    ''' <summary>
    ''' These status values are upper case ("ACTIVE"), while LANLAREL_Status and
    ''' Manifest_Default_Status use mixed case ("Active"). The VB = operator compares
    ''' case-sensitively under the default Option Compare Binary, so "ACTIVE" = "Active" is
    ''' False. Use a case-insensitive comparison when mixing the sets.
    ''' </summary>
    Public Const Default_Value_Status_Active As String = "ACTIVE"
    ''' <summary>
    ''' The string statuses here are Active, Deleted, Draft, InActive and Prompt. The integer
    ''' ItemType_Status constants give Draft 1, Active 2, InActive 4 and Deleted 8, and Prompt has
    ''' no integer counterpart.
    ''' </summary>
    Public Const Default_Value_Status_Deleted As String = "DELETED"
    Public Const Default_Value_Status_Draft As String = "DRAFT"
    Public Const Default_Value_Status_InActive As String = "INACTIVE"
    Public Const Default_Value_Status_Prompt As String = "PROMPT"
    Public Const Default_Value_SupportAllStatusOptions_Yes As String = "YES"
    Public Const Default_Value_SupportAllStatusOptions_No As String = "NO"
    Public Const Default_Value_SupportAllStatusOptions_ByRole As String = "BYROLE"
    Public Const Default_Value_UseDocTypeAndAttributesFromPreviousVersion_Yes As String = "YES"
    Public Const Default_Value_UseDocTypeAndAttributesFromPreviousVersion_No As String = "NO"
    Public Const Default_Value_UseDocTypeAndAttributesFromPreviousVersion_ByRole As String = "BYROLE"
    '      Name
    Public Const Default_Name_AutoExpandFolders As String = "AUTOEXPANDFOLDERS"
    ''' <summary>
    ''' AUTOEXPANDFOLDERS and SHOWALLDOCUMENTS take only YES or NO; no BYROLE value is declared for
    ''' them.
    ''' </summary>
    Public Const Default_Name_ShowAllDocuments As String = "SHOWALLDOCUMENTS"
    '      Name
    Public Const Default_Name_cMenuCheckOut As String = "CMENU_CHECKOUT"
    ''' <summary>
    ''' Context-menu names start with CMENU_, and each takes only the YES or NO values declared
    ''' below.
    ''' </summary>
    Public Const Default_Name_cMenuEdit As String = "CMENU_EDIT"
    Public Const Default_Name_cMenuExtract As String = "CMENU_EXTRACT"
    Public Const Default_Name_cMenuGet As String = "CMENU_GET"
    Public Const Default_Name_cMenuOpen As String = "CMENU_OPEN"
    Public Const Default_Name_cMenuRevise As String = "CMENU_REVISE"
    Public Const Default_Name_cMenuSubmit As String = "CMENU_SUBMIT"
    ''' <summary>
    ''' CMENU_UNDOCHECKOUT contains CHECKOUT, so a Contains test for CHECKOUT matches both it and
    ''' CMENU_CHECKOUT. Compare whole names.
    ''' </summary>
    Public Const Default_Name_cMenuUndoCheckOut As String = "CMENU_UNDOCHECKOUT"
    Public Const Default_Name_cMenuView As String = "CMENU_VIEW"
    '      Value
    Public Const Default_Value_AutoExpandFolders_No As String = "NO"
    Public Const Default_Value_AutoExpandFolders_Yes As String = "YES"
    Public Const Default_Value_ShowAllDocuments_No As String = "NO"
    Public Const Default_Value_ShowAllDocuments_Yes As String = "YES"
    '      Value
    Public Const Default_Value_cMenuCheckOut_No As String = "NO"
    ''' <summary>
    ''' Each cMenu Yes and No constant is the bare YES or NO text, identical to the permission
    ''' values above.
    ''' </summary>
    Public Const Default_Value_cMenuCheckOut_Yes As String = "YES"
    Public Const Default_Value_cMenuEdit_No As String = "NO"
    Public Const Default_Value_cMenuEdit_Yes As String = "YES"
    Public Const Default_Value_cMenuExtract_No As String = "NO"
    Public Const Default_Value_cMenuExtract_Yes As String = "YES"
    Public Const Default_Value_cMenuGet_No As String = "NO"
    Public Const Default_Value_cMenuGet_Yes As String = "YES"
    Public Const Default_Value_cMenuOpen_No As String = "NO"
    Public Const Default_Value_cMenuOpen_Yes As String = "YES"
    Public Const Default_Value_cMenuRevise_No As String = "NO"
    Public Const Default_Value_cMenuRevise_Yes As String = "YES"
    Public Const Default_Value_cMenuSubmit_No As String = "NO"
    Public Const Default_Value_cMenuSubmit_Yes As String = "YES"
    Public Const Default_Value_cMenuUndoCheckOut_No As String = "NO"
    Public Const Default_Value_cMenuUndoCheckOut_Yes As String = "YES"
    Public Const Default_Value_cMenuView_No As String = "NO"
    Public Const Default_Value_cMenuView_Yes As String = "YES"
    '      Gateway
    '         Name
    Public Const Default_Name_GatewayProcessor_KeepCache As String = "KEEPCACHE"
    ''' <summary>
    ''' Gateway processor names sit in the same flat set of upper-case names as the other defaults.
    ''' None of their texts contains GATEWAY, so the text alone does not show that a name belongs to
    ''' the processor.
    ''' </summary>
    Public Const Default_Name_GatewayProcessor_KeepBundles As String = "KEEPBUNDLES"
    Public Const Default_Name_GatewayProcessor_BlockElectronicByExtension As String = "BLOCKELECTRONICBYEXTENSION"
    Public Const Default_Name_GatewayProcessor_BlockOrderableByExtension As String = "BLOCKORDERABLEBYEXTENSION"
    Public Const Default_Name_GatewayProcessor_BlockPrintableByExtension As String = "BLOCKPRINTABLEBYEXTENSION"
    Public Const Default_Name_GatewayProcessor_BlockViewableByExtension As String = "BLOCKVIEWABLEBYEXTENSION"
    Public Const Default_Name_GatewayProcessor_CreateElectronic As String = "CREATEELECTRONIC"
    Public Const Default_Name_GatewayProcessor_CreatePrintableHalfsize As String = "CREATEPRINTABLEHALFSIZE"
    Public Const Default_Name_GatewayProcessor_OriginalImageRotation As String = "ORIGINALIMAGEROTATION"
    ''' <summary>
    ''' The price names end in an underscore and act as prefixes. Each Methodology name pairs with a
    ''' Price name for the same size and class, giving six pairs: Full Engineering, Full Instant,
    ''' Full Office, Half Engineering, Half Office and Electronic. Half has no Instant pair.
    ''' </summary>
    Public Const Default_Name_GatewayProcessor_Price_Full_Engineering_Methodology As String = "PRICEFULLENGMETHOD_"
    Public Const Default_Name_GatewayProcessor_Price_Full_Engineering_Price As String = "PRICEFULLENGPRICE_"
    Public Const Default_Name_GatewayProcessor_Price_Full_Instant_Methodology As String = "PRICEFULLINSTANTMETHOD_"
    Public Const Default_Name_GatewayProcessor_Price_Full_Instant_Price As String = "PRICEFULLINSTANTPRICE_"
    Public Const Default_Name_GatewayProcessor_Price_Full_Office_Methodology As String = "PRICEFULLOFFICEMETHOD_"
    Public Const Default_Name_GatewayProcessor_Price_Full_Office_Price As String = "PRICEFULLOFFICEPRICE_"
    Public Const Default_Name_GatewayProcessor_Price_Half_Engineering_Methodology As String = "PRICEHALFENGMETHOD_"
    Public Const Default_Name_GatewayProcessor_Price_Half_Engineering_Price As String = "PRICEHALFENGPRICE_"
    Public Const Default_Name_GatewayProcessor_Price_Half_Office_Methodology As String = "PRICEHALFOFFICEMETHOD_"
    Public Const Default_Name_GatewayProcessor_Price_Half_Office_Price As String = "PRICEHALFOFFICEPRICE_"
    Public Const Default_Name_GatewayProcessor_Price_Electronic_Methodology As String = "PRICEELECTRONICMETHOD_"
    Public Const Default_Name_GatewayProcessor_Price_Electronic_Price As String = "PRICEELECTRONICPRICE_"
    ''' <summary>
    ''' USEELECTRONICFORVIEWABLEPDF and USEELECTRONICFORVIEWABLERASTER share one value set, the
    ''' UseElectronicForViewable Yes and No constants. The printable name has only the ALL value.
    ''' </summary>
    Public Const Default_Name_GatewayProcessor_UseElectronicForViewablePDF As String = "USEELECTRONICFORVIEWABLEPDF"
    Public Const Default_Name_GatewayProcessor_TakeOffResolution As String = "TAKEOFFRESOLUTION"
    Public Const Default_Name_GatewayProcessor_UseElectronicForViewableRaster As String = "USEELECTRONICFORVIEWABLERASTER"
    Public Const Default_Name_GatewayProcessor_UseElectronicForPrintable As String = "USEELECTRONICFORPRINTABLE"
    Public Const Default_Name_GatewayProcessor_UpdatePreviousVersionStatus As String = "UPDATEPREVIOUSVERSIONSTATUS"
    Public Const Default_Name_GatewayProcessor_ViewableDownSamplePDFSource As String = "VIEWABLEDOWNSAMPLEPDFSOURCE"
    Public Const Default_Name_GatewayProcessor_ViewableResolution As String = "VIEWABLERESOLUTION"
    Public Const Default_Name_GatewayProcessor_ViewableMaxSize As String = "VIEWABLEMAXSIZE"
    Public Const Default_Name_GatewayProcessor_ViewableRotation As String = "VIEWABLEROTATION"
    Public Const Default_Name_GatewayProcessor_Viewable_PDF_AllowCopy As String = "VIEWABLEPDFALLOWCOPY"
    Public Const Default_Name_GatewayProcessor_Viewable_PDF_AllowEdit As String = "VIEWABLEPDFALLOWEDIT"
    ''' <summary>
    ''' The stored text drops Local and reads VIEWABLEPDFALLOWPRINT. That text is also the start of
    ''' VIEWABLEPDFALLOWPRINTHIGHRESOLUTION on the next line, so a prefix match on the print name
    ''' also matches the high-resolution name.
    ''' </summary>
    Public Const Default_Name_GatewayProcessor_Viewable_PDF_AllowLocalPrint As String = "VIEWABLEPDFALLOWPRINT"
    Public Const Default_Name_GatewayProcessor_Viewable_PDF_AllowLocalPrintHighResolution As String = "VIEWABLEPDFALLOWPRINTHIGHRESOLUTION"
    ''' <summary>
    ''' This text also drops Local and reads VIEWABLEPDFALLOWSAVE.
    ''' </summary>
    Public Const Default_Name_GatewayProcessor_Viewable_PDF_AllowLocalSave As String = "VIEWABLEPDFALLOWSAVE"
    ''' <summary>
    ''' AllowEdit and AllowModify are separate names with separate texts, VIEWABLEPDFALLOWEDIT and
    ''' VIEWABLEPDFALLOWMODIFY. Setting one leaves the other untouched.
    ''' </summary>
    Public Const Default_Name_GatewayProcessor_Viewable_PDF_AllowModify As String = "VIEWABLEPDFALLOWMODIFY"
    Public Const Default_Name_GatewayProcessor_Viewable_PDF_AllowWebFastView As String = "VIEWABLEPDFALLOWWEBFASTVIEW"
    Public Const Default_Name_GatewayProcessor_ViewCompanionIniPath As String = "VIEWCOMPANIONINIPATH"
    Public Const Default_Name_GatewayProcessor_ViewCompanionSupressTiffPrintable As String = "VIEWCOMPANIONSUPRESSTIFFPRINTABLE"
    '         Value
    Public Const Default_Value_GatewayProcessor_KeepCache_Yes As String = "YES"
    ''' <summary>
    ''' Gateway yes/no values are the same YES and NO texts as the permission values above, so they
    ''' compare equal across groups.
    ''' </summary>
    Public Const Default_Value_GatewayProcessor_KeepCache_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_KeepBundles_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_KeepBundles_No As String = "NO"
    ''' <summary>
    ''' Each of the four Block...ByExtension names has only an ALL value constant. ALL is the same
    ''' text for all four and for UseElectronicForPrintable.
    ''' </summary>
    Public Const Default_Value_GatewayProcessor_BlockElectronicByExtension_All As String = "ALL"
    Public Const Default_Value_GatewayProcessor_BlockOrderableByExtension_All As String = "ALL"
    Public Const Default_Value_GatewayProcessor_BlockPrintableByExtension_All As String = "ALL"
    Public Const Default_Value_GatewayProcessor_BlockViewableByExtension_All As String = "ALL"
    Public Const Default_Value_GatewayProcessor_CreateElectronic_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_CreateElectronic_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_CreatePrintableHalfsize_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_CreatePrintableHalfsize_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_DeletePreviousVersion_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_DeletePreviousVersion_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_DeletePreviousVersion_ByRole As String = "BYROLE"
    ''' <summary>
    ''' Original and viewable rotation use the same five texts: AUTO, NONE, CW90, CCW90 and 180.
    ''' CW90 is a substring of CCW90, so test with equality, not Contains. 180 is text, not a
    ''' number.
    ''' </summary>
    Public Const Default_Value_GatewayProcessor_OriginalImageRotation_Auto As String = "AUTO"
    Public Const Default_Value_GatewayProcessor_OriginalImageRotation_None As String = "NONE"
    Public Const Default_Value_GatewayProcessor_OriginalImageRotation_cw90 As String = "CW90"
    Public Const Default_Value_GatewayProcessor_OriginalImageRotation_ccw90 As String = "CCW90"
    Public Const Default_Value_GatewayProcessor_OriginalImageRotation_180 As String = "180"
    ''' <summary>
    ''' The methodology values PAGE, IN, FT and FIXED are identical for every full and half print
    ''' class. The electronic methodology instead offers PAGE, KB and FIXED, with no IN or FT.
    ''' </summary>
    Public Const Default_Value_GatewayProcessor_Price_Full_Engineering_Methodology_PerPage As String = "PAGE"
    Public Const Default_Value_GatewayProcessor_Price_Full_Engineering_Methodology_PerIn As String = "IN"
    Public Const Default_Value_GatewayProcessor_Price_Full_Engineering_Methodology_PerFt As String = "FT"
    Public Const Default_Value_GatewayProcessor_Price_Full_Engineering_Methodology_Fixed As String = "FIXED"
    Public Const Default_Value_GatewayProcessor_Price_Full_Instant_Methodology_PerPage As String = "PAGE"
    Public Const Default_Value_GatewayProcessor_Price_Full_Instant_Methodology_PerIn As String = "IN"
    Public Const Default_Value_GatewayProcessor_Price_Full_Instant_Methodology_PerFt As String = "FT"
    Public Const Default_Value_GatewayProcessor_Price_Full_Instant_Methodology_Fixed As String = "FIXED"
    Public Const Default_Value_GatewayProcessor_Price_Full_Office_Methodology_PerPage As String = "PAGE"
    Public Const Default_Value_GatewayProcessor_Price_Full_Office_Methodology_PerIn As String = "IN"
    Public Const Default_Value_GatewayProcessor_Price_Full_Office_Methodology_PerFt As String = "FT"
    Public Const Default_Value_GatewayProcessor_Price_Full_Office_Methodology_Fixed As String = "FIXED"
    Public Const Default_Value_GatewayProcessor_Price_Half_Engineering_Methodology_PerPage As String = "PAGE"
    Public Const Default_Value_GatewayProcessor_Price_Half_Engineering_Methodology_PerIn As String = "IN"
    Public Const Default_Value_GatewayProcessor_Price_Half_Engineering_Methodology_PerFt As String = "FT"
    Public Const Default_Value_GatewayProcessor_Price_Half_Engineering_Methodology_Fixed As String = "FIXED"
    Public Const Default_Value_GatewayProcessor_Price_Half_Office_Methodology_PerPage As String = "PAGE"
    Public Const Default_Value_GatewayProcessor_Price_Half_Office_Methodology_PerIn As String = "IN"
    Public Const Default_Value_GatewayProcessor_Price_Half_Office_Methodology_PerFt As String = "FT"
    Public Const Default_Value_GatewayProcessor_Price_Half_Office_Methodology_Fixed As String = "FIXED"
    Public Const Default_Value_GatewayProcessor_Price_Electronic_Methodology_PerPage As String = "PAGE"
    ''' <summary>
    ''' For electronic output, KB takes the place of the length units. PAGE and FIXED are the same
    ''' texts as in the print methodologies, so they compare equal across them.
    ''' </summary>
    Public Const Default_Value_GatewayProcessor_Price_Electronic_Methodology_PerKB As String = "KB"
    Public Const Default_Value_GatewayProcessor_Price_Electronic_Methodology_Fixed As String = "FIXED"
    ''' <summary>
    ''' The only numeric default in this block is stored as the string 120. CInt or Integer.Parse
    ''' turns it into the number 120 before it can be used in arithmetic or a numeric comparison.
    ''' </summary>
    Public Const Default_Value_GatewayProcessor_TakeOffResolution As String = "120"
    Public Const Default_Value_GatewayProcessor_UseElectronicForViewable_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_UseElectronicForViewable_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_UseElectronicForPrintable_All As String = "ALL"
    Public Const Default_Value_GatewayProcessor_ViewableDownSamplePDFSource_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_ViewableDownSamplePDFSource_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_ViewableRotation_Auto As String = "AUTO"
    Public Const Default_Value_GatewayProcessor_ViewableRotation_None As String = "NONE"
    Public Const Default_Value_GatewayProcessor_ViewableRotation_cw90 As String = "CW90"
    Public Const Default_Value_GatewayProcessor_ViewableRotation_ccw90 As String = "CCW90"
    Public Const Default_Value_GatewayProcessor_ViewableRotation_180 As String = "180"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowCopy_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowCopy_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowEdit_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowEdit_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowLocalPrint_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowLocalPrint_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowLocalPrintHighResolution_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowLocalPrintHighResolution_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowLocalSave_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowLocalSave_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowModify_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowModify_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowWebFastView_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_Viewable_PDF_AllowWebFastView_No As String = "NO"
    Public Const Default_Value_GatewayProcessor_ViewCompanionSupressTiffPrintable_Yes As String = "YES"
    Public Const Default_Value_GatewayProcessor_ViewCompanionSupressTiffPrintable_No As String = "NO"
    '      Gateway
    '   Item
    Public Const Item_Attrib_ItemName As String = "SYS_ATTR7"
    ''' <summary>
    ''' Item keys SYS_ATTR7 to SYS_ATTR10 are the lowest attribute numbers here. Because the keys
    ''' are strings, an ordinal sort places SYS_ATTR10 before SYS_ATTR100 and both before SYS_ATTR7.
    ''' Parse the digits if numeric order matters.
    ''' </summary>
    Public Const Item_Attrib_ItemNumber As String = "SYS_ATTR8"
    Public Const Item_Attrib_Version As String = "SYS_ATTR9"
    Public Const Item_Attrib_Revision As String = "SYS_ATTR10"
    ''' <summary>
    ''' Integer scopes are distinct powers of two: Library 1, Company 2, Owner 4 and System 32. Any
    ''' Or of them gives a unique number, for example Library Or Owner = 5. A single scope can be
    ''' tested with (value And ItemType_Scope_Owner) &lt;&gt; 0.
    ''' </summary>
    Public Const ItemType_Scope_System As Integer = 32
    Public Const ItemType_Scope_Library As Integer = 1
    Public Const ItemType_Scope_Company As Integer = 2
    Public Const ItemType_Scope_Owner As Integer = 4
    ''' <summary>
    ''' The integer statuses are also distinct powers of two: Draft 1, Active 2, InActive 4 and
    ''' Deleted 8. So Active Or InActive = 6, and every combination of the four stays within 0 to
    ''' 15.
    ''' </summary>
    Public Const ItemType_Status_Active As Integer = 2
    Public Const ItemType_Status_Deleted As Integer = 8
    Public Const ItemType_Status_Draft As Integer = 1
    Public Const ItemType_Status_InActive As Integer = 4
    ''' <summary>
    ''' Folder types are the consecutive numbers 0 to 3, declared here in the order 3, 2, 0, 1. They
    ''' are not bit values, so combining them is ambiguous: RootFolder Or BidPackages = 3, the same
    ''' as BidPackage.
    ''' </summary>
    Public Const FolderType_BidPackage As Integer = 3
    Public Const FolderType_BidPackages As Integer = 2
    Public Const FolderType_Document As Integer = 0
    Public Const FolderType_RootFolder As Integer = 1
    'Folder Type Display Names
    Public Const FolderType_BidPackageDisplayName As [String] = "Bid Package"
    ''' <summary>
    ''' The display names pair with the folder type numbers: 0 Document, 1 Root, 2 Bid Packages and
    ''' 3 Bid Package. [String] is the escaped keyword form and is the same type as String.
    ''' </summary>
    Public Const FolderType_BidPackagesDisplayName As [String] = "Bid Packages"
    Public Const FolderType_DocumentDisplayName As [String] = "Document"
    Public Const FolderType_RootFolderDisplayName As [String] = "Root"
    '   Log
    '       Access
    Public Const Log_Access_Action_DFMDownload As Long = 128
    ''' <summary>
    ''' Access actions are powers of two with gaps, declared as Long: View 8, Download 16 and
    ''' DFMDownload 128. View Or Download = 24, and any Or of the three gives a unique number.
    ''' </summary>
    Public Const Log_Access_Action_Download As Long = 16
    Public Const Log_Access_Action_View As Long = 8
    '       Action
    Public Const Log_Action_CheckIn As String = "DFM Check In"
    ''' <summary>
    ''' The check-in and check-out labels start with DFM and contain spaces, while the other log
    ''' actions are single words.
    ''' </summary>
    Public Const Log_Action_CheckOut As String = "DFM Check Out"
    Public Const Log_Action_Create As String = "Create"
    Public Const Log_Action_Access As String = "Access"
    Public Const Log_Action_Edit As String = "Edit"
    Public Const Log_Action_Delete As String = "Delete"
    ''' <summary>
    ''' The ReferenceOut member logs the text Get. It is the same word as the GET double-click value
    ''' but in mixed case, so the two differ under a case-sensitive comparison.
    ''' </summary>
    Public Const Log_Action_ReferenceOut As String = "Get"
    '       Application
    Public Const Log_Application_AutoCAD As String = "DFM AutoCAD"
    ''' <summary>
    ''' Log application labels are display texts with spaces, distinct from the DFM_ identifiers in
    ''' the Default_Application group. For example, the gateway processor is DFM Gateway Processor
    ''' here and DFM_GATEWAYPROCESSOR there.
    ''' </summary>
    Public Const Log_Application_FileSharing As String = "GarraRio"
    Public Const Log_Application_GatewayProcessor As String = "DFM Gateway Processor"
    Public Const Log_Application_GatewayAdministrator As String = "DFM Gateway Administrator"
    '       Object Type
    Public Const Log_ObjectType_Library As String = "Library"
    ''' <summary>
    ''' Log object types share text with the Default_Scope constants. Item has no scope counterpart
    ''' but equals LANLAREL_Link_Object_Type_Item.
    ''' </summary>
    Public Const Log_ObjectType_Company As String = "Company"
    Public Const Log_ObjectType_Owner As String = "Owner"
    Public Const Log_ObjectType_Project As String = "Project"
    Public Const Log_ObjectType_Folder As String = "Folder"
    Public Const Log_ObjectType_Item As String = "Item"
    'Prompt
    Public Const Prompt_Delimiter As String = "[Prompt]"
    ''' <summary>
    ''' Prompt_Delimiter above includes its square brackets. In a VB Like pattern the brackets would
    ''' form a character list, so match the delimiter with InStr, Contains or equality.
    ''' </summary>
    Public Const Prompt_Return As String = "8inJ8KLoj3gBAtwX7tjR/Q=="
    ' DFM DocumentFunctions (meaning which function called)
    Public Const DFM_GetDefaultValue_UserNotInRole As String = "User not found in specified roles."
    '   DFM Design Types
    Public Const DFM_Design_Type_AutoCAD As String = "AutoCAD"
    ''' <summary>
    ''' The LooseFile member's text is File Sharing, with a space. It differs from the application
    ''' identifier DFM_FILESHARING and from the log label for file sharing.
    ''' </summary>
    Public Const DFM_Design_Type_LooseFile As String = "File Sharing"
    Public Const DFM_Design_Type_Other As String = "Other"
    '   DFM Design Sources
    Public Const DFM_Design_Source_AddFormat As String = "Add Format"
    ''' <summary>
    ''' Design source texts mix cases: Add Format and Design are title case, while xRef starts in
    ''' lower case. Use the constant instead of retyping the text.
    ''' </summary>
    Public Const DFM_Design_Source_Design As String = "Design"
    Public Const DFM_Design_Source_xRef As String = "xRef"
    '   DFM Design Sources (FileSharing)
    Public Const DFM_Design_Source_FileSharing_PublishSheet As String = "Publish Sheet"
    ''' <summary>
    ''' Publish &amp; Share DWG contains an ampersand, which must be escaped, for example as
    ''' &amp;amp;, when the text is written into XML or HTML. The other file-sharing source texts
    ''' contain no such character.
    ''' </summary>
    Public Const DFM_Design_Source_FileSharing_PublishSheetAndRootFile As String = "Publish & Share DWG"
    Public Const DFM_Design_Source_FileSharing_RootFile As String = "Share DWG"
    Public Const DFM_Design_Source_FileSharing_File As String = "Share File"
    Public Const DFM_Design_Source_FileSharing_Folder As String = "Share Folder"
    'DFM Design Sources (Other-BMSFiles)
    Public Const DFM_Design_Source_Other_BMSFile As String = "BMS File"
    Public Const DFM_Design_Source_Other_OtherFile As String = "Other File"
    'LANLARELAdmin
    'Attribute type
    Public Const LANLAREL_Attrib_Type_Combo As String = "Combo"
    ''' <summary>
    ''' Date, Double and Integer here are plain strings that match VB type keywords only by text.
    ''' Nothing in this class maps them to types.
    ''' </summary>
    Public Const LANLAREL_Attrib_Type_Date As String = "Date"
    Public Const LANLAREL_Attrib_Type_Double As String = "Double"
    Public Const LANLAREL_Attrib_Type_Integer As String = "Integer"
    Public Const LANLAREL_Attrib_Type_List As String = "List"
    Public Const LANLAREL_Attrib_Type_Text As String = "Text"
    'FolderContentChangeStyle
    Public Const LANLAREL_FolderContentChangeStyles_AllVersions As String = "AllVersions"
    ''' <summary>
    ''' Change styles are single Pascal-case words without spaces: AllVersions, CurrentVersion and
    ''' Static.
    ''' </summary>
    Public Const LANLAREL_FolderContentChangeStyles_CurrentVersion As String = "CurrentVersion"
    Public Const LANLAREL_FolderContentChangeStyles_Static As String = "Static"
    'FolderVersionControlType
    Public Const LANLAREL_FolderVersionControlType_None As String = "None"
    ''' <summary>
    ''' The None text here equals LANLAREL_Entity_EntityType_None and DORVODOR_Filter_None, so a
    ''' value of None does not identify its group.
    ''' </summary>
    Public Const LANLAREL_FolderVersionControlType_Revision As String = "Revision"
    Public Const LANLAREL_FolderVersionControlType_Version As String = "Version"
    'EntityType
    Public Const LANLAREL_Entity_EntityType_Architect As String = "Architect"
    ''' <summary>
    ''' Entity types are Pascal-case texts. Owner equals the Owner scope, log object type and link
    ''' object type texts.
    ''' </summary>
    Public Const LANLAREL_Entity_EntityType_Customer As String = "Customer"
    Public Const LANLAREL_Entity_EntityType_GeneralContractor As String = "GeneralContractor"
    Public Const LANLAREL_Entity_EntityType_None As String = "None"
    Public Const LANLAREL_Entity_EntityType_Owner As String = "Owner"
    Public Const LANLAREL_Entity_EntityType_SubContractor As String = "SubContractor"
    Public Const LANLAREL_Entity_EntityType_User As String = "User"
    'ContactPreference
    Public Const LANLAREL_Entity_ContactPreference_Email As String = "Email"
    Public Const LANLAREL_Entity_ContactPreference_Fax As String = "Fax"
    'LinkType
    Public Const LANLAREL_Link_Type_RFI As String = "RFI"
    'LinkObjectType
    Public Const LANLAREL_Link_Object_Type_Company As String = "Company"
    ''' <summary>
    ''' Link object types include Entity and Portal, which have no Default_Scope or Log_ObjectType
    ''' counterpart. The remaining link object types share their text with those groups.
    ''' </summary>
    Public Const LANLAREL_Link_Object_Type_Entity As String = "Entity"
    Public Const LANLAREL_Link_Object_Type_Folder As String = "Folder"
    Public Const LANLAREL_Link_Object_Type_Item As String = "Item"
    Public Const LANLAREL_Link_Object_Type_Library As String = "Library"
    Public Const LANLAREL_Link_Object_Type_Owner As String = "Owner"
    Public Const LANLAREL_Link_Object_Type_Portal As String = "Portal"
    Public Const LANLAREL_Link_Object_Type_Product As String = "Project"
    'LinkRelationship
    Public Const LANLAREL_Link_Relationship_Parent As String = "Parent"
    ''' <summary>
    ''' The link relationship texts are Parent and Child, in mixed case.
    ''' </summary>
    Public Const LANLAREL_Link_Relationship_Child As String = "Child"
    'License
    Public Const LANLAREL_License_Module_CloseOut As String = "CloseOut"
    ''' <summary>
    ''' Several module strings, such as "LANLAREL", "PDM BMS", "PDM Enterprise" and "PDM
    ''' Professional", are also server type strings below. A string alone does not tell whether
    ''' it names a module or a server type.
    ''' </summary>
    Public Const LANLAREL_License_Module_CloseOutPro As String = "CloseOut Pro"
    ''' <summary>
    ''' Module texts vary in case and spacing: DFM is all capitals, CloseOut Pro and LANLAREL Plus
    ''' contain spaces, and ProjectMgmt does not.
    ''' </summary>
    Public Const LANLAREL_License_Module_DFM As String = "DFM"
    Public Const LANLAREL_License_Module_LANLAREL As String = "LANLAREL"
    ''' <summary>
    ''' The member is named DFSITB, but its text is LANLAREL ITB.
    ''' </summary>
    Public Const LANLAREL_License_Module_DFSITB As String = "LANLAREL ITB"
    Public Const LANLAREL_License_Module_LANLARELPlus As String = "LANLAREL Plus"
    Public Const LANLAREL_License_Module_LANLARELProlog As String = "LANLAREL Prolog"
    Public Const LANLAREL_License_Module_PDM_BMS As String = "PDM BMS"
    Public Const LANLAREL_License_Module_PDM_Enterprise As String = "PDM Enterprise"
    Public Const LANLAREL_License_Module_PDM_Pro As String = "PDM Professional"
    Public Const LANLAREL_License_Module_ProjectMgmt As String = "ProjectMgmt"
    'License type
    Public Const LANLAREL_License_ServerType_LANLAREL As String = "LANLAREL"
    ''' <summary>
    ''' "LANLAREL" here equals LANLAREL_License_Module_LANLAREL, so code that compares a value with both
    ''' constants matches on the first one it checks.
    ''' </summary>
    Public Const LANLAREL_License_ServerType_LANLARELPro As String = "LANLAREL Pro"
    ''' <summary>
    ''' LANLAREL Pro, declared just above, is the start of the module text LANLAREL Prolog, so a
    ''' StartsWith or Contains test on it also matches that module; use full equality. Not Licensed
    ''' and LANLAREL Pro are the only server type texts that are not also module texts.
    ''' </summary>
    Public Const LANLAREL_License_ServerType_NotLicensed As String = "Not Licensed"
    Public Const LANLAREL_License_ServerType_PDM_BMS As String = "PDM BMS"
    Public Const LANLAREL_License_ServerType_PDM_Enterprise As String = "PDM Enterprise"
    Public Const LANLAREL_License_ServerType_PDM_Professional As String = "PDM Professional"
    'Status
    Public Const LANLAREL_Status_Draft As String = "Draft"
    ''' <summary>
    ''' InActive has a capital A, so under a case-sensitive comparison a text written Inactive does
    ''' not match it.
    ''' </summary>
    Public Const LANLAREL_Status_Active As String = "Active"
    Public Const LANLAREL_Status_InActive As String = "InActive"
    Public Const LANLAREL_Status_Deleted As String = "Deleted"
    ''' <summary>
    ''' The under-change statuses join two words with an underscore. Unavailable ends in available,
    ''' so a case-insensitive EndsWith or Contains test for Available matches both of them.
    ''' </summary>
    Public Const LANLAREL_Status_UnderChange_Available As String = "UnderChange_Available"
    Public Const LANLAREL_Status_UnderChange_Unavailable As String = "UnderChange_Unavailable"
    'UnderChangeStatus
    Public Const LANLAREL_UnderChangeStatus_NotUnderChange As String = "NotUnderChange"
    ''' <summary>
    ''' "UnderChangeAvailable" has no underscore. It never equals
    ''' LANLAREL_Status_UnderChange_Available, even in a case-insensitive comparison.
    ''' </summary>
    Public Const LANLAREL_UnderChangeStatus_UnderChangeAvailable As String = "UnderChangeAvailable"
    ''' <summary>
    ''' NotUnderChange contains UnderChange, so a Contains test for UnderChange matches all three
    ''' under-change statuses, including the one meaning not under change.
    ''' </summary>
    Public Const LANLAREL_UnderChangeStatus_UnderChangeUnavailable As String = "UnderChangeUnavailable"
    '   Manifest
    '      AddFormat
    '         FormatType
    Public Const Manifest_AddFormat_FormatType_Electronic As String = "Electronic"
    ''' <summary>
    ''' MarkUp has a capital U, while the default name ALLOWMARKUP is all upper case, so the two
    ''' texts differ under a case-sensitive comparison.
    ''' </summary>
    Public Const Manifest_AddFormat_FormatType_MarkUp As String = "MarkUp"
    '      Default - Status
    Public Const Manifest_Default_Status_Active As String = "Active"
    ''' <summary>
    ''' The four shared manifest statuses use the same mixed-case text as LANLAREL_Status. "Prompt"
    ''' exists only here and, in upper case, among the Default_Value_Status constants.
    ''' </summary>
    Public Const Manifest_Default_Status_Deleted As String = "Deleted"
    Public Const Manifest_Default_Status_Draft As String = "Draft"
    Public Const Manifest_Default_Status_InActive As String = "InActive"
    Public Const Manifest_Default_Status_Prompt As String = "Prompt"
    '      Item Type
    Public Const Manifest_ItemType_RFI As String = "SYS_ITEMTYPE_RFI"
    'Filters
    Public Const DORVODOR_Filter_None As String = "None"
    ''' <summary>
    ''' CreateAndEdits is one Pascal-case word and is the only filter text besides None.
    ''' </summary>
    Public Const DORVODOR_Filter_CreateAndEdits As String = "CreateAndEdits"
    'Reports
    Public Const DORVODOR_Report_ExceptionTotals As String = "ExceptionTotals"
    ''' <summary>
    ''' Report identifiers are Pascal-case words without spaces. ExceptionTotals is a prefix of
    ''' ExceptionTotalsByVersion, so a StartsWith test for ExceptionTotals matches both reports.
    ''' </summary>
    Public Const DORVODOR_Report_ExceptionTotalsByVersion As String = "ExceptionTotalsByVersion"
    ''' <summary>
    ''' FileSharingTransactionByVersion and ExceptionTotalsByVersion both end in ByVersion, so an
    ''' EndsWith test on ByVersion picks out exactly these two reports.
    ''' </summary>
    Public Const DORVODOR_Report_FileSharingTransactionByVersion As String = "FileSharingTransactionByVersion"
    Public Const DORVODOR_Report_PopularDownloads As String = "PopularDownloads"
    ''' <summary>
    ''' TransactionsByUser uses the plural Transactions, while FileSharingTransactionByVersion uses
    ''' the singular. A case-sensitive Contains test for Transactions therefore matches only this
    ''' report.
    ''' </summary>
    Public Const DORVODOR_Report_TransactionsByUser As String = "TransactionsByUser"

End Class
