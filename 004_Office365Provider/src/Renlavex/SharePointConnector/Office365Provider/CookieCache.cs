using System;
using System.Collections.Generic;
using System.Net;

namespace Renlavex.SharePointConnector.Office365Provider
{
    /// <summary>
    /// The sign-in cookies of one host and account, kept for the process until the token that
    /// issued them expires. An entry past its expiry is a miss.
    /// </summary>
    internal sealed class CookieCache
    {
        private static readonly Dictionary<int, CookieCache> _entries = new Dictionary<int, CookieCache>();

        private CookieContainer _fedAuth;
        private DateTime _expires;

        public CookieContainer FedAuth { get { return _fedAuth; } }
        public DateTime Expires { get { return _expires; } }

        public void Add(CookieContainer fedAuth) { _fedAuth = fedAuth; }
        public void Add(DateTime expires) { _expires = expires; }

        public static bool TryGetValue(int key, out CookieCache value)
        {
            lock (_entries)
            {
                if (_entries.TryGetValue(key, out value) && value.Expires > DateTime.Now)
                {
                    return true;
                }
                value = null;
                return false;
            }
        }

        public static void Add(int key, CookieCache value)
        {
            lock (_entries)
            {
                _entries[key] = value;
            }
        }
    }
}
