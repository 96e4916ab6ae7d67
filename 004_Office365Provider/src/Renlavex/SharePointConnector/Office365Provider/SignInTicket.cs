/*
 * Holds the result of one sign-in: the FedAuth and rtFa cookie values, the token's expiry, and the
 * URI whose host becomes the cookies' domain.
 */
using System;

namespace Renlavex.SharePointConnector.Office365Provider
{
    internal sealed class SignInTicket
    {
        private string _fedAuthInfo;
        private string _rtFa;
        private DateTime _expire;
        private Uri _host;

        public string FedAuthInfo { get { return _fedAuthInfo; } set { _fedAuthInfo = value; } }
        public string RtFa { get { return _rtFa; } set { _rtFa = value; } }
        public DateTime Expires { get { return _expire; } set { _expire = value; } }
        public Uri Host { get { return _host; } set { _host = value; } }
    }
}
