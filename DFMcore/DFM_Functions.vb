Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text

Imports Xceed.Zip
Imports Xceed.Compression
Imports Xceed.FileSystem

''' <summary>
''' Shared helpers for files, folders, zip archives, DES text encryption, dialogs and string
''' formatting. Every member is Shared, so callers use the class name, and the only state is the
''' shared key and the exception helper below.
''' </summary>
Public Class DFM_Functions

    ''' <summary>
    ''' Shared exception helper. GetPropertiesFromConstants and RelativeDesignPath hand their errors
    ''' to its ThrowEx instead of throwing them directly.
    ''' </summary>
    Private Shared DFMex As New DFM_Exception
    ''' <summary>
    ''' Key that CalculateAssemblyHash passes to EncryptText. It can only be written through the Key
    ''' property, so that property must be set, with at least eight characters, before
    ''' CalculateAssemblyHash is called.
    ''' </summary>
    Private Shared sKey As String = ""

#Region "Public Function Collections"

    ''' <summary>
    ''' These helper collections are shared instances created when the class is first used, so every
    ''' caller reaches the same objects.
    ''' </summary>
    Public Shared Database As New DFM_Functions_DB

    Public Shared Imaging As New DFM_Functions_Imaging

    Public Shared Portal As New DFM_Functions_Portal

    Public Shared Serialization As New DFM_Functions_Serialization

    Public Shared UI As New DFM_Functions_UI

    Public Shared vb5 As New DFM_Functions_VB5

#End Region

    ''' <summary>
    ''' Write-only and Friend, so code in this assembly can set the key but nothing can read it back
    ''' through this class.
    ''' </summary>
    Friend Shared WriteOnly Property Key() As String
        Set(ByVal value As String)
            sKey = value
        End Set
    End Property

