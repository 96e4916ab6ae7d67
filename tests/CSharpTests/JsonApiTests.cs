/*
 * Holds two test groups. JsonServiceTests call the JSON service over HTTP through the shared host;
 * there, Items commands stop at the connector's licence check, so only refusals, parse faults, the
 * empty batch and GetUser can be observed. ExecuteFactoryTests call the statement, connection
 * string and row shaping steps directly, which covers the logic that sits behind that check.
 */
using System;
using System.Data;
using System.Linq;
using System.Net;
using Newtonsoft.Json.Linq;
using Renlavex.JSONAPI.Business;
using Renlavex.JSONAPI.Models;
using Renlavex.SharePointConnector.Data;
using Xunit;

namespace CSharpTests
{
  /// <summary>Part 001 through the host: every command meets the connector's licence check, which refuses.</summary>
  [Collection("SharePointHost")]
  public class JsonServiceTests
  {
    /// <summary>
    /// A command's JSON is escaped and appended to this prefix.
    /// </summary>
    const string Items = "_vti_bin/Renlavex/JSONAPI/JsonService.svc/Items?command=";
    const string Select = "{\"Type\":\"SELECT\",\"List\":\"Posts\",\"Fields\":\"Title, ID\",\"Where\":\"CategoryWithLink = 'News'\",\"Limit\":\"5\",\"SitePath\":\"sites/blog\"}";
    readonly SharePointHostFixture host;

    public JsonServiceTests(SharePointHostFixture host)
    {
      this.host = host;
    }

    [Fact]
    public void CommandsComeBackWithTheLicenceRefusal()
    {
      // A single command and a batch array are both refused. Faults come back as status 500 with
      // the exception's type name in the body.
      foreach (var command in new[] { Select, "[" + Select + ",{\"Sql\":\"SELECT * FROM Posts\"}]" })
      {
        var reply = host.Get(Items + Uri.EscapeDataString(command));
        Assert.Equal(HttpStatusCode.InternalServerError, reply.Item1);
        Assert.Contains("LicenseException", reply.Item2);
      }
    }

    [Fact]
    public void AnEmptyBatchGivesAnEmptyListAndTextThatIsNoJsonAFault()
    {
      // %5B%5D is an escaped empty array. The reply body is a JSON string whose content is [], so
      // it arrives quoted.
      Assert.Equal(Tuple.Create(HttpStatusCode.OK, "\"[]\""), host.Get(Items + "%5B%5D"));
      // Text that does not parse as JSON fails in the JSON reader before any command runs.
      var reply = host.Get(Items + "not%20json");
      Assert.Equal(HttpStatusCode.InternalServerError, reply.Item1);
      Assert.Contains("JsonReaderException", reply.Item2);
    }

    [Fact]
    public void GetUserLogsOnTheCallersUpn()
    {
      // Under the host, the caller is the account running the tests, and the name comes back as a
      // JSON string.
      Assert.Equal(Tuple.Create(HttpStatusCode.OK, "\"" + Environment.UserName + "\""), host.Get("_vti_bin/Renlavex/JSONAPI/JsonService.svc/GetUser"));
    }
  }

  /// <summary>ExecuteFactory's own part, behind the licence check: statements, parameters, connection and rows.</summary>
  public class ExecuteFactoryTests
  {
    static string Statement(string json, SharePointParameterCollection parameters = null)
    {
      // Command is bound from JSON with ToObject, so property names follow the JSON keys. A fresh
      // parameter collection is used when none is given.
      return ExecuteFactory.Statement(JObject.Parse(json).ToObject<Command>(), parameters ?? new SharePointParameterCollection());
    }

