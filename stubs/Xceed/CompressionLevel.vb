' Stands in for the Xceed zip library (Xceed.Compression.CompressionLevel); it is not that library.

Namespace Compression

    Public Enum CompressionLevel
        None = 0
        Highest = 9
    End Enum

End Namespace
