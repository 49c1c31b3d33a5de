' These routines convert folder items between object versions by copying each property by
' assignment. The two collection routines empty the caller's version-3 collection and then append
' one freshly built item per source item, in the order the source enumerates them. From version-1
' items, the default format IDs, Name and Number are set to empty strings. From version-2 items,
' those values are carried over and the HasDiscussions, HasLinks and HasMarkup flags are set to
' False. DfmObjectVersion records which source version the item came from, and the single-item
' function goes the other way, keeping only the base properties.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels.Ipc
Imports Xceed.Zip
Imports Xceed.FileSystem
Imports PelnoRa
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class DFM_Remote

#Region "DFM 2.8"

    ' We need routines to changes items of certain types
    ' NOTE: As of 10.11.2007, we really do not add the formats to the package here.
    ' NOTE: Instead, we add them as we check out the items from DORVODOREngine.
    ' NOTE: E.g., This happens in oCurrentPackage.CreateFoldersInEntireFolderTreeInEngine
    ' NOTE: If we add formats here, they may also need to be added in CheckOutFilesFromEngine...
    ' NOTE: But don't add them there, since they don't preserve the ParentFolders information for each
    ' NOTE: format!!

    Public Sub TransformFolderItemCollection1(ByVal oOldCollection As PelnoRa.DORVODOR_LANLAREL_FolderItemCollection, ByRef oNewCollection As PelnoRa.DORVODOR_LANLAREL_FolderItemCollection3)

        ' This routine transforms a collection of DORVODOR_LANLAREL_FolderItem into a collection of DORVODOR_LANLAREL_FolderItem3 objects

        Dim oNewFolderItem As DORVODOR_LANLAREL_FolderItem3 = Nothing
        ' Because the loop variable is typed as the version-1 item, For Each converts each element
        ' to that type as it goes, so an element of another type fails at run time.
        Dim oOldFolderItem As DORVODOR_LANLAREL_FolderItem

        ' Clearing first means the result holds only the items converted by this call, never
        ' leftovers from earlier calls. The caller must pass an existing collection: ClearAll is
        ' called on it directly, so Nothing throws here.
        oNewCollection.ClearAll()

        ' Each source item yields exactly one new item, in the same order, so an empty source
        ' leaves the target empty. Duplicate IDs are not checked and would both be added.
        For Each oOldFolderItem In oOldCollection

            ' A new instance is made on each pass, so no two entries in the new collection are the
            ' same object.
            oNewFolderItem = New DORVODOR_LANLAREL_FolderItem3()

            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.CreateDate = oOldFolderItem.CreateDate
            ' DORVODOR_LANLAREL_FolderItem2
            oNewFolderItem.DefaultDesignFormatID = ""
            ' The version-1 source is never read for any format ID. Every default format field
            ' gets an empty string rather than being left at whatever the new object's constructor
            ' sets.
            oNewFolderItem.DefaultElectronicFormatID = ""
            oNewFolderItem.DefaultHalfSizeFormatID = ""
            oNewFolderItem.DefaultMarkupFormatID = ""
            oNewFolderItem.DefaultPrintableFormatID = ""
            oNewFolderItem.DefaultThumbnailFileID = ""
            oNewFolderItem.DefaultViewableFormatID = ""
            ' DORVODOR_LANLAREL_FolderItem
            oNewFolderItem.Description = oOldFolderItem.Description
            ' DORVODOR_LANLAREL_FolderItem3
            oNewFolderItem.DfmObjectVersion = "1"
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.DisplayName = oOldFolderItem.DisplayName
            ' From here on, the lifecycle and identity properties are copied one to one. The new
            ' item keeps the same ID, so it stands for the same item and is not a new record.
            oNewFolderItem.ExpireDate = oOldFolderItem.ExpireDate
            oNewFolderItem.ID = oOldFolderItem.ID
            oNewFolderItem.IsCurrentVersion = oOldFolderItem.IsCurrentVersion
            ' DORVODOR_LANLAREL_FolderItem
            oNewFolderItem.IsDeleted = oOldFolderItem.IsDeleted
            ' IsDirty and IsSaved are copied as they are and not reset. A converted item reports
            ' the same save state as its source.
            oNewFolderItem.IsDirty = oOldFolderItem.IsDirty
            oNewFolderItem.IsSaved = oOldFolderItem.IsSaved
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.IsSet = oOldFolderItem.IsSet
            ' DORVODOR_LANLAREL_FolderItem
            oNewFolderItem.IsValid = oOldFolderItem.IsValid
            ' DORVODOR_LANLAREL_FolderItem2
            oNewFolderItem.Name = "" ' By definition, this property has not yet been completed
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.NextVersionId = oOldFolderItem.NextVersionId
            ' DORVODOR_LANLAREL_FolderItem2
            oNewFolderItem.Number = "" ' By definition, this property has not yet been completed
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.OwnerId = oOldFolderItem.OwnerId
            ' DORVODOR_LANLAREL_FolderItem
            oNewFolderItem.ParentFolders = oOldFolderItem.ParentFolders
            ' ParentFolders and ParentInfo are assigned straight from the source object; the
            ' folder placement is neither rebuilt nor checked here.
            oNewFolderItem.ParentInfo = oOldFolderItem.ParentInfo
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.PreviousVersionId = oOldFolderItem.PreviousVersionId
            ' ReleaseDate and Revision pass through unchanged; no date or revision value is
            ' recalculated during the conversion.
            oNewFolderItem.ReleaseDate = oOldFolderItem.ReleaseDate
            oNewFolderItem.Revision = oOldFolderItem.Revision
            ' DORVODOR_LANLAREL_FolderItem
            oNewFolderItem.Sequence = oOldFolderItem.Sequence
            ' Both sequence values are copied as a pair, so any ordering built on either one
            ' survives the conversion.
            oNewFolderItem.Sequence_New = oOldFolderItem.Sequence_New
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.SourceApplication = oOldFolderItem.SourceApplication
            ' The source, status and under-change fields are copied unchanged, including the
            ' display-name strings. The conversion therefore does not refresh status text.
            oNewFolderItem.SourceItemId = oOldFolderItem.SourceItemId
            oNewFolderItem.SourceType = oOldFolderItem.SourceType
            oNewFolderItem.Status = oOldFolderItem.Status
            oNewFolderItem.StatusDisplayName = oOldFolderItem.StatusDisplayName
            oNewFolderItem.UnderChangeEntityId = oOldFolderItem.UnderChangeEntityId
            oNewFolderItem.UnderChangeStatus = oOldFolderItem.UnderChangeStatus
            oNewFolderItem.UnderChangeStatusDisplayName = oOldFolderItem.UnderChangeStatusDisplayName
            ' Version is the item's own version value copied from the source; it is separate from
            ' DfmObjectVersion, which this routine sets itself.
            oNewFolderItem.Version = oOldFolderItem.Version
            oNewFolderItem.VersionControlType = oOldFolderItem.VersionControlType

            ' Adding before clearing the local variable matters: the collection keeps the item,
            ' and setting the variable to Nothing afterwards only drops the local reference.
            oNewCollection.Add(oNewFolderItem)
            oNewFolderItem = Nothing

        Next

    End Sub

    ''' <summary>
    ''' This follows the same steps as the version-1 routine, but the format IDs, Name and Number
    ''' are read from the source. The three Has flags, which the source does not supply, get
    ''' defaults. DfmObjectVersion is set to "2".
    ''' </summary>
    Public Sub TransformFolderItemCollection2(ByVal oOldCollection As PelnoRa.DORVODOR_LANLAREL_FolderItemCollection2, ByRef oNewCollection As PelnoRa.DORVODOR_LANLAREL_FolderItemCollection3)

        ' This routine transforms a collection of DORVODOR_LANLAREL_FolderItem2 into a collection of DORVODOR_LANLAREL_FolderItem3 objects

        Dim oNewFolderItem As DORVODOR_LANLAREL_FolderItem3 = Nothing
        ' The loop variable is typed as a version-2 item, so every element of the source
        ' collection must convert to that type.
        Dim oOldFolderItem As DORVODOR_LANLAREL_FolderItem2

        ' As in the version-1 routine, the target is emptied first and must not be Nothing.
        oNewCollection.ClearAll()

        For Each oOldFolderItem In oOldCollection

            ' Each pass builds a separate version-3 object, so later edits to one converted item
            ' do not reach the others.
            oNewFolderItem = New DORVODOR_LANLAREL_FolderItem3()

            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.CreateDate = oOldFolderItem.CreateDate
            ' DORVODOR_LANLAREL_FolderItem2
            oNewFolderItem.DefaultDesignFormatID = oOldFolderItem.DefaultDesignFormatID
            ' Version-2 items carry their own default format IDs, so the real values are kept
            ' here. The version-1 routine writes empty strings instead.
            oNewFolderItem.DefaultElectronicFormatID = oOldFolderItem.DefaultElectronicFormatID
            oNewFolderItem.DefaultHalfSizeFormatID = oOldFolderItem.DefaultHalfSizeFormatID
            oNewFolderItem.DefaultMarkupFormatID = oOldFolderItem.DefaultMarkupFormatID
            oNewFolderItem.DefaultPrintableFormatID = oOldFolderItem.DefaultPrintableFormatID
            oNewFolderItem.DefaultThumbnailFileID = oOldFolderItem.DefaultThumbnailFileID
            oNewFolderItem.DefaultViewableFormatID = oOldFolderItem.DefaultViewableFormatID
            ' DORVODOR_LANLAREL_FolderItem
            oNewFolderItem.Description = oOldFolderItem.Description
            ' DORVODOR_LANLAREL_FolderItem3
            oNewFolderItem.DfmObjectVersion = "2"
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.DisplayName = oOldFolderItem.DisplayName
            oNewFolderItem.ExpireDate = oOldFolderItem.ExpireDate

            ' The version-2 source has no discussion, link or markup flags. Each flag starts as
            ' False, whatever the item's real state may be.
            oNewFolderItem.HasDiscussions = False ' Default
            oNewFolderItem.HasLinks = False ' Default
            oNewFolderItem.HasMarkup = False ' Default

            ' The ID and version flags are copied unchanged, as in the version-1 path, so the
            ' converted item keeps its identity.
            oNewFolderItem.ID = oOldFolderItem.ID
            oNewFolderItem.IsCurrentVersion = oOldFolderItem.IsCurrentVersion
            ' DORVODOR_LANLAREL_FolderItem
            oNewFolderItem.IsDeleted = oOldFolderItem.IsDeleted
            oNewFolderItem.IsDirty = oOldFolderItem.IsDirty
            oNewFolderItem.IsSaved = oOldFolderItem.IsSaved
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.IsSet = oOldFolderItem.IsSet
            ' DORVODOR_LANLAREL_FolderItem
            oNewFolderItem.IsValid = oOldFolderItem.IsValid
            ' DORVODOR_LANLAREL_FolderItem2
            oNewFolderItem.Name = oOldFolderItem.Name
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.NextVersionId = oOldFolderItem.NextVersionId
            ' DORVODOR_LANLAREL_FolderItem2
            oNewFolderItem.Number = oOldFolderItem.Number
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.OwnerId = oOldFolderItem.OwnerId
            ' DORVODOR_LANLAREL_FolderItem
            oNewFolderItem.ParentFolders = oOldFolderItem.ParentFolders
            ' ParentInfo is assigned directly from the source, alongside ParentFolders above.
            oNewFolderItem.ParentInfo = oOldFolderItem.ParentInfo
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.PreviousVersionId = oOldFolderItem.PreviousVersionId
            oNewFolderItem.ReleaseDate = oOldFolderItem.ReleaseDate
            oNewFolderItem.Revision = oOldFolderItem.Revision
            ' DORVODOR_LANLAREL_FolderItem
            oNewFolderItem.Sequence = oOldFolderItem.Sequence
            ' Sequence_New is kept together with Sequence, exactly as in the version-1 routine.
            oNewFolderItem.Sequence_New = oOldFolderItem.Sequence_New
            ' DORVODOR_LANLAREL_Item_Base
            oNewFolderItem.SourceApplication = oOldFolderItem.SourceApplication
            oNewFolderItem.SourceItemId = oOldFolderItem.SourceItemId
            oNewFolderItem.SourceType = oOldFolderItem.SourceType
            oNewFolderItem.Status = oOldFolderItem.Status
            oNewFolderItem.StatusDisplayName = oOldFolderItem.StatusDisplayName
            oNewFolderItem.UnderChangeEntityId = oOldFolderItem.UnderChangeEntityId
            oNewFolderItem.UnderChangeStatus = oOldFolderItem.UnderChangeStatus
            oNewFolderItem.UnderChangeStatusDisplayName = oOldFolderItem.UnderChangeStatusDisplayName
            ' Version and VersionControlType finish the property copy. Together with the earlier
            ' assignments, this covers every source property the routine reads.
            oNewFolderItem.Version = oOldFolderItem.Version
            oNewFolderItem.VersionControlType = oOldFolderItem.VersionControlType

            ' Each converted item is appended at the end, so the target keeps the source order.
            oNewCollection.Add(oNewFolderItem)
            oNewFolderItem = Nothing

        Next

    End Sub

    ''' <summary>
    ''' This returns a plain DORVODOR_LANLAREL_FolderItem built only from the base properties. Any derived
    ''' fields, such as Name, Number, the default format IDs or DfmObjectVersion, are not carried
    ''' over.
    ''' </summary>
    Public Function TransformDerivedFolderItemIntoBaseFolderItem(ByVal oDerivedFolderItem As DORVODOR_LANLAREL_FolderItem) _
    As DORVODOR_LANLAREL_FolderItem

        ' The base item is made before the null check. When the input is Nothing, this object is
        ' simply dropped.
        Dim oBaseFolderItem As DORVODOR_LANLAREL_FolderItem
        oBaseFolderItem = New DORVODOR_LANLAREL_FolderItem

        ' A missing input returns Nothing instead of an empty item, so callers must check the
        ' result before using it.
        If oDerivedFolderItem Is Nothing Then Return Nothing

        ' Only the properties the base type declares are copied below. Whatever extra state a
        ' derived item holds is left behind.
        oBaseFolderItem.CreateDate = oDerivedFolderItem.CreateDate
        oBaseFolderItem.Description = oDerivedFolderItem.Description
        oBaseFolderItem.DisplayName = oDerivedFolderItem.DisplayName
        oBaseFolderItem.ExpireDate = oDerivedFolderItem.ExpireDate
        oBaseFolderItem.ID = oDerivedFolderItem.ID
        oBaseFolderItem.IsCurrentVersion = oDerivedFolderItem.IsCurrentVersion
        oBaseFolderItem.IsDeleted = oDerivedFolderItem.IsDeleted
        oBaseFolderItem.IsDirty = oDerivedFolderItem.IsDirty
        oBaseFolderItem.IsSaved = oDerivedFolderItem.IsSaved
        oBaseFolderItem.IsSet = oDerivedFolderItem.IsSet
        oBaseFolderItem.IsValid = oDerivedFolderItem.IsValid
        oBaseFolderItem.NextVersionId = oDerivedFolderItem.NextVersionId
        oBaseFolderItem.OwnerId = oDerivedFolderItem.OwnerId
        ' ParentFolders and ParentInfo are assigned directly from the derived item, as in the
        ' collection routines.
        oBaseFolderItem.ParentFolders = oDerivedFolderItem.ParentFolders
        oBaseFolderItem.ParentInfo = oDerivedFolderItem.ParentInfo
        oBaseFolderItem.PreviousVersionId = oDerivedFolderItem.PreviousVersionId
        oBaseFolderItem.ReleaseDate = oDerivedFolderItem.ReleaseDate
        oBaseFolderItem.Revision = oDerivedFolderItem.Revision
        oBaseFolderItem.Sequence = oDerivedFolderItem.Sequence
        oBaseFolderItem.Sequence_New = oDerivedFolderItem.Sequence_New
        oBaseFolderItem.SourceApplication = oDerivedFolderItem.SourceApplication
        oBaseFolderItem.SourceItemId = oDerivedFolderItem.SourceItemId
        oBaseFolderItem.SourceType = oDerivedFolderItem.SourceType
        oBaseFolderItem.Status = oDerivedFolderItem.Status
        oBaseFolderItem.StatusDisplayName = oDerivedFolderItem.StatusDisplayName
        oBaseFolderItem.UnderChangeEntityId = oDerivedFolderItem.UnderChangeEntityId
        oBaseFolderItem.UnderChangeStatus = oDerivedFolderItem.UnderChangeStatus
        oBaseFolderItem.UnderChangeStatusDisplayName = oDerivedFolderItem.UnderChangeStatusDisplayName
        oBaseFolderItem.Version = oDerivedFolderItem.Version
        oBaseFolderItem.VersionControlType = oDerivedFolderItem.VersionControlType

        ' The returned object is always a new base instance, never the derived item that was
        ' passed in.
        Return oBaseFolderItem

    End Function

#End Region

End Class
