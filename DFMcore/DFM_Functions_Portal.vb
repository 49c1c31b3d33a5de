''' <summary>
''' Links into the LANLAREL web application of a library (its WebAppPath, from
''' GetLibraryIDAndWebAppPath). Each link already has a query, so callers add "&amp;userid=...".
''' The query keys are those of the client's own links (portalid, projectid, folderid, itemid).
''' </summary>
Public Class DFM_Functions_Portal

    Public Function ItemURL(ByVal sLibraryWebAppPath As String, ByVal sPortalID As String, ByVal sItemID As String) As String
        Return PortalPage(sLibraryWebAppPath) & "?portalid=" & Uri.EscapeDataString(sPortalID) & "&itemid=" & Uri.EscapeDataString(sItemID)
    End Function

    Public Function ProductFolderURL(ByVal sLibraryWebAppPath As String, ByVal sPortalID As String, ByVal sProductID As String, ByVal sFolderID As String) As String
        Return ProductURL(sLibraryWebAppPath, sPortalID, sProductID) & "&folderid=" & Uri.EscapeDataString(sFolderID)
    End Function

    Public Function ProductURL(ByVal sLibraryWebAppPath As String, ByVal sPortalID As String, ByVal sProductID As String) As String
        Return PortalPage(sLibraryWebAppPath) & "?portalid=" & Uri.EscapeDataString(sPortalID) & "&projectid=" & Uri.EscapeDataString(sProductID)
    End Function

    Private Function PortalPage(ByVal sLibraryWebAppPath As String) As String
        Dim sPath As String = sLibraryWebAppPath.Trim.Replace("\", "/")

        If Not (sPath.ToLower.StartsWith("http://") Or sPath.ToLower.StartsWith("https://")) Then
            sPath = "http://" & sPath
        End If
        If sPath.EndsWith("/") Then sPath = sPath.Remove(sPath.Length - 1, 1)
        Return sPath & "/Default.aspx"
    End Function

End Class
