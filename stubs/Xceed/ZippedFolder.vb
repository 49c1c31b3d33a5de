' Stands in for the Xceed zip library (Xceed.Zip.ZippedFolder); it is not that library.

Namespace Zip

    ''' <summary>
    ''' A folder inside a zip archive. The path comes with "\" (or "/") separators, "\" being the root;
    ''' entries are named with "/" and no leading separator, as in any zip file.
    ''' </summary>
    Public Class ZippedFolder

        Private m_oArchive As ZipArchive
        Private m_sEntryPrefix As String

        Friend Sub New(ByVal oArchive As ZipArchive, ByVal sPath As String)
            m_oArchive = oArchive
            m_sEntryPrefix = sPath.Replace("\", "/").Trim("/"c)
        End Sub

        Friend ReadOnly Property Archive() As ZipArchive
            Get
                Return m_oArchive
            End Get
        End Property

        Friend ReadOnly Property EntryPrefix() As String
            Get
                Return m_sEntryPrefix
            End Get
        End Property

    End Class

End Namespace
