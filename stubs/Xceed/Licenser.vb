' Stands in for the Xceed zip library (Xceed.Zip.Licenser); it is not that library.
' The key is only held: this stand-in has no licence to check.

Namespace Zip

    Public Class Licenser

        Private Shared m_sLicenseKey As String = ""

        Public Shared Property LicenseKey() As String
            Get
                Return m_sLicenseKey
            End Get
            Set(ByVal Value As String)
                m_sLicenseKey = Value
            End Set
        End Property

    End Class

End Namespace
