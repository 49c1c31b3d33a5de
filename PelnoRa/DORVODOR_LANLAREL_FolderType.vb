''' <summary>
''' The folder types a DORVODOR_LANLAREL_Folder.Type can hold, under the names the folder icons
''' check. The values are the FolderType_* constants of DORVODOR_Proxy_Constants; a static folder
''' is a plain document folder, and a dynamic folder is a root (project) folder.
''' </summary>
Public Enum DORVODOR_LANLAREL_FolderType As Integer
    StaticFolder = DORVODOR_Proxy_Constants.FolderType_Document
    DynamicFolder = DORVODOR_Proxy_Constants.FolderType_RootFolder
    BidPackages = DORVODOR_Proxy_Constants.FolderType_BidPackages
    BidPackage = DORVODOR_Proxy_Constants.FolderType_BidPackage
End Enum
