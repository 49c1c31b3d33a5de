' Stands in for the Xceed zip library (Xceed.Zip.ZipArchive); it is not that library.
' The zip files are read and written by the DotNetZip package (Ionic.Zip), so they are ordinary zip files;
' a non-empty password encrypts (and decrypts) the entries with the classic zip encryption.

Imports System.IO
Imports Xceed.Compression
Imports Xceed.FileSystem

Namespace Zip

    Public Class ZipArchive

        Private m_oZipFile As DiskFile
        Private m_oOpenZip As Ionic.Zip.ZipFile = Nothing
        Private m_iUpdateDepth As Integer = 0

        Private m_sDefaultDecryptionPassword As String = ""
        Private m_sDefaultEncryptionPassword As String = ""
        Private m_bAllowSpanning As Boolean = False
        Private m_eDefaultCompressionLevel As CompressionLevel = CompressionLevel.Highest

        Public Sub New(ByVal oZipFile As DiskFile)
            m_oZipFile = oZipFile
        End Sub

        Public Property DefaultDecryptionPassword() As String
            Get
                Return m_sDefaultDecryptionPassword
            End Get
            Set(ByVal Value As String)
                m_sDefaultDecryptionPassword = Value
            End Set
        End Property

        Public Property DefaultEncryptionPassword() As String
            Get
                Return m_sDefaultEncryptionPassword
            End Get
            Set(ByVal Value As String)
                m_sDefaultEncryptionPassword = Value
            End Set
        End Property

        ''' <summary>
        ''' Held only: the archive is always written as one file on disk.
        ''' </summary>
        Public Property AllowSpanning() As Boolean
            Get
                Return m_bAllowSpanning
            End Get
            Set(ByVal Value As Boolean)
                m_bAllowSpanning = Value
            End Set
        End Property

        Public Property DefaultCompressionLevel() As CompressionLevel
            Get
                Return m_eDefaultCompressionLevel
            End Get
            Set(ByVal Value As CompressionLevel)
                m_eDefaultCompressionLevel = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds the changes until the matching EndUpdate, so that many files are added in one write.
        ''' </summary>
        Public Sub BeginUpdate()
            If m_iUpdateDepth = 0 Then
                m_oOpenZip = OpenZip()
            End If
            m_iUpdateDepth += 1
        End Sub

        Public Sub EndUpdate()
            If m_iUpdateDepth = 0 Then Exit Sub
            m_iUpdateDepth -= 1
            If m_iUpdateDepth = 0 Then
                Try
                    m_oOpenZip.Save(m_oZipFile.FullName)
                Finally
                    m_oOpenZip.Dispose()
                    m_oOpenZip = Nothing
                End Try
            End If
        End Sub

        Public Function GetFolder(ByVal sSubPath As String) As ZippedFolder
            Return New ZippedFolder(Me, sSubPath)
        End Function

        ''' <summary>
        ''' Extracts the archive's files into a folder on disk, restoring the folder tree they were stored in.
        ''' </summary>
        Public Sub CopyFilesTo(ByVal oDestinationFolder As DiskFolder, ByVal bRecursive As Boolean, ByVal bReplaceExistingFiles As Boolean)
            Dim oZip As Ionic.Zip.ZipFile
            Dim oEntry As Ionic.Zip.ZipEntry
            Dim sEntryName As String
            Dim sTargetPath As String

            oZip = Ionic.Zip.ZipFile.Read(m_oZipFile.FullName)
            Try
                If Not String.IsNullOrEmpty(m_sDefaultDecryptionPassword) Then oZip.Password = m_sDefaultDecryptionPassword

                For Each oEntry In oZip.Entries
                    sEntryName = oEntry.FileName.Replace("\", "/").TrimStart("/"c)
                    If Not bRecursive AndAlso sEntryName.TrimEnd("/"c).Contains("/") Then Continue For

                    sTargetPath = Path.Combine(oDestinationFolder.FullName, sEntryName.Replace("/", Path.DirectorySeparatorChar))
                    If oEntry.IsDirectory Then
                        Directory.CreateDirectory(sTargetPath)
                        Continue For
                    End If

                    If File.Exists(sTargetPath) AndAlso Not bReplaceExistingFiles Then
                        Throw New IOException("The file " & sTargetPath & " already exists.")
                    End If
                    Directory.CreateDirectory(Path.GetDirectoryName(sTargetPath))
                    Using oOut As New FileStream(sTargetPath, FileMode.Create, FileAccess.Write)
                        oEntry.Extract(oOut)
                    End Using
                    File.SetLastWriteTime(sTargetPath, oEntry.LastModified)
                Next
            Finally
                oZip.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Adds a disk file to the archive as sEntryPrefix/filename ("" = the root).
        ''' </summary>
        Friend Sub AddFile(ByVal sSourcePath As String, ByVal sEntryPrefix As String, ByVal bReplaceExistingFiles As Boolean)
            Dim oZip As Ionic.Zip.ZipFile
            Dim oEntry As Ionic.Zip.ZipEntry
            Dim sEntryName As String

            sEntryName = Path.GetFileName(sSourcePath)
            If sEntryPrefix <> "" Then sEntryName = sEntryPrefix & "/" & sEntryName

            If m_iUpdateDepth > 0 Then
                oZip = m_oOpenZip
            Else
                oZip = OpenZip()
            End If
            Try
                If oZip.ContainsEntry(sEntryName) Then
                    If Not bReplaceExistingFiles Then
                        Throw New IOException("The zip file already holds " & sEntryName & ".")
                    End If
                    oZip.RemoveEntry(sEntryName)
                End If

                oEntry = oZip.AddFile(sSourcePath, sEntryPrefix)
                ' Every level other than None is written here with DotNetZip's best compression,
                ' whereas Xceed compresses at the level that was set.
                If m_eDefaultCompressionLevel = CompressionLevel.None Then
                    oEntry.CompressionLevel = Ionic.Zlib.CompressionLevel.None
                Else
                    oEntry.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression
                End If
                If Not String.IsNullOrEmpty(m_sDefaultEncryptionPassword) Then oEntry.Password = m_sDefaultEncryptionPassword

                If m_iUpdateDepth = 0 Then oZip.Save(m_oZipFile.FullName)
            Finally
                If m_iUpdateDepth = 0 Then oZip.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Reads the zip file; an empty (just created) file starts a new archive.
        ''' </summary>
        Private Function OpenZip() As Ionic.Zip.ZipFile
            If New FileInfo(m_oZipFile.FullName).Length = 0 Then
                Return New Ionic.Zip.ZipFile()
            End If
            Return Ionic.Zip.ZipFile.Read(m_oZipFile.FullName)
        End Function

    End Class

End Namespace
