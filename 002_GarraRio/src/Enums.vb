''' <summary>
''' Button number given to DFM_Functions.ShowAlert as its default button (iDefaultButton).
''' </summary>
Public Enum AlertButtons As Integer
    OK = 1
End Enum

''' <summary>
''' Values for DORVODOR_LANLAREL_Folder.Type and DFM_Remote.GetItemTypes, under the names frmMain
''' uses (the constants are in PelnoRa.DORVODOR_Proxy_Constants).
''' </summary>
Public Class DFM_Core_Interfaces
    Public Enum enumfolderType As Integer
        Normal = PelnoRa.DORVODOR_Proxy_Constants.FolderType_Document
        RootFolder = PelnoRa.DORVODOR_Proxy_Constants.FolderType_RootFolder
    End Enum

    ''' <summary>The iStatus argument of GetItemTypes: item types in use.</summary>
    Public Enum enumLibraryType As Integer
        Pool = PelnoRa.DORVODOR_Proxy_Constants.ItemType_Status_Active
    End Enum
End Class

''' <summary>
''' A plain folder takes files and folders; a file sharing (root) folder takes folders only.
''' </summary>
Public Enum LANLAREL_FolderType As Integer
    MyFileshareLibrary = PelnoRa.DORVODOR_Proxy_Constants.FolderType_Document
    FileSharingFolder = PelnoRa.DORVODOR_Proxy_Constants.FolderType_RootFolder
End Enum

''' <summary>The iLoadingObjectScope argument of GetItemTypes: document types of an owner.</summary>
Public Enum LANLAREL_ItemTypeFilter As Integer
    Document = PelnoRa.DORVODOR_Proxy_Constants.ItemType_Scope_Owner
End Enum

''' <summary>The iStatus argument of GetItemTypes for the file sharing client: active types.</summary>
Public Enum LANLAREL_Application As Integer
    FileSharing = PelnoRa.DORVODOR_Proxy_Constants.ItemType_Status_Active
End Enum
