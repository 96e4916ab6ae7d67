Imports System.Net
Imports System.Net.Sockets
Imports System.ServiceModel
Imports Renlavex.SharePointConnector
Imports Renlavex.SharePointConnector.Data
Imports Xunit

''' <summary>
''' The connector's public surface: connections, parameters, the licence gate, schema and
''' transactions. Sites point at a loopback listener that never answers, so a request sent by
''' mistake shows as a pending connection.
''' </summary>
Public Class ConnectionTests
    Implements IDisposable

    ''' <summary>
    ''' Port 0 lets the system pick a free loopback port. The listener never accepts, so any
    ''' connection the connector opens stays queued and makes Pending() return True.
    ''' </summary>
    Private ReadOnly _site As New TcpListener(IPAddress.Loopback, 0)

    Public Sub New()
        ' Start binds the socket, and only then does LocalEndpoint report the real port that
        ' Server builds its URL from. xUnit makes a new instance for each test, so each test gets
        ' its own listener and port.
        _site.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _site.Stop()
    End Sub

    Private ReadOnly Property Server() As String
        Get
            Return "http://127.0.0.1:" & DirectCast(_site.LocalEndpoint, IPEndPoint).Port & "/sites/main"
        End Get
    End Property

    ''' <summary>
    ''' Opens with anonymous authentication. The callers check Pending() afterwards, so Open itself
    ''' must send no request for their assertions to hold.
    ''' </summary>
    Private Function OpenConnection() As SharePointConnection
        Dim connection As New SharePointConnection("Server=" & Server & ";AuthenticationType=Anonymous")
        connection.Open()
        Return connection
    End Function

    ''' <summary>
    ''' Each row pairs extra settings with the security mode and user name expected on the Lists
    ''' client. Anonymous expects None and no user name. BASIC, written in upper case, expects
    ''' TransportCredentialOnly and the UserName value "ann".
    ''' </summary>
    <Theory>
    <InlineData("AuthenticationType=Anonymous;FailureRetryInterval=30", BasicHttpSecurityMode.None, Nothing)>
    <InlineData("AuthenticationType=BASIC;UserName=ann;Password=pw;Domain=corp", BasicHttpSecurityMode.TransportCredentialOnly, "ann")>
    Public Sub OpensChangesDatabaseAndClosesWithoutARequest(ByVal settings As String, ByVal mode As BasicHttpSecurityMode, ByVal user As String)
        ' The database is given as "/hr/", but the test expects Database to read "hr", so the
        ' leading and trailing slashes are dropped.
        Using connection As New SharePointConnection("Server=" & Server & ";Database=/hr/;" & settings)
            Assert.Equal(ConnectionState.Closed, connection.State)
            connection.Open()

            Assert.Equal(ConnectionState.Open, connection.State)
            Assert.Equal("hr", connection.Database)
            Dim lists = connection.GetSession().GetListsClient()
            ' The service address is Server, then the database, then _vti_bin/Lists.asmx. Here
            ' that is .../sites/main/hr/_vti_bin/Lists.asmx.
            Assert.Equal(Server & "/hr/_vti_bin/Lists.asmx", lists.Endpoint.Address.Uri.ToString())
            Assert.Equal(mode, DirectCast(lists.Endpoint.Binding, BasicHttpBinding).Security.Mode)
            Assert.Equal(user, lists.ClientCredentials.UserName.UserName)
            ' The binding's SendTimeout comes from the connection's TimeOut, taken as a number of
            ' seconds.
            Assert.Equal(TimeSpan.FromSeconds(connection.TimeOut), lists.Endpoint.Binding.SendTimeout)

            ' ChangeDatabase re-points the session's service clients while the connection stays
            ' open. That is why the Webs client fetched afterwards sits under /finance.
            connection.ChangeDatabase("finance")
            Assert.Equal("finance", connection.Database)
            Assert.Equal(Server & "/finance/_vti_bin/Webs.asmx", connection.GetSession().GetWebsClient().Endpoint.Address.Uri.ToString())
            Assert.Equal(ConnectionState.Open, connection.State)

            connection.Close()
            Assert.Equal(ConnectionState.Closed, connection.State)
            ' After Close, Database is "hr" again, the value from the connection string. A
            ' ChangeDatabase therefore lasts only until the connection closes.
            Assert.Equal("hr", connection.Database)
        End Using
        ' Pending() would be True if Open, building the clients, ChangeDatabase or Close had
        ' connected to the site.
        Assert.False(_site.Pending())
    End Sub

    ''' <summary>
    ''' Each row is a connection string and the exact message Open must raise. The constructor
    ''' accepts even an empty string, so parsing happens on Open. The unknown keyword 'Colour' comes
    ''' back lower-cased. A ReadBlockSize of 100 is below the 16384 minimum.
    ''' </summary>
    <Theory>
    <InlineData("", "A connection string is required.")>
    <InlineData("Server=x;Colour=red", "The connection string keyword 'colour' is not supported.")>
    <InlineData("Server=' '", "The server name must not be blank.")>
    <InlineData("Server=x;AuthenticationType=Kerberos", "The authentication type must be AD, Anonymous, NTLM, Basic, FBA or Claims.")>
    <InlineData("Server=x;UseSSL=yes", "A switch in the connection string must be true or false.")>
    <InlineData("Server=x;ReadBlockSize=100", "ReadBlockSize must be a number of at least 16384.")>
    <InlineData("Server=x;RecursiveMode=Deep", "The recursive mode must be FilesOnly, Recursive or RecursiveAll.")>
    Public Sub BadConnectionStringReportsItsError(ByVal connectionString As String, ByVal message As String)
        Using connection As New SharePointConnection(connectionString)
            Assert.Equal(message, Assert.Throws(Of InvalidOperationException)(Sub() connection.Open()).Message)
            ' A failed Open leaves the connection Closed rather than half-open.
            Assert.Equal(ConnectionState.Closed, connection.State)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeDatabaseNeedsAnOpenConnection()
        Using connection As New SharePointConnection("Server=" & Server)
            ' The connection was never opened, so ChangeDatabase throws before it touches the
            ' database name.
            Assert.Throws(Of InvalidOperationException)(Sub() connection.ChangeDatabase("hr"))
        End Using
    End Sub

    <Fact>
    Public Sub ParametersTakeAtAndQuestionMarkNames()
        ' Names may start with @ or ?. Both Add overloads append, so "?id" ends up at index 1, and
        ' the indexer reads by name or by position.
        Dim parameters As New SharePointParameterCollection()
        parameters.Add("@title", "News")
        parameters.Add(New SharePointParameter("?id", 7))

        Assert.Equal(2, parameters.Count)
        Assert.Equal(1, parameters.IndexOf("?id"))
        Assert.Equal("News", parameters("@title").Value)
        Assert.Equal(7, parameters(1).Value)
    End Sub

    <Fact>
    Public Sub ParameterNamesAreChecked()
        Dim parameters As New SharePointParameterCollection()
        parameters.Add("@a", 1)

        ' Each rejected Add or Insert throws SharepointConnectorException and adds nothing, which
        ' is why Count is still 1 at the end.
        Assert.Equal("A parameter must have a name.", Assert.Throws(Of SharepointConnectorException)(Sub() parameters.Add("", 1)).Message)
        Assert.Equal("A parameter name must start with @ or ?.", Assert.Throws(Of SharepointConnectorException)(Sub() parameters.Add("a", 1)).Message)
        Assert.Equal("The collection already holds a parameter of this name.", Assert.Throws(Of SharepointConnectorException)(Sub() parameters.Add("@a", 2)).Message)
        Assert.Throws(Of SharepointConnectorException)(Sub() parameters.Insert(0, New SharePointParameter("@a", 2)))
        ' CObj forces the Add(Object) overload. A plain string is refused there, since that
        ' overload takes parameter objects.
        Assert.Throws(Of SharepointConnectorException)(Sub() parameters.Add(CObj("@b")))
        ' Looking up an unknown name through the indexer raises ArgumentException, not the
        ' connector's own exception type.
        Assert.Equal("The parameter name '@b' is not in the SharePoint parameter collection.", Assert.Throws(Of ArgumentException)(Function() parameters("@b")).Message)
        Assert.Equal(1, parameters.Count)
    End Sub

    <Fact>
    Public Sub CommandsAreRefusedWithoutALicence()
        ' Every execution path is tried with no licence provided: text, TableDirect and
        ' StoredProcedure with a parameter. Each must stop at the licence gate.
        Using connection As SharePointConnection = OpenConnection()
            Using command As New SharePointCommand("SHOW DATABASES", connection)
                ' With no licence provided at all, the message still reads as an expired licence.
                Assert.Equal("Your license has expired.", Assert.Throws(Of LicenseException)(Function() command.ExecuteReader()).Message)
                Assert.Throws(Of LicenseException)(Function() command.ExecuteScalar())
                Assert.Throws(Of LicenseException)(Function() command.ExecuteNonQuery())
                command.CommandType = CommandType.TableDirect
                command.CommandText = "Tasks"
                Assert.Throws(Of LicenseException)(Function() command.ExecuteReader())
                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "GetItems"
                command.Parameters.Add("@a", 1)
                Assert.Throws(Of LicenseException)(Function() command.ExecuteReader())
            End Using
            Assert.Throws(Of LicenseException)(Function() connection.GetSchema("MetaDataCollections"))
            ' With no name, GetSchema gives the metadata collections.
            Assert.Throws(Of LicenseException)(Function() connection.GetSchema())
        End Using
        ' Pending() stays False, so the licence gate runs before any request is sent.
        Assert.False(_site.Pending())
    End Sub

    <Fact>
    Public Sub AParameterTypeSetToItsStoredValueStaysSet()
        ' A DbType set explicitly is kept when a value of another type (an Integer) is assigned
        ' later.
        Dim ansi As New SharePointParameter() With {.DbType = DbType.AnsiString}
        ansi.Value = 5
        Assert.Equal(DbType.AnsiString, ansi.DbType)

        Dim id As New SharePointParameter("@id", 5)
        ' ResetDbType clears the type that was inferred from the value 5. The SharePointDbType set
        ' next maps to DbType.Int32, and it stays set when a String value is assigned.
        id.ResetDbType()
        id.SharePointDbType = SharePointDbType.Integer_Int32
        id.Value = "x"
        Assert.Equal(DbType.Int32, id.DbType)
    End Sub

    <Fact>
    Public Sub AnUnsignedLicenceIsRefused()
        ' The XML names an unlimited expiration but carries no signature, so commands are still
        ' refused.
        SharePointConnection.ProvideLicenseXml("<license><expiration>UNLIMITED</expiration><version>99</version></license>")
        Try
            Using connection As SharePointConnection = OpenConnection()
                Assert.Throws(Of LicenseException)(Function() New SharePointCommand("SHOW DATABASES", connection).ExecuteReader())
            End Using
        Finally
            ' The provided licence is shared by every connection, so the Finally clears it with
            ' Nothing. Without this, later tests would not run unlicensed.
            SharePointConnection.ProvideLicenseXml(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub CommandsCheckTheirTextAndConnectionBeforeTheLicence()
        Using connection As New SharePointConnection("Server=" & Server)
            ' These checks come before the licence gate. A missing connection, a closed connection
            ' or badly formed command text each raise their own exception, not LicenseException.
            Assert.Equal("The command has no connection.", Assert.Throws(Of InvalidOperationException)(Function() New SharePointCommand("SHOW TABLES").ExecuteReader()).Message)
            Assert.Equal("A reader needs an open connection; the connection is Closed.", Assert.Throws(Of InvalidOperationException)(Function() New SharePointCommand("SHOW TABLES", connection).ExecuteReader()).Message)
            connection.Open()
            ' Command text with spaces is refused as a table name before the licence check.
            Dim badTable As New SharePointCommand("a b c", connection) With {.CommandType = CommandType.TableDirect}
            Assert.Equal("The command text is not a valid table name.", Assert.Throws(Of SharepointConnectorException)(Function() badTable.ExecuteReader()).Message)
            ' A semicolon in the text makes it an invalid stored procedure name.
            Dim badProcedure As New SharePointCommand("x;y", connection) With {.CommandType = CommandType.StoredProcedure}
            Assert.Equal("The command text is not a valid stored procedure name.", Assert.Throws(Of SharepointConnectorException)(Function() badProcedure.ExecuteReader()).Message)
        End Using
    End Sub

    <Fact>
    Public Sub HelperCallsAreRefusedWithoutALicence()
        ' The Helper calls build their own connection from this string. They meet the same licence
        ' gate, and Pending() shows they sent nothing.
        Dim connectionString As String = "Server=" & Server
        Dim parameters As New SharePointParameterCollection()
        parameters.Add("@id", 1)

        Assert.Throws(Of LicenseException)(Function() Helper.ExecuteDataTable("SELECT * FROM Tasks", connectionString))
        Assert.Throws(Of LicenseException)(Function() Helper.ExecuteDataTable("SELECT * FROM Tasks WHERE ID = @id", connectionString, parameters))
        Assert.Throws(Of LicenseException)(Function() Helper.ExecuteScalar("SELECT LAST_INSERT_ID()", connectionString))
        Assert.Throws(Of LicenseException)(Function() Helper.ExecuteNonQuery("DELETE FROM Tasks WHERE ID = 1", connectionString))
        Assert.False(_site.Pending())
    End Sub

    <Fact>
    Public Sub SqlEscapeDoublesQuotes()
        ' Each single quote is doubled: "O'Brien's" becomes "O''Brien''s". Nothing comes back as
        ' Nothing.
        Assert.Equal("O''Brien''s", Helper.SqlEscape("O'Brien's"))
        Assert.Null(Helper.SqlEscape(Nothing))
    End Sub

    <Fact>
    Public Sub CollectionsSchemaListsTheConvertersTypes()
        Using connection As SharePointConnection = OpenConnection()
            ' Unlike "MetaDataCollections" and the no-argument GetSchema, the "Collections" schema
            ' is returned without a licence.
            Dim collections As DataTable = connection.GetSchema("Collections")

            Assert.Equal("COLLECTIONS", collections.TableName)
            Assert.Equal(23, collections.Columns.Count)
            Dim title As DataRow = collections.Rows(0)
            Assert.Equal("Title", title("TypeName"))
            ' The first row maps the Title type to SharePointDbType.Text and the nvarchar data
            ' type.
            Assert.Equal(CInt(SharePointDbType.Text), title("ProviderDbType"))
            Assert.Equal("nvarchar", title("DataType"))
        End Using
    End Sub

    <Fact>
    Public Sub SchemaNeedsAnOpenConnection()
        Using connection As New SharePointConnection("Server=" & Server)
            ' GetSchema checks the connection state first and reports "closed" even for a
            ' connection that was never opened.
            Assert.Equal("The connection is closed.", Assert.Throws(Of InvalidOperationException)(Function() connection.GetSchema("Collections")).Message)
        End Using
    End Sub

    <Fact>
    Public Sub TransactionsCommitOnlyWhileOpenAndNeverRollBack()
        Using connection As SharePointConnection = OpenConnection()
            ' BeginTransaction uses RepeatableRead.
            Dim transaction As SharePointTransaction = connection.BeginTransaction()
            Assert.Equal(IsolationLevel.RepeatableRead, transaction.IsolationLevel)
            transaction.Commit()
            ' Rollback is never supported, even after a successful Commit.
            Assert.Equal("A SharePoint transaction cannot be rolled back.", Assert.Throws(Of NotSupportedException)(Sub() transaction.Rollback()).Message)

            connection.Close()
            ' Once the connection is closed, both committing the existing transaction and
            ' beginning a new one throw InvalidOperationException.
            Assert.Equal("A transaction cannot be committed without an open connection.", Assert.Throws(Of InvalidOperationException)(Sub() transaction.Commit()).Message)
            Assert.Equal("A transaction needs an open connection; the connection is Closed.", Assert.Throws(Of InvalidOperationException)(Function() connection.BeginTransaction()).Message)
        End Using
    End Sub

End Class
