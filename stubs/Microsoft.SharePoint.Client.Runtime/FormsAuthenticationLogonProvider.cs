// A plain stand-in for SharePoint's forms sign-in provider, not the real one: no sign-in service is
// asked. Authenticate gives a FedAuth cookie for Host's host whose value is made from the user name.
using System;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using Renlavex.SharePointConnector.Authentication;

namespace Microsoft.SharePoint.Client
{
    public class FormsAuthenticationLogonProvider : IClaimsBasedAuthenticationProvider
    {
        public Uri Host { get; set; }

        public string Username { get; set; }

        public string Password { get; set; }

        public CookieContainer Authenticate()
        {
            byte[] hash;
            using (var sha = SHA256.Create())
                hash = sha.ComputeHash(Encoding.UTF8.GetBytes(Username ?? ""));
            var cookies = new CookieContainer();
            cookies.Add(new Cookie("FedAuth", BitConverter.ToString(hash).Replace("-", ""), "/", Host.Host));
            return cookies;
        }
    }
}
