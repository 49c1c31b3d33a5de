' Resolves yes/no file-sharing defaults through the remote service, caching each answer with its
' scope and matched role in m_oDefaultCache so repeated lookups skip the remote call. Also
' converts heavy item details into the lighter folder item shape, which the ID-based ReferenceOut
' overload relies on. LinkDocument makes sure both items have a printable file in their design
' folders, fetching any that are missing, and merges them into one multi-page TIF. It then checks
' that TIF in with a manifest that links the two items, or offers to create a plain link if the
' merge fails.
Imports System.IO
Imports DFMcore
Imports Config = DFMcore.DFM_Core.Config
Imports Functions = DFMcore.DFM_Core.Functions
Imports Customization = DFMcore.DFM_Core.Customization

Partial Public NotInheritable Class DFM_Loose
    Inherits DFM_Core

#Region "Class Variables and Such"

#End Region

    'Wrapper for GetDefaultValueYesNo, which returns
    '  the scope and role matched when the default value
    '  is for the Best_Functionality
    Public Function GetFileShareDefaultYesNo(ByVal sDefaultName As String, _
                ByRef sScope As String, ByRef sRoleNameMatched As String, _
                ByVal oParentInfo As PelnoRa.DORVODOR_ParentInfo) As Boolean

        Dim sDefaultValue As String = "", iTicks As Integer
        Dim sCachedValue As String = "", sCacheKey As String = ""
        iTicks = Environment.TickCount
        ' Counted on every call, whether the answer comes from the cache or from the remote
        ' service.
        m_iTotalDefaultCalls += 1

        ' For name "X" with Library "L", Company "C" and the other IDs empty, the key is
        ' "X||L||C||||||". Both overloads build keys in this same format and share one cache.
        sCacheKey = sDefaultName + "||" + _
            oParentInfo.Library_ID + "||" + _
            oParentInfo.Company_ID + "||" + _
            oParentInfo.Owner_ID + "||" + _
            oParentInfo.Product_ID + "||" + _
            oParentInfo.Folder_ID

        ' On a hit, the scope and role stored by the first lookup are handed back through the
        ' ByRef arguments.
        If m_oDefaultCache.ContainsKey(sCacheKey) Then

            Dim sParts() As String
            ' The stored value has the form value||scope||role, so index 0 is the answer and
            ' indexes 1 and 2 are the scope and role.
            sParts = Split(CType(m_oDefaultCache(sCacheKey), String), "||")
            sScope = sParts(1)
            sRoleNameMatched = sParts(2)

            ' Case-insensitive, so "Yes", "yes" and "YES" all give True, and any other text gives
            ' False.
            Return (sParts(0).ToUpper = "YES")

        Else

            ' On a miss the remote call fills sScope and sRoleNameMatched by reference before they
            ' are cached.
            sDefaultValue = Remote.GetDefaultValueYesNo("DFM_FILESHARING", sDefaultName, _
                sScope, sRoleNameMatched, _
                oParentInfo.Library_ID, oParentInfo.Company_ID, _
                oParentInfo.Owner_ID, oParentInfo.Product_ID, oParentInfo.Folder_ID)

            sCachedValue = sDefaultValue + "||" + sScope + "||" + sRoleNameMatched
            ' Add cannot hit a duplicate key here, because this branch runs only when ContainsKey
            ' returned False.
            m_oDefaultCache.Add(sCacheKey, sCachedValue)

            Return (sDefaultValue.ToUpper = "YES")

        End If

    End Function

    ''' <summary>
    ''' Same cached lookup as the overload above, but takes the IDs as separate strings. Omitted IDs
    ''' become empty key segments, so this matches the ParentInfo overload whenever the same IDs are
    ''' passed.
    ''' </summary>
    Public Function GetFileShareDefaultYesNo(ByVal sDefaultName As String, _
                ByRef sScope As String, ByRef sRoleNameMatched As String, _
                Optional ByVal sLibraryID As String = "", _
                Optional ByVal sCompanyID As String = "", _
                Optional ByVal sOwnerID As String = "", _
                Optional ByVal sProductID As String = "", _
                Optional ByVal sFolderID As String = "") As Boolean

        Dim sDefaultValue As String = "", iTicks As Integer
        Dim sCachedValue As String = "", sCacheKey As String = ""
        iTicks = Environment.TickCount
        m_iTotalDefaultCalls += 1

        sCacheKey = sDefaultName + "||" + _
            sLibraryID + "||" + _
            sCompanyID + "||" + _
            sOwnerID + "||" + _
            sProductID + "||" + _
            sFolderID

        If m_oDefaultCache.ContainsKey(sCacheKey) Then

            Dim sParts() As String
            sParts = Split(CType(m_oDefaultCache(sCacheKey), String), "||")
            sScope = sParts(1)
            sRoleNameMatched = sParts(2)

            Return (sParts(0).ToUpper = "YES")

        Else

            sDefaultValue = Remote.GetDefaultValueYesNo("DFM_FILESHARING", sDefaultName, _
                sScope, sRoleNameMatched, _
                sLibraryID, sCompanyID, sOwnerID, sProductID, sFolderID)

            sCachedValue = sDefaultValue + "||" + sScope + "||" + sRoleNameMatched
            m_oDefaultCache.Add(sCacheKey, sCachedValue)

            Return (sDefaultValue.ToUpper = "YES")

        End If

    End Function

    ''' <summary>
    ''' Copies heavy item fields one by one onto a new FolderItem3 and returns it without changing
    ''' the heavy item.
    ''' </summary>
    Public Function HeavyItemToFolderItem3(ByVal HeavyItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy) As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Dim oFolderItem As New PelnoRa.DORVODOR_LANLAREL_FolderItem3

        With HeavyItem

            oFolderItem.CreateDate = .CreateDate
            oFolderItem.DefaultDesignFormatID = .DefaultDesignFormatId
            oFolderItem.DefaultElectronicFormatID = .DefaultElectronicFormatId
            oFolderItem.DefaultHalfSizeFormatID = .DefaultHalfSizeFormatId
            oFolderItem.DefaultPrintableFormatID = .DefaultPrintableFormatId

            ' The thumbnail file ID is looked up only when the remote side supports that call and
            ' a component ID is present; otherwise it is left empty.
            If Remote.FunctionalityExists("GetFileIdFromComponentID") AndAlso Not .DefaultThumbnailComponentId.Trim = "" Then
                oFolderItem.DefaultThumbnailFileID = Remote.GetFileIdFromComponentID(.DefaultThumbnailComponentId)
            Else
                oFolderItem.DefaultThumbnailFileID = ""
            End If

            oFolderItem.DefaultViewableFormatID = .DefaultViewableFormatId
            oFolderItem.Description = .Description
            oFolderItem.DisplayName = .DisplayName
            oFolderItem.ExpireDate = .ExpireDate
            oFolderItem.ID = .ID
            oFolderItem.IsCurrentVersion = .IsCurrentVersion
            oFolderItem.IsSet = .IsSet
            ' Name and Number come from the item's attribute collection rather than from direct
            ' properties.
            oFolderItem.Name = .Attributes.Item("SYS_ATTR7").Value
            oFolderItem.NextVersionId = .NextVersionId
            oFolderItem.Number = .Attributes.Item("SYS_ATTR8").Value
            oFolderItem.OwnerId = .OwnerId
            ' Of the ParentInfo fields, only Owner_ID is filled here.
            oFolderItem.ParentInfo.Owner_ID = .OwnerId
            oFolderItem.PreviousVersionId = .PreviousVersionId
            oFolderItem.ReleaseDate = .ReleaseDate
            oFolderItem.Revision = .Revision
            oFolderItem.SourceApplication = .SourceApplication
            oFolderItem.SourceItemId = .SourceItemId
            oFolderItem.SourceType = .SourceType
            oFolderItem.Status = .Status
            oFolderItem.StatusDisplayName = .StatusDisplayName
            oFolderItem.UnderChangeEntityId = .UnderChangeEntityId
            oFolderItem.UnderChangeStatus = .UnderChangeStatus
            oFolderItem.UnderChangeStatusDisplayName = .UnderChangeStatusDisplayName
            oFolderItem.Version = .Version
            oFolderItem.VersionControlType = .VersionControlType

        End With

        'Return the result
        Return oFolderItem

    End Function

    'Link a document to another document with no changes to the source file
    Public Sub LinkDocument(ByRef BaseItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3, _
        ByRef LinkedItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3, _
        ByRef BaseItemFolder As PelnoRa.DORVODOR_LANLAREL_Folder)

        Dim sDesignFolder As String = ""
        ' Bound 1 gives two slots: index 0 for the base item's printable file and index 1 for the
        ' linked item's.
        Dim asOutItems(1) As String
        Dim oManifest As New PelnoRa.DORVODOR_Manifest
        Dim oNewItem As New PelnoRa.DORVODOR_LANLAREL_FolderItem3
        ' Tables.Design is shared state, so it is cleared and pointed at one item at a time; its
        ' paths then reflect whichever item was loaded last.
        Tables.Design.ClearAll()
        'Print Base if it does not exist in the design folder

        Dim oNewItemType As New PelnoRa.DORVODOR_LANLAREL_ItemType
        Dim oDocTypeList As PelnoRa.DORVODOR_LANLAREL_ItemTypeList

        Tables.Design.Design_ID = BaseItem.ID
        ' Loading Design.xml, when it exists, fills PrintableFormat; without it the path below is
        ' built from whatever the cleared table holds.
        If File.Exists(Tables.Design.DesignPath & "\Design.xml") Then FileOps.LoadDesignXML(BaseItem.ID)
        sDesignFolder = Functions.CombinePath(Tables.Design.DesignPath, Tables.Design.PrintableFormat)

        If File.Exists(sDesignFolder) Then
            asOutItems(0) = sDesignFolder
        Else
            ' Fetches the printable format into the design folder, then the path is rebuilt
            ' because the table may now name a different file.
            ReferenceOut(BaseItem, GetAction.Printable, False)
            sDesignFolder = Functions.CombinePath(Tables.Design.DesignPath, Tables.Design.PrintableFormat)
            If File.Exists(sDesignFolder) Then
                asOutItems(0) = sDesignFolder
            Else
                Functions.ShowAlert(BaseItem.DisplayName + " does not have a printable format", "GarraRio")
                ' Returning here leaves Tables.Design loaded with this item's data.
                Exit Sub
            End If
        End If
        ' Computed before the table is cleared for the linked item, so the combined file is named
        ' after the base item's printable file and placed under the system temp folder in DFM
        ' Storage\Temp.
        Dim sTempPrintable As String = Functions.CombinePath(IO.Path.Combine(IO.Path.GetTempPath(), "DFM Storage", "Temp"), Tables.Design.PrintableFormat)
        sDesignFolder = ""

        'Print Linked if it does not exist in the design folder
        Tables.Design.ClearAll()
        ' The linked item goes through the same check-or-fetch steps as the base item and fills
        ' slot 1.
        Tables.Design.Design_ID = LinkedItem.ID
        If File.Exists(Tables.Design.DesignPath & "\Design.xml") Then FileOps.LoadDesignXML(LinkedItem.ID)
        sDesignFolder = Functions.CombinePath(Tables.Design.DesignPath, Tables.Design.PrintableFormat)
        If File.Exists(sDesignFolder) Then
            asOutItems(1) = sDesignFolder
        Else
            ReferenceOut(LinkedItem, GetAction.Printable, False)
            sDesignFolder = Functions.CombinePath(Tables.Design.DesignPath, Tables.Design.PrintableFormat)
            If File.Exists(sDesignFolder) Then
                asOutItems(1) = sDesignFolder
            Else
                Functions.ShowAlert(LinkedItem.DisplayName + " does not have a printable format", "GarraRio")
                Exit Sub
            End If
        End If

        If CreateMultiPageTIF(sTempPrintable, asOutItems) = True Then

            ' The item types come from the base item's owner, so the document types offered below
            ' match the base item's owner.
            oDocTypeList = Remote.GetItemTypes(BaseItem.ParentInfo.Owner_ID, 4, 2)

            'Save the Document Type List
            If Best_Functionality Then
                FileOps.SaveItemTypeList(BaseItem.ParentInfo.Library_ID, oDocTypeList)
            End If

            oNewItemType = Remote.SelectDocumentType("DFM_FILESHARING", BaseItem.ParentInfo, oDocTypeList, BaseItem.ParentInfo.Type_ID)
            ' An empty ID means no type was chosen, so the temp TIF is removed and nothing is
            ' checked in.
            If oNewItemType.ID = "" Then
                DeleteROFile(sTempPrintable)
                Exit Sub
            End If
            ' The manifest ties the new check-in to the base item as its previous version and
            ' labels it "(Combined)".
            oManifest.Previous_Version_ID = BaseItem.ID
            oManifest.Item_Name = BaseItem.DisplayName + " (Combined)"

            Dim oLink As New PelnoRa.DORVODOR_LANLAREL_LinkInfo
            With oLink
                .RelationShip = "Child"
                .ObjectType = "Item"
                .LoadingObjectID = BaseItem.ID
                .LinkType = "RFI"
                .ObjectId = LinkedItem.ID
                ' Seven linked-item fields are joined with "||", for example "Part
                ' A||Bracket||Released||A||100||2||B".
                .ExtendedInformation = LinkedItem.DisplayName
                .ExtendedInformation += "||" + LinkedItem.Description
                .ExtendedInformation += "||" + LinkedItem.Status
                .ExtendedInformation += "||" + LinkedItem.Name
                .ExtendedInformation += "||" + LinkedItem.Number
                .ExtendedInformation += "||" + LinkedItem.Version
                .ExtendedInformation += "||" + LinkedItem.Revision
                oManifest.Links.Add(oLink)
            End With

            ' The combined TIF is checked in online under the base item's status and folder, and
            ' the temp copy is deleted afterwards.
            oNewItem = CheckIn(sTempPrintable, BaseItem.Status, True, _
                oNewItemType, oDocTypeList.LookupLists, _
                 CheckInAction.OnlineNormal, BaseItemFolder, oManifest)
            DeleteROFile(sTempPrintable)
        Else
            ' A partly written temp file may remain after a failed merge, so it is removed before
            ' asking the user what to do.
            If File.Exists(sTempPrintable) Then DeleteROFile(sTempPrintable)
            If Functions.ShowAlert("At least one of the files could not be processed into a combined image.  Would you like to create a link anyway without combining the images?", "GarraRio", "Link", "Cancel") = "Link" Then
                ' Creates the same RFI link that the manifest would have carried, but without any
                ' combined file.
                Remote.CreateLink(LinkedItem.ID, "Item", "RFI", BaseItem.ID, "Item")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a folder item from the remote item details and hands it, with the heavy item, to the
    ''' four-argument ReferenceOut.
    ''' </summary>
    Public Function ReferenceOut(ByVal LANLARELItemID As String, ByVal Action As GetAction) As DFM_ReferenceOutResult
        Dim oFolderItem As PelnoRa.DORVODOR_LANLAREL_FolderItem3
        Dim oHeavyItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy
        Dim oResult As New DFM_ReferenceOutResult

        'Create the Folder Item
        oHeavyItem = Remote.GetItemDetails(LANLARELItemID)
        oFolderItem = HeavyItemToFolderItem3(oHeavyItem)
        ' Blanks the Owner_ID that HeavyItemToFolderItem3 just copied, so the call below receives
        ' an empty owner.
        oFolderItem.ParentInfo.Owner_ID = ""

        oResult = ReferenceOut(oFolderItem, Action, False, oHeavyItem)

        Return oResult
    End Function

End Class
