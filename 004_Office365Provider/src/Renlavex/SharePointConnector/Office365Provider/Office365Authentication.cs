/*
 * Signs a user in to SharePoint Online and returns a cookie container holding the FedAuth and rtFa
 * cookies. Authenticate first looks in a cache keyed on hashes of the host, user name and
 * password. On a miss it calls GetAuthenticatedCookie, which uses GetSecurityToken to get a SAML
 * token from the Office 365 token service over WS-Trust, posts that token to the site's sign-in
 * page and reads the cookies from the reply. Authenticate then builds the cookies from that
 * ticket, caches the container with its expiry and returns it. Host, Username and Password must be
 * set before calling.
 */
using System.Linq;
using System.Text;
using Microsoft.IdentityModel.Protocols.WSTrust;
using System.IO;
using System.Net;
using Renlavex.SharePointConnector.Authentication;
using System;
using System.ServiceModel;
using System.Xml.Linq;
using System.ServiceModel.Channels;
using System.Xml;
using System.ServiceModel.Security;

namespace Renlavex.SharePointConnector.Office365Provider
{
    public class Office365Authentication : IClaimsBasedAuthenticationProvider
    {
        private Uri _host;
        private string _password;
        private string _username;

        public Office365Authentication() { }

        public Uri Host { get { return _host; } set { _host = value; } }
        public string Password { get { return _password; } set { _password = value; } }
        public string Username { get { return _username; } set { _username = value; } }

        /// <summary>
        /// Readonly and set to true here, so the rtFa cookie is added on every call to
        /// Authenticate.
        /// </summary>
        private readonly bool _requiresAuthenticationBearer = true;

        public CookieContainer Authenticate()
        {
            // The key is the XOR of three hash codes, so a null Host, Username or Password throws
            // here before any network call is made.
            var key = Host.AbsoluteUri.GetHashCode() ^ Username.GetHashCode() ^ Password.GetHashCode();
            CookieCache container;
            // On a hit the stored container is returned as it is and no new sign-in takes place.
            if (CookieCache.TryGetValue(key, out container))
            {
                return container.FedAuth;
            }

            SignInTicket cookie = GetAuthenticatedCookie();

            // GetAuthenticatedCookie raises every failure as this same exception, with the cause
            // as its inner exception.
            if (cookie == null || string.IsNullOrEmpty(cookie.FedAuthInfo))
            {
                throw new Exception("Authentication document was not retrieved");
            }

            // Both cookies get the token's expiry and the host of the URI that actually returned
            // them, so after a redirect the domain is the redirect target's host; Secure is set
            // only when that scheme is exactly "https".
            CookieContainer authContainer = new CookieContainer();
            Cookie FedAuthCookie;

            FedAuthCookie = new Cookie(@"FedAuth", cookie.FedAuthInfo);
            FedAuthCookie.Expires = cookie.Expires;
            FedAuthCookie.Path = @"/";
            FedAuthCookie.Secure = cookie.Host.Scheme == @"https";
            FedAuthCookie.HttpOnly = true;
            FedAuthCookie.Domain = cookie.Host.Host;

            authContainer.Add(FedAuthCookie);
            if (_requiresAuthenticationBearer)
            {
                Cookie rtFaCookie;

                rtFaCookie = new Cookie(@"rtFa", cookie.RtFa);
                rtFaCookie.Expires = cookie.Expires;
                rtFaCookie.Path = @"/";
                rtFaCookie.Secure = cookie.Host.Scheme == @"https";
                rtFaCookie.HttpOnly = true;
                rtFaCookie.Domain = cookie.Host.Host;

                authContainer.Add(rtFaCookie);
            }

            // The cache entry holds both the container and the expiry, stored under the key
            // computed above.
            CookieCache value = new CookieCache();
            value.Add(authContainer);
            value.Add(cookie.Expires);
            CookieCache.Add(key, value);

            return authContainer;
        }

