/*
 * Checks the cookie cache of the claims sign-in provider. An unexpired cache entry is returned
 * without contacting the host, and the connector's Claims mode opens on it. An expired entry is
 * skipped, so a real sign-in is attempted and fails with the provider's message.
 */
using System;
using System.Data;
using System.Net;
using Renlavex.SharePointConnector.Data;
using Renlavex.SharePointConnector.Office365Provider;
using Xunit;

namespace CSharpTests
{
  public class Office365ProviderTests
  {
    // No one listens here, so any sign-in attempt fails.
    static Office365Authentication Provider(string username)
    {
      return new Office365Authentication { Host = new Uri("http://127.0.0.1:1/sites/team"), Username = username, Password = "secret" };
    }

    /// <summary>
    /// The entry is stored under the XOR of the hash codes of the host URL, user name and password,
    /// and the first test shows that Authenticate finds it there.
    /// </summary>
    static void Cache(Office365Authentication p, CookieContainer cookies, DateTime expires)
    {
      var entry = new CookieCache();
      entry.Add(cookies);
      entry.Add(expires);
      CookieCache.Add(p.Host.AbsoluteUri.GetHashCode() ^ p.Username.GetHashCode() ^ p.Password.GetHashCode(), entry);
    }

    [Fact]
    public void ClaimsConnectionOpensOnUnexpiredCachedCookiesWithoutSigningIn()
    {
      // Each test uses its own user name, so their cache keys differ.
      var p = Provider("cached@contoso.test");
      var cookies = new CookieContainer();
      // An expiry one hour ahead keeps the entry valid for this test.
      Cache(p, cookies, DateTime.Now.AddHours(1));

      Assert.Same(cookies, p.Authenticate());
      // The connector's Claims mode creates this provider by name and signs in through it.
      using (var connection = new SharePointConnection("Server=" + p.Host.AbsoluteUri.TrimEnd('/') + ";AuthenticationType=Claims;UserName=" + p.Username + ";Password=" + p.Password))
      {
        // Port 1 on loopback cannot answer, so this open succeeds only because the cached cookies
        // are reused.
        connection.Open();
        Assert.Equal(ConnectionState.Open, connection.State);
      }
    }

    [Fact]
    public void ExpiredCachedCookiesAreNotUsedAndTheFailedSignInRaises()
    {
      var p = Provider("expired@contoso.test");
      Cache(p, new CookieContainer(), DateTime.Now.AddMinutes(-1));

      // The entry is expired, so the provider tries to fetch its sign-in document from the
      // unreachable host and raises.
      var e = Assert.Throws<Exception>(() => p.Authenticate());
      Assert.Equal("Authentication document was not retrieved", e.Message);
    }
  }
}
