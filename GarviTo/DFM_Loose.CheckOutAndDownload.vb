' Checks a design out from the remote store and unpacks it into the local design space, downloads
' a format's files while reusing local copies whose hashes still match, and merges several image
' frames into one multi-page CCITT Group 4 TIFF. It also clears leftover design files, deletes
' read-only files and caches file-sharing default values. CheckOut and DownloadFormat both talk to
' the Remote object and ask FunctionalityExists before each call, so they fall back to an older
' call when a newer one is not offered. Downloaded files are marked read-only, which is why
' DeleteROFile, CheckOut and CleanUpDirectory clear that attribute before deleting.
' GetFileShareDefaultString fills m_oDefaultCache and ClearDefaultCache empties it.
Option Strict Off
Option Explicit On

Imports DFMcore.DFM_Core
Imports DFMcore
Imports System.Text
Imports System.IO
Imports System.Drawing
Imports Microsoft.VisualBasic

Partial Public NotInheritable Class DFM_Loose
    Inherits DFMcore.DFM_Core

#Region "Public Members"
#Region "Public Properties"
#End Region
#End Region
#Region "Private Members"
#Region "Private Properties"
    Private a As Hashtable
#End Region
#Region "Private Methods"
#Region "Public Methods"
    ''' <summary>
    ''' Runs the remote check-out, then moves the cached archive it names into this design's folder,
    ''' unzips it there, removes the archive and any *.DesignID files, and writes one audit log
    ''' entry and one access log entry. The result from Remote.CheckOut is returned in every case,
    ''' so the caller can read FormCancelled and CachedFile itself.
    ''' </summary>
    Public Function CheckOut(Optional ByVal LANLAREL_Item As PelnoRa.DORVODOR_LANLAREL_FolderItem3 = Nothing) As DFM_CheckOutResult
        Dim aFiles As String()
        Dim oCheckOutResult As DFM_CheckOutResult
        Dim oSourceDir As System.IO.DirectoryInfo
        Dim oSourceFile As System.IO.FileInfo
        Dim sTargetDir As String
        Dim oPrevCursor As System.Windows.Forms.Cursor
        Dim lFileSize As Long
        Dim sFilePath As String
        Dim oFVI As FileVersionInfo
        Dim sUserIDList As String
        Dim oFVI4 As FileVersionInfo

        ' The True flag and Nothing are passed to the remote check-out unchanged. Every later step
        ' reads its item, design ID and cached file name from the result.
        oCheckOutResult = Remote.CheckOut(LANLAREL_Item, True, Nothing)

        ' A cancelled form returns before any file or log is touched.
        If oCheckOutResult.FormCancelled = True Then
            Return oCheckOutResult
        End If

        ' An empty CachedFile means there is no archive to unpack. The user is only alerted, and
        ' the result is still returned below.
        If oCheckOutResult.CachedFile = "" Then
            Functions.ShowAlert("There was no Design File Format associated with the selected Document.  The status is now 'Under Change', and you can check in the design file now.", "GarraRio", "OK", "", "", 1, 0, False)
        Else

            ' The current cursor is saved so it can be put back once the copy, unzip and logging
            ' are done.
            oPrevCursor = System.Windows.Forms.Cursor.Current
            lFileSize = 0

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' The target folder is the design space root joined with the relative path built from
            ' the new design ID, so each checked-out design gets its own folder.
            sTargetDir = System.IO.Path.Combine(Settings.Core.DesignSpacePath, Functions.RelativeDesignPath(oCheckOutResult.NewDesignID))
            ' The archive is expected in the temp folder under "DFM Storage\Temp", under the name
            ' the check-out returned.
            oSourceFile = New System.IO.FileInfo(IO.Path.Combine(IO.Path.GetTempPath(), "DFM Storage", "Temp", oCheckOutResult.CachedFile))
            ' The size is read now because the temp file is deleted below, and the access log
            ' entry needs this value.
            lFileSize = oSourceFile.Length

            oSourceDir = New System.IO.DirectoryInfo(sTargetDir)

            If oSourceDir.Exists = False Then
                oSourceDir.Create()
            End If

            ' The copy overwrites an archive of the same name that is already in the target
            ' folder.
            oSourceFile.CopyTo(sTargetDir & "\" & oCheckOutResult.CachedFile, True)
            ' FileInfo.Delete fails on a read-only file, so the attribute is cleared first.
            oSourceFile.Attributes = oSourceFile.Attributes And Not IO.FileAttributes.ReadOnly
            oSourceFile.Delete()

            ' The archive is unpacked into the same folder it was copied to. The copy is removed
            ' only after the unzip, which needs it.
            Functions.UnZip(sTargetDir & "\" & oCheckOutResult.CachedFile, sTargetDir, "")
            ' Files with the .DesignID extension that came out of the archive are removed, along
            ' with the archive copy on the next step.
            aFiles = System.IO.Directory.GetFiles(sTargetDir, "*.DesignID")

            For Each sFile As String In aFiles
                DeleteROFile(sFile)
            Next

            ' After this, the folder holds only the unzipped design content.
            DeleteROFile(sTargetDir & "\" & oCheckOutResult.CachedFile)

            oSourceDir = Nothing
            oSourceFile = Nothing

            ' Only the first audit call the remote side offers is used, trying Extended2, then
            ' Extended, then the plain call. The two extended calls also pass the product name and
            ' file version of the calling assembly.
            If Remote.FunctionalityExists("CreateAuditLogEntryExtended2") = True Then
                sUserIDList = ""
                ' The third argument starts empty and is handed on to the audit call as the user
                ' or path list.
                Call Remote.GetLANLARELCreationInfo(Nothing, Nothing, sUserIDList)
                oFVI4 = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly.Location)
                Remote.CreateAuditLogEntryExtended2(oCheckOutResult.Item.DisplayName & " Checked In", oCheckOutResult.Item.DisplayName, "DFM Check Out", ApplicationName, oCheckOutResult.Item.ID, "Item", sUserIDList, "", "", oFVI4.ProductName, oFVI4.FileVersion)
            ElseIf Remote.FunctionalityExists("CreateAuditLogEntryExtended") = True Then
                sFilePath = ""
                Call Remote.GetLANLARELCreationInfo(Nothing, Nothing, sFilePath)
                oFVI = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly.Location)
                Remote.CreateAuditLogEntryExtended(oCheckOutResult.Item.DisplayName & " Checked In", oCheckOutResult.Item.DisplayName, "DFM Check Out", ApplicationName, oCheckOutResult.Item.ID, "Item", sFilePath, "", "", oFVI.ProductName, oFVI.FileVersion)
            ElseIf Remote.FunctionalityExists("CreateAuditLogEntry") = True Then
                sFilePath = ""
                Call Remote.GetLANLARELCreationInfo(Nothing, Nothing, sFilePath)
                Remote.CreateAuditLogEntry(oCheckOutResult.Item.DisplayName & " Checked In", oCheckOutResult.Item.DisplayName, "DFM Check Out", "GarraRio", oCheckOutResult.Item.ID, "Item", sFilePath, "", "")
            End If

            ' The access log takes the item ID, the product ID from the item's parent info and the
            ' archive size measured before the temp file was deleted.
            If Remote.FunctionalityExists("CreateAccessLogEntry") = True Then
                Remote.CreateAccessLogEntry(oCheckOutResult.Item.ID, oCheckOutResult.Item.ParentInfo.Product_ID, 128, "GarraRio", "DFM Check Out", lFileSize)
            End If

            ' The saved cursor is put back once logging is done.
            System.Windows.Forms.Cursor.Current = oPrevCursor
        End If

        Return oCheckOutResult

    End Function

    ''' <summary>
    ''' Removes the working files from a design folder: Design.xml, Design.OLD, Manifest.xml,
    ''' Manifest.OLD, every *.DesignID file and the .zip files whose names match the pattern checked
    ''' below. A missing folder is a no-op, and so is each missing file.
    ''' </summary>
    Public Sub CleanUpDirectory(ByVal FullPath As String)

        Dim aFiles As String()
        Dim sBaseName As String
        Dim sFullFileName As String

        ' Returns at once when the folder is absent, so the GetFiles calls below never see a
        ' missing directory.
        If System.IO.Directory.Exists(FullPath) = False Then Exit Sub
        sFullFileName = System.IO.Path.Combine(FullPath, "Design.xml")
        If System.IO.File.Exists(sFullFileName) = True Then DeleteROFile(sFullFileName)
        sFullFileName = System.IO.Path.Combine(FullPath, "Design.OLD")
        If System.IO.File.Exists(sFullFileName) = True Then DeleteROFile(sFullFileName)
        sFullFileName = System.IO.Path.Combine(FullPath, "Manifest.xml")
        If System.IO.File.Exists(sFullFileName) = True Then DeleteROFile(sFullFileName)
        sFullFileName = System.IO.Path.Combine(FullPath, "Manifest.OLD")
        If System.IO.File.Exists(sFullFileName) = True Then DeleteROFile(sFullFileName)
        aFiles = System.IO.Directory.GetFiles(FullPath, "*.DesignID")

        For Each sFile As String In aFiles
            DeleteROFile(sFile)
        Next

        ' Other zip files in the folder stay unless their names pass the character-count test
        ' below.
        aFiles = System.IO.Directory.GetFiles(FullPath, "*.zip")

        For Each sFile As String In aFiles
            sBaseName = System.IO.Path.GetFileName(sFile)
            ' Counts characters by comparing the length before and after removing them. A name is
            ' deleted only with exactly four hyphens, one underscore and two dots. For example,
            ' "a-b-c-d-e_f.x.zip" has 4, 1 and 2 and is deleted, while "report.zip" has one dot
            ' and is kept.
            If (sBaseName.Length - sBaseName.Replace("-", String.Empty).Length = 4) AndAlso (sBaseName.Length - sBaseName.Replace("_", String.Empty).Length = 1) AndAlso (sBaseName.Length - sBaseName.Replace(".", String.Empty).Length = 2) Then
                DeleteROFile(sFile)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Empties the cache that GetFileShareDefaultString fills, so the next lookup for any key goes
    ''' to the remote side again.
    ''' </summary>
    Public Sub ClearDefaultCache()
        m_oDefaultCache.Clear()
    End Sub

    ''' <summary>
    ''' Loads every frame, checks whether frames 1 onward fit side by side or stacked within the
    ''' longest side of the largest frame, and saves a Group 4 TIFF. If they fit, page one holds
    ''' frame 0 and page two holds all the others. If not, each frame gets its own page. Returns
    ''' False with fewer than two frames, a blank path, a missing file or a file that will not load
    ''' as an image.
    ''' </summary>
    Public Function CreateMultiPageTIF(ByVal FullPath As String, ByVal FrameList As String()) As Boolean
        Dim bolIsCombined As Boolean
        Dim lstPages As New List(Of Bitmap)
        Dim EncoderPlaceHolder As System.Drawing.Bitmap
        Dim ImagesToDispose As System.Drawing.Bitmap
        Dim sMissingFiles As String = ""
        Dim sInvalidFiles As String = ""
        Dim sIndexFile As String = ""
        Dim lTotalMarginDistance As Integer = 0
        Dim lIndexOfSquarest As Integer = -1
        Dim lCurrentMargin As Integer = 0
        Dim lMaxWidth As Integer = 0
        Dim lMaxHeight As Integer = 0
        Dim lFrame As Integer

        EncoderPlaceHolder = Nothing
        ImagesToDispose = Nothing
        Dim ImagesToCombine(FrameList.Length - 1) As Bitmap
        bolIsCombined = False

        'Adding squaring capability
        'Approach:  (as implemented)
        '1) Find the squarest loose frame
        '2) If it is square, use that frame as the base and add margin to the rest
        '3) If it is not square, expand it to its squarest equivalent, then use that as the base
        '                                  and add margin to the rest

        'Find the square of the longest frame
        '   lTotalMarginDistance is used to hold the longest side of the longest frame


        If FrameList.Length < 2 Then Return False
        ' A path of only spaces counts as blank.
        If FullPath.Trim = "" Then Return False

        ' All missing files are gathered first, so a single alert lists each one rather than
        ' stopping at the first.
        For lFrame = 0 To FrameList.Length - 1
            If System.IO.File.Exists(FrameList(lFrame)) = False Then
                sMissingFiles = sMissingFiles & FrameList(lFrame) & vbNewLine
            End If
        Next

        If sMissingFiles <> "" Then
            Functions.ShowAlert("The following files were not found:" & vbNewLine & vbNewLine & sMissingFiles, "Unable to combine files", "OK", "", "", 1, 0, False)
            Return False
        End If

        For lFrame = 0 To FrameList.Length - 1
            Try
                ' lTotalMarginDistance keeps the largest value seen so far: the width, or else the
                ' height when the width did not beat it. lIndexOfSquarest is the frame that set it
                ' and is the base of the margin below. It starts at 0, so the first frame that loads
                ' always sets it. lMaxWidth and lMaxHeight give the size of each page canvas, so
                ' every frame fits on its page.
                ImagesToCombine(lFrame) = New Bitmap(FrameList(lFrame).Replace("\"c, Path.DirectorySeparatorChar), False)
                lMaxWidth = Math.Max(lMaxWidth, ImagesToCombine(lFrame).Width)
                lMaxHeight = Math.Max(lMaxHeight, ImagesToCombine(lFrame).Height)
                'Adding squaring capability
                If ImagesToCombine(lFrame).Width > lTotalMarginDistance Then
                    lIndexOfSquarest = lFrame
                    lTotalMarginDistance = ImagesToCombine(lFrame).Width
                ElseIf ImagesToCombine(lFrame).Height > lTotalMarginDistance Then
                    lIndexOfSquarest = lFrame
                    lTotalMarginDistance = ImagesToCombine(lFrame).Height
                End If
            Catch cncx As Exception
                ' A frame that fails to load is left as Nothing so the Finally below skips it when
                ' disposing, and its name and exception text go into the message.
                ImagesToCombine(lFrame) = Nothing
                sMissingFiles = sMissingFiles & FrameList(lFrame) & vbNewLine
                sInvalidFiles = sInvalidFiles & vbNewLine & "File Number " & lFrame.ToString & vbNewLine & vbNewLine & cncx.ToString
            End Try
        Next
        ' Returns before any page is built if even one frame failed. Frames that did load are
        ' still disposed, since the dispose loop is outside this Try.
        If sMissingFiles <> "" Then
            Functions.ShowMessage("Unable to combine files", "The following files are not images:", sMissingFiles, sInvalidFiles.Trim, True, 0, False)
            Return False
        End If

        'Add the margin distance to the base frame
        If ImagesToCombine(lIndexOfSquarest).Width > ImagesToCombine(lIndexOfSquarest).Height Then
            ' Landscape base: frames 1 onward are to sit side by side on page two, so each one's
            ' width is taken from the base side. What remains is the spare margin.
            For lFrame = 0 To FrameList.Length - 1
                ' Frame 0 is skipped because it goes on page one. Example: frames 1000x600,
                ' 300x500 and 400x500 make frame 0 the base at 1000. Then 1000-300-400 leaves 300,
                ' so the frames are combined.
                If lFrame = 0 Then
                    ' don't add margin
                Else
                    lTotalMarginDistance = lTotalMarginDistance - ImagesToCombine(lFrame).Width
                End If
            Next
            ' A negative remainder means the frames would overflow the base side, so each frame
            ' gets its own page instead.
            If lTotalMarginDistance >= 0 Then bolIsCombined = True
        Else
            ' Portrait or square base: frames 1 onward are stacked, so their heights are
            ' subtracted instead.
            For lFrame = 0 To FrameList.Length - 1
                If lFrame = 0 Then
                    'don't add margin 
                Else
                    lTotalMarginDistance = lTotalMarginDistance - ImagesToCombine(lFrame).Height
                End If
            Next
            If lTotalMarginDistance >= 0 Then bolIsCombined = True
        End If

        ' Half of the spare space is the starting offset, which centres the row or column. In the
        ' example above, 300\2 is 150, so frame 1 starts at x=150 and frame 2 at x=450, ending at
        ' 850 and leaving 150 on the right.
        lCurrentMargin = lTotalMarginDistance \ 2


        ' There is no Catch: an encoder or save failure goes to the caller. The Finally still
        ' disposes the canvases and the loaded frames.
        Try
            ' Frame 0 is used directly as page one only when it is both the base frame and already
            ' 1bpp. Otherwise it is centred on a blank 1bpp canvas as wide as the widest frame and
            ' as tall as the tallest.
            If (lIndexOfSquarest = 0) AndAlso (ImagesToCombine(0).PixelFormat = System.Drawing.Imaging.PixelFormat.Format1bppIndexed) Then
                ' Frame 0 itself becomes page one here, so no canvas is allocated for it.
                EncoderPlaceHolder = ImagesToCombine(lIndexOfSquarest)
            Else
                ' The canvas takes the base frame's resolution, so all pages share one DPI.
                EncoderPlaceHolder = New Bitmap(lMaxWidth, lMaxHeight, System.Drawing.Imaging.PixelFormat.Format1bppIndexed)
                EncoderPlaceHolder.SetResolution(ImagesToCombine(lIndexOfSquarest).HorizontalResolution, ImagesToCombine(lIndexOfSquarest).VerticalResolution)
                'Clear the bitmap to avoid stray memory pixels (these should be 0 per MS).
                ClearBitmap(EncoderPlaceHolder)
                ConvertToG4Tiff(ImagesToCombine(0), EncoderPlaceHolder, True, (EncoderPlaceHolder.Width - ImagesToCombine(0).Width) \ 2, (EncoderPlaceHolder.Height - ImagesToCombine(0).Height) \ 2)
            End If

            'Make the first page of a multipage document
            ' The pages are saved as CCITT Group 4 (fax), which takes only 1bpp
            ' images. That is why every page below is a Format1bppIndexed bitmap.
            lstPages.Add(EncoderPlaceHolder)

            ' In the combined case one shared canvas collects frames 1 onward, and it is added to
            ' the pages only after the loop.
            If bolIsCombined = True Then
                'Adding squaring capability
                'Prepare image to hold other pages so that we don't have to reallocate them each time
                ImagesToDispose = New Bitmap(lMaxWidth, lMaxHeight, System.Drawing.Imaging.PixelFormat.Format1bppIndexed)
                ImagesToDispose.SetResolution(ImagesToCombine(lIndexOfSquarest).HorizontalResolution, ImagesToCombine(lIndexOfSquarest).VerticalResolution)
                ClearBitmap(ImagesToDispose)
            End If

            ' Frame 0 is already on page one, so this loop starts at frame 1.
            For lFrame = 1 To FrameList.Length - 1
                If bolIsCombined = True Then
                    If ImagesToCombine(lIndexOfSquarest).Width > ImagesToCombine(lIndexOfSquarest).Height Then
                        ' Side by side: x advances by each frame's width, while y centres each
                        ' frame vertically. In the example, frame 1 sits at y=(600-500)\2=50.
                        ConvertToG4Tiff(ImagesToCombine(lFrame), ImagesToDispose, True, lCurrentMargin, (ImagesToDispose.Height - ImagesToCombine(lFrame).Height) \ 2)
                        lCurrentMargin = lCurrentMargin + ImagesToCombine(lFrame).Width
                    Else
                        ConvertToG4Tiff(ImagesToCombine(lFrame), ImagesToDispose, True, (ImagesToDispose.Width - ImagesToCombine(lFrame).Width) \ 2, lCurrentMargin)
                        lCurrentMargin = lCurrentMargin + ImagesToCombine(lFrame).Height
                    End If
                Else

                    ' Frames that do not fit together each get their own page, as wide as the widest
                    ' frame and as tall as the tallest, with the frame centred on it.
                    ImagesToDispose = New Bitmap(lMaxWidth, lMaxHeight, System.Drawing.Imaging.PixelFormat.Format1bppIndexed)
                    ImagesToDispose.SetResolution(ImagesToCombine(lIndexOfSquarest).HorizontalResolution, ImagesToCombine(lIndexOfSquarest).VerticalResolution)
                    ClearBitmap(ImagesToDispose)
                    ConvertToG4Tiff(ImagesToCombine(lFrame), ImagesToDispose, True, (ImagesToDispose.Width - ImagesToCombine(lFrame).Width) \ 2, (ImagesToDispose.Height - ImagesToCombine(lFrame).Height) \ 2)

                    'Add page to multipage document
                    lstPages.Add(ImagesToDispose)
                End If
            Next
            ' The shared canvas holding every frame from 1 onward becomes page two.
            If bolIsCombined = True Then
                lstPages.Add(ImagesToDispose)
            End If

            'Finish the multipage document
            Functions.Imaging.SaveG4Tiff(FullPath, lstPages)

            Return True
        Finally
            If EncoderPlaceHolder IsNot Nothing Then
                EncoderPlaceHolder.Dispose()
                EncoderPlaceHolder = Nothing
            End If
            If ImagesToDispose IsNot Nothing Then
                ImagesToDispose.Dispose()
                ImagesToDispose = Nothing
            End If
            ' Each loaded frame is disposed whether the save succeeded or threw.
            For lFrame = 0 To FrameList.Length - 1
                If ImagesToCombine(lFrame) IsNot Nothing Then
                    ImagesToCombine(lFrame).Dispose()
                    ImagesToCombine(lFrame) = Nothing
                End If
            Next
        End Try
    End Function

    ''' <summary>
    ''' Deletes a file even if it is read-only, and does nothing when the file does not exist. The
    ''' files DownloadFormat fetches are marked read-only, so removing them goes through here.
    ''' </summary>
    Public Sub DeleteROFile(ByVal file As String)
        Dim oFileToDelete As FileInfo

        oFileToDelete = New FileInfo(file)

        If oFileToDelete.Exists = True Then
            oFileToDelete.Attributes = oFileToDelete.Attributes And Not IO.FileAttributes.ReadOnly
            oFileToDelete.Delete()
        End If
    End Sub

    ''' <summary>
    ''' Makes sure every file of one format of an item is present in the item's design folder with
    ''' the right hash, downloading any that are missing or changed. The ByRef lists get "|"-joined
    ''' names, hashes and full paths in the same order, and lDownloadSize grows by the bytes
    ''' actually downloaded. Returns False on a remote error (or throws in batch mode), a path
    ''' outside the folder, too little disk space or a failed download.
    ''' </summary>
    Public Function DownloadFormat(ByVal sFormatID As String, ByVal oHeavyItem As PelnoRa.DORVODOR_LANLAREL_Item_Heavy, ByVal sDownloadMessage As String, ByRef sFileNameList As String, ByRef sFileHashList As String, ByRef sFileFullPathList As String, ByRef lDownloadSize As Long, ByVal BatchMode As Boolean) As Boolean
        Dim bolDownloadComplete As Boolean
        Dim oDirectoryInfo As System.IO.DirectoryInfo
        Dim sArchiveFileName As String = ""
        Dim oQueueFiles As PelnoRa.DORVODOR_LANLAREL_QueueFileCollection = Nothing
        Dim sArchiveList As String()
        Dim oFileInfo As FileInfo
        Dim oQueueFile As PelnoRa.DORVODOR_LANLAREL_QueueFile
        Dim i As Integer
        Dim sThisFilePath As String = ""


        ' Setting Design_ID first is what points Tables.Design.DesignPath at this item's folder,
        ' and every path below is built from it.
        Tables.Design.Design_ID = oHeavyItem.ID
        oDirectoryInfo = New System.IO.DirectoryInfo(Tables.Design.DesignPath)
        If oDirectoryInfo.Exists = False Then oDirectoryInfo.Create()

        ' If the vaults are running 2.4.0.0 or higher, use the new code for this section.
        If Functions.VersionNumberForCompare(Remote.DORVODORCoreVersion) > Functions.VersionNumberForCompare("2.4.0") Then
            ' Only the first component row is checked here. Its DFM_ATTR001 value is taken as the
            ' file name and its DFM_ATTR002 value is compared with the local file hash.
            sThisFilePath = Functions.CombinePath(Tables.Design.DesignPath, oHeavyItem.Formats.Item(sFormatID).Components.Row(1).Attributes.Item("DFM_ATTR001").Value, "", "", "", "", "", "")
            If File.Exists(sThisFilePath) = True Then
                ' On a match the name and hash lists are replaced, not appended to, while the path
                ' list is appended to, and nothing is downloaded.
                If Functions.GetFileHash(sThisFilePath) = oHeavyItem.Formats.Item(sFormatID).Components.Row(1).Attributes.Item("DFM_ATTR002").Value Then
                    sFileNameList = oHeavyItem.Formats.Item(sFormatID).Components.Row(1).Attributes.Item("DFM_ATTR001").Value
                    sFileHashList = oHeavyItem.Formats.Item(sFormatID).Components.Row(1).Attributes.Item("DFM_ATTR002").Value
                    sFileFullPathList = sFileFullPathList & sThisFilePath
                    Return True
                End If
            End If
        End If

        ' Queue2 returns per-file entries with hashes. The older call returns one "|"-separated
        ' string of file names, handled in the Else branch further down.
        Try
            If Remote.FunctionalityExists("AddLANLARELFilesToDownloadQueue2") = True Then
                oQueueFiles = Remote.AddLANLARELFilesToDownloadQueue2(sFormatID)
                ' An empty collection is turned into Nothing, so control falls to the archive
                ' branch. There sArchiveFileName is still empty, so the method returns False.
                If oQueueFiles.Count = 0 Then
                    oQueueFiles = Nothing
                End If
            Else
                sArchiveFileName = Remote.AddLANLARELFilesToDownloadQueue(sFormatID)
            End If
        Catch exAddToDownload As Exception
            ' Batch callers get a wrapped exception and no dialog. Interactive callers get a
            ' message and a False result.
            If BatchMode = True Then
                Throw New ApplicationException("Cannot Download Document " & oHeavyItem.DisplayName & vbNewLine & DFMex.FormatMessage(exAddToDownload.Message & vbNewLine & vbNewLine & "ItemName=" & oHeavyItem.DisplayName & vbNewLine & "ItemID=" & oHeavyItem.ID & vbNewLine & "FormatID=" & sFormatID), exAddToDownload)
            Else
                Functions.ShowMessage("Server Error", "Cannot Download Document " & oHeavyItem.DisplayName, DFMex.FormatMessage(exAddToDownload.Message & vbNewLine & vbNewLine & "ItemName=" & oHeavyItem.DisplayName & vbNewLine & "ItemID=" & oHeavyItem.ID & vbNewLine & "FormatID=" & sFormatID), Now.ToString & vbCrLf & exAddToDownload.ToString, True, 0, True)
            End If
            Return False
        End Try

        ' These lists are appended to, so anything the caller passed in is kept in front.
        If oQueueFiles IsNot Nothing Then
            For Each oQueueFile In oQueueFiles
                ' A queue name that resolves outside the design folder, for example through "..",
                ' stops the whole method before anything is written.
                If IsInsideFolder(Tables.Design.DesignPath, oQueueFile.OriginalFileName) = False Then Return False
                oFileInfo = New FileInfo(Path.Combine(Tables.Design.DesignPath, oQueueFile.OriginalFileName))
                ' A local file with a matching hash is reused as it is, and its size is not added
                ' to lDownloadSize.
                If oFileInfo.Exists = True AndAlso oQueueFile.FileHash = Functions.GetFileHash(oFileInfo.FullName) Then
                    sFileNameList = sFileNameList & oQueueFile.OriginalFileName
                    sFileHashList = sFileHashList & oQueueFile.FileHash
                    ' Rows appear to be 1-based, so Row(Count) is the last entry. A separator is
                    ' added unless this file has the last entry's vault name, so three files give
                    ' "A|B|C".
                    If oQueueFile.VaultFileName <> oQueueFiles.Row(oQueueFiles.Count).VaultFileName Then
                        sFileNameList = sFileNameList & "|"
                        sFileHashList = sFileHashList & "|"
                    End If
                Else
                    If oFileInfo.Exists = True Then
                        If System.IO.Directory.Exists(Functions.CombinePath(Tables.Design.DesignPath, "HASH Backups", "", "", "", "", "", "")) = False Then
                            System.IO.Directory.CreateDirectory(Functions.CombinePath(Tables.Design.DesignPath, "HASH Backups", "", "", "", "", "", ""))
                        End If
                        ' The old copy is moved, not deleted, to "HASH Backups" as its base name
                        ' plus the current time as an OLE Automation date number plus its
                        ' extension, so repeated backups of one file do not collide.
                        oFileInfo.MoveTo(Functions.CombinePath(Tables.Design.DesignPath, "HASH Backups", oFileInfo.Name.Substring(0, oFileInfo.Name.LastIndexOf(".")) & Now.ToOADate & oFileInfo.Extension, "", "", "", "", ""))
                        LogLocal(oFileInfo.Name & " copied to 'HASH Backups' to avoid overwrite. [Backup-DownloadFormat]")
                    End If
                    ' The size comes from the first component's DFM_ATTR003 value and is checked
                    ' on the drive named by the first character of the design path for each file.
                    ' A missing or zero size makes the called check throw, and that exception
                    ' leaves this method.
                    If FreeSpaceAvailable(CType(oHeavyItem.Formats.Item(sFormatID).Components.Row(1).Attributes.Item("DFM_ATTR003").Value, Long), New DriveInfo(Tables.Design.DesignPath.Substring(0, 1))) = False Then Return False
                    ' The full target path and the vault file name together decide which file is
                    ' fetched and where it lands.
                    bolDownloadComplete = Remote.FileDownload(Path.Combine(Tables.Design.DesignPath, oQueueFile.OriginalFileName), sDownloadMessage, sDownloadMessage, True, Nothing, True, oQueueFile.VaultFileName)
                    If bolDownloadComplete = False Then Return False
                    LogLocal(sDownloadMessage & " [Download]")
                    oFileInfo = New FileInfo(Path.Combine(Tables.Design.DesignPath, oQueueFile.OriginalFileName))
                    sFileNameList = sFileNameList & oQueueFile.OriginalFileName
                    sFileHashList = sFileHashList & oQueueFile.FileHash
                    ' The size is read after the download, so only bytes actually fetched are
                    ' counted.
                    lDownloadSize = lDownloadSize + oFileInfo.Length
                    If oQueueFile.VaultFileName <> oQueueFiles.Row(oQueueFiles.Count).VaultFileName Then
                        sFileNameList = sFileNameList & "|"
                        sFileHashList = sFileHashList & "|"
                    End If
                    ' Marking the file read-only is why deleting it later needs DeleteROFile.
                    oFileInfo.Attributes = oFileInfo.Attributes Or IO.FileAttributes.ReadOnly
                    oFileInfo = Nothing
                End If
                ' Full paths are listed for reused and downloaded files alike, with the same
                ' last-entry separator rule.
                sFileFullPathList = sFileFullPathList & Path.Combine(Tables.Design.DesignPath, oQueueFile.OriginalFileName)
                If oQueueFile.VaultFileName <> oQueueFiles.Row(oQueueFiles.Count).VaultFileName Then
                    sFileFullPathList = sFileFullPathList & "|"
                End If
            Next
            Return True
        Else
            ' Split on an empty string gives one empty element, which is why the emptiness check
            ' below decides the branch and not the array length.
            sArchiveList = Split(sArchiveFileName, "|")

            ' Unlike the queue branch, this one clears the three lists first, so they hold only
            ' this format's files.
            If sArchiveFileName <> "" Then
                sFileNameList = ""
                sFileHashList = ""
                sFileFullPathList = ""
                For i = 0 To UBound(sArchiveList)
                    If IsInsideFolder(Tables.Design.DesignPath, sArchiveList(i)) = False Then Return False
                    ' Each file's hash is fetched from the remote side by name and compared with
                    ' the local file's hash, one call per file.
                    If File.Exists(Path.Combine(Tables.Design.DesignPath, sArchiveList(i))) AndAlso Remote.GetRemoteFileHash(sArchiveList(i)) = Functions.GetFileHash(Path.Combine(Tables.Design.DesignPath, sArchiveList(i))) Then
                        sFileNameList = sFileNameList & sArchiveList(i)
                        sFileHashList = sFileHashList & Functions.GetFileHash(Path.Combine(Tables.Design.DesignPath, sArchiveList(i)))
                        If i < UBound(sArchiveList) Then
                            sFileNameList = sFileNameList & "|"
                            sFileHashList = sFileHashList & "|"
                        End If
                    Else
                        oFileInfo = New FileInfo(Path.Combine(Tables.Design.DesignPath, sArchiveList(i)))
                        If oFileInfo.Exists = True Then
                            If System.IO.Directory.Exists(Functions.CombinePath(Tables.Design.DesignPath, "HASH Backups", "", "", "", "", "", "")) = False Then
                                System.IO.Directory.CreateDirectory(Functions.CombinePath(Tables.Design.DesignPath, "HASH Backups", "", "", "", "", "", ""))
                            End If
                            oFileInfo.MoveTo(Functions.CombinePath(Tables.Design.DesignPath, "HASH Backups", oFileInfo.Name.Substring(0, oFileInfo.Name.LastIndexOf(".")) & Now.ToOADate & oFileInfo.Extension, "", "", "", "", ""))
                            LogLocal(oFileInfo.Name & " copied to 'HASH Backups' to avoid overwrite. [Backup-DownloadFormat]")
                        End If
                        ' No free-space check is made on this branch, and the vault file name is
                        ' passed as empty.
                        bolDownloadComplete = Remote.FileDownload(Path.Combine(Tables.Design.DesignPath, sArchiveList(i)), sDownloadMessage, sDownloadMessage, True, Nothing, True, "")
                        If bolDownloadComplete = True Then
                            LogLocal(sDownloadMessage & " [Download]")
                            oFileInfo = New FileInfo(Path.Combine(Tables.Design.DesignPath, sArchiveList(i)))
                            sFileNameList = sFileNameList & sArchiveList(i)
                            sFileHashList = sFileHashList & Functions.GetFileHash(oFileInfo.FullName)
                            lDownloadSize = lDownloadSize + oFileInfo.Length
                            If i < UBound(sArchiveList) Then
                                sFileNameList = sFileNameList & "|"
                                sFileHashList = sFileHashList & "|"
                            End If
                            oFileInfo.Attributes = oFileInfo.Attributes Or IO.FileAttributes.ReadOnly
                            oFileInfo = Nothing
                        Else
                            Return False
                        End If
                    End If
                    sFileFullPathList = sFileFullPathList & Path.Combine(Tables.Design.DesignPath, sArchiveList(i))
                    If i < UBound(sArchiveList) Then
                        sFileFullPathList = sFileFullPathList & "|"
                    End If
                Next
                Return True
            Else
                ' An empty archive list means the remote side gave nothing to download.
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns True only when the drive is ready, the file fits the FAT file size limit and the
    ''' free space is strictly larger than the file's length. Each refusal is explained to the user
    ''' in an alert.
    ''' </summary>
    Private Function FreeSpaceAvailable(ByVal SourceFile As FileInfo, ByVal TargetDrive As DriveInfo) As Boolean

        If SourceFile Is Nothing Then
            Throw New ArgumentNullException("SourceFile")
        End If

        If TargetDrive Is Nothing Then
            Throw New ArgumentNullException("TargetDrive")
        End If

        ' Loops while the drive is not ready. Retry checks again, and only Cancel leaves with
        ' False.
        While TargetDrive.IsReady = False
            If Functions.ShowAlert("Drive " & TargetDrive.Name & " is not ready.", "Drive not ready", "Retry", "Cancel", "", 1, 0, False) = "Cancel" Then
                Return False
            End If
        End While

        ' 4294967295 bytes is the largest file FAT allows. exFAT also contains "FAT" in its name,
        ' so it is excluded to avoid rejecting large files there.
        If TargetDrive.DriveFormat.ToUpper.Contains("FAT") = True AndAlso Not TargetDrive.DriveFormat.ToUpper.Contains("EXFAT") AndAlso SourceFile.Length > 4294967295L Then
            Functions.ShowAlert(SourceFile.Name & " is too large to fit on drive " & TargetDrive.Name & " because FAT drives have a maximum file size of 4GB.", "File too large.", "OK", "", "", 1, 0, False)
            Return False
        End If

        ' Equal sizes fail, since the free space must be strictly larger than the file.
        If TargetDrive.AvailableFreeSpace > SourceFile.Length Then
            Return True
        Else
            Functions.ShowAlert("There is not enough available free space on drive " & TargetDrive.Name & " for file " & SourceFile.Name & "." & vbCrLf & "Free space = " & CStr(TargetDrive.AvailableFreeSpace) & vbCrLf & "File Size = " & CStr(SourceFile.Length), "Disk Full", "OK", "", "", 1, 0, False)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Does the same checks as the FileInfo version from a byte count. DownloadFormat uses this one
    ''' with a size read from the format's attributes.
    ''' </summary>
    Private Function FreeSpaceAvailable(ByVal SourceSize As Long, ByVal TargetDrive As DriveInfo) As Boolean

        ' Zero or a negative size throws instead of returning False. For a missing size, the
        ' caller gets an exception, not an alert.
        If SourceSize <= 0 Then
            Throw New ArgumentException("The size of the source file must be specified", "SourceSize")
        End If

        If TargetDrive Is Nothing Then
            Throw New ArgumentNullException("TargetDrive")
        End If

        While TargetDrive.IsReady = False
            If Functions.ShowAlert("Drive " & TargetDrive.Name & " is not ready.", "Drive not ready", "Retry", "Cancel", "", 1, 0, False) = "Cancel" Then
                Return False
            End If
        End While

        If TargetDrive.DriveFormat.ToUpper.Contains("FAT") = True AndAlso Not TargetDrive.DriveFormat.ToUpper.Contains("EXFAT") AndAlso SourceSize > 4294967295L Then
            Functions.ShowAlert("The file is too large to fit on drive " & TargetDrive.Name & " because FAT drives have a maximum file size of 4GB.", "File too large.", "OK", "", "", 1, 0, False)
            Return False
        End If

        If TargetDrive.AvailableFreeSpace > SourceSize Then
            Return True
        Else
            Functions.ShowAlert("There is not enough available free space on drive " & TargetDrive.Name & " for the file." & vbCrLf & "Free space = " & CStr(TargetDrive.AvailableFreeSpace) & vbCrLf & "File Size = " & SourceSize.ToString, "Disk Full", "OK", "", "", 1, 0, False)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Reports whether a name, once joined to the base folder and fully resolved, still lies inside
    ''' that folder. DownloadFormat uses it to refuse names that climb out of the design folder.
    ''' </summary>
    Private Function IsInsideFolder(ByVal sBaseDir As String, ByVal sFileName As String) As Boolean
        Dim sBase As String
        Dim sFull As String

        If sFileName Is Nothing Then Return False
        If sBaseDir Is Nothing OrElse sBaseDir = "" Then sBaseDir = "."

        ' The trailing separator stops a sibling folder from passing. "C:\Designs\12" would
        ' otherwise match "C:\Designs\123\x.dwg". Likewise "..\x.dwg" under "C:\Designs\123"
        ' resolves to "C:\Designs\x.dwg" and fails.
        sBase = Path.GetFullPath(sBaseDir)
        If sBase.EndsWith(Path.DirectorySeparatorChar.ToString) = False Then sBase = sBase & Path.DirectorySeparatorChar
        sFull = Path.GetFullPath(Path.Combine(sBaseDir, sFileName))

        ' Case is ignored, since Windows paths are compared without regard to case.
        Return sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Returns a DFM_FILESHARING default value for a name in the scope of one library, company,
    ''' owner, product and folder, and sets sScope. Results are cached per key in m_oDefaultCache
    ''' until ClearDefaultCache runs.
    ''' </summary>
    Public Function GetFileShareDefaultString(ByVal sDefaultName As String, ByRef sScope As String, ByVal oParentInfo As PelnoRa.DORVODOR_ParentInfo) As String
        Dim sReturn As String
        Dim lStartTime As Integer
        Dim sParsedReturn As String()
        Dim sThisDefaultCallString As String
        Dim sScopeCache As String

        sReturn = ""
        sThisDefaultCallString = ""
        sScopeCache = ""

        lStartTime = Environment.TickCount

        m_iTotalDefaultCalls = m_iTotalDefaultCalls + 1

        ' The key joins the name and the five parent IDs with "||", so the same name under a
        ' different folder or product is cached separately.
        sThisDefaultCallString = sDefaultName & "||" & oParentInfo.Library_ID & "||" & oParentInfo.Company_ID & "||" & oParentInfo.Owner_ID & "||" & oParentInfo.Product_ID & "||" & oParentInfo.Folder_ID

        ' A cached entry holds "value||scope". Splitting it returns part 0 and puts part 1 into
        ' sScope without a remote call, so "X||Folder" gives "X" with the scope "Folder".
        If m_oDefaultCache.ContainsKey(sThisDefaultCallString) = True Then
            sParsedReturn = Split(CStr(m_oDefaultCache(sThisDefaultCallString)), "||")
            sScope = sParsedReturn(1)
            Return sParsedReturn(0)
        Else
            ' Whatever sScope holds after the remote call is cached with the value. Add would
            ' throw on a duplicate key, but the ContainsKey check above rules that out on this
            ' path.
            sReturn = Remote.GetDefaultValueString("DFM_FILESHARING", sDefaultName, sScope, oParentInfo.Library_ID, oParentInfo.Company_ID, oParentInfo.Owner_ID, oParentInfo.Product_ID, oParentInfo.Folder_ID)
            sScopeCache = sReturn & "||" & sScope
            m_oDefaultCache.Add(sThisDefaultCallString, (sScopeCache))
            Return sReturn
        End If

    End Function

#End Region
#End Region
#End Region

End Class