        private SignInTicket GetAuthenticatedCookie()
        {
            try
            {
                SignInTicket cookie = new SignInTicket();

                string endpoint = Host.GetLeftPart(UriPartial.Authority) + "/_forms/default.aspx?wa=wsignin1.0";

                // The first argument becomes the token's AppliesTo. The second is the address the
                // WS-Trust request is sent to: Office 365's token service.
                string xmlString = GetSecurityToken(endpoint, "https://login.microsoftonline.com/extSTS.srf");

                XDocument xdoc = XDocument.Parse(xmlString);
                // Both lookups match by name and namespace across all descendants, so they find
                // the elements however deeply they are nested in the response.
                var tokens = xdoc.Descendants().Where(p => p.Name == XName.Get("BinarySecurityToken", "http://schemas.xmlsoap.org/ws/2005/02/utility"));
                var expires = xdoc.Descendants().Where(p => p.Name == XName.Get("Expires", "http://schemas.xmlsoap.org/ws/2005/02/utility"));

                // First() throws when the response has no Expires element, and the catch below
                // raises that as a sign-in failure.
                cookie.Expires = Convert.ToDateTime(expires.First().Value);

                HttpWebRequest endpointRequest = createWebRequest(endpoint);
                // The token element's text is posted as the raw request body; if there is no
                // token, FirstOrDefault returns null, .Value throws, and the catch below wraps
                // that.
                string data = tokens.FirstOrDefault().Value;
                var bytes = Encoding.UTF8.GetBytes(data);
                using (var str = endpointRequest.GetRequestStream())
                {
                    str.Write(bytes, 0, bytes.Length);
                    str.Close();
                    using (HttpWebResponse endpointResponse = (HttpWebResponse)endpointRequest.GetResponse())
                    {
                        // Auto-redirect is off, so a 301 is followed by hand exactly once, posting
                        // the same token bytes to the Location header; any other status, including
                        // other redirect codes, reads the cookies from the first response.
                        if (endpointResponse.StatusCode == HttpStatusCode.MovedPermanently)
                        {
                            HttpWebRequest endpointRequest2 = createWebRequest(endpointResponse.Headers["Location"]);

                            using (var str2 = endpointRequest2.GetRequestStream())
                            {
                                str2.Write(bytes, 0, bytes.Length);
                                str2.Close();
                                using (HttpWebResponse endpointResponse2 = (HttpWebResponse)endpointRequest2.GetResponse())
                                {
                                    // A missing FedAuth or rtFa cookie throws here, and the catch
                                    // below raises that as a sign-in failure.
                                    cookie.FedAuthInfo = endpointResponse2.Cookies["FedAuth"].Value;
                                    cookie.RtFa = endpointResponse2.Cookies["rtFa"].Value;
                                    cookie.Host = endpointRequest2.RequestUri;
                                }
                            }

                        }
                        else
                        {
                            cookie.FedAuthInfo = endpointResponse.Cookies["FedAuth"].Value;
                            cookie.RtFa = endpointResponse.Cookies["rtFa"].Value;
                            cookie.Host = endpointRequest.RequestUri;
                        }
                    }
                }

                return cookie;
            }
            catch (Exception ex)
            {
                throw new Exception("Authentication document was not retrieved", ex);
            }

        }

        /// <summary>
        /// Each request gets its own empty CookieContainer, because HttpWebResponse.Cookies is
        /// filled only when the request has one, and GetAuthenticatedCookie reads the cookies from
        /// there. Redirects are turned off so the caller sees a 301 itself.
        /// </summary>
        private static HttpWebRequest createWebRequest(string endpoint)
        {
            HttpWebRequest endpointRequest = (HttpWebRequest)WebRequest.Create(endpoint);
            endpointRequest.Method = "POST";
            endpointRequest.ContentType = "application/x-www-form-urlencoded";
            endpointRequest.CookieContainer = new CookieContainer();
            endpointRequest.AllowAutoRedirect = false;
            endpointRequest.UserAgent = "SharePoint Online web service invoker";
            return endpointRequest;
        }

        /// <summary>
        /// Builds an Issue request for a bearer SAML 1.0 token that applies to
        /// relyingPartyIdentifier, sends it to endpoint with the stored user name and password, and
        /// returns the response body as an XML string.
        /// </summary>
        private string GetSecurityToken(string relyingPartyIdentifier, string endpoint)
        {
            RequestSecurityToken rst = new RequestSecurityToken();
            rst.RequestType = RequestTypes.Issue;
            rst.AppliesTo = new EndpointAddress(relyingPartyIdentifier);
            rst.KeyType = KeyTypes.Bearer;
            rst.TokenType = @"urn:oasis:names:tc:SAML:1.0:assertion";
            WSTrustFeb2005RequestSerializer rstSerializer = new WSTrustFeb2005RequestSerializer();

            WSHttpBinding binding = new WSHttpBinding();
            // HTTPS carries the transport while the user name and password travel in the SOAP
            // message security header; with no security context and no credential negotiation, the
            // exchange is a single request and reply.
            binding.Security.Mode = SecurityMode.TransportWithMessageCredential;
            binding.Security.Message.ClientCredentialType = MessageCredentialType.UserName;
            binding.Security.Message.EstablishSecurityContext = false;
            binding.Security.Message.NegotiateServiceCredential = false;
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.None;

            EndpointAddress efEndpointRef = new EndpointAddress(endpoint);

            WSTrustIssueClient proxy = new WSTrustIssueClient(binding, efEndpointRef);
            try
            {

                proxy.ClientCredentials.UserName.UserName = Username;
                proxy.ClientCredentials.UserName.Password = Password;
                Message requestMessage = Message.CreateMessage(MessageVersion.Default, @"http://schemas.xmlsoap.org/ws/2005/02/trust/RST/Issue", new RequestSecurityTokenBodyWriter(rstSerializer, rst));
                // EndIssue is called straight after BeginIssue, so it blocks until the reply
                // arrives and the call is synchronous in effect.
                var asyncResult = proxy.BeginIssue(requestMessage, null, null);
                Message responseMessage = proxy.EndIssue(asyncResult);

                proxy.Close();
                // ReadOuterXml returns the body element together with its children, which
                // GetAuthenticatedCookie then parses for the token and its expiry.
                using (XmlDictionaryReader reader = responseMessage.GetReaderAtBodyContents())
                {
                    return reader.ReadOuterXml();
                }
            }
            finally
            {
                ((IDisposable)proxy).Dispose();
            }
        }

    }
}
