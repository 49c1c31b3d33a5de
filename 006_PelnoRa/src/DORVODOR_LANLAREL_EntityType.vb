''' <summary>
''' The folder types a DORVODOR_LANLAREL_Folder.Type can hold, under the names frmMain's transaction
''' view checks (the FolderType_* constants of DORVODOR_Proxy_Constants).
''' </summary>
Public Enum DORVODOR_LANLAREL_EntityType As Integer
    Folder = DORVODOR_Proxy_Constants.FolderType_Document
    Project = DORVODOR_Proxy_Constants.FolderType_RootFolder
    Container = DORVODOR_Proxy_Constants.FolderType_BidPackages
    Binder = DORVODOR_Proxy_Constants.FolderType_BidPackage
End Enum
