' Stands in for the Xceed zip library (Xceed.FileSystem.DiskFile); it is not that library.

Imports System.IO

Namespace FileSystem

    ''' <summary>
    ''' A file on disk: a zip archive's own file, or a file to be copied into a zip folder.
    ''' </summary>
    Public Class DiskFile

        Private m_sFullName As String

        Public Sub New(ByVal sFullName As String)
            m_sFullName = sFullName
        End Sub

        Friend ReadOnly Property FullName() As String
            Get
                Return m_sFullName
            End Get
        End Property

        Public ReadOnly Property Exists() As Boolean
            Get
                Return File.Exists(m_sFullName)
            End Get
        End Property

        Public Sub Delete()
            File.Delete(m_sFullName)
        End Sub

        ''' <summary>
        ''' Creates the file empty; a zip archive opened on an empty file starts with no entries.
        ''' </summary>
        Public Sub Create()
            File.Create(m_sFullName).Close()
        End Sub

        ''' <summary>
        ''' Copies this file into a folder of a zip archive, under its own name.
        ''' </summary>
        Public Sub CopyTo(ByVal oDestinationFolder As Xceed.Zip.ZippedFolder, ByVal bReplaceExistingFiles As Boolean)
            oDestinationFolder.Archive.AddFile(m_sFullName, oDestinationFolder.EntryPrefix, bReplaceExistingFiles)
        End Sub

    End Class

End Namespace
