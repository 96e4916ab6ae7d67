''' <summary>
''' The address of the site the current thread's command runs against, which file and attachment
''' addresses start with. CamlBuilder.From sets the connection; the address is read from its lists
''' endpoint, so it follows a USE that reconnected to a subsite.
''' </summary>
Friend NotInheritable Class SiteUrlProvider

    <ThreadStatic()> Private Shared _connection As SharePointConnection2

    Public Shared Sub SetConnection(ByVal connection As SharePointConnection2)
        _connection = connection
    End Sub

    Public Shared Function GetSiteUrl() As String
        Return GetSiteUrl(_connection)
    End Function

    Public Shared Function GetSiteUrl(ByVal connection As SharePointConnection2) As String
        Dim address As String = connection.GetServiceEndpoint().Address.Uri.AbsoluteUri
        Return address.Substring(0, address.LastIndexOf("/_vti_bin/", StringComparison.OrdinalIgnoreCase))
    End Function
End Class
