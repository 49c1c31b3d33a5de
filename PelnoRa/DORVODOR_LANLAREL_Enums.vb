''' <summary>
''' Enumerations passed to the LANLAREL calls.
''' </summary>
Public Class DORVODOR_LANLAREL_Enums

    ''' <summary>
    ''' The scope of the loading object given to GetItemTypes. Filtering by the resource type of
    ''' a folder loads the types of the folder's owner (ItemType_Scope_Owner).
    ''' </summary>
    Public Enum LANLAREL_ListFilterType As Integer
        FILTER_BY_FOLDER_RESOURCE_TYPE = DORVODOR_Proxy_Constants.ItemType_Scope_Owner
    End Enum

End Class