    [Fact]
    public void SelectTakesWhereAndOrderAsSentAndLeavesOutWhatIsMissing()
    {
      // Type is matched regardless of case ("select"). Where and Order are pasted in as sent, and
      // Limit becomes a LIMIT clause.
      Assert.Equal("SELECT Title, ID FROM Posts WHERE CategoryWithLink = 'News' OR CategoryWithLink = 'Events' ORDER BY PublishedDate DESC LIMIT 5",
        Statement("{\"Type\":\"select\",\"List\":\"Posts\",\"Fields\":\"Title, ID\",\"Where\":\"CategoryWithLink = 'News' OR CategoryWithLink = 'Events'\",\"Order\":\"PublishedDate DESC\",\"Limit\":\"5\"}"));
      // Without Fields the statement selects *, and missing clauses are left out entirely.
      Assert.Equal("SELECT * FROM Posts", Statement("{\"Type\":\"SELECT\",\"List\":\"Posts\"}"));
      // Sql, when present, is used in place of the statement built from the other fields.
      Assert.Equal("SHOW TABLES", Statement("{\"Type\":\"SELECT\",\"List\":\"Posts\",\"Sql\":\"SHOW TABLES\"}"));
    }

    [Fact]
    public void InsertAndUpdateBindTheFieldValuesAsParameters()
    {
      var parameters = new SharePointParameterCollection();
      // For INSERT, Fields is an array of one-property objects. Values are bound as @p0, @p1 in
      // array order, so the quote in "It's" never enters the SQL text.
      Assert.Equal("INSERT INTO Posts (Title, Body) VALUES (@p0, @p1)",
        Statement("{\"Type\":\"INSERT\",\"List\":\"Posts\",\"Fields\":[{\"Title\":\"It's here\"},{\"Body\":\"x = 1\"}]}", parameters));
      Assert.Equal(new[] { "@p0=It's here", "@p1=x = 1" }, parameters.Cast<SharePointParameter>().Select(p => p.ParameterName + "=" + p.Value));

      parameters = new SharePointParameterCollection();
      Assert.Equal("UPDATE Posts SET Title = @p0, Body = @p1 WHERE ID = 3",
        Statement("{\"Type\":\"UPDATE\",\"List\":\"Posts\",\"Fields\":[{\"Title\":\"New\"},{\"Body\":\"Text\"}],\"Where\":\"ID = 3\"}", parameters));
      Assert.Equal(new object[] { "New", "Text" }, parameters.Cast<SharePointParameter>().Select(p => p.Value));
      // DELETE takes only List and Where and binds no parameters.
      Assert.Equal("DELETE FROM Posts WHERE ID = 3", Statement("{\"Type\":\"DELETE\",\"List\":\"Posts\",\"Where\":\"ID = 3\"}"));
    }

    [Fact]
    public void SitePathIsTheConnectionsDatabase()
    {
      // SitePath replaces the Database value of the given connection string, while other keys such
      // as Server are kept.
      var builder = new System.Data.Common.DbConnectionStringBuilder
      {
        ConnectionString = ExecuteFactory.ConnectionString(new Command { Connection = "Server=localhost;Database=sites/old", SitePath = "sites/blog" })
      };
      Assert.Equal("localhost", builder["Server"]);
      Assert.Equal("sites/blog", builder["Database"]);
    }

    [Fact]
    public void RowsAreShapedAsTheWebPartReadsThem()
    {
      var table = new DataTable();
      table.Columns.Add("Title", typeof(string));
      table.Columns.Add("ID", typeof(int));
      table.Rows.Add("First", 1);
      table.Rows.Add(DBNull.Value, 2);
      // Rows are wrapped in List.Content.Row. A DBNull becomes JSON null and an int stays a
      // number.
      Assert.Equal("{\"List\":{\"Content\":{\"Row\":[{\"Title\":\"First\",\"ID\":1},{\"Title\":null,\"ID\":2}]}}}", ExecuteFactory.Rows(table));
      table.Rows.Clear();
      // An empty table still yields a Row key, holding an empty array.
      Assert.Equal("{\"List\":{\"Content\":{\"Row\":[]}}}", ExecuteFactory.Rows(table));
    }
  }
}
