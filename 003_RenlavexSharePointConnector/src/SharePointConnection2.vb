Imports Renlavex.SharePointConnector.WebServiceWebs
Imports Renlavex.SharePointConnector.WebServiceLists
Imports Renlavex.SharePointConnector.WebServiceViews
Imports Renlavex.SharePointConnector.WebServiceVersions

Imports System.ServiceModel
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Net
Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Authentication

''' <summary>
''' Holds four WCF SOAP clients (Lists, Views, Versions, Webs) built for one site, plus the
''' credentials and claims provider used for plain HTTP requests. The constructor only stores its
''' arguments. Initialize must run before the client getters return anything but Nothing. Reconnect
''' tears the clients down and rebuilds them for another subsite.
''' </summary>
Friend NotInheritable Class SharePointConnection2
    Implements IDisposable
    ''' <summary>
    ''' These four clients are created, configured and opened together in InitService, and closed
    ''' together by Reconnect and Dispose.
    ''' </summary>
    Private _lists As ListsSoapClient
    Private _views As ViewsSoapClient
    Private _versions As VersionsSoapClient
    Private _webs As WebsSoapClient
    ''' <summary>
    ''' Returned only by GetBaseUrl. InitService builds its endpoints from the settings' SiteUrl,
    ''' not from this value.
    ''' </summary>
    Private _url As String
    ''' <summary>
    ''' The scheme-qualified root site URL, without any subsite. It is set by InitService and read
    ''' by GetResolvedUrl and the certificate callback's host comparison.
    ''' </summary>
    Private _siteUrl As String
    ''' <summary>
    ''' Used for requests made outside WCF through CreateWebClient and CreateHttpRequest.
    ''' InitService assigns it only in the AD, NTLM and Basic modes.
    ''' </summary>
    Private _secondaryCredentials As NetworkCredential
    Private _config As ConnectionSettings
    ''' <summary>
    ''' Assigned only in the FBA and Claims branches, after a successful Authenticate.
    ''' </summary>
    Private _authenticationProvider As IClaimsBasedAuthenticationProvider
    ''' <summary>
    ''' These two counters are only stored and returned here. Other code sets them through the
    ''' setter methods.
    ''' </summary>
    Private _lastInsertId As Integer
    Private _lastRequestMilliseconds As Integer
    Private _disposed As Boolean = False
    Public Sub New(ByVal conn As ConnectionSettings, ByVal siteUrl As String)
        _config = conn
        _url = siteUrl
    End Sub

    ''' <summary>
    ''' Only requests to this connection's site skip the trust check; every other request in the
    ''' process keeps it.
    ''' </summary>
    Private Function CertificateValidCallback(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
        ' When the sender is not an HttpWebRequest, only certificates without policy errors are
        ' accepted.
        Dim request As HttpWebRequest = TryCast(sender, HttpWebRequest)
        ' The comparison uses only the host, ignoring case. A certificate with errors is therefore
        ' accepted for any port or path on the site's host name, but not for a different host
        ' name.
        Return sslPolicyErrors = SslPolicyErrors.None OrElse (request IsNot Nothing AndAlso String.Equals(request.RequestUri.Host, New Uri(_siteUrl).Host, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Sub Initialize()
        ' Uses the subsite from the settings. Reconnect passes its own subsite instead.
        InitService(_config.SubSite)
    End Sub

    ''' <summary>
    ''' The order matters. The binding is fully configured before the clients are constructed from
    ''' it. Credentials and endpoint behaviors are then set on each client, and Open comes last,
    ''' because a WCF client no longer accepts endpoint behavior changes once it is opened.
    ''' </summary>
    Private Sub InitService(ByVal subSite As String)
        Dim connection As ConnectionSettings = _config
        Dim serviceBinding As New BasicHttpBinding()

        ' A single ConnectionTimeout, in seconds, drives all four binding timeouts.
        ' CreateHttpRequest converts the same value to milliseconds.
        serviceBinding.OpenTimeout = TimeSpan.FromSeconds(connection.ConnectionTimeout)
        serviceBinding.CloseTimeout = TimeSpan.FromSeconds(connection.ConnectionTimeout)
        serviceBinding.SendTimeout = TimeSpan.FromSeconds(connection.ConnectionTimeout)
        serviceBinding.ReceiveTimeout = TimeSpan.FromSeconds(connection.ConnectionTimeout)
        serviceBinding.ReaderQuotas.MaxBytesPerRead = connection.MaxBytesPerRead
        serviceBinding.MaxReceivedMessageSize = connection.MaxReceivedMessageSize
        serviceBinding.ReaderQuotas.MaxArrayLength = connection.MaxArrayLength
        serviceBinding.ReaderQuotas.MaxDepth = connection.MaxDepth
        serviceBinding.ReaderQuotas.MaxNameTableCharCount = connection.MaxNameTableCharCount
        serviceBinding.ReaderQuotas.MaxStringContentLength = connection.MaxStringContentLength
        serviceBinding.UseDefaultWebProxy = connection.UseDefaultWebProxy
        ' A mode string that matches no Case leaves the binding at its default security, and the
        ' second Select below then sets no credentials either.
        Select Case connection.AuthenticationMode
            Case "AD"
                serviceBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.TransportCredentialOnly
                serviceBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows
            Case "Anonymous"
                serviceBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.None
            Case "NTLM"
                serviceBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.TransportCredentialOnly
                serviceBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Ntlm
            Case "Basic"
                serviceBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.TransportCredentialOnly
                serviceBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Basic
            ' These modes send no transport credentials. Authentication travels as cookies added
            ' by the AuthCookieEndpointBehavior instances below, and AllowCookies False keeps the
            ' binding from managing cookies on its own.
            Case "FBA", "Claims"
                LicenseChecker.CheckProduct(ConnectionMode.Claims)
                serviceBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.None
                serviceBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.None
                serviceBinding.AllowCookies = False
        End Select
        If connection.DontCheckTrust Then
            ' Assigning ServerCertificateValidationCallback replaces any callback set earlier in
            ' the process, including one installed by another connection for a different site.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf CertificateValidCallback)
        End If
        Dim siteUrl As String = connection.SiteUrl
        If (Not siteUrl.ToLower.StartsWith("http://")) And (Not siteUrl.ToLower.StartsWith("https://")) Then
            If connection.UseSSL Then
                siteUrl = "https://" & siteUrl
                serviceBinding.Security.Mode = BasicHttpSecurityMode.Transport
            Else
                siteUrl = "http://" & siteUrl
            End If
        ElseIf siteUrl.ToLower.StartsWith("https://") Then
            serviceBinding.Security.Mode = BasicHttpSecurityMode.Transport
        End If

        ' Stored before the subsite is appended, so the certificate host check and GetResolvedUrl
        ' see the root site.
        _siteUrl = siteUrl
        If Not String.IsNullOrEmpty(subSite) Then
            ' EscapeUriString percent-encodes characters such as spaces. For example, a subsite
            ' "Team A" yields ".../Team%20A".
            siteUrl &= "/" & System.Uri.EscapeUriString(subSite)
        End If

        ' All four endpoints sit under /_vti_bin of the site or subsite URL built above, so they
        ' share one scheme and host.
        Dim listsUrl As New System.ServiceModel.EndpointAddress(siteUrl & "/_vti_bin/Lists.asmx")
        Dim viewsUrl As New System.ServiceModel.EndpointAddress(siteUrl & "/_vti_bin/Views.asmx")
        Dim versionsUrl As New System.ServiceModel.EndpointAddress(siteUrl & "/_vti_bin/Versions.asmx")
        Dim webUrl As New System.ServiceModel.EndpointAddress(siteUrl & "/_vti_bin/Webs.asmx")

        _lists = New ListsSoapClient(serviceBinding, listsUrl)
        _lists.Endpoint.Behaviors.Add(New FaultInspectorEndpointBehavior())
        _views = New ViewsSoapClient(serviceBinding, viewsUrl)
        _views.Endpoint.Behaviors.Add(New FaultInspectorEndpointBehavior())
        _versions = New VersionsSoapClient(serviceBinding, versionsUrl)
        _versions.Endpoint.Behaviors.Add(New FaultInspectorEndpointBehavior())
        _webs = New WebsSoapClient(serviceBinding, webUrl)
        _webs.Endpoint.Behaviors.Add(New FaultInspectorEndpointBehavior())
        ' Credentials are applied per client. AD uses the process's default network credentials.
        ' NTLM builds a separate NetworkCredential for each client from the same settings. Basic
        ' sets the user name and password without a domain. _secondaryCredentials mirrors these
        ' choices for requests made outside WCF.
        Select Case connection.AuthenticationMode
            Case "AD"
                _lists.ClientCredentials.Windows.AllowedImpersonationLevel = System.Security.Principal.TokenImpersonationLevel.Impersonation
                _lists.ClientCredentials.Windows.ClientCredential = System.Net.CredentialCache.DefaultNetworkCredentials
                _views.ClientCredentials.Windows.AllowedImpersonationLevel = System.Security.Principal.TokenImpersonationLevel.Impersonation
                _views.ClientCredentials.Windows.ClientCredential = System.Net.CredentialCache.DefaultNetworkCredentials
                _versions.ClientCredentials.Windows.AllowedImpersonationLevel = System.Security.Principal.TokenImpersonationLevel.Impersonation
                _versions.ClientCredentials.Windows.ClientCredential = System.Net.CredentialCache.DefaultNetworkCredentials
                _webs.ClientCredentials.Windows.AllowedImpersonationLevel = System.Security.Principal.TokenImpersonationLevel.Impersonation
                _webs.ClientCredentials.Windows.ClientCredential = System.Net.CredentialCache.DefaultNetworkCredentials
                _secondaryCredentials = System.Net.CredentialCache.DefaultNetworkCredentials
            Case "NTLM"
                _lists.ClientCredentials.Windows.AllowedImpersonationLevel = System.Security.Principal.TokenImpersonationLevel.Impersonation
                _lists.ClientCredentials.Windows.ClientCredential = New System.Net.NetworkCredential(connection.NetworkUsername, connection.NetworkPassword, connection.NetworkDomain)
                _views.ClientCredentials.Windows.AllowedImpersonationLevel = System.Security.Principal.TokenImpersonationLevel.Impersonation
                _views.ClientCredentials.Windows.ClientCredential = New System.Net.NetworkCredential(connection.NetworkUsername, connection.NetworkPassword, connection.NetworkDomain)
                _versions.ClientCredentials.Windows.AllowedImpersonationLevel = System.Security.Principal.TokenImpersonationLevel.Impersonation
                _versions.ClientCredentials.Windows.ClientCredential = New System.Net.NetworkCredential(connection.NetworkUsername, connection.NetworkPassword, connection.NetworkDomain)
                _webs.ClientCredentials.Windows.AllowedImpersonationLevel = System.Security.Principal.TokenImpersonationLevel.Impersonation
                _webs.ClientCredentials.Windows.ClientCredential = New System.Net.NetworkCredential(connection.NetworkUsername, connection.NetworkPassword, connection.NetworkDomain)
                _secondaryCredentials = New System.Net.NetworkCredential(connection.NetworkUsername, connection.NetworkPassword, connection.NetworkDomain)
            Case "Basic"
                _lists.ClientCredentials.UserName.UserName = connection.NetworkUsername
                _lists.ClientCredentials.UserName.Password = connection.NetworkPassword
                _views.ClientCredentials.UserName.UserName = connection.NetworkUsername
                _views.ClientCredentials.UserName.Password = connection.NetworkPassword
                _versions.ClientCredentials.UserName.UserName = connection.NetworkUsername
                _versions.ClientCredentials.UserName.Password = connection.NetworkPassword
                _webs.ClientCredentials.UserName.UserName = connection.NetworkUsername
                _webs.ClientCredentials.UserName.Password = connection.NetworkPassword
                _secondaryCredentials = New System.Net.NetworkCredential(connection.NetworkUsername, connection.NetworkPassword)

                'Add FBA authentication provider
            Case "FBA"
                Try
                    ' The provider is loaded by assembly name at run time. If that assembly is
                    ' absent, CreateInstance throws FileNotFoundException, which is turned into
                    ' the message below.
                    Dim providerHandle As System.Runtime.Remoting.ObjectHandle = Activator.CreateInstance("Microsoft.SharePoint.Client.Runtime, Version=14.0.0.0, Culture=neutral",
                                                                                  "Microsoft.SharePoint.Client.FormsAuthenticationLogonProvider")
                    Dim fbaProvider As IClaimsBasedAuthenticationProvider = DirectCast(providerHandle.Unwrap(), IClaimsBasedAuthenticationProvider)
                    ' The host given to the provider is siteUrl, which already includes any
                    ' subsite, and the same URI is handed to each cookie behavior.
                    fbaProvider.Host = New Uri(siteUrl)
                    fbaProvider.Username = connection.NetworkUsername
                    fbaProvider.Password = connection.NetworkPassword
                    ' Authentication happens once here, before the clients are opened. The one
                    ' provider instance is then shared by all four cookie behaviors and by
                    ' CreateHttpRequest.
                    fbaProvider.Authenticate()
                    _authenticationProvider = fbaProvider
                    _lists.Endpoint.Behaviors.Add(New AuthCookieEndpointBehavior(_authenticationProvider, New Uri(siteUrl)))
                    _views.Endpoint.Behaviors.Add(New AuthCookieEndpointBehavior(_authenticationProvider, New Uri(siteUrl)))
                    _versions.Endpoint.Behaviors.Add(New AuthCookieEndpointBehavior(_authenticationProvider, New Uri(siteUrl)))
                    _webs.Endpoint.Behaviors.Add(New AuthCookieEndpointBehavior(_authenticationProvider, New Uri(siteUrl)))
                Catch ex As System.IO.FileNotFoundException
                    Throw SharepointConnectorException.CreateException("The forms authentication provider assembly could not be found.")
                Catch ex As Exception
                    Throw SharepointConnectorException.CreateException(ex.Message)
                End Try
                'Add LiveId authentication provider
            Case "Claims"
                Try
                    ' This follows the same flow as the FBA branch, with a provider type loaded
                    ' from a separate assembly.
                    Dim providerHandle As System.Runtime.Remoting.ObjectHandle = Activator.CreateInstance("Renlavex.SharePointConnector.Office365Provider",
                                                                                    "Renlavex.SharePointConnector.Office365Provider.Office365Authentication")

                    Dim liveIdProvider As IClaimsBasedAuthenticationProvider = DirectCast(providerHandle.Unwrap(), IClaimsBasedAuthenticationProvider)
                    liveIdProvider.Host = New Uri(siteUrl)
                    liveIdProvider.Username = connection.NetworkUsername
                    liveIdProvider.Password = connection.NetworkPassword
                    liveIdProvider.Authenticate()
                    _authenticationProvider = liveIdProvider
                    _lists.Endpoint.Behaviors.Add(New AuthCookieEndpointBehavior(_authenticationProvider, New Uri(siteUrl)))
                    _views.Endpoint.Behaviors.Add(New AuthCookieEndpointBehavior(_authenticationProvider, New Uri(siteUrl)))
                    _versions.Endpoint.Behaviors.Add(New AuthCookieEndpointBehavior(_authenticationProvider, New Uri(siteUrl)))
                    _webs.Endpoint.Behaviors.Add(New AuthCookieEndpointBehavior(_authenticationProvider, New Uri(siteUrl)))
                Catch ex As System.IO.FileNotFoundException
                    Throw SharepointConnectorException.CreateException("The claims authentication provider assembly could not be found.")
                Catch ex As Exception
                    Throw SharepointConnectorException.CreateException(ex.Message)
                End Try
        End Select
        ' The clients are opened only after every behavior and credential is in place. If any Open
        ' throws, the clients already assigned stay in the fields, partly opened.
        _lists.Open()
        _views.Open()
        _versions.Open()
        _webs.Open()
        connection = Nothing
    End Sub

    ''' <summary>
    ''' Must follow a successful Initialize, because each client is closed without a null check. The
    ''' settings stay the same; only the subsite changes, and _siteUrl, the credentials and the
    ''' provider are all rebuilt by InitService.
    ''' </summary>
    Public Sub Reconnect(ByVal subSite As String)
        _lists.Close()
        _views.Close()
        _versions.Close()
        _webs.Close()
        _lists = Nothing
        _views = Nothing
        _versions = Nothing
        _webs = Nothing
        InitService(subSite)
    End Sub

    Public Function GetResolvedUrl() As String
        Return _siteUrl
    End Function

    Public Function GetCredential() As System.Net.NetworkCredential
        Return _secondaryCredentials
    End Function

    Public Function GetSettings() As ConnectionSettings
        Return _config
    End Function

    Public Function GetListsClient() As ListsSoapClient
        Return _lists
    End Function

    Public Function GetViewsClient() As ViewsSoapClient
        Return _views
    End Function

    Public Function GetVersionsClient() As VersionsSoapClient
        Return _versions
    End Function

    Public Function GetWebsClient() As WebsSoapClient
        Return _webs
    End Function

    Public Function GetServiceEndpoint() As System.ServiceModel.Description.ServiceEndpoint
        ' Returns Nothing before Initialize and after Dispose. Only the Lists client's endpoint is
        ' exposed.
        If (_lists Is Nothing) Then
            Return Nothing
        End If
        Return _lists.Endpoint
    End Function

    ''' <summary>
    ''' The state is derived from the Lists client alone. For example, Opened maps to Open, Opening
    ''' to Connecting, Closing and Faulted to Broken, and Created or Closed to Closed.
    ''' </summary>
    Public Function GetConnectionState() As ConnectionState
        If (_lists Is Nothing) Then
            Return ConnectionState.Closed
        End If

        If _lists.State = CommunicationState.Opened Then
            Return ConnectionState.Open
        End If
        If _lists.State = CommunicationState.Opening Then
            Return ConnectionState.Connecting
        End If

        If _lists.State = CommunicationState.Closed Then
            Return ConnectionState.Closed
        ElseIf _lists.State = CommunicationState.Closing Then
            Return ConnectionState.Broken
        ElseIf _lists.State = CommunicationState.Created Then
            Return ConnectionState.Closed
        ElseIf _lists.State = CommunicationState.Faulted Then
            Return ConnectionState.Broken
        Else
            Return ConnectionState.Closed
        End If
    End Function

    Public Function GetClaimsProvider() As IClaimsBasedAuthenticationProvider
        Return _authenticationProvider
    End Function

    Public Function GetLastInsertId() As Integer
        Return _lastInsertId
    End Function

    Public Sub SetLastInsertId(ByVal value As Integer)
        _lastInsertId = value
    End Sub

    Public Function GetLastRequestMilliseconds() As Integer
        Return _lastRequestMilliseconds
    End Function

    Public Sub SetLastRequestMilliseconds(ByVal value As Integer)
        _lastRequestMilliseconds = value
    End Sub

    Public Function GetBaseUrl() As String
        Return _url
    End Function

    Public Function CreateWebClient() As WebClient
        ' Carries only _secondaryCredentials. Unlike CreateHttpRequest, it adds no claims cookies,
        ' and its credentials are Nothing in modes where InitService never assigns them.
        Dim wc As New WebClient
        wc.Credentials = GetCredential()

        Return wc
    End Function

    Public Function CreateHttpRequest(url As String) As HttpWebRequest
        Dim hwrq As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
        hwrq.Credentials = GetCredential()
        hwrq.UserAgent = "SharepointConnector/3.0"
        ' ConnectionTimeout is in seconds, and HttpWebRequest.Timeout is in milliseconds. For
        ' example, 30 becomes 30000.
        hwrq.Timeout = _config.ConnectionTimeout * 1000
        ' AD and Basic send credentials pre-emptively. AD and NTLM allow authenticated connections
        ' to be reused. FBA and Claims call Authenticate again for every request to obtain a
        ' CookieContainer, which requires the provider that InitService stored. Other modes change
        ' nothing here.
        Select Case GetSettings().AuthenticationMode
            Case "AD"
                hwrq.PreAuthenticate = True
                hwrq.UnsafeAuthenticatedConnectionSharing = True
            Case "Basic"
                hwrq.PreAuthenticate = True
            Case "NTLM"
                hwrq.PreAuthenticate = False
                hwrq.UnsafeAuthenticatedConnectionSharing = True
            Case "FBA", "Claims"
                hwrq.CookieContainer = GetClaimsProvider().Authenticate()
        End Select
        Return hwrq
    End Function

    ''' <summary>
    ''' Closes each client that is still set, then marks the object as disposed, so later calls do
    ''' nothing. The claims provider and the process-wide certificate callback are left untouched.
    ''' </summary>
    Private Sub Dispose(ByVal disposing As Boolean)
        If Not _disposed Then
            If disposing Then
                If _lists IsNot Nothing Then
                    _lists.Close()
                    _lists = Nothing
                End If
                If _views IsNot Nothing Then
                    _views.Close()
                    _views = Nothing
                End If

                If _versions IsNot Nothing Then
                    _versions.Close()
                    _versions = Nothing
                End If

                If _webs IsNot Nothing Then
                    _webs.Close()
                    _webs = Nothing
                End If

            End If
        End If
        _disposed = True
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        ' SuppressFinalize is called after the clients are closed, so the runtime skips any
        ' finalization for this object.
        GC.SuppressFinalize(Me)
    End Sub
End Class
