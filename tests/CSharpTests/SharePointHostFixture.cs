/*
 * Starts the stub SharePoint host under mono as a child process on a free loopback port, waits for
 * its first output line, then exposes the site folder and base URL. A GET helper returns the
 * status and body even for error statuses. Disposing kills the process, and the xUnit collection
 * shares one instance across the tests in that collection.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using Xunit;

namespace CSharpTests
{
  /// <summary>Runs the SharePoint stand-in (stubs/SharePointHost, as its build lays out the site) on a free loopback port.</summary>
  public sealed class SharePointHostFixture : IDisposable
  {
    readonly Process host;

    public SharePointHostFixture()
    {
      var bin = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\'));
      // Climbs five directories up from the test output and reuses the name of its parent folder
      // as the stub's build folder.
      Site = Path.Combine(bin.Parent.Parent.Parent.Parent.Parent.FullName, "stubs", "SharePointHost", "bin", bin.Parent.Name, "site");
      var port = PluginTests.FreePort();
      Url = "http://127.0.0.1:" + port + "/";
      host = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(Site, "bin", "SharePointHost.exe") + "\" " + port)
      {
        UseShellExecute = false,
        RedirectStandardOutput = true
      });
      // Blocks until the host prints a line, so tests don't send requests before it is listening.
      host.StandardOutput.ReadLine();
    }

    public string Site { get; }
    public string Url { get; }

    /// <summary>The status and body of a GET.</summary>
    public Tuple<HttpStatusCode, string> Get(string path)
    {
      try
      {
        using (var response = (HttpWebResponse)WebRequest.Create(Url + path).GetResponse())
          return Tuple.Create(response.StatusCode, new StreamReader(response.GetResponseStream()).ReadToEnd());
      }
      catch (WebException e) when (e.Response != null)
      {
        var response = (HttpWebResponse)e.Response;
        return Tuple.Create(response.StatusCode, new StreamReader(response.GetResponseStream()).ReadToEnd());
      }
    }

    public void Dispose()
    {
      host.Kill();
      // Waiting ensures the process has exited before disposal returns.
      host.WaitForExit();
    }
  }

  [CollectionDefinition("SharePointHost")]
  public class SharePointHostCollection : ICollectionFixture<SharePointHostFixture>
  {
  }
}
