' Stands in for the Xceed zip library (Xceed.FileSystem.DiskFolder); it is not that library.

Namespace FileSystem

    ''' <summary>
    ''' A folder on disk that a zip archive's files are copied into.
    ''' </summary>
    Public Class DiskFolder

        Private m_sFullName As String

        Public Sub New(ByVal sFullName As String)
            m_sFullName = sFullName
        End Sub

        Friend ReadOnly Property FullName() As String
            Get
                Return m_sFullName
            End Get
        End Property

    End Class

End Namespace
