Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Renlavex.SharePointConnector
Imports Renlavex.SharePointConnector.Data
Imports Xunit

''' <summary>
''' The SharePoint stand-in (stubs/SharePoint) on a free loopback port, serving a few webs.
''' </summary>
Public NotInheritable Class SharePointStandIn
    Implements IDisposable

    ''' <summary>
    ''' The port of the SharePointStandIn process. It is found by briefly binding a probe listener
    ''' to port 0.
    ''' </summary>
    Public ReadOnly Port As Integer
    ''' <summary>The stand-in's request log, one line a request.</summary>
    Public ReadOnly Requests As New Concurrent.ConcurrentQueue(Of String)
    Private ReadOnly _process As Process
    ''' <summary>
    ''' A temporary file holding the list of webs the process serves. Dispose deletes it.
    ''' </summary>
    Private ReadOnly _dataFile As String = Path.GetTempFileName()

    Public Sub New()
        ' Each line is a web title, a tab, and its server-relative URL. Team and Projects sit
        ' directly under /sites/dev, Archive sits under Team, and HR sits outside /sites/dev.
        File.WriteAllLines(_dataFile, {"Team" & vbTab & "/sites/dev/team", "Archive" & vbTab & "/sites/dev/team/archive", "Projects" & vbTab & "/sites/dev/projects", "HR" & vbTab & "/sites/hr"})
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        ' The probe is stopped so the child process can bind the same port.
        probe.Stop()
        ' Runs SharePointStandIn.exe under mono, passing the port and the data file. Standard
        ' output is redirected so the process's log can be collected.
        _process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SharePointStandIn.exe"), Port, _dataFile)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' A Nothing line marks the end of the stream and is not queued.
        AddHandler _process.OutputDataReceived, Sub(sender, e) If e.Data IsNot Nothing Then Requests.Enqueue(e.Data)
        ' Asynchronous reading starts only after the handler is attached, so no early line is
        ' missed.
        _process.BeginOutputReadLine()
        ' Retries the connection every 100 ms until the process listens. It rethrows the
        ' SocketException after 30 seconds, or at once if the process has already exited.
        Dim deadline As Date = Now.AddSeconds(30)
        Do
            Try
                Using client As New TcpClient("127.0.0.1", Port)
                End Using
                Exit Do
            Catch ex As SocketException
                If Now > deadline OrElse _process.HasExited Then Throw
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill is skipped when the process has already exited.
        If Not _process.HasExited Then _process.Kill()
        ' Waits for the redirected output to end too, so no read is left running when the test domain unloads.
        _process.WaitForExit()
        _process.Dispose()
        ' The data file is deleted only after the process has ended.
        File.Delete(_dataFile)
    End Sub
End Class

''' <summary>
''' Statements run through the connector's own classes from the step after the licence check:
''' CamlBuilder.From, ExecuteCommand(True), and the rows read through SharePointDataReader.
''' </summary>
Public Class EngineJobTests
    Implements IClassFixture(Of SharePointStandIn)

    ''' <summary>
    ''' One instance is shared by every test in the class through IClassFixture. xUnit disposes it
    ''' after the last test.
    ''' </summary>
    Private ReadOnly _standIn As SharePointStandIn

    Public Sub New(ByVal standIn As SharePointStandIn)
        _standIn = standIn
    End Sub

    ''' <summary>
    ''' Builds the CamlBuilder straight from the SQL and executes it, bypassing the command's
    ''' Execute methods. The command only feeds the reader's constructor, so the licence check never
    ''' runs. The callback reads first, and RecordsAffected is returned after it.
    ''' </summary>
    Private Function Run(ByVal sql As String, ByVal read As Action(Of SharePointDataReader), Optional ByVal authentication As String = "AuthenticationType=Anonymous") As Integer
        ' Database=sites/dev makes the statements run against the /sites/dev web served by the
        ' process.
        Using connection As New SharePointConnection(String.Format("Server=http://127.0.0.1:{0};Database=sites/dev;{1}", _standIn.Port, authentication))
            connection.Open()
            Dim command As New SharePointCommand(sql, connection)
            Dim proxy As CamlBuilder = CamlBuilder.From(sql, connection.GetSession(), Nothing, False, CommandBehavior.Default)
            proxy.ExecuteCommand(True)
            Using reader As New SharePointDataReader(command, proxy, CommandBehavior.Default)
                read(reader)
                Return reader.RecordsAffected
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The first entry joins the first two column names with "|". Each following entry joins the
    ''' first two values of a row the same way.
    ''' </summary>
    Private Function Rows(ByVal sql As String, Optional ByVal authentication As String = "AuthenticationType=Anonymous") As List(Of String)
        Dim result As New List(Of String)
        Run(sql, Sub(reader)
                     result.Add(reader.GetName(0) & "|" & reader.GetName(1))
                     While reader.Read()
                         result.Add(reader.GetString(0) & "|" & reader.GetString(1))
                     End While
                 End Sub, authentication)
        Return result
    End Function

    <Fact>
    Public Sub ShowDatabasesListsTheSubsitesOfTheSite()
        Dim site As String = "http://127.0.0.1:" & _standIn.Port
        ' SHOW DATABASES lists only direct subwebs of sites/dev: Team and Projects, but not
        ' Archive below Team or HR outside.
        Assert.Equal({"Name|Url", "Team|" & site & "/sites/dev/team", "Projects|" & site & "/sites/dev/projects"}, Rows("SHOW DATABASES"))
    End Sub

    <Fact>
    Public Sub FbaConnectionSendsTheFormsSignInCookie()
        ' Three entries: the header plus two webs.
        Assert.Equal(3, Rows("SHOW DATABASES", "AuthenticationType=FBA;UserName=ann;Password=pw").Count)
        ' The request log arrives asynchronously, so the test polls for up to 5 seconds before
        ' asserting.
        Dim deadline As Date = Now.AddSeconds(5)
        While Not _standIn.Requests.Any(Function(line) line.Contains("GetWebCollection Cookie: FedAuth=")) AndAlso Now < deadline
            Threading.Thread.Sleep(50)
        End While
        Assert.Contains(_standIn.Requests, Function(line) line.Contains("GetWebCollection Cookie: FedAuth="))
    End Sub

    <Fact>
    Public Sub ShowAllDatabasesListsEveryWebBelowTheSite()
        Dim site As String = "http://127.0.0.1:" & _standIn.Port
        ' SHOW ALL DATABASES adds Archive, which sits below Team. The order matches the order of
        ' the lines in the data file.
        Assert.Equal({"Name|Url", "Team|" & site & "/sites/dev/team", "Archive|" & site & "/sites/dev/team/archive", "Projects|" & site & "/sites/dev/projects"}, Rows("SHOW ALL DATABASES"))
    End Sub

    <Theory>
    <InlineData("SELECT LAST_INSERT_ID()", -1842993197)>
    <InlineData("USE sites/hr", -1842992328)>
    <InlineData("SELECT Title FROM Tasks WHERE ID = 1", -1842992328)>
    <InlineData("CALL DOWNLOAD('Shared Documents', 'a.docx')", -1842994882)>
    Public Sub StatementsNeedingAHiddenStringStopNamingIt(ByVal sql As String, ByVal id As Integer)
        ' Assert.Throws wraps the whole of Run, so the failure may come from ExecuteCommand or
        ' from Read. Each row's message must contain the row's number.
        Dim failure As NotSupportedException = Assert.Throws(Of NotSupportedException)(Function() Run(sql, Sub(reader) reader.Read()))
        Assert.Contains(id.ToString(), failure.Message)
    End Sub

End Class
