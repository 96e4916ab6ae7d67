// A plain stand-in for WIF 3.5's Windows claims-to-token service client
// (Microsoft.IdentityModel.WindowsTokenService.S4UClient), not that service: there is no such
// service here, so every UPN logs on as the account this process runs under. Impersonating that
// identity changes nothing: the code goes on as the same account.
using System;
using System.Security.Principal;

namespace Microsoft.IdentityModel.WindowsTokenService
{
    public static class S4UClient
    {
        public static WindowsIdentity UpnLogon(string upn)
        {
            if (string.IsNullOrEmpty(upn))
            {
                throw new ArgumentNullException("upn");
            }
            return WindowsIdentity.GetCurrent();
        }
    }
}