#Region "FileSystem Methods"
    ''' <summary>
    ''' Writes each byte as an unpadded decimal number with single spaces between them, so bytes 0,
    ''' 16 and 255 become "0 16 255". There is no Catch, so a Nothing array raises its error to the
    ''' caller of GetFileHash.
    ''' </summary>
    Private Shared Function ByteHashToString(ByVal bytHash() As Byte) As String
        Dim ByteHash As Byte
        Dim stbHash As System.Text.StringBuilder

        ByteHashToString = ""

        Try
            stbHash = New System.Text.StringBuilder(bytHash.Length)
            For Each ByteHash In bytHash
                stbHash.Append(ByteHash.ToString & " ")
            Next
            ' Trim drops the space appended after the last byte.
            ByteHashToString = stbHash.ToString.Trim
        Finally
            stbHash = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Clears the read-only flag from the files directly in the folder and from the folder itself,
    ''' then handles subfolders. With recursion, each subfolder gets a nested call that clears its
    ''' own files and flag; without it, only the subfolders' own flags are cleared. Any exception
    ''' returns False and leaves the changes already made in place. A nested call's False result is
    ''' ignored.
    ''' </summary>
    Public Shared Function ClearReadOnlyAttributes(ByVal sDirectoryPath As String, _
                                            ByVal bRecursiveClearing As Boolean) As Boolean

        Dim diCurrentDirectory As System.IO.DirectoryInfo = Nothing

        Try
            diCurrentDirectory = New DirectoryInfo(sDirectoryPath)

            Dim fiCurrentFile As FileInfo
            For Each fiCurrentFile In diCurrentDirectory.GetFiles
                ' The And / And Not mask removes only the ReadOnly bit and keeps other attributes
                ' such as Hidden or Archive.
                If (fiCurrentFile.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    fiCurrentFile.Attributes = fiCurrentFile.Attributes And Not (FileAttributes.ReadOnly)
                End If
            Next

            If (diCurrentDirectory.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                diCurrentDirectory.Attributes = diCurrentDirectory.Attributes And Not (FileAttributes.ReadOnly)
            End If

            Dim diSubDirectory As DirectoryInfo
            For Each diSubDirectory In diCurrentDirectory.GetDirectories
                If bRecursiveClearing Then
                    ClearReadOnlyAttributes(diSubDirectory.FullName, bRecursiveClearing)
                Else
                    If (diSubDirectory.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        diSubDirectory.Attributes = diSubDirectory.Attributes And Not (FileAttributes.ReadOnly)
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        Finally
            diCurrentDirectory = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Joins up to eight parts with Path.Combine, left to right. Optional parts default to an empty
    ''' string, which Path.Combine ignores, and a Nothing part is skipped, so CombinePath("C:\a",
    ''' "b") returns "C:\a\b". A rooted later part makes Path.Combine discard everything before it.
    ''' </summary>
    Public Shared Function CombinePath(ByVal sPath1 As String, ByVal sPath2 As String, Optional ByVal sPath3 As String = "", Optional ByVal sPath4 As String = "", Optional ByVal sPath5 As String = "", Optional ByVal sPath6 As String = "", Optional ByVal sPath7 As String = "", Optional ByVal sPath8 As String = "") As String
        Dim sCombinedPath As String = ""

        sCombinedPath = sPath1
        If sPath2 IsNot Nothing Then sCombinedPath = Path.Combine(sCombinedPath, sPath2)
        If sPath3 IsNot Nothing Then sCombinedPath = Path.Combine(sCombinedPath, sPath3)
        If sPath4 IsNot Nothing Then sCombinedPath = Path.Combine(sCombinedPath, sPath4)
        If sPath5 IsNot Nothing Then sCombinedPath = Path.Combine(sCombinedPath, sPath5)
        If sPath6 IsNot Nothing Then sCombinedPath = Path.Combine(sCombinedPath, sPath6)
        If sPath7 IsNot Nothing Then sCombinedPath = Path.Combine(sCombinedPath, sPath7)
        If sPath8 IsNot Nothing Then sCombinedPath = Path.Combine(sCombinedPath, sPath8)

        CombinePath = sCombinedPath
    End Function


    ''' <summary>
    ''' Returns False without deleting for short paths and for folders under Windows, the system
    ''' folder, Program Files, the desktop's profile root or the application's own base folder.
    ''' Otherwise it clears read-only flags and deletes, turning any failure into False.
    ''' </summary>
    Public Shared Function DeleteDirectory(ByVal sDirectoryPath As String, ByVal bRecursiveDelete As Boolean) As Boolean


        ' The original casing is kept for the real delete; the upper-cased copy is used only for
        ' the case-insensitive prefix checks below.
        Dim sDeletePath As String = sDirectoryPath
        sDirectoryPath = sDirectoryPath.ToUpper

        ' A bare drive root such as "C:\" has three characters and is refused here.
        If sDirectoryPath.Length < 4 Then Return False
        If sDirectoryPath.StartsWith(Environment.ExpandEnvironmentVariables("%WINDIR%").ToUpper) Then Return False
        ' The <> "" guard skips this check when the system path cannot be resolved.
        If Environment.SystemDirectory <> "" AndAlso sDirectoryPath.StartsWith(Environment.SystemDirectory.ToUpper) Then Return False
        If Environment.GetFolderPath(Environment.SpecialFolder.System) <> "" AndAlso sDirectoryPath.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.System).ToUpper) Then Return False
        If Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) <> "" AndAlso sDirectoryPath.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles).ToUpper) Then Return False
        Try
            Dim sDesktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            ' Keeps the text up to the second backslash, so a desktop at C:\Users\name\Desktop
            ' gives "C:\Users" and any path under that profile root is refused. If the desktop
            ' path has fewer than two backslashes, the Substring throws and this check is skipped.
            Dim sDesktopDrive As String = sDesktopPath.Substring(0, sDesktopPath.IndexOf("\", sDesktopPath.IndexOf("\") + 1))
            If sDirectoryPath.StartsWith(sDesktopDrive.ToUpper) Then Return False
        Catch ex As Exception
        End Try
        ' Protects the running application's own folder and everything beneath it.
        If sDirectoryPath.StartsWith(AppDomain.CurrentDomain.BaseDirectory.ToUpper) Then Return False

        Try
            ' Read-only files or folders would make Directory.Delete fail, so their flags are
            ' cleared first, to the same depth the delete will reach. Without recursion,
            ' Directory.Delete throws for a folder that is not empty, and that also becomes False.
            ClearReadOnlyAttributes(sDeletePath, bRecursiveDelete)
            Directory.Delete(sDeletePath, bRecursiveDelete)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Lists every file below the folder, always including subfolders, with the same exclusion
    ''' rules as GetDirFiles. It returns True at the first file FileLocked reports, and False for a
    ''' folder with no files.
    ''' </summary>
    Public Shared Function DirectoryFilesLocked(ByVal sDirectoryPath As String, Optional ByVal bExcludeTempFiles As Boolean = False, Optional ByVal aExcludedFiles As ArrayList = Nothing, Optional ByVal aExcludedDirectories As ArrayList = Nothing) As Boolean
        Dim aDirFiles As New ArrayList
        Dim sCurrentFilename As String

        GetDirFiles(sDirectoryPath, True, aDirFiles, bExcludeTempFiles, aExcludedFiles, aExcludedDirectories)

        ' FileLocked reports any failure to open for writing, so a read-only or access-denied file
        ' also counts as locked here.
        For Each sCurrentFilename In aDirFiles
            If FileLocked(sCurrentFilename) Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns the value ready for a LIKE literal: quotes are doubled and the characters
    ''' [, ], * and % are bracketed so that they match literally.
    ''' </summary>
    Friend Shared Function EscapeLikeValue(ByVal sValue As String) As String
        ' For example, it's*50% becomes it''s[*]50[%]. Every other character is copied unchanged.
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In sValue
            If c = "["c OrElse c = "]"c OrElse c = "*"c OrElse c = "%"c Then
                sb.Append("[").Append(c).Append("]")
            ElseIf c = "'"c Then
                sb.Append("''")
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function

    Public Shared Function GetDirectory(Optional ByVal sDescription As String = "Select a Directory", Optional ByVal sDefaultSelectedPath As String = "", Optional ByVal bShowNewFolderButton As Boolean = True) As String
        ' Shows a modal folder picker rooted at the desktop and returns the chosen path, or ""
        ' when the user cancels.
        Dim dlgDirectory As New FolderBrowserDialog

        dlgDirectory.RootFolder = Environment.SpecialFolder.Desktop
        ' If the dialog rejects the default path, the call falls back to no preselection instead
        ' of failing.
        Try
            dlgDirectory.SelectedPath = sDefaultSelectedPath
        Catch ex As Exception
            dlgDirectory.SelectedPath = ""
        End Try
        dlgDirectory.Description = sDescription
        dlgDirectory.ShowNewFolderButton = bShowNewFolderButton

        If dlgDirectory.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return dlgDirectory.SelectedPath
        End If
        Return ""
    End Function

    Public Shared Function GetFile(Optional ByVal sInitialDir As String = "", Optional ByVal sTitle As String = "Select a File", Optional ByVal sFilter As String = "File (*.*)|*.*", Optional ByVal bMultiSelect As Boolean = False) As String
        ' Returns every selected path joined by "|", such as "C:\a.txt|C:\b.txt" with multiselect,
        ' a single path otherwise, or "" on cancel. Callers must split on "|" when bMultiSelect is
        ' True.
        Dim dlgFileOpen As New OpenFileDialog()

        If sInitialDir = "" Then
            dlgFileOpen.InitialDirectory = ""
        Else
            ' If the dialog rejects the initial folder, it falls back to the desktop.
            Try
                dlgFileOpen.InitialDirectory = sInitialDir
            Catch ex As Exception
                dlgFileOpen.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            End Try
        End If

        dlgFileOpen.Title = sTitle
        dlgFileOpen.Filter = sFilter
        dlgFileOpen.FilterIndex = 1
        ' With RestoreDirectory False, the process's current directory can be left wherever the
        ' user browsed.
        dlgFileOpen.RestoreDirectory = False
        dlgFileOpen.Multiselect = bMultiSelect
        ' CheckFileExists means only existing files can be returned, and DereferenceLinks returns
        ' a shortcut's target instead of the .lnk file.
        dlgFileOpen.CheckFileExists = True
        dlgFileOpen.DereferenceLinks = True

        If dlgFileOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return Join(dlgFileOpen.FileNames, "|")
        End If

        Return ""
    End Function


    ''' <summary>
    ''' Tries an exclusive write open and closes it at once. Under On Error Resume Next, any failure
    ''' leaves Err set and returns True: another process holding the file, a read-only file, denied
    ''' access or a missing file. A clean open returns the default, False.
    ''' </summary>
    Public Shared Function FileLocked(ByVal sFileName As String) As Boolean
        On Error Resume Next
        Dim Stream As Stream = File.Open(sFileName, FileMode.Open, FileAccess.Write, FileShare.None)
        ' If the open failed, Stream is Nothing and this Close raises a second error, which On
        ' Error Resume Next also swallows.
        Stream.Close()
        If Err.Number Then
            FileLocked = True
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Uses the largest unit the size strictly exceeds, with one decimal from KB upward: 1536 gives
    ''' "1.5 KB", while exactly 1024 stays in bytes as "1,024 bytes". FormatNumber groups digits, so
    ''' the separators follow the current culture.
    ''' </summary>
    Public Shared Function FormatFileLen(ByVal Bytes As Long) As String
        If Bytes > 1073741824 Then
            FormatFileLen = FormatNumber(Bytes / 1073741824, 1, TriState.True) & " GB"
        ElseIf Bytes > 1048576 Then
            FormatFileLen = FormatNumber(Bytes / 1048576, 1, TriState.True) & " MB"
        ElseIf Bytes > 1024 Then
            FormatFileLen = FormatNumber(Bytes / 1024, 1, TriState.True) & " KB"
        Else
            FormatFileLen = FormatNumber(Bytes, 0, TriState.True) & " bytes"
        End If
    End Function

    ''' <summary>
    ''' Returns the file's SHA-1 as 20 space-separated decimal byte values via ByteHashToString.
    ''' There is no Catch, so a missing or unreadable file throws to the caller after the Finally
    ''' closes whatever was opened.
    ''' </summary>
    Public Shared Function GetFileHash(ByVal vstrFileName As String) As String
        Dim stmFile As Stream = Nothing
        Dim shmHash As SHA1Managed = Nothing

        GetFileHash = ""

        Try
            shmHash = New SHA1Managed
            ' FileShare.Read lets other readers keep the file open during hashing, but the open
            ' fails if another process has the file open for writing.
            stmFile = System.IO.File.Open(vstrFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            GetFileHash = ByteHashToString(shmHash.ComputeHash(stmFile))
        Finally
            If stmFile IsNot Nothing Then stmFile.Close()
            stmFile = Nothing
            ' The Finally runs whether or not hashing succeeded, releasing the stream and the hash
            ' object either way.
            If shmHash IsNot Nothing Then shmHash.Clear()
            shmHash = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Unlike GetFileHash, this encodes the 16-byte MD5 digest as a 24-character Base64 string, so
    ''' the two results differ in format as well as algorithm. Errors opening the file propagate to
    ''' the caller.
    ''' </summary>
    Public Shared Function GetFileHashMD5(ByVal vstrFileName As String) As String
        Dim stmFile As Stream = Nothing
        Dim md5 As New MD5CryptoServiceProvider

        GetFileHashMD5 = ""

        Try
            stmFile = System.IO.File.Open(vstrFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            GetFileHashMD5 = Convert.ToBase64String _
            (md5.ComputeHash(stmFile))
        Finally
            If stmFile IsNot Nothing Then stmFile.Close()
            stmFile = Nothing
            If md5 IsNot Nothing Then md5.Clear()
            md5 = Nothing
        End Try
    End Function

    ''' <summary>
    ''' FileInfo.Length throws FileNotFoundException for a path that does not exist, so callers get
    ''' an exception rather than 0.
    ''' </summary>
    Public Shared Function GetFileSize(ByVal vstrFileInfo As String) As Long
        Dim fInfo As FileInfo

        fInfo = New FileInfo(vstrFileInfo)

        GetFileSize = fInfo.Length
        fInfo = Nothing
    End Function


    ''' <summary>
    ''' Checks, with user alerts, whether SourceFile fits on TargetDrive. It waits on a not-ready
    ''' drive until it becomes ready or Cancel is chosen, rejects files larger than FAT allows, and
    ''' then requires free space strictly greater than the file length.
    ''' </summary>
    Public Shared Function GetFreeSpaceAvailable(ByVal SourceFile As FileInfo, ByVal TargetDrive As DriveInfo) As Boolean
        If SourceFile Is Nothing Then Throw New ArgumentNullException("SourceFile")
        If TargetDrive Is Nothing Then Throw New ArgumentNullException("TargetDrive")

        ' Loops while the drive stays not ready. Any answer other than "Cancel" tests IsReady
        ' again.
        While Not TargetDrive.IsReady
            If (DFM_Core.Functions.ShowAlert("Drive " & TargetDrive.Name & " is not ready.", "Drive not ready", "Retry", "Cancel")) = "Cancel" Then
                Return False
            End If
        End While

        ' FAT12, FAT16 and FAT32 formats contain "FAT". exFAT also contains it, so it is excluded
        ' explicitly, since it has no 4 GB per-file limit.
        If TargetDrive.DriveFormat.ToUpper.Contains("FAT") AndAlso Not TargetDrive.DriveFormat.ToUpper.Contains("EXFAT") Then
            ' 4294967295 is 2^32 - 1 bytes, the largest file FAT32 can hold; one byte more is
            ' rejected.
            If SourceFile.Length > 4294967295 Then
                DFM_Core.Functions.ShowAlert(SourceFile.Name & " is too large to fit on drive " & TargetDrive.Name & " because FAT drives have a maximum file size of 4GB.", "File too large.")
                Return False
            End If
        End If

        ' Equal free space and size fails: 1000 bytes free for a 1000-byte file shows the Disk
        ' Full alert.
        If TargetDrive.AvailableFreeSpace > SourceFile.Length Then
            Return True
        Else
            DFM_Core.Functions.ShowAlert("There is not enough available free space on drive " & TargetDrive.Name & " for file " & SourceFile.Name & "." & vbCrLf & "Free space = " & TargetDrive.AvailableFreeSpace.ToString() & vbCrLf & _
            "File Size = " & SourceFile.Length.ToString(), "Disk Full")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same checks as the FileInfo overload, for a bare size. A size of zero or less is rejected up
    ''' front with ArgumentException, so empty files cannot be checked this way.
    ''' </summary>
    Public Shared Function GetFreeSpaceAvailable(ByVal SourceSize As Long, ByVal TargetDrive As DriveInfo) As Boolean
        If SourceSize <= 0 Then Throw New ArgumentException("The size of the source file must be specified", "SourceSize")
        If TargetDrive Is Nothing Then Throw New ArgumentNullException("TargetDrive")

        While Not TargetDrive.IsReady
            If (DFM_Core.Functions.ShowAlert("Drive " & TargetDrive.Name & " is not ready.", "Drive not ready", "Retry", "Cancel")) = "Cancel" Then
                Return False
            End If
        End While

        If TargetDrive.DriveFormat.ToUpper.Contains("FAT") AndAlso Not TargetDrive.DriveFormat.ToUpper.Contains("EXFAT") Then
            If SourceSize > 4294967295 Then
                DFM_Core.Functions.ShowAlert("The file is too large to fit on drive " & TargetDrive.Name & " because FAT drives have a maximum file size of 4GB.", "File too large.")
                Return False
            End If
        End If

        If TargetDrive.AvailableFreeSpace > SourceSize Then
            Return True
        Else
            DFM_Core.Functions.ShowAlert("There is not enough available free space on drive " & TargetDrive.Name & " for the file." & vbCrLf & "Free space = " & TargetDrive.AvailableFreeSpace.ToString() & vbCrLf & "File Size = " & SourceSize.ToString(), "Disk Full")
            Return False
        End If
    End Function


    ''' <summary>
    ''' Returns the free bytes available on the drive named by TargetDrive, such as "C" or "C:\". A
    ''' drive that is not ready throws ArgumentNullException, with the message text as its parameter
    ''' name, instead of showing an alert.
    ''' </summary>
    Public Shared Function GetFreeSpaceAvailable(ByVal TargetDrive As String) As Long
        Dim diTarget As DriveInfo

        diTarget = New DriveInfo(TargetDrive)
        If diTarget.IsReady Then
            Return diTarget.AvailableFreeSpace
        Else
            Throw New ArgumentNullException("Drive " & diTarget.Name & " is not ready")
        End If

    End Function

    ''' <summary>
    ''' Free space as a whole percentage of total size: 25 GB free of 100 GB gives 25.
    ''' Convert.ToInt32 rounds halves to the nearest even number, so 12.5 gives 12 and 13.5 gives
    ''' 14. A drive that is not ready throws, as in GetFreeSpaceAvailable.
    ''' </summary>
    Public Shared Function GetFreeSpacePercentageAvailable(ByVal TargetDrive As String) As Integer
        Dim diTarget As DriveInfo

        diTarget = New DriveInfo(TargetDrive)
        If diTarget.IsReady Then
            Return Convert.ToInt32(CType(diTarget.AvailableFreeSpace, Double) / CType(diTarget.TotalSize, Double) * 100)
        Else
            Throw New ArgumentNullException("Drive " & diTarget.Name & " is not ready")
        End If

    End Function


    ''' <summary>
    ''' CreateDirectory builds every missing parent folder and does nothing if the folder already
    ''' exists.
    ''' </summary>
    Public Shared Sub MakeDirectory(ByVal sDirectoryPath As String)
        Directory.CreateDirectory(sDirectoryPath)
    End Sub

    ''' <summary>
    ''' Matches whole strings, ordinal and case-insensitive, so "C:\Temp" matches "c:\temp" but not
    ''' "C:\Temp\". A Nothing list returns False.
    ''' </summary>
    Public Shared Function CaseInsensitiveArrayListStringContains(ByVal aList As ArrayList, ByVal sString As String) As Boolean
        Dim bRetVal As Boolean = False
        Dim sThisItem As String

        If aList Is Nothing Then
            bRetVal = False
            Exit Function
        End If

        For Each sThisItem In aList
            If String.Equals(sThisItem, sString, StringComparison.OrdinalIgnoreCase) Then
                bRetVal = True
                Exit For
            End If
        Next

        Return bRetVal
    End Function


    ''' <summary>
    ''' Any last-access, creation or last-write stamp outside the window from dteMaxDate up to
    ''' dteMinDate is reset on disk to dteNewFileDate, so every file has timestamps a zip entry can
    ''' store. Note that dteMaxDate is the lower bound and dteMinDate the upper one. The files
    ''' themselves are changed, not copies.
    ''' </summary>
    Public Shared Sub CheckFileDatesForZip(ByVal aFilenames As ArrayList)
        Dim sFilename As String
        Dim fiFileInfo As FileInfo = Nothing
        Dim dteNewFileDate As DateTime = New DateTime(1980, 1, 1, 12, 0, 0)
        Dim dteMaxDate As DateTime = New DateTime(1980, 1, 1, 12, 0, 0)
        Dim dteMinDate As DateTime = New DateTime(2106, 12, 31, 12, 0, 0)

        For Each sFilename In aFilenames
            fiFileInfo = New FileInfo(sFilename)

            If fiFileInfo.LastAccessTime < dteMaxDate OrElse fiFileInfo.LastAccessTime > dteMinDate Then
                fiFileInfo.LastAccessTime = dteNewFileDate
            End If
            If fiFileInfo.CreationTime < dteMaxDate OrElse fiFileInfo.CreationTime > dteMinDate Then
                fiFileInfo.CreationTime = dteNewFileDate
            End If
            If fiFileInfo.LastWriteTime < dteMaxDate OrElse fiFileInfo.LastWriteTime > dteMinDate Then
                fiFileInfo.LastWriteTime = dteNewFileDate
            End If
            fiFileInfo = Nothing
        Next
    End Sub
    'DIM: This method recursively checks the directory tree for all of the files and directories.
    Public Shared Sub GetDirFiles(ByVal sRootPath As String, ByVal bIncludeSubDirectories As Boolean, ByRef aDirFiles As ArrayList, Optional ByVal bExcludeTempFiles As Boolean = False, Optional ByVal aExcludedFiles As ArrayList = Nothing, Optional ByVal aExcludedDirectories As ArrayList = Nothing)
        ' Appends to the caller's aDirFiles: this folder's files first, then each subfolder's
        ' tree, depth-first. Exclusion lists are matched against the full paths that
        ' Directory.GetFiles and GetDirectories return, so entries must be full paths in the same
        ' form. An excluded folder skips its whole subtree.
        Dim sFilename As String
        Dim sDirectoryName As String

        ' Nothing lists are replaced here so the recursive calls below receive real lists. The
        ' caller's variables are unaffected because these parameters are ByVal.
        If aExcludedDirectories Is Nothing Then aExcludedDirectories = New ArrayList
        If aExcludedFiles Is Nothing Then aExcludedFiles = New ArrayList

        For Each sFilename In Directory.GetFiles(sRootPath)
            If Not CaseInsensitiveArrayListStringContains(aExcludedFiles, sFilename) Then
                If bExcludeTempFiles Then
                    ' Because of OrElse, a file is left out only when its name both starts with
                    ' "~" and ends with ".TMP" (extension case-insensitive). "~doc.tmp" is
                    ' skipped, but "~doc.docx" and "x.tmp" are kept.
                    If Not Path.GetFileName(sFilename).StartsWith("~") OrElse Not Path.GetFileName(sFilename).ToUpper.EndsWith(".TMP") Then
                        aDirFiles.Add(sFilename)
                    End If
                Else
                    aDirFiles.Add(sFilename)
                End If
            End If
        Next

        If bIncludeSubDirectories Then
            For Each sDirectoryName In Directory.GetDirectories(sRootPath)
                If Not CaseInsensitiveArrayListStringContains(aExcludedDirectories, sDirectoryName) Then
                    GetDirFiles(sDirectoryName, bIncludeSubDirectories, aDirFiles, bExcludeTempFiles, aExcludedFiles, aExcludedDirectories)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the archive and copies its contents into sTargetDir. sPassword is the default password
    ''' for encrypted entries. The Xceed licence key is assigned before any archive object is
    ''' created.
    ''' </summary>
    Public Shared Sub UnZip(ByVal sZipFileFullPath As String, ByVal sTargetDir As String, ByVal sPassword As String)
        Dim objZip As ZipArchive
        Dim objFolder As DiskFolder

        Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-ZIP-LICENSE-KEY"

        objZip = New ZipArchive(New Xceed.FileSystem.DiskFile(sZipFileFullPath))
        objFolder = New Xceed.FileSystem.DiskFolder(sTargetDir)

        objZip.DefaultDecryptionPassword = sPassword

        objZip.CopyFilesTo(objFolder, True, True)
    End Sub

    ''' <summary>
    ''' Collects the files under sSourceDirPath with GetDirFiles, then passes them to ZipFiles with
    ''' that same folder as the root, so entry paths are relative to it.
    ''' </summary>
    Public Shared Sub ZipDirectory(ByVal sZipFileFullPath As String, ByVal sSourceDirPath As String, ByVal bIncludeSubDirectories As Boolean, ByVal sPassword As String, Optional ByVal bUseStoreCompression As Boolean = False, Optional ByVal bExcludeTempFiles As Boolean = False, Optional ByVal aExcludedFiles As ArrayList = Nothing, Optional ByVal aExcludedDirectories As ArrayList = Nothing)
        Dim aFilenames As New ArrayList

        ' Beginning at the top source directory (for recursive builds), 
        ' determine all of the files for the directory structure.  
        ' This routine builds the aFilenames list as sources are found.
        ' sSourceDirPath needs to be the full path 

        ' Strip off ending slash if it is there.
        If sSourceDirPath.EndsWith("\") Then
            ' Without the trailing backslash, the root's length matches the prefix that
            ' Path.GetDirectoryName returns for its files, which ZipFiles relies on when it cuts
            ' out relative paths.
            sSourceDirPath = sSourceDirPath.Remove(sSourceDirPath.Length - 1, 1)
        End If

        GetDirFiles(sSourceDirPath, bIncludeSubDirectories, aFilenames, bExcludeTempFiles, aExcludedFiles, aExcludedDirectories)

        ' Pass the list of files to be zipped to the method.
        ZipFiles(aFilenames, sSourceDirPath, sZipFileFullPath, sPassword, bUseStoreCompression)

    End Sub
    ''' <summary>
    ''' Rebuilds the zip at sZipFileFullPath from the listed files. Any existing archive is deleted,
    ''' file dates are normalized, and each file is added under its folder relative to
    ''' sSourceRootPath, all inside one BeginUpdate/EndUpdate batch. Every file must lie under
    ''' sSourceRootPath, or the Substring that cuts out the relative path fails or yields a wrong
    ''' folder.
    ''' </summary>
    Public Shared Sub ZipFiles(ByVal aFilenames As ArrayList, ByVal sSourceRootPath As String, ByVal sZipFileFullPath As String, ByVal sPassword As String, Optional ByVal bUseStoreCompression As Boolean = False)
        Dim sFilename As String
        Dim sZipFileSubPath As String = ""
        Dim sZipFileName As String
        Dim objDiskFile As Xceed.FileSystem.DiskFile = Nothing
        Dim objDestinationFolder As ZippedFolder = Nothing
        Dim objZipArchive As ZipArchive = Nothing

        Try
            ' Strip off ending slash in source root path (if there)
            If sSourceRootPath.EndsWith("\") Then
                sSourceRootPath = sSourceRootPath.Remove(sSourceRootPath.Length - 1, 1)
            End If

            ' Make sure the dates of the files are within range for zipping.
            CheckFileDatesForZip(aFilenames)

            sZipFileName = System.IO.Path.GetFileName(sZipFileFullPath)

            Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-ZIP-LICENSE-KEY"
            objDiskFile = New Xceed.FileSystem.DiskFile(sZipFileFullPath)

            If objDiskFile.Exists Then
                ' Deleting first means the archive holds only this call's files, with no entries
                ' left from an earlier run.
                objDiskFile.Delete()
            End If

            objDiskFile.Create()

            objZipArchive = New ZipArchive(objDiskFile)
            ' The password must be set before files are copied in, since it applies to every file
            ' added afterwards.
            objZipArchive.DefaultEncryptionPassword = sPassword

            ' All additions below are grouped into one update, which EndUpdate completes.
            objZipArchive.BeginUpdate()

            objZipArchive.AllowSpanning = True
            If bUseStoreCompression Then
                ' None stores files uncompressed, which is faster for data that is already
                ' compressed; Highest trades speed for a smaller archive.
                objZipArchive.DefaultCompressionLevel = CompressionLevel.None
            Else
                objZipArchive.DefaultCompressionLevel = CompressionLevel.Highest
            End If


            Try
                For Each sFilename In aFilenames
                    ' objDiskFile is reused for each source file; the archive already holds the
                    ' zip file it was built on.
                    objDiskFile = New Xceed.FileSystem.DiskFile(sFilename)

                    ' Get just the directory portion of the filename.
                    sZipFileSubPath = System.IO.Path.GetDirectoryName(sFilename)

                    ' Strip off the common path portion.
                    sZipFileSubPath = sZipFileSubPath.Substring(sSourceRootPath.Length, sZipFileSubPath.Length - sSourceRootPath.Length)

                    ' If zipping up the root directory, set path to backslash.  Otherwise, the folder is misnamed periods.
                    If sZipFileSubPath = String.Empty Then sZipFileSubPath = "\"

                    ' With root "C:\Data", the file "C:\Data\Sub\a.txt" gives "\Sub", while
                    ' "C:\Data\a.txt" gives "" and becomes "\". GetFolder returns that folder
                    ' inside the archive.
                    objDestinationFolder = objZipArchive.GetFolder(sZipFileSubPath)
                    objDiskFile.CopyTo(objDestinationFolder, False)
                Next
            Finally
                ' EndUpdate sits in a Finally, so the update is closed even when a copy throws.
                ' Files added before the failure are still written, and the exception then
                ' propagates.
                objZipArchive.EndUpdate()
            End Try

        Finally
        End Try
    End Sub

#End Region

#Region "Encoding Functions"

    ''' <summary>
    ''' DES-encrypts the UTF-8 text and returns Base64. The key is the first eight characters of
    ''' strEncrKey, and the IV is the fixed one below, so the same text and key always give the same
    ''' output. Any failure returns "", including a key shorter than eight characters or one whose
    ''' first eight characters encode to more than eight UTF-8 bytes.
    ''' </summary>
    Public Shared Function EncryptText(ByVal strText As String, ByVal strEncrKey As String) As String
        Dim byKey() As Byte = {}
        ' DecryptText must use the same IV bytes, or the first block decrypts wrongly.
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim inputByteArray() As Byte
        Dim encryptor As DESCryptoServiceProvider
        Dim mStream As MemoryStream
        Dim cStream As CryptoStream

        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(strEncrKey.Substring(0, 8))
            encryptor = New DESCryptoServiceProvider
            inputByteArray = System.Text.Encoding.UTF8.GetBytes(strText)
            mStream = New MemoryStream

            cStream = New CryptoStream(mStream, encryptor.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
            cStream.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock writes the padded last block; reading mStream before it would lose
            ' the tail.
            cStream.FlushFinalBlock()

            EncryptText = Convert.ToBase64String(mStream.ToArray())
        Catch ex As Exception
            EncryptText = ""
        Finally
            byKey = Nothing
            IV = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reverses EncryptText with the same key rule and IV: Base64 in, UTF-8 text out. Bad Base64, a
    ''' wrong key or corrupt data returns "". A Nothing strText throws at the array declaration,
    ''' which sits outside the Try.
    ''' </summary>
    Public Shared Function DecryptText(ByVal strText As String, ByVal strDecrKey As String) As String

        Dim byKey() As Byte = {}
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim inputByteArray(strText.Length) As Byte

        Try
            byKey = System.Text.Encoding.UTF8.GetBytes(strDecrKey.Substring(0, 8))
            Dim des As New DESCryptoServiceProvider
            inputByteArray = Convert.FromBase64String(strText)
            Dim ms As New MemoryStream
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' A wrong key usually shows up here as a padding error when the final block is
            ' checked, and the Catch turns it into "".
            cs.FlushFinalBlock()
            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
            Return encoding.GetString(ms.ToArray)
        Catch ex As Exception
            Return ""
        Finally
            byKey = Nothing
            IV = Nothing
            inputByteArray = Nothing
        End Try

    End Function

#End Region

#Region "UI Methods"

    ''' <summary>
    ''' Blank arguments get default text. A blank version falls back to the version of the assembly
    ''' that contains this class, not the caller's, because GetExecutingAssembly is used. A Nothing
    ''' argument throws at Trim.
    ''' </summary>
    Public Shared Sub ShowAbout(ByVal sApplication As String, ByVal sVersion As String, Optional ByVal sLegal As String = "")
        Dim frmAbout As New frmShowAbout

        If sLegal.Trim = "" Then
            frmAbout.lblLegal.Text = "©2003-2007 Northwind Traders" & vbCrLf & "All rights reserved."
        Else
            frmAbout.lblLegal.Text = sLegal
        End If

        If sApplication.Trim = "" Then
            frmAbout.lblApp.Text = "DFM"
        Else
            frmAbout.lblApp.Text = sApplication
        End If

        If sVersion.Trim = "" Then
            Try
                frmAbout.lblVersion.Text = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString()
            Catch ex As Exception
            End Try
        Else
            frmAbout.lblVersion.Text = sVersion
        End If

        ' The form is modal, so it is disposed only after the user closes it.
        frmAbout.ShowDialog()

        If Not IsNothing(frmAbout) Then frmAbout.Dispose()

    End Sub


    ''' <summary>
    ''' Fills a frmInputBox, shows it modally and returns its ReturnValue once the dialog closes.
    ''' ReturnValue is read before the form is disposed.
    ''' </summary>
    Public Shared Function ShowInputBox(ByVal sPrompt As String, Optional ByVal sTitle As String = "", Optional ByVal sDefaultResponse As String = "", Optional ByVal bLowTextAlignment As Boolean = False, Optional ByVal bEnterTextAsPassword As Boolean = False) As String
        Dim frmInputBx As New frmInputBox

        frmInputBx.Text = sTitle
        frmInputBx.lblPrompt.Text = sPrompt
        frmInputBx.txtResponse.Text = sDefaultResponse
        frmInputBx.EnterTextAsPassword = bEnterTextAsPassword
        frmInputBx.LowTextAlignment = bLowTextAlignment

        frmInputBx.ShowDialog()
        ShowInputBox = frmInputBx.ReturnValue

        If Not IsNothing(frmInputBx) Then frmInputBx.Dispose()

    End Function

    ''' <summary>
    ''' Captions up to three buttons; unused captions are left empty. After the modal dialog closes,
    ''' returns whatever the form put in ReturnValue. An iFormPixelWidth of zero or less keeps the
    ''' form's own width.
    ''' </summary>
    Public Shared Function ShowAlert(ByVal sPrompt As String, ByVal sTitle As String, Optional ByVal sButton1 As String = "OK", Optional ByVal sButton2 As String = "", Optional ByVal sButton3 As String = "", Optional ByVal iDefaultButton As Integer = 1, Optional ByVal iFormPixelWidth As Integer = 0, Optional ByVal bAlwaysOnTop As Boolean = False) As String
        Dim frmAlert As New frmShowAlert

        frmAlert.txtPrompt.Text = sPrompt
        frmAlert.Text = sTitle
        frmAlert.btn1.Text = sButton1
        frmAlert.btn2.Text = sButton2
        frmAlert.btn3.Text = sButton3
        frmAlert.DefaultButton = iDefaultButton
        frmAlert.TopMost = bAlwaysOnTop

        If iFormPixelWidth > 0 Then
            frmAlert.FormWidth = iFormPixelWidth
        End If

        frmAlert.ShowDialog()
        ShowAlert = frmAlert.ReturnValue

        If Not IsNothing(frmAlert) Then frmAlert.Dispose()

    End Function

    ''' <summary>
    ''' A modal message is disposed when closed. With bModal False, the form is shown and the method
    ''' returns at once, leaving the form open until the user closes it.
    ''' </summary>
    Public Shared Sub ShowMessage(ByVal sTitle As String, ByVal sHeader As String, ByVal sPrompt As String, Optional ByVal sDetails As String = "", Optional ByVal bModal As Boolean = True, Optional ByVal iFormPixelWidth As Integer = 0, Optional ByVal bAlwaysOnTop As Boolean = False)
        Dim frmMessage As New frmShowMessage

        frmMessage.Text = sTitle
        frmMessage.lblHeader.Text = sHeader
        frmMessage.Message = sPrompt
        frmMessage.Details = sDetails
        frmMessage.TopMost = bAlwaysOnTop

        If iFormPixelWidth > 0 Then
            frmMessage.FormWidth = iFormPixelWidth
        End If

        If bModal Then
            frmMessage.ShowDialog()
            frmMessage.Dispose()
        Else
            frmMessage.Show()
        End If


    End Sub

#End Region

#Region "Misc Functions"

    '   *****************************************************************
    ' Handle Recursive Nested Exception Loading to fill a string 
    '   *****************************************************************
    Public Shared Function BuildExceptionMessage(ByVal exOuter As Exception, Optional ByVal sDelimiter As String = "  <--  ") As String
        ' Walks the InnerException chain and puts each inner message in front, so the innermost
        ' cause comes first: outer "A" wrapping "B" wrapping "C" gives "C  <--  B  <--  A". A
        ' Nothing exOuter is caught and yields "".
        Dim exInner As Exception = Nothing
        Dim sResults As String = ""

        Try
            sResults = exOuter.Message
            exInner = exOuter.InnerException
            While Not exInner Is Nothing
                sResults = exInner.Message & sDelimiter & sResults
                exInner = exInner.InnerException
            End While
        Catch ex As Exception
        End Try

        BuildExceptionMessage = sResults
    End Function

    '   *****************************************************************
    ' Calculate a Assemblt Hash Value
    '   *****************************************************************
    Public Shared Function CalculateAssemblyHash(ByVal sAssemblySignature As String) As String
        ' The result is EncryptText's DES output under the shared key. It is the same for the same
        ' signature and key, and DecryptText with that key recovers the signature.
        Return EncryptText(sAssemblySignature, sKey)
    End Function

    '   *****************************************************************
    ' Date Function to handle multi-cultural string to Date
    '   *****************************************************************
    Public Shared Function DateFromString(ByVal DateString As String) As Date
        ' Tries the current culture through CDate, then US (month first), British (day first) and
        ' French-Canadian formats, returning the first that parses. If none does, the function
        ' ends without a Return and yields the default Date value instead of throwing. Text that
        ' fits both orders is read by the first culture that accepts it.
        Dim DateValue As Date

        DateValue = Nothing
        Try
            DateValue = CDate(DateString)
            Return DateValue
        Catch
        End Try
        Try
            Dim us As New System.Globalization.CultureInfo("en-US", True)
            DateValue = Date.Parse(DateString, us)
            Return DateValue
        Catch
        End Try
        Try
            Dim gb As New System.Globalization.CultureInfo("en-GB", True)
            DateValue = Date.Parse(DateString, gb)
            Return DateValue
        Catch
        End Try
        Try
            Dim fr_CA As New System.Globalization.CultureInfo("fr-CA", True)
            DateValue = Date.Parse(DateString, fr_CA)
            Return DateValue
        Catch
        End Try
    End Function

    '   *****************************************************************
    ' Format Constant Values into Text for display in interactive environments
    '   *****************************************************************
    Public Shared Function FormatConstant(ByVal sConstantValue As String) As String
        ' Matching is exact and case-sensitive. The underscore and run-together spellings of the
        ' under-change states map to the same display text, and an unknown value comes back
        ' unchanged.
        Select Case sConstantValue
            Case "Active" : Return "Active"
            Case "Deleted" : Return "Deleted"
            Case "Draft" : Return "Draft"
            Case "InActive" : Return "Inactive"
            Case "UnderChange_Available" : Return "Under Change Available"
            Case "UnderChange_Unavailable" : Return "Under Change Unavailable"
            Case "NotUnderChange" : Return "Not Under Change"
            Case "UnderChangeAvailable" : Return "Under Change Available"
            Case "UnderChangeUnavailable" : Return "Under Change Unavailable"
            Case Else
                Return sConstantValue
        End Select
    End Function

    '   *****************************************************************
    ' Format Constant Status Values into Text for display in interactive environments
    '   *****************************************************************
    Public Shared Function FormatConstantStatus(ByVal sConstantValue As String) As String
        ' Turns a numeric status code into a constant name, then into display text through
        ' FormatConstant. "16" becomes "UnderChange_Available" and then "Under Change Available",
        ' and "4" ends as "Inactive". An unlisted code such as "3" is returned unchanged.
        Dim sTranslatedValue As String = ""

        Select Case sConstantValue
            Case "2" : sTranslatedValue = "Active"
            Case "8" : sTranslatedValue = "Deleted"
            Case "1" : sTranslatedValue = "Draft"
            Case "4" : sTranslatedValue = "InActive"
            Case "16" : sTranslatedValue = "UnderChange_Available"
            Case "32" : sTranslatedValue = "UnderChange_Unavailable"
            Case Else
                sTranslatedValue = sConstantValue

        End Select

        Return FormatConstant(sTranslatedValue)
    End Function

    '   *****************************************************************
    ' Returns a formatted string from an elapsed seconds input
    '   *****************************************************************
    Public Shared Function FormatSeconds(ByVal lTotalSeconds As Long, Optional ByVal TimeFormat As Integer = 3) As String
        ' TimeFormat picks the labels: 0 or any unlisted value gives compact d/h/m/s, 1 gives
        ' "days, h:mm:ss", 2 gives short words and 3 gives long words. For 90061 seconds (1 day, 1
        ' hour, 1 minute, 1 second), format 3 gives "1 day, 1 hour, 1 minute, 1 second", format 1
        ' gives "1 day, 1:01:01" and format 0 gives "1d 1h 01m 01s".
        Dim Sec As Integer = 0
        Dim Min As Integer = 0
        Dim Hr As Integer = 0
        Dim Day As Integer = 0
        Dim sDayText As String = ""
        Dim sHrText As String = ""
        Dim sMinText As String = ""
        Dim sSecText As String = ""
        Dim sTime As String = ""

        ' Get seconds
        Sec = Int(lTotalSeconds Mod 60)
        ' Get minutes
        Min = Int((lTotalSeconds \ 60) Mod 60)
        ' Get hours
        Hr = Int((lTotalSeconds \ 3600) Mod 24)
        ' Get days
        Day = Int((lTotalSeconds \ 3600) \ 24)

        Select Case TimeFormat
            Case 0
                sDayText = "d "
                sHrText = "h "
                sMinText = "m "
                sSecText = "s"
            Case 1
                If Day = 1 Then
                    sDayText = " day, " 'Singular day
                Else
                    sDayText = " days, "  'Plural day
                End If
                sHrText = ":"
                sMinText = ":"
                sSecText = ""
            Case 2
                If Day = 1 Then
                    sDayText = " day "
                Else
                    sDayText = " days, "
                End If

                If Hr = 1 Then
                    sHrText = "hr "
                Else
                    sHrText = "hrs "
                End If

                If Min = 1 Then
                    sMinText = "min "
                Else
                    sMinText = "mins "
                End If

                If Sec = 1 Then
                    sSecText = "sec "
                Else
                    sSecText = "secs"
                End If
            Case 3
                If Day = 1 Then
                    sDayText = " day, " 'Singular day
                Else
                    sDayText = " days, "  'Plural day
                End If

                If Hr = 1 Then
                    sHrText = " hour, " 'Singular hour
                Else
                    sHrText = " hours, " 'Plural hour
                End If

                If Min = 1 Then
                    sMinText = " minute, " 'Singular minute
                Else
                    sMinText = " minutes, " 'Plural minute
                End If

                If Sec = 1 Then
                    sSecText = " second" 'Singular second
                Else
                    sSecText = " seconds" 'Plural second
                End If
            Case Else
                sDayText = "d "
                sHrText = "h "
                sMinText = "m "
                sSecText = "s"
        End Select

        ' Format 3 leaves out zero days, hours and minutes but always shows seconds, so 60 gives
        ' "1 minute, 0 seconds". The other formats show days only when non-zero, always show
        ' hours, and pad minutes and seconds to two digits.
        Select Case TimeFormat
            Case 3
                If Day > 0 Then
                    sTime = Day & sDayText
                End If
                If Hr > 0 Then
                    sTime = sTime & Format(Hr, "0") & sHrText
                End If
                If Min > 0 Then
                    sTime = sTime & Format(Min, "0") & sMinText
                End If
                sTime = sTime & Format(Sec, "0") & sSecText

                Return sTime
            Case Else
                If Day > 0 Then
                    sTime = Day & sDayText
                End If

                sTime = sTime & Format(Hr, "0") & sHrText & Format(Min, "00") & sMinText & Format(Sec, "00") & sSecText

                Return sTime
        End Select

    End Function

    '   ******************************************************************
    ' Returns date formatted properly for use in file version properties
    '   ******************************************************************
    Public Shared Function FormatTimeForVersion() As String
        ' Appends a zone label to the current culture's short date and time ("g"). The UTC
        ' offset's TimeSpan text, such as "-05:00:00" or "01:00:00" (positive offsets have no plus
        ' sign), is mapped to an abbreviation for the listed offsets, with separate tables for
        ' daylight and standard time.
        Dim sDateTime As String
        Dim sTimeZone As String
        Dim myTZ As TimeZone = TimeZone.CurrentTimeZone

        sDateTime = Date.Now.ToString("g")
        sTimeZone = (myTZ.GetUtcOffset(Date.Now)).ToString
        If myTZ.IsDaylightSavingTime(Date.Now) = True Then
            Select Case sTimeZone
                Case "-04:00:00"
                    sTimeZone = "EDT"
                Case "-05:00:00"
                    sTimeZone = "CDT"
                Case "-06:00:00"
                    sTimeZone = "MDT"
                Case "-07:00:00"
                    sTimeZone = "PDT"
                Case "-08:00:00"
                    sTimeZone = "AKDT"
                Case "-09:00:00"
                    sTimeZone = "HADT"
                Case "01:00:00"
                    sTimeZone = "BST"
                Case "02:00:00"
                    sTimeZone = "CEST"
                Case "03:00:00"
                    sTimeZone = "EEST"
                Case Else
                    ' Other whole-hour offsets are cut to their hours without a leading zero:
                    ' "-03:00:00" becomes "-3" and "05:00:00" becomes "5". Offsets with minutes,
                    ' such as "05:30:00", are left in full.
                    If (sTimeZone.Contains(":00:00")) Then
                        sTimeZone = sTimeZone.Substring(0, sTimeZone.IndexOf(":00:00"))
                        sTimeZone = sTimeZone.Replace("-0", "-")
                        If sTimeZone.StartsWith("0") Then sTimeZone = sTimeZone.Substring(1)
                    End If
            End Select
        Else
            Select Case sTimeZone
                Case "-05:00:00"
                    sTimeZone = "EST"
                Case "-06:00:00"
                    sTimeZone = "CST"
                Case "-07:00:00"
                    sTimeZone = "MST"
                Case "-08:00:00"
                    sTimeZone = "PST"
                Case "-09:00:00"
                    sTimeZone = "AKST"
                Case "-10:00:00"
                    sTimeZone = "HAST"
                Case "00:00:00"
                    sTimeZone = "GMT"
                Case "01:00:00"
                    sTimeZone = "CET"
                Case "02:00:00"
                    sTimeZone = "EET"
                Case Else
                    ' Same trimming as in the daylight branch.
                    If (sTimeZone.Contains(":00:00")) Then
                        sTimeZone = sTimeZone.Substring(0, sTimeZone.IndexOf(":00:00"))
                        sTimeZone = sTimeZone.Replace("-0", "-")
                        If sTimeZone.StartsWith("0") Then sTimeZone = sTimeZone.Substring(1)
                    End If
            End Select
        End If
        FormatTimeForVersion = sDateTime & " " & sTimeZone
    End Function

    Public Shared Function GetGUID() As String
        ' A new random GUID in the 36-character hyphenated form, upper-cased.
        GetGUID = Guid.NewGuid().ToString().ToUpper()
    End Function

    Public Shared Sub GetPropertiesFromConstants(ByVal sSourceFileName As String, ByVal sTargetFileName As String, Optional ByVal bLegacyGets As Boolean = False)
        'SCOPE: Will take a class file with Scope Function and Constants and create get
        '   property members for the application.
        If (File.Exists(sSourceFileName)) Then
            ' Reads the source line by line and turns each non-comment line containing " Const "
            ' into a read-only property that returns the constant's value, then writes them all to
            ' sTargetFileName. A missing source file makes the call do nothing. Any parse or I/O
            ' error is passed to DFMex.ThrowEx as "Invalid Source Class".
            Dim iStartPos As Integer = 0
            Dim iEndPos As Integer = 0
            Dim isRemark As Boolean = False
            Dim srReadFile As StreamReader = Nothing
            Dim sReadLine As String
            Dim sScope As String = ""
            Dim sConstant As String = ""
            Dim sValue As String = ""
            Dim sData As String = ""
            Dim swWrite As StreamWriter = Nothing

            Try
                If bLegacyGets Then
                    ' Legacy mode writes VB6-style Property Get blocks and starts the output with
                    ' Option Explicit.
                    sData = "Option Explicit" & vbCrLf & vbCrLf
                End If
                srReadFile = File.OpenText(sSourceFileName)

                Do While srReadFile.Peek() >= 0
                    sReadLine = srReadFile.ReadLine.Trim

                    ' Lines are trimmed when read, so a declaration needs a scope word before
                    ' Const; a bare "Const X = 1" has no space before Const and is skipped.
                    iEndPos = sReadLine.IndexOf(" Const ")
                    isRemark = sReadLine.Trim.StartsWith("'")
                    If iEndPos <> -1 And Not isRemark Then
                        ' For "Public Const MAX_ITEMS As Integer = 10", the scope is "Public", the
                        ' name is the word after Const ("MAX_ITEMS"), and the value is everything
                        ' from two characters after the first "=" ("10"), which assumes one space
                        ' after "=". If no space follows the name, the Substring fails and the
                        ' Catch ends the whole run.
                        sScope = sReadLine.Substring(0, iEndPos)
                        iStartPos = iEndPos + " Const ".Length
                        iEndPos = sReadLine.IndexOf(" ", iStartPos)

                        sConstant = sReadLine.Substring(iStartPos, iEndPos - iStartPos)
                        iStartPos = sReadLine.IndexOf("=") + 2
                        iEndPos = sReadLine.Length
                        sValue = sReadLine.Substring(iStartPos, iEndPos - iStartPos)

                        If bLegacyGets Then
                            sData = sData & sScope & " Property Get " & sConstant & "() As String" & vbCrLf
                            sData = sData & "    " & sConstant & " = " & sValue & vbCrLf
                            sData = sData & "End Property" & vbCrLf & vbCrLf
                        Else
                            sData = sData & sScope & " ReadOnly Property " & sConstant & "() As String" & vbCrLf
                            sData = sData & "    Get" & vbCrLf
                            sData = sData & "        Return " & sValue & vbCrLf
                            sData = sData & "    End Get" & vbCrLf
                            sData = sData & "End Property" & vbCrLf & vbCrLf
                        End If
                    End If


                Loop

                ' The target is rewritten only after the whole source has been read, so a failed
                ' parse leaves an existing target untouched.
                If File.Exists(sTargetFileName) Then File.Delete(sTargetFileName)


                swWrite = File.CreateText(sTargetFileName)
                ' WriteLine adds one more line break after the collected text. The Close in the
                ' Finally flushes it to disk.
                swWrite.WriteLine(sData)

            Catch ex As Exception
                DFMex.ThrowEx(New ApplicationException("Invalid Source Class"))
            Finally
                If Not IsNothing(srReadFile) Then
                    srReadFile.Close()
                End If

                If Not IsNothing(swWrite) Then
                    swWrite.Close()
                End If
            End Try

        End If
    End Sub

    Public Shared Function IsFileSharingDate(ByVal sStringValue As String) As Boolean
        'FUN: IsFileSharingDate(string)
        'VER: DFM/CMS
        'DTE: 09/23/2005
        'SCO: Determines if the the format of date is Month Day Year or Year Month Day
        Dim sMonthYearDayPartioners As String = "-/\."
        ' Looks only at the text before the first space and returns True when it holds exactly two
        ' separators from "-/\.". "1.2.3 x" gives True; "1/2" and "1-2-3-4" give False. The other
        ' characters are not checked, and Nothing returns False through the Catch.
        Dim iPartioners As Integer = 0

        Try
            ' Appending a space ensures IndexOf finds one, so a value with no space is kept whole.
            If Not sStringValue.Contains(" ") Then sStringValue = sStringValue & " "
            sStringValue = sStringValue.Substring(0, sStringValue.IndexOf(" "))

            For Each [cChar] As Char In sStringValue.ToCharArray()
                If sMonthYearDayPartioners.Contains(CStr([cChar])) Then iPartioners += 1
            Next
            Return (iPartioners = 2)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function NextVersion(ByVal OldVersion As String) As String
        'Func: NextVerson()
        'desc: Handles Revision Numbering as well as preserves the revision
        'scope: Public
        Dim Current As Integer
        ' Scanning right to left, iStartPos marks the last digit of the rightmost run of digits
        ' and Current marks its first. The run is incremented and padded back to its old width,
        ' keeping the text around it. "A009" gives "A010", "R12b" gives "R13b" and "9" gives "10".
        ' With no digits, the first character fails IsNumeric and "1" is appended, so "abc" gives
        ' "abc1" and an empty string gives "1".
        Dim iPlaceHolder As Integer
        Dim iStartPos As Integer
        Dim lIndex As Integer
        Dim sBuffer As String

        'Seek the end of the string
        iPlaceHolder = OldVersion.Length - 1

        'Parse Right to left
        For iPlaceHolder = iPlaceHolder To 0 Step -1

            ' A digit at position 0 leaves iStartPos at 0, its starting value, but Current also
            ' stays 0, so the Substring below still reads that digit.
            If iStartPos = 0 AndAlso IsNumeric(OldVersion.Substring(iPlaceHolder, 1)) Then
                iStartPos = iPlaceHolder
            End If
            If iStartPos <> 0 AndAlso IsNumeric(OldVersion.Substring(iPlaceHolder, 1)) Then
                Current = iPlaceHolder
            Else
                If Current <> 0 Then
                    Exit For
                End If
            End If
        Next iPlaceHolder

        With OldVersion
            If (.Length > 0) AndAlso IsNumeric(OldVersion.Substring(Current, iStartPos - Current + 1)) Then
                lIndex = (CType(OldVersion.Substring(Current, iStartPos - Current + 1), Integer))
                'INCREMENT LINDEX Here...This is the next version.
                lIndex = (CType(lIndex, Integer)) + 1
                'END INCREMENT LINDEX
                sBuffer = OldVersion.Substring(0, Current) & lIndex.ToString.PadLeft((iStartPos - Current + 1), "0"c)

                ' Only text after the digit run is appended here; text before it was kept by
                ' Substring(0, Current) above.
                If (OldVersion.Length - 1) > iStartPos Then
                    sBuffer = sBuffer & OldVersion.Substring(iStartPos + 1)
                End If
                NextVersion = sBuffer
                'This Proc Returns a monotonically incrememting version number.
            Else

                NextVersion = OldVersion & "1"
            End If
        End With
    End Function

    Public Shared Function ParseUserName(ByVal sUserName As String) As String
        ' Returns what follows the first "[Prompt]" marker, so "abc[Prompt]xyz" gives "xyz".
        ' Without the marker the input comes back unchanged, and a Nothing input is caught and
        ' returned as Nothing.
        Try
            If sUserName.Contains("[Prompt]") Then
                ParseUserName = sUserName.Substring(sUserName.IndexOf("[Prompt]") + "[Prompt]".Length)
            Else
                ParseUserName = sUserName
            End If
        Catch ex As Exception
            ParseUserName = sUserName
        End Try
    End Function


    '   *****************************************************************
    ' Return a standard relative path for Design DesignDirectory
    '   *****************************************************************
    Public Shared Function RelativeDesignPath(ByVal sDesignID As String) As String
        ' Builds a three-level path from the ID's first character, its next two characters and the
        ' whole ID: "ABC123" gives "\A\BC\ABC123". IDs that are blank or shorter than three
        ' characters go to DFMex.ThrowEx before any Substring runs.
        If sDesignID.Trim = "" Then
            DFMex.ThrowEx(New ArgumentException("Invalid input to function : DesignID can not be empty"))
        ElseIf sDesignID.Length < 3 Then
            DFMex.ThrowEx(New ArgumentException("Invalid input to function : " & sDesignID))
        End If

        RelativeDesignPath = "\"
        RelativeDesignPath = RelativeDesignPath & sDesignID.Substring(0, 1)
        RelativeDesignPath = RelativeDesignPath & "\"
        RelativeDesignPath = RelativeDesignPath & sDesignID.Substring(1, 2)
        RelativeDesignPath = RelativeDesignPath & "\"
        RelativeDesignPath = RelativeDesignPath & sDesignID
    End Function

    '   *****************************************************************
    ' Utility function to convert windows illegal characters 
    ' to a readable name suitable for the library.
    Public Shared Sub RemoveIllegalCharacters(ByRef Value As String)
        ' ByRef, so the caller's variable is replaced with the cleaned string: "a/b:c?" becomes
        ' "abc". The nine characters Windows forbids in file names are dropped, not replaced, and
        ' Nothing is left as Nothing.
        If Value Is Nothing Then Exit Sub

        Value = Value.Replace("\", "")
        Value = Value.Replace("/", "")
        Value = Value.Replace(":", "")
        Value = Value.Replace("*", "")
        Value = Value.Replace("?", "")
        Value = Value.Replace("""", "")
        Value = Value.Replace("<", "")
        Value = Value.Replace(">", "")
        Value = Value.Replace("|", "")
    End Sub

    '   *****************************************************************
    ' A simple interpreter
    ' Returns an Integer representing the scope Level of the current 
    ' Design given the result of a query
    '   *****************************************************************
    Private Shared Function ScopeLevel(ByVal sScopeResult As String) As Integer
        ' Ranks case-sensitive scope names from 1 for Library to 5 for Folder. Anything else,
        ' including different casing, returns -1.
        Select Case sScopeResult
            Case "Library"  ' Lowest Level
                Return 1
            Case "Company"
                Return 2
            Case "Owner"
                Return 3
            Case "Project"
                Return 4
            Case "Folder"   ' Highest Level
                Return 5
            Case Else
                Return -1
        End Select
    End Function

    '   *****************************************************************
    ' Returns a Formatted Version Number
    '   *****************************************************************
    Public Shared Function VersionNumberForCompare(ByVal VersionNumber As String) As String
        Dim sOutput As String = ""
        Dim Array() As String

        Array = Split(VersionNumber, ".")

        'Considering this is normally a presentation layer function, I should convert this to a long not a string
        If Array.Length <> 3 Then ReDim Preserve Array(2)

        For iCnt As Integer = 0 To Array.Length - 1
            sOutput = sOutput & Format(Val(Array(iCnt)), "0000")
        Next

        VersionNumberForCompare = sOutput.ToUpper
    End Function

#End Region


End Class
