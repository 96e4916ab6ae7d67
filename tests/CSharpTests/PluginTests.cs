/*
 * Runs the export plugins against fixed input. Run calls each plugin's non-public ProcessData by
 * reflection, passing a Task from NewTask, the list parsed from ListXml (or, for the library
 * plugin, a tree built from LibraryXml) and the parsed parameters. Output goes to a fresh
 * temporary folder that Dispose deletes, after killing any server processes the test started.
 * Local database, FTP and HTTP endpoints run on free loopback ports so the network plugins can be
 * checked end to end. The last tests check that Execute, which reads through the connector, is
 * refused, and that each plugin rejects missing or bad parameters.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Web;
using Renlavex.SharePointIntegration.Client;
using Renlavex.SharePointIntegration.IntegrationService;
using Renlavex.SharePointIntegration.IntegrationService.Entities;
using Renlavex.SharePointIntegration.Plugins;
using Xunit;

namespace CSharpTests
{
  /// <summary>
  /// The plugins from ProcessData on: the list is read with RenlavexXml.ReadXml, since fetching it
  /// through the connector meets the licence check. Run with MONO_IOMAP=all (the plugins build
  /// Windows paths).
  /// </summary>
  public class PluginTests : IDisposable
  {
    /// <summary>
    /// Row 0's title mixes a non-ASCII letter, double quotes, an apostrophe, a semicolon and a
    /// backslash to test each output's escaping. Row 1's empty Title reaches the outputs as an
    /// empty field or NULL.
    /// </summary>
    const string ListXml = "<?xml version=\"1.0\"?><List><ID>5b0d3e63-0c4e-4f55-9d43-1f0e0a0f7f11</ID><Title>Orders</Title>"
      + "<Description>Shop orders</Description><Created>2024-01-01T10:00:00Z</Created><Modified>2024-01-02T10:00:00Z</Modified>"
      + "<LastDeleted>2024-01-03T10:00:00Z</LastDeleted><ItemCount>2</ItemCount><BaseType>0</BaseType><Schema>"
      + "<Field Name=\"ID\"><DataType>Int32</DataType></Field><Field Name=\"Title\"><DataType>String</DataType></Field>"
      + "<Field Name=\"Due_x0020_Date\"><DataType>DateTime</DataType></Field><Field Name=\"Paid\"><DataType>Boolean</DataType></Field>"
      + "<Field Name=\"Price\"><DataType>Double</DataType></Field><Field Name=\"Tags\"><DataType>String[]</DataType></Field></Schema><Content>"
      + "<Row Index=\"0\"><ID>1</ID><Title>Åsa's \"big; order\" C:\\x</Title><Due_x0020_Date>2024-02-03 04:05:06</Due_x0020_Date>"
      + "<Paid>true</Paid><Price>1.5</Price><Tags><Values><Value>a</Value><Value>b</Value></Values></Tags></Row>"
      + "<Row Index=\"1\"><ID>2</ID><Title/><Due_x0020_Date>2024-02-04 00:00:00</Due_x0020_Date>"
      + "<Paid>false</Paid><Price>2.25</Price><Tags><Values><Value>c</Value></Values></Tags></Row></Content></List>";

    /// <summary>
    /// Builds one library row; a null file type or size becomes an empty element.
    /// </summary>
    static string LibraryRow(int id, string url, string type, string name, string fileType, string size) =>
      $"<Row><ServerUrl>{url}</ServerUrl><ContentType>{type}</ContentType><BaseName>{name}</BaseName><ID>{id}</ID><GUID>{Guid.NewGuid()}</GUID>"
      + "<Created>2024-03-01 08:00:00</Created><Modified>2024-03-02 09:00:00</Modified>"
      + (fileType == null ? "<File_x0020_Type/>" : $"<File_x0020_Type>{fileType}</File_x0020_Type>")
      + "<Created_x0020_By>ann</Created_x0020_By><Modified_x0020_By>bob</Modified_x0020_By><CheckoutUser/>"
      + (size == null ? "<FileSizeDisplay/>" : $"<FileSizeDisplay>{size}</FileSizeDisplay>") + "</Row>";

    /// <summary>
    /// Field names pass through EncodeLocalName, so spaces become _x0020_, and a name with no
    /// ":Type" suffix is a String. The rows include a folder whose URL climbs above the root and a
    /// document under the nested folders.
    /// </summary>
    static readonly string LibraryXml = "<List><ID>0c8e0a57-8d0b-4bb8-8b0e-55a3a4f4f2b1</ID><Title>Docs</Title><BaseType>1</BaseType><Schema>"
      + string.Concat(new[] { "ServerUrl", "ContentType", "BaseName", "ID:Int32", "GUID:Guid", "Created:DateTime", "Modified:DateTime", "File Type", "Created By", "Modified By", "CheckoutUser", "FileSizeDisplay" }
          .Select(f => f.Split(':')).Select(f => $"<Field Name=\"{System.Xml.XmlConvert.EncodeLocalName(f[0])}\"><DataType>{(f.Length > 1 ? f[1] : "String")}</DataType></Field>"))
      + "</Schema><Content>" + LibraryRow(1, "/site/Docs/Sub", "Folder", "Sub", null, null)
      + LibraryRow(2, "/site/Docs/Sub/Deep", "Folder", "Deep", null, null) + LibraryRow(3, "/../escaped", "Folder", "escaped", null, null)
      + LibraryRow(4, "/site/Docs/Sub/a.txt", "Document", "a", "txt", "10") + "</Content></List>";

    /// <summary>
    /// xUnit creates a new instance per test, so each test gets its own folder.
    /// </summary>
    readonly string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "plugins-" + Guid.NewGuid().ToString("N"))).FullName;
    readonly ListData data = RenlavexXml.ReadXml(ListXml);
    /// <summary>
    /// Filled by StartServer and emptied only in Dispose, which waits for each process to end.
    /// </summary>
    readonly List<Process> servers = new List<Process>();

    public void Dispose()
    {
      foreach (var server in servers)
      {
        if (!server.HasExited) server.Kill();
        server.WaitForExit();
      }
      data.Dispose();
      Directory.Delete(dir, true);
    }

    ServicePluginResult Run(IServicePlugin plugin, params string[] nameValues)
    {
      // Each name=value pair is split at the first '=' only, so a value may itself contain '='.
      var parameters = nameValues.Select(p => p.Split(new[] { '=' }, 2)).Select(p => new Parameter { Name = p[0], Value = p[1] }).ToList();
      // ProcessData is not public, so reflection is used, and any exception it throws arrives
      // wrapped in TargetInvocationException.
      var processData = plugin.GetType().GetMethod("ProcessData", BindingFlags.Instance | BindingFlags.NonPublic);
      // The document library plugin receives the tree; every other plugin receives the list data
      // shared by the test.
      object input = plugin is DocumentLibraryDataPlugin ? (object)DocumentLibraryData.CreateDocumentLibraryData(RenlavexXml.ReadXml(LibraryXml)) : data;
      return (ServicePluginResult)processData.Invoke(plugin, new object[] { NewTask(parameters), input, parameters });
    }

    static Task NewTask(List<Parameter> parameters)
    {
      var command = new Command { ConnectionString = "Server=http://127.0.0.1:9/sites/dev;AuthenticationType=Anonymous", ListName = "Orders" };
      // The plugin parameters go on the task as well as being passed to ProcessData separately.
      return new Task { Command = command, Plugin = new Plugin { Parameters = parameters } };
    }

    string SingleFile(string pattern)
    {
      // Single fails unless exactly one file matches. The name must be fourteen digits plus an
      // extension.
      string file = Directory.GetFiles(dir, pattern).Single();
      Assert.Matches(@"^\d{14}\.\w+$", Path.GetFileName(file));
      return file;
    }

    internal static int FreePort()
    {
      // Port 0 lets the system choose a free port. It is released at once and then reused by the
      // caller.
      var listener = new TcpListener(IPAddress.Loopback, 0);
      listener.Start();
      int port = ((IPEndPoint)listener.LocalEndpoint).Port;
      listener.Stop();
      return port;
    }

    static string Exec(string file, string arguments)
    {
      var info = new ProcessStartInfo(file, arguments) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true, StandardOutputEncoding = Encoding.UTF8 };
      using (var process = Process.Start(info))
      {
        string output = process.StandardOutput.ReadToEnd();
        string error = process.StandardError.ReadToEnd();
        process.WaitForExit();
        // A non-zero exit fails the test, showing the tool's error output.
        Assert.True(process.ExitCode == 0, file + ": " + error);
        return output;
      }
    }

    /// <summary>Starts a server process and waits until it accepts connections on the port.</summary>
    void StartServer(string file, string arguments, int port)
    {
      servers.Add(Process.Start(new ProcessStartInfo(file, arguments) { UseShellExecute = false, RedirectStandardError = true, RedirectStandardOutput = true }));
      // Tries to connect up to 300 times at 100 ms intervals, about 30 seconds, and returns on the
      // first successful connect.
      for (int i = 0; i < 300; i++)
      {
        try { using (new TcpClient("127.0.0.1", port)) return; }
        catch (SocketException) { Thread.Sleep(100); }
      }
      throw new Exception(file + " did not start on port " + port);
    }

    [Fact]
    public void CsvToDiskWritesSemicolonSeparatedFileInIso88591()
    {
      var result = Run(new CsvToDisk(), "Folder=" + dir);

      Assert.True(result.Success);
      // Fields are separated by semicolons and lines end in CRLF. A field holding a quote or
      // semicolon is wrapped in quotes with its inner quotes doubled. Booleans print as True and
      // False, the array joins with ", ", Due_x0020_Date is decoded to "Due Date", and the empty
      // Title is an empty field.
      Assert.Equal("ID;Title;Due Date;Paid;Price;Tags\r\n"
        + "1;\"Åsa's \"\"big; order\"\" C:\\x\";2024-02-03 04:05:06;True;1.5;a, b\r\n"
        + "2;;2024-02-04 00:00:00;False;2.25;c\r\n", File.ReadAllText(SingleFile("*.csv"), Encoding.GetEncoding("ISO-8859-1")));
    }

    [Fact]
    public void RenlavexXmlToDiskWritesTheListXml()
    {
      // The parameter is named in lower case here and as Folder for CsvToDisk, and both are
      // accepted.
      Assert.True(Run(new RenlavexXmlToDisk(), "folder=" + dir).Success);

      // The file is read back with the same reader the tests use for input, so the round trip
      // checks content, not layout.
      var read = RenlavexXml.ReadXml(File.ReadAllText(SingleFile("*.xml"), Encoding.UTF8));
      Assert.Equal("Orders", read.Description.Title);
      Assert.Equal(new object[] { 1, "Åsa's \"big; order\" C:\\x" }, read.Rows.Rows[0].ItemArray.Take(2));
      Assert.Equal(2, read.Rows.Rows.Count);

      // A second export in the same second gets a file of its own.
      Assert.True(Run(new RenlavexXmlToDisk(), "folder=" + dir).Success);
      Assert.Equal(2, Directory.GetFiles(dir, "*.xml").Length);
    }

    /// <summary>
    /// The expected script creates the database and recreates the table, so it can be rerun.
    /// Strings escape the apostrophe and backslash with a backslash, booleans become 1 and 0, dates
    /// are quoted text, arrays are joined text, and the empty Title becomes NULL.
    /// </summary>
    const string Dump = "CREATE DATABASE IF NOT EXISTS `shop`;\nUSE `shop`;\nDROP TABLE IF EXISTS `Orders`;\n"
      + "CREATE TABLE `Orders` (\n  `ID` INT,\n  `Title` LONGTEXT,\n  `Due Date` DATETIME,\n  `Paid` TINYINT(1),\n  `Price` DOUBLE,\n  `Tags` LONGTEXT\n);\n"
      + "INSERT INTO `Orders` VALUES (1, 'Åsa\\'s \"big; order\" C:\\\\x', '2024-02-03 04:05:06', 1, 1.5, 'a, b');\n"
      + "INSERT INTO `Orders` VALUES (2, NULL, '2024-02-04 00:00:00', 0, 2.25, 'c');\n";

    [Fact]
    public void MySqlDumpWritesTheScript()
    {
      // With UTF-8 requested, the file can be compared after reading it as UTF-8.
      Assert.True(Run(new MySqlDump(), "folder=" + dir, "database=shop", "encoding=UTF-8").Success);

      Assert.Equal(Dump, File.ReadAllText(SingleFile("*.sql"), Encoding.UTF8));
    }

    [Fact]
    public void MySqlDumpRestoreLoadsTheRowsIntoMariaDb()
    {
      int port = FreePort();
      // The data directory lives inside the test folder, so Dispose removes it along with
      // everything else.
      Exec("/usr/bin/mariadb-install-db", $"--no-defaults --datadir={dir}/data --user={Environment.UserName} --auth-root-authentication-method=normal --skip-test-db");
      // Skipping grant tables turns off privilege checks, so root logs in with whatever password
      // the plugin passes.
      StartServer("/usr/sbin/mariadbd", $"--no-defaults --datadir={dir}/data --socket={dir}/mysqld.sock --pid-file={dir}/mysqld.pid --port={port} "
        + $"--bind-address=127.0.0.1 --skip-grant-tables --user={Environment.UserName}", port);
      // mysql.exe runs Debian's client; latin1 matches the plugin's default encoding, ISO-8859-1.
      string bin = Directory.CreateDirectory(Path.Combine(dir, "bin")).FullName;
      // The plugin runs mysql.exe from the mysqlbin folder; this script forwards its arguments to
      // the local client over TCP on the test port.
      File.WriteAllText(Path.Combine(bin, "mysql.exe"), $"#!/bin/sh\nexec /usr/bin/mariadb --no-defaults --protocol=TCP --port={port} --default-character-set=latin1 \"$@\"\n");
      // The script must be executable before the plugin can start it.
      Exec("/bin/chmod", "+x " + Path.Combine(bin, "mysql.exe"));

      var result = Run(new MySqlDumpRestore(), "mysqlbin=" + bin, "hostname=127.0.0.1", "username=root", "password=any one", "database=shop");

      Assert.True(result.Success, result.Message);
      // -N drops the header row, -B separates columns with tabs and -r prints raw text; row 2's
      // empty Title comes back as NULL.
      Assert.Equal("1\tÅsa's \"big; order\" C:\\x\t2024-02-03 04:05:06\t1\t1.5\ta, b\n2\tNULL\t2024-02-04 00:00:00\t0\t2.25\tc\n",
        Exec("/usr/bin/mariadb", $"--no-defaults --protocol=TCP --port={port} --default-character-set=utf8mb4 -uroot -N -B -r -e \"SELECT * FROM shop.Orders ORDER BY ID\""));
      // A failed restore returns the client's error text.
      result = Run(new MySqlDumpRestore(), "mysqlbin=" + bin, "hostname=127.0.0.2", "username=root", "password=x", "database=shop");
      Assert.False(result.Success);
      Assert.Contains("Can't connect", result.Message);
      // With no database given, the client's own is used: here none, and its error is the message.
      result = Run(new MySqlDumpRestore(), "mysqlbin=" + bin, "hostname=127.0.0.1", "username=root", "password=x");
      Assert.False(result.Success);
      Assert.Contains("No database selected", result.Message);
    }

    [Fact]
    public void RenlavexXmlToFtpUploadsTheXml()
    {
      int port = FreePort();
      // incoming is created inside ftp, and root is the ftp folder itself, so the server's
      // /incoming/ maps to that subfolder.
      string root = Directory.CreateDirectory(Path.Combine(dir, "ftp", "incoming")).Parent.FullName;
      // -w allows uploads, and the user and password given here match the ones passed to the
      // plugin.
      StartServer("/usr/bin/python3", $"-m pyftpdlib -i 127.0.0.1 -p {port} -d {root} -w -u sync -P s3cret", port);

      var result = Run(new RenlavexXmlToFtp(), "hostname=127.0.0.1", "port=" + port, "username=sync", "password=s3cret", "folder=/incoming/");

      Assert.True(result.Success);
      // The message is the server's final reply; 226 means the transfer completed.
      Assert.StartsWith("226", result.Message);
      string file = Directory.GetFiles(Path.Combine(root, "incoming")).Single();
      // The uploaded file must equal CreateXml of the same data once decoded as UTF-8.
      Assert.Equal(data.CreateXml(), File.ReadAllText(file, Encoding.UTF8));
    }

    [Fact]
    public async System.Threading.Tasks.Task RenlavexXmlPushPostsDeflatedXmlAndKeyHash()
    {
      int port = FreePort();
      var listener = new HttpListener();
      listener.Prefixes.Add($"http://127.0.0.1:{port}/");
      listener.Start();
      // The wait for a request starts before the plugin runs. The body is read and the response
      // closed so the plugin's request can complete.
      var received = listener.GetContextAsync().ContinueWith(t =>
      {
        string body = new StreamReader(t.Result.Request.InputStream).ReadToEnd();
        t.Result.Response.Close();
        return body;
      });

      var result = Run(new RenlavexXmlPush(), $"url=http://127.0.0.1:{port}/sync", "sharedkey=secret");
      listener.Stop();

      Assert.True(result.Success);
      // The body is form-encoded: xmldata holds the deflated XML as Base64, and shared_key holds a
      // 32-digit hex hash rather than the key itself.
      var form = HttpUtility.ParseQueryString(await received);
      Assert.Equal(data.CreateXml(), Convert.FromBase64String(form["xmldata"]).DeflateDecompress());
      Assert.Equal("5ebe2294ecd0e0f08eab7690d2a6ee69", form["shared_key"]);
    }

    [Fact]
    public void LibraryToDiskCreatesTheFoldersThenMeetsTheLicenceCheckAtTheFirstDownload()
    {
      string target = Directory.CreateDirectory(Path.Combine(dir, "out")).FullName;

      // ProcessData throws here instead of returning a result, so the licence exception comes
      // wrapped by the reflection call.
      var ex = Assert.Throws<TargetInvocationException>(() => Run(new LibraryToDisk(), "folder=" + target, "maxfilesize=10"));

      Assert.Equal("Your license has expired.", Assert.IsType<Renlavex.SharePointConnector.LicenseException>(ex.InnerException).Message);
      // Folders are created under the target, following their server paths, before any file is
      // fetched. The escaped folder does not appear above the target, and a.txt is never written
      // because its download is refused.
      Assert.True(Directory.Exists(Path.Combine(target, "site", "Docs", "Sub", "Deep")));
      Assert.False(Directory.Exists(Path.Combine(dir, "escaped")));
      Assert.False(File.Exists(Path.Combine(target, "site", "Docs", "Sub", "a.txt")));
    }

    [Fact]
    public void PluginsReadTheListThroughTheConnectorWhichRefusesWithoutALicence()
    {
      var task = NewTask(new List<Parameter> { new Parameter { Name = "folder", Value = dir } });

      // Execute reads the list through the connector first, so both plugins throw before writing
      // anything and the folder stays empty.
      Assert.Throws<Renlavex.SharePointConnector.LicenseException>(() => ((IServicePlugin)new CsvToDisk()).Execute(task));
      Assert.Throws<Renlavex.SharePointConnector.LicenseException>(() => ((IServicePlugin)new LibraryToDisk()).Execute(task));
      Assert.Empty(Directory.GetFileSystemEntries(dir));
    }

    /// <summary>
    /// Each row gives a plugin, its parameters joined by '|', and the exact message expected. For
    /// example, a maxfilesize of "10 MB" is not accepted as a value.
    /// </summary>
    [Theory]
    [InlineData(typeof(CsvToDisk), "encoding=UTF-8", "Parameter null or empty: folder")]
    [InlineData(typeof(CsvToDisk), "folder=/no/such/folder", "The folder does not exist")]
    [InlineData(typeof(RenlavexXmlToDisk), "", "Parameter null or empty: folder")]
    [InlineData(typeof(RenlavexXmlToDisk), "folder=/no/such/folder", "The folder does not exist")]
    [InlineData(typeof(MySqlDump), "folder=/tmp", "Parameter null or empty: database")]
    [InlineData(typeof(MySqlDump), "folder=/no/such/folder|database=shop", "The folder does not exist")]
    [InlineData(typeof(MySqlDumpRestore), "mysqlbin=/tmp|hostname=h|username=u", "Parameter null or empty: password")]
    [InlineData(typeof(MySqlDumpRestore), "mysqlbin=/no/such/folder|hostname=h|username=u|password=p", "The mysql.exe executable does not exist")]
    [InlineData(typeof(RenlavexXmlToFtp), "hostname=h|password=p", "Parameter null or empty: username")]
    [InlineData(typeof(RenlavexXmlPush), "sharedkey=k", "Parameter null or empty: url")]
    [InlineData(typeof(LibraryToDisk), "maxfilesize=5", "Parameter null or empty: folder")]
    [InlineData(typeof(LibraryToDisk), "folder=/no/such/folder", "The folder does not exist")]
    [InlineData(typeof(LibraryToDisk), "folder=/tmp|maxfilesize=10 MB", "Parameter value is incorrect: maxfilesize")]
    public void PluginsRefuseMissingOrWrongParameters(Type plugin, string parameters, string message)
    {
      // Splitting with RemoveEmptyEntries turns an empty string into no parameters at all.
      var result = Run((IServicePlugin)Activator.CreateInstance(plugin), parameters.Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries));

      Assert.False(result.Success);
      Assert.Equal(message, result.Message);
    }

    [Fact]
    public void RenlavexXmlPushReportsAnUnreachableUrl()
    {
      // Nothing listens on the free port, so the post fails and the message begins with the
      // exception's type name.
      var result = Run(new RenlavexXmlPush(), $"url=http://127.0.0.1:{FreePort()}/");

      Assert.False(result.Success);
      Assert.StartsWith("WebException: ", result.Message);
    }
  }
}
