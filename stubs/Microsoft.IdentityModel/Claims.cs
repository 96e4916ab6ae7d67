// A plain stand-in for the claims types of WIF 3.5 (Microsoft.IdentityModel.Claims), not that
// library: an identity that carries a list of type/value claims, which the JSON service reads its
// caller's UPN from. Whoever hosts the service builds one and sets it on the thread's principal.
using System.Collections.Generic;
using System.Linq;
using System.Security.Principal;

namespace Microsoft.IdentityModel.Claims
{
    public class Claim
    {
        public Claim(string claimType, string value)
        {
            ClaimType = claimType;
            Value = value;
        }

        public string ClaimType { get; private set; }
        public string Value { get; private set; }
    }

    public class ClaimsIdentity : IIdentity
    {
        public const string NameClaimType = "http://schemas.xmlsoap.org/ws/2005/05/identity/claims/name";

        public ClaimsIdentity(IEnumerable<Claim> claims, string authenticationType)
        {
            Claims = new List<Claim>(claims);
            AuthenticationType = authenticationType;
        }

        public IList<Claim> Claims { get; private set; }
        public string AuthenticationType { get; private set; }
        public bool IsAuthenticated { get { return !string.IsNullOrEmpty(AuthenticationType); } }

        public string Name
        {
            get { return Claims.Where(c => c.ClaimType == NameClaimType).Select(c => c.Value).FirstOrDefault(); }
        }
    }
}
