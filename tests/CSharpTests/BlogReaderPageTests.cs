/*
 * Checks the blog reader web part end to end against the shared host. Open loads a page in
 * headless Chromium and returns two things: the DOM after the page's scripts ran, and the Items
 * command the page requested, which is recovered from Chromium's network log. Page writes a copy
 * of Default.aspx with the blog reader tag swapped for other markup, so one fixture can serve
 * pages with different settings. The last test only checks server-rendered markup, so it fetches
 * the page through the fixture's plain HTTP get instead of a browser.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text.RegularExpressions;
using Newtonsoft.Json.Linq;
using Xunit;

namespace CSharpTests
{
  /// <summary>Part 002: the blog reader web part on the host's page, read back from headless Chromium.</summary>
  [Collection("SharePointHost")]
  public class BlogReaderPageTests
  {
    /// <summary>
    /// Shared through the collection fixture; it supplies the site folder that pages are written
    /// into and the base URL they are served from.
    /// </summary>
    readonly SharePointHostFixture host;

    public BlogReaderPageTests(SharePointHostFixture host)
    {
      this.host = host;
    }

    /// <summary>A copy of the host's page with other web parts in place of its blog reader.</summary>
    string Page(string name, string webParts)
    {
      // Always starts from the original Default.aspx, so earlier variants written by other tests
      // do not affect this one.
      var text = File.ReadAllText(Path.Combine(host.Site, "Default.aspx"));
      var start = text.IndexOf("<Host:BlogReader");
      // Keeps the text before the first blog reader tag, inserts the given markup, then resumes
      // after that tag's own "/>" (the +2 skips those two characters), so only that one tag and
      // its attributes are replaced.
      File.WriteAllText(Path.Combine(host.Site, name), text.Substring(0, start) + webParts + text.Substring(text.IndexOf("/>", start) + 2));
      return name;
    }

    /// <summary>The DOM once the page's scripts ran, and the command it sent to Items.</summary>
    Tuple<string, JObject> Open(string page)
    {
      // A fresh profile folder per call keeps browser runs apart and holds the net log, so
      // deleting it afterwards removes both.
      var profile = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName;
      var netLog = Path.Combine(profile, "net.json");
      // The virtual time budget lets scripts and timers run for up to 5000 ms of virtual time
      // before --dump-dom prints the page. The net log records every request, so the command the
      // page sent can be read back even though the service refuses it.
      var chromium = new ProcessStartInfo("chromium", "--headless --no-sandbox --disable-gpu --disable-background-networking --disable-quic " +
        "--no-first-run --disable-component-update --disable-sync --user-data-dir=" + profile + " --virtual-time-budget=5000 " +
        "--log-net-log=" + netLog + " --dump-dom " + host.Url + page)
      {
        UseShellExecute = false,
        RedirectStandardOutput = true,
        RedirectStandardError = true
      };
      using (var process = Process.Start(chromium))
      {
        // Standard error is drained asynchronously so the child cannot stall on a full error pipe
        // while standard output is read to the end.
        process.BeginErrorReadLine();
        var dom = process.StandardOutput.ReadToEnd();
        process.WaitForExit();
        // Takes the first Items request in the log; group 1 runs up to a quote, ampersand or
        // whitespace and is still percent-encoded, hence the unescape before parsing.
        var sent = Regex.Match(File.ReadAllText(netLog), "JsonService\\.svc/Items\\?command=([^\"&\\s]*)").Groups[1].Value;
        Directory.Delete(profile, true);
        return Tuple.Create(dom, JObject.Parse(Uri.UnescapeDataString(sent)));
      }
    }

    [Fact]
    public void ThePageSendsTheCommandItsSettingsMakeAndShowsNothingWhenRefused()
    {
      var page = Open("Default.aspx");
      // The rendered settings carry every value as a string, including Posts and WordCount.
      Assert.Contains("var settings={\"BlogLocation\":\"sites/blog\",\"BlogCategory\":\"News; Events\",\"Posts\":\"5\",\"TitlesOnly\":\"FALSE\",\"SortOrder\":\"DESC\",\"WordCount\":\"20\",\"ShowReadMore\":\"TRUE\"}", page.Item1);
      Assert.Contains("<script id=\"titleOnlyTemplate\" type=\"text/x-jsrender\">", page.Item1);
      Assert.Contains("<script id=\"fullTemplate\" type=\"text/x-jsrender\">", page.Item1);
      Assert.Contains("<div id=\"blogWebPart\"></div>", page.Item1);
      // BlogCategory "News; Events" becomes two CategoryWithLink terms joined by OR, TitlesOnly
      // FALSE keeps Body in Fields, Posts 5 becomes Limit and BlogLocation becomes SitePath.
      Assert.Equal(JObject.Parse("{\"Type\":\"SELECT\",\"List\":\"Posts\",\"Fields\":\"Title, Body, ID\",\"Where\":\"CategoryWithLink = 'News' OR CategoryWithLink = 'Events'\"," +
        "\"Order\":\"PublishedDate DESC\",\"Limit\":\"5\",\"SitePath\":\"sites/blog\"}"), page.Item2);
    }

    [Fact]
    public void TitlesOnlyAscendingWithTheDefaultPostCount()
    {
      // TitlesOnly TRUE drops Body from Fields, and the trailing semicolon in "Events;" yields a
      // single term. With no Posts attribute, Limit is still 5.
      var page = Open(Page("Titles.aspx", "<Host:BlogReader runat=\"server\" BlogLocation=\"sites/news\" BlogCategory=\"Events;\" TitlesOnly=\"TRUE\" SortOrder=\"ASC\" />"));
      Assert.Equal(JObject.Parse("{\"Type\":\"SELECT\",\"List\":\"Posts\",\"Fields\":\"Title, ID\",\"Where\":\"CategoryWithLink = 'Events'\"," +
        "\"Order\":\"PublishedDate ASC\",\"Limit\":\"5\",\"SitePath\":\"sites/news\"}"), page.Item2);
    }

    [Fact]
    public void SettingsAreRegisteredOncePerPage()
    {
      // The fixture's get returns the status and the raw body without running scripts, which is
      // enough to count server-rendered markup.
      var page = host.Get(Page("Two.aspx", "<Host:BlogReader runat=\"server\" BlogLocation=\"sites/one\" /><Host:BlogReader runat=\"server\" BlogLocation=\"sites/two\" />"));
      Assert.Equal(HttpStatusCode.OK, page.Item1);
      Assert.Equal(2, Regex.Matches(page.Item2, "<div id=\"blogWebPart\">").Count);
      // Each web part renders its own div, but the settings script appears only once and carries
      // the first part's values: the unset BlogCategory serialises as null and WordCount as "0".
      Assert.Single(Regex.Matches(page.Item2, "var settings="));
      Assert.Contains("var settings={\"BlogLocation\":\"sites/one\",\"BlogCategory\":null,\"Posts\":\"5\",\"TitlesOnly\":\"FALSE\",\"SortOrder\":\"DESC\",\"WordCount\":\"0\",\"ShowReadMore\":\"TRUE\"}", page.Item2);
    }
  }
}
