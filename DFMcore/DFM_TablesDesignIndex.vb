''' <summary>
''' In-memory design index. An empty XMLVersion means no index is loaded, and SyncProductFolderTree
''' refuses to run in that state.
''' </summary>
Public Class DFM_TablesDesignIndex

    ''' <summary>
    ''' A table containing the mapping between documents and the files on disk.
    ''' </summary>
    Public Documents As New DFM_TablesDocuments

    ''' <summary>
    ''' A table containing the contents of each folder and the design objects within each folder.
    ''' This table is used to track which files belong to each workspace by Design_ID (ItemID).
    ''' </summary>
    Public FolderContents As New DFM_TablesFolderContents


    ''' <summary>
    ''' A table containing the structure of the project.  Each row in the is a child folder and 
    ''' contains a record of its parent.  Use this table to find a list of projects or to list the
    ''' top/leve projects folders.
    ''' </summary>
    Public FolderTree As New DFM_TablesFolderTree

    ''' <summary>
    ''' A table containing the mapping between an ItemID and a file or a SQL Row Set.
    ''' </summary>
    Public Links As New DFM_TablesLinks

    ''' <summary>
    ''' A table containing information on milestones and other synchronizations between We and DORVODOR.
    ''' </summary>
    Public Synchronizations As New DFM_TablesSynchronizations

    Friend sXMLVersion As String = ""
    Public ReadOnly Property XMLVersion() As String
        Get
            Return sXMLVersion
        End Get
    End Property

    Private DFMex As New DFM_Exception

    ''' <summary>
    ''' Also resets XMLVersion, so the index counts as not loaded afterward.
    ''' </summary>
    Public Sub ClearAll()
        sXMLVersion = ""
        Documents.ClearAll()
        FolderTree.ClearAll()
        FolderContents.ClearAll()
        Links.ClearAll()
        Synchronizations.ClearAll()
    End Sub

    ''' <summary>
    ''' Checks each table on its own, so a record left in only one of them is still removed. Returns
    ''' True if any table held the item. Synchronizations is left untouched.
    ''' </summary>
    Public Function DeleteDocumentFromDatabase(ByVal sItemID As String) As Boolean
        DeleteDocumentFromDatabase = False

        If Documents.Contains(sItemID) Then
            DeleteDocumentFromDatabase = True
            Documents.Remove(sItemID)
        End If

        If FolderContents.Contains(sItemID) Then
            DeleteDocumentFromDatabase = True
            FolderContents.Remove(sItemID)
        End If

        If Links.Contains(sItemID) Then
            DeleteDocumentFromDatabase = True
            Links.RemoveObjectLinks(sItemID)
        End If
    End Function

    Public Sub SyncProductFolderTree(ByVal oProductFolderTree As PelnoRa.DORVODOR_LANLAREL_FolderTree)
        Dim iRowIndex As Integer
        Dim oRow As DFM_TablesFolderTreeRow = Nothing

        If Me.XMLVersion = "" Then
            DFMex.ThrowEx(New Exception("DFM_068, Error reading Design Index.  Index not loaded."))
            Exit Sub
        End If

        ' OrElse keeps Row(1) from being read on an empty tree. Row 1 supplies the product ID
        ' whose folders are cleared before the rebuild.
        If oProductFolderTree.Count = 0 OrElse oProductFolderTree.Row(1).ParentInfo.Product_ID = "" Then
            DFMex.ThrowEx(New Exception("Can not synchronize project.  Invalid Remote Project Folder Tree."))
            Exit Sub
        End If

        ' Clear all the existing product folders from this design package
        Me.FolderTree.ClearProductFolders(oProductFolderTree.Row(1).ParentInfo.Product_ID)

        ' Rows are 1-based. DisplayOrder keeps the server's order, running from 1 to Count.
        For iRowIndex = 1 To oProductFolderTree.Count
            ' A new row is made on each pass, so every Add gets its own object.
            oRow = New DFM_TablesFolderTreeRow

            With oRow
                .ChildFolderDisplayName = oProductFolderTree.Row(iRowIndex).DisplayName
                .ChildFolderID = oProductFolderTree.Row(iRowIndex).ID
                .ChildFolderStatus = oProductFolderTree.Row(iRowIndex).Status
                .ChildFolderReleaseDate = oProductFolderTree.Row(iRowIndex).ReleaseDate
                .ChildFolderExpireDate = oProductFolderTree.Row(iRowIndex).ExpireDate

                .DisplayOrder = iRowIndex
                .ParentFolderID = oProductFolderTree.Row(iRowIndex).ParentFolderId
                .ProductID = oProductFolderTree.Row(iRowIndex).ParentInfo.Product_ID
            End With

            Me.FolderTree.Add(oRow)
            oRow = Nothing
        Next
    End Sub

End Class
