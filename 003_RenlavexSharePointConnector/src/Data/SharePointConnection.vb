' Adapts a SharePoint-backed data source to the ADO.NET DbConnection model: the connection string
' is held as given and only parsed into a ConnectionSettings object when the connection is opened,
' at which point a SharePointConnection2 session is built from those settings and becomes the
' source of State. Commands created on the connection are tracked through weak references so Close
' can detach them and dispose their readers without keeping them alive. The required order is to
' set the connection string, call Open, then use commands, transactions or GetSchema; Close or
' Dispose tears the session down and returns the object to a state where the string may be changed
' again.
Option Strict On
Option Explicit On
Option Infer Off

Imports Renlavex.SharePointConnector.Data.TypeConversion
Imports Renlavex.SharePointConnector.Core

Namespace Data
    Public NotInheritable Class SharePointConnection
        Inherits System.Data.Common.DbConnection

        Public Shared Function Version() As String
            Return Nothing
        End Function

        ''' <summary>
        ''' Shared by every instance and guarded by SyncLock in PrepareConnectionInfo, so a given
        ''' connection string text is parsed into a builder once and reused by later opens with the
        ''' identical text; the key is the raw string, so strings differing only in spacing or key
        ''' order get separate entries.
        ''' </summary>
        Private Shared connectionStringObjects As New CompiledPredicateCache(Of String, System.Data.Common.DbConnectionStringBuilder)(0, 10)
        ''' <summary>
        ''' Kept exactly as supplied so the ConnectionString getter returns the caller's text
        ''' unchanged; it is only parsed when PrepareConnectionInfo runs.
        ''' </summary>
        Private originalConnectionString As String
        ''' <summary>
        ''' The live session; Nothing means closed, and State, GetSchema, ChangeDatabase and Close
        ''' all test it.
        ''' </summary>
        Private innerObject As SharePointConnection2
        ''' <summary>
        ''' Replaced with a fresh instance on every open, so settings from an earlier connection
        ''' string never carry over into a new one.
        ''' </summary>
        Private connInfo As New ConnectionSettings
        ''' <summary>
        ''' Database name chosen by ChangeDatabase; when set it takes precedence over
        ''' connInfo.Database, and it is cleared on Close and on each open.
        ''' </summary>
        Private strDatabase As String = Nothing
        ''' <summary>
        ''' Weak references so that tracking a command here does not keep it from being collected;
        ''' slots whose target is gone are reused by RegisterCommand.
        ''' </summary>
        Private commands As New List(Of WeakReference)

        ''' <summary>
        ''' Forwards to LicenseChecker and touches no instance state, so it can be called before any
        ''' connection exists.
        ''' </summary>
        Public Shared Sub ProvideLicenseFile(ByVal fileName As String)
            LicenseChecker.SetLicenseFilePath(fileName)
        End Sub

        Public Shared Sub ProvideLicenseXml(ByVal xml As String)
            LicenseChecker.SetLicenseXml(xml)
        End Sub

#Region " Constructors "

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            ' Chains to the parameterless constructor first, then stores the string without
            ' parsing it; errors in the string surface only when Open runs.
            MyClass.New()
            originalConnectionString = connectionString
        End Sub

#End Region

#Region " Command Management Methods "

        ''' <summary>
        ''' Scans for the first slot whose target is no longer alive and reuses it, appending only
        ''' when none is free; for example, with three slots where slot 1's command was collected or
        ''' unregistered, the new command goes into slot 1 and the list stays at three.
        ''' </summary>
        Friend Sub RegisterCommand(ByVal command As Object)
            Dim idx As Integer
            For idx = 0 To commands.Count - 1
                If (Not commands(idx).IsAlive) Then
                    commands(idx).Target = command
                    Return
                End If
            Next
            ' Reached only when every existing slot still holds a live command.
            commands.Add(New WeakReference(command))
        End Sub

        ''' <summary>
        ''' Matches by reference identity and clears just the first matching slot, leaving the slot
        ''' in place so RegisterCommand can reuse it; an unknown command is ignored.
        ''' </summary>
        Friend Sub UnregisterCommand(ByVal command As Object)
            Dim idx As Integer
            For idx = 0 To commands.Count - 1
                If (command Is commands(idx).Target) Then
                    commands(idx).Target = Nothing
                    Return
                End If
            Next
        End Sub

        ''' <summary>
        ''' Called from Close; each still-live command has its reader disposed and is detached, and
        ''' every slot is emptied whether or not it was alive, so the list keeps its length but
        ''' holds no targets.
        ''' </summary>
        Friend Sub ReleaseCommandReferences()
            Dim idx As Integer
            For idx = 0 To commands.Count - 1
                If (commands(idx).IsAlive) Then
                    Dim com As Object = commands(idx).Target
                    If (com IsNot Nothing) Then
                        ' DirectCast requires every registered object to be a SharePointCommand;
                        ' any other type would throw InvalidCastException here.
                        DirectCast(com, SharePointCommand).DisposeReaderAndDetach()
                    End If
                End If
                commands(idx).Target = Nothing
            Next
        End Sub

#End Region

#Region " Inner Object Accessor Method "

        ''' <summary>
        ''' Returns Nothing while the connection is closed, so callers must check State or be
        ''' prepared for Nothing.
        ''' </summary>
        Friend Function GetSession() As SharePointConnection2
            Return innerObject
        End Function

        ''' <summary>
        ''' Before the first Open this is the default ConnectionSettings created with the field;
        ''' after Open it reflects the parsed connection string.
        ''' </summary>
        Friend Function GetSettings() As ConnectionSettings
            Return connInfo
        End Function

#End Region

#Region " Overridden Methods "

#Region " Member Functions "

        ''' <summary>
        ''' Shadows the base method to return the typed SharePointCommand and binds it to this
        ''' connection before handing it out.
        ''' </summary>
        Public Shadows Function CreateCommand() As SharePointCommand
            Dim result As New SharePointCommand
            result.Connection = Me
            Return result
        End Function

        ''' <summary>
        ''' Routes the base DbConnection.CreateCommand through the typed method so both paths
        ''' produce the same kind of command.
        ''' </summary>
        Protected Overrides Function CreateDbCommand() As System.Data.Common.DbCommand
            Return CreateCommand()
        End Function

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As System.Data.IsolationLevel) As System.Data.Common.DbTransaction
            Return BeginTransaction(isolationLevel)
        End Function

        ''' <summary>
        ''' A transaction started without an isolation level uses RepeatableRead.
        ''' </summary>
        Public Shadows Function BeginTransaction() As SharePointTransaction
            Return BeginTransaction(System.Data.IsolationLevel.RepeatableRead)
        End Function

        Public Shadows Function BeginTransaction(ByVal isolationLevel As System.Data.IsolationLevel) As SharePointTransaction
            ' Anything other than Open, including a session that exists but reports another state,
            ' is rejected; the current state name is placed in the error message.
            If (State = ConnectionState.Open) Then
            Else
                Throw New InvalidOperationException(String.Format(errors_E_CONNINITCLOSED, State.ToString))
            End If
            Return New SharePointTransaction(Me, isolationLevel)
        End Function

        ''' <summary>
        ''' Reconnect runs before strDatabase is updated, so if it throws, Database still reports
        ''' the previous name.
        ''' </summary>
        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            If (innerObject IsNot Nothing) Then
                innerObject.Reconnect(databaseName)
                strDatabase = databaseName
            Else
                Throw New InvalidOperationException(errors_E_CONNNOTOPEN)
            End If
        End Sub

        ''' <summary>
        ''' Does nothing when already closed, so repeated Close or Dispose calls are harmless; after
        ''' the session is disposed, State reports Closed and the tracked commands are detached.
        ''' </summary>
        Public Overrides Sub Close()
            If (innerObject IsNot Nothing) Then
                innerObject.Dispose()
                innerObject = Nothing
                ' Clearing this makes Database fall back to connInfo.Database, the value from the
                ' connection string.
                strDatabase = Nothing
                Me.ReleaseCommandReferences()
            End If
        End Sub

#End Region

#Region " Properties "

        Public Overrides Property ConnectionString() As String
            Get
                Return originalConnectionString
            End Get
            Set(ByVal value As String)
                ' The string can only be replaced while Closed, because an open session was built
                ' from the settings parsed out of the old string.
                If (State <> ConnectionState.Closed) Then
                    Throw New InvalidOperationException(String.Format(errors_E_INVALIDOP_CONNSET, State.ToString))
                End If
                originalConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the ChangeDatabase override when one is set, otherwise the trimmed Database
        ''' value parsed at Open; before any Open this is whatever the default ConnectionSettings
        ''' holds.
        ''' </summary>
        Public Overrides ReadOnly Property Database() As String
            Get
                If (strDatabase IsNot Nothing) Then Return strDatabase
                Return connInfo.Database
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource() As String
            Get
                Return connInfo.Server
            End Get
        End Property

        ''' <summary>
        ''' Reports connInfo.FailureRetryInterval as parsed from the connection string.
        ''' </summary>
        Public ReadOnly Property TimeOut() As Int32
            Get
                Return connInfo.FailureRetryInterval
            End Get
        End Property

#End Region

#Region " Open "

        ''' <summary>
        ''' The calling assembly's full name is captured here and handed to the session constructor;
        ''' internal code that opens on behalf of a caller can use InitializeSession directly to
        ''' pass a different name.
        ''' </summary>
        Public Overrides Sub Open()
            Me.InitializeSession(System.Reflection.Assembly.GetCallingAssembly.FullName)
        End Sub

        Friend Sub InitializeSession(ByVal asmFullName As String)
            ' Opening an already-open connection is a no-op, so the connection string is not
            ' re-read and the session is not rebuilt.
            If (innerObject Is Nothing) Then
                PrepareConnectionInfo()
                innerObject = New SharePointConnection2(connInfo, asmFullName)
                innerObject.Initialize()
            End If
        End Sub

        ''' <summary>
        ''' Turns the stored connection string into a fresh ConnectionSettings, validating each key;
        ''' any unknown key, malformed value or out-of-range number aborts with
        ''' InvalidOperationException, and keys not present leave the ConnectionSettings defaults in
        ''' place.
        ''' </summary>
        Private Sub PrepareConnectionInfo()
            If (String.IsNullOrEmpty(originalConnectionString)) Then Throw New InvalidOperationException(errors_E_CONNSTRINGREQ)
            Dim cItem As System.Data.Common.DbConnectionStringBuilder
            ' The cache is shared across threads and instances, so lookup and insertion happen
            ' under one lock to avoid two threads parsing and storing the same string at once.
            SyncLock (connectionStringObjects)
                cItem = connectionStringObjects.GetItem(originalConnectionString)
                If (cItem Is Nothing) Then
                    ' False selects the standard connection string syntax rather than ODBC rules;
                    ' assigning ConnectionString performs the parse and throws for malformed text.
                    cItem = New System.Data.Common.DbConnectionStringBuilder(False)
                    cItem.ConnectionString = originalConnectionString
                    connectionStringObjects.SetItem(originalConnectionString, cItem)
                End If
            End SyncLock
            ' Fresh settings and a cleared database override make the result depend only on the
            ' current string.
            Me.connInfo = New ConnectionSettings
            Me.strDatabase = Nothing
            With Me.connInfo
                Dim keyName, keyValue As String
                For Each keyName In cItem.Keys
                    ' Keys made only of spaces are skipped instead of failing the unknown-keyword
                    ' branch at the end.
                    If (String.IsNullOrEmpty(keyName.Trim)) Then
                        ' Ignore any empty entries
                        Continue For
                    End If
                    keyValue = cItem.Item(keyName).ToString
                    ' Keys are trimmed and lower-cased before matching, so the keyword constants
                    ' must be lower-case for any case to match.
                    Select Case keyName.Trim.ToLower
                        Case ConnectionStringKeyword_Server
                            ' A blank server value is rejected outright; a missing server key
                            ' leaves whatever default ConnectionSettings has.
                            If (String.IsNullOrEmpty(keyValue.Trim)) Then
                                Throw New InvalidOperationException(errors_E_CONNINITNOSERVERNAME)
                            End If
                            .Server = keyValue.Trim
                        Case ConnectionStringKeyword_Database
                            ' Spaces are trimmed first, then leading and trailing slashes; for
                            ' example " /sites/team/ " becomes "sites/team".
                            .Database = keyValue.Trim.Trim("/"c)
                        Case ConnectionStringKeyword_Domain
                            .DefaultDomain = keyValue.Trim()
                        Case ConnectionStringKeyword_UserName
                            .DefaultUser = keyValue.Trim()
                        Case ConnectionStringKeyword_Password
                            .DefaultPassword = keyValue.Trim()
                        Case ConnectionStringKeyword_AuthenticationType
                            ' The value is first checked against the allowed-methods pattern,
                            ' case-insensitively, and is then stored lower-cased.
                            If (Not System.Text.RegularExpressions.Regex.IsMatch(keyValue.Trim, UserAuthenticationMethod_Regex, System.Text.RegularExpressions.RegexOptions.IgnoreCase)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDAUTHMETHOD)
                            End If
                            If (keyValue.Trim.ToLower() = UserAuthenticationMethod_Anonymous) Then
                                .AuthenticationMethod = UserAuthenticationMethod_Anonymous
                            Else
                                .AuthenticationMethod = keyValue.Trim.ToLower
                            End If
                        Case ConnectionStringKeyword_UseIntegrated
                            ' Boolean.TryParse accepts only "true" or "false" in any letter case;
                            ' values such as "1" or "yes" fail and raise the error.
                            If (Not Boolean.TryParse(keyValue.Trim, .UseIntegratedAuthentication)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDBOOLVALUE)
                            End If
                        Case ConnectionStringKeyword_UseSSL
                            If (Not Boolean.TryParse(keyValue.Trim, .UseSSL)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDBOOLVALUE)
                            End If
                        Case ConnectionStringKeyword_UseProxyAuthentication
                            If (Not Boolean.TryParse(keyValue.Trim, .UseProxyAuthentication)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDBOOLVALUE)
                            End If
                        Case ConnectionStringKeyword_ConnectionTimeOut
                            ' A non-numeric value and a value below 4096 raise the same error; for
                            ' example "2000" parses but is rejected by the next check.
                            If (Not Integer.TryParse(keyValue.Trim, .Connection_TimeOut)) Then
                                Throw New InvalidOperationException(errors_E_TIMEOUTTOOSMALL)
                            End If
                            ' TryParse has already written the value into the settings, so the
                            ' range check reads it back from the same field.
                            If (.Connection_TimeOut < 4096) Then
                                Throw New InvalidOperationException(errors_E_TIMEOUTTOOSMALL)
                            End If
                        Case ConnectionStringKeyword_MaxCachedBytes
                            If (Not Long.TryParse(keyValue.Trim, .MaximumCachedBytes)) Then
                                Throw New InvalidOperationException(errors_E_MAXBYTESTOOSMALL)
                            End If
                            ' The minimum here is 65536 bytes, checked as a Long so values beyond
                            ' the Integer range are accepted.
                            If (.MaximumCachedBytes < 65536L) Then
                                Throw New InvalidOperationException(errors_E_MAXBYTESTOOSMALL)
                            End If
                        Case ConnectionStringKeyword_ReadBlockSize
                            If (Not Integer.TryParse(keyValue.Trim, .ReadBlockSize)) Then
                                Throw New InvalidOperationException(errors_E_READSIZETOOSMALL)
                            End If
                            ' Values below 16384 are rejected.
                            If (.ReadBlockSize < 16384) Then
                                Throw New InvalidOperationException(errors_E_READSIZETOOSMALL)
                            End If
                        Case ConnectionStringKeyword_MaxFragmentSize
                            If (Not Integer.TryParse(keyValue.Trim, .MaxFileSize)) Then
                                Throw New InvalidOperationException(errors_E_MAXSIZETOOSMALL)
                            End If
                            ' Values below 32 are rejected.
                            If (.MaxFileSize < 32) Then
                                Throw New InvalidOperationException(errors_E_MAXSIZETOOSMALL)
                            End If
                        Case ConnectionStringKeyword_MaxCacheSize
                            If (Not Integer.TryParse(keyValue.Trim, .MaxCacheSize)) Then
                                Throw New InvalidOperationException(errors_E_CACHESIZETOOSMALL)
                            End If
                            ' Values below 16384 are rejected.
                            If (.MaxCacheSize < 16384) Then
                                Throw New InvalidOperationException(errors_E_CACHESIZETOOSMALL)
                            End If
                        Case ConnectionStringKeyword_FailureRetries
                            If (Not Integer.TryParse(keyValue.Trim, .FailureRetries)) Then
                                Throw New InvalidOperationException(errors_E_FAILRETRYTOOSMALL)
                            End If
                            ' Values below 8192 are rejected.
                            If (.FailureRetries < 8192) Then
                                Throw New InvalidOperationException(errors_E_FAILRETRYTOOSMALL)
                            End If
                        Case ConnectionStringKeyword_FailureRetryInterval
                            If (Not Integer.TryParse(keyValue.Trim, .FailureRetryInterval)) Then
                                Throw New InvalidOperationException(errors_E_FAILINTTOOSMALL)
                            End If
                            ' Zero and negative values are rejected; any positive interval is
                            ' accepted.
                            If (.FailureRetryInterval <= 0) Then
                                Throw New InvalidOperationException(errors_E_FAILINTTOOSMALL)
                            End If
                        Case ConnectionStringKeyword_RecursiveMode
                            Try
                                ' Enum.Parse ignores case here and also accepts numeric strings;
                                ' any parse failure is turned into the provider's own
                                ' InvalidOperationException.
                                .RecursiveMode = DirectCast([Enum].Parse(GetType(RecursiveModeEnum), keyValue.Trim, True), RecursiveModeEnum)
                            Catch
                                Throw New InvalidOperationException(errors_E_INVALIDRECMODE)
                            End Try
                        Case ConnectionStringKeyword_IsSecureServer
                            If (Not Boolean.TryParse(keyValue.Trim, .IsSecureServer)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDBOOLVALUE)
                            End If
                        Case ConnectionStringKeyword_HostHeaderUsage
                            If (Not Boolean.TryParse(keyValue.Trim, .HostHeaderUsage)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDBOOLVALUE)
                            End If
                        Case ConnectionStringKeyword_MaxCachedDocs
                            If (Not Integer.TryParse(keyValue.Trim, .MaxCachedDocs)) Then
                                Throw New InvalidOperationException(errors_E_MAXCACHEDDOCSTOOSMALL)
                            End If
                            ' Zero is accepted; only negative counts are rejected.
                            If (.MaxCachedDocs < 0) Then
                                Throw New InvalidOperationException(errors_E_MAXCACHEDDOCSTOOSMALL)
                            End If
                        Case ConnectionStringKeyword_MaxCachedDBDocs
                            If (Not Integer.TryParse(keyValue.Trim, .MaxCachedDBDocs)) Then
                                Throw New InvalidOperationException(errors_E_MAXCACHEDDOCSINALL)
                            End If
                            ' Minus one is accepted while anything lower is rejected, so this
                            ' setting allows one more value than MaxCachedDocs.
                            If (.MaxCachedDBDocs < -1) Then
                                Throw New InvalidOperationException(errors_E_MAXCACHEDDOCSINALL)
                            End If
                        Case ConnectionStringKeyword_MigrateFromDB
                            ' Any integer is accepted, including zero and negatives; only text
                            ' that does not parse is rejected.
                            If (Not Integer.TryParse(keyValue.Trim, .MigrateSizeFromDB)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDINTVALUE)
                            End If
                        Case ConnectionStringKeyword_ConvertForNativeOperations
                            If (Not Boolean.TryParse(keyValue.Trim, .EnableNativeWebServiceSupport)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDBOOLVALUE)
                            End If
                        Case ConnectionStringKeyword_UseNetworkCredentials
                            If (Not Boolean.TryParse(keyValue.Trim, .UseNetworkCredentials)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDBOOLVALUE)
                            End If
                        Case ConnectionStringKeyword_UseLocking
                            If (Not Boolean.TryParse(keyValue.Trim, .UseLocking)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDBOOLVALUE)
                            End If
                        Case ConnectionStringKeyword_CacheResultSets
                            If (Not Boolean.TryParse(keyValue.Trim, .CacheResultSets)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDBOOLVALUE)
                            End If
                        Case ConnectionStringKeyword_CacheBlankFieldValues
                            If (Not Boolean.TryParse(keyValue.Trim, .CacheBlankFieldValues)) Then
                                Throw New InvalidOperationException(errors_E_INVALIDBOOLVALUE)
                            End If
                        Case ConnectionStringKeyword_ServerUrl
                            ' Stored trimmed with no further validation.
                            .ServerUrl = keyValue.Trim
                        Case Else
                            ' Unrecognised keys fail the whole open, naming the key as it was
                            ' written in the string.
                            Throw New InvalidOperationException(String.Format(errors_E_CONNECTIONSTRINGOPTIONISINVALID, keyName))
                    End Select
                Next
            End With
        End Sub

#End Region

#Region " Version Property "

        ''' <summary>
        ''' Always throws NotSupportedException, so callers cannot read a server version from this
        ''' connection.
        ''' </summary>
        Public Overrides ReadOnly Property ServerVersion() As String
            Get
                Throw New NotSupportedException
            End Get
        End Property

#End Region

#Region " State Property "

        Public Overrides ReadOnly Property State() As System.Data.ConnectionState
            Get
                ' An existing session reports its own state; without one the connection is Closed.
                If (innerObject IsNot Nothing) Then Return innerObject.GetConnectionState()
                Return ConnectionState.Closed
            End Get
        End Property

#End Region

#Region " Disposal "

        ''' <summary>
        ''' Only a managed dispose closes the session; the base class is disposed in both cases.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If (disposing) Then
                Me.Close()
            End If
            MyBase.Dispose(disposing)
        End Sub

#End Region

#Region " Schema Discovery "

        ''' <summary>
        ''' With no collection name the metadata collections table is returned.
        ''' </summary>
        Public Overrides Function GetSchema() As System.Data.DataTable
            Return GetSchema(ConnectionSchema_MetaDataCollections)
        End Function

        Public Overrides Function GetSchema(ByVal collectionName As String) As System.Data.DataTable
            Return GetSchema(collectionName, Nothing)
        End Function

        ''' <summary>
        ''' Requires an open session; the name is upper-cased with the invariant culture, so the
        ''' schema name constants must be upper-case, and any name other than the two handled here
        ''' is passed to the DbConnection base implementation.
        ''' </summary>
        Public Overrides Function GetSchema(ByVal collectionName As String, ByVal restrictionValues() As String) As System.Data.DataTable
            If (innerObject Is Nothing) Then Throw New InvalidOperationException(errors_E_CONNECTIONCLOSED)
            collectionName = collectionName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
            Select Case collectionName
                Case ConnectionSchema_Collections
                    Return GetCollectionSchema()
                Case ConnectionSchema_MetaDataCollections
                    Return GetMetaSchema()
                Case Else
                    Return MyBase.GetSchema(collectionName, restrictionValues)
            End Select
        End Function

        ''' <summary>
        ''' Builds the column layout for the metadata table and then fills it with one row per row
        ''' returned by FillSchema's query.
        ''' </summary>
        Private Function GetMetaSchema() As System.Data.DataTable
            Dim result As New System.Data.DataTable(ConnectionSchema_MetaDataCollections)
            result.Columns.Add(ConnectionSchemaColumn_CollectionName, GetType(String))
            result.Columns.Add(ConnectionSchemaColumn_NumberOfRestrictions, GetType(String))
            result.Columns.Add(ConnectionSchemaColumn_NumberOfIdentifierParts, GetType(String))
            result.Columns.Add(ConnectionSchemaColumn_Resources__Name, GetType(String))
            result.Columns.Add(ConnectionSchemaColumn_Resources__Privilege, GetType(String))
            result.Columns.Add(ConnectionSchemaColumn_Resources__DisplayName, GetType(UInt64))
            result.Columns.Add(ConnectionSchemaColumn_Resources__Description, GetType(String))
            result.Columns.Add(ConnectionSchemaColumn_Resources__Direction, GetType(UInt64))
            result.Columns.Add(ConnectionSchemaColumn_Resources__SupportMode, GetType(UInt64))
            result.Columns.Add(ConnectionSchemaColumn_Resources__DefaultValue, GetType(UInt64))
            result.Columns.Add(ConnectionSchemaColumn_Resources__LegalValues, GetType(UInt64))
            result.Columns.Add(ConnectionSchemaColumn_Resources__Normalization, GetType(UInt64))
            result.Columns.Add(ConnectionSchemaColumn_Resources__Restriction, GetType(UInt64))
            result.Columns.Add(ConnectionSchemaColumn_Resources__Metrics, GetType(UInt64))
            result.Columns.Add(ConnectionSchemaColumn_SupportedRequestAssertions, GetType(DateTime))
            result.Columns.Add(ConnectionSchemaColumn_Resources__ReleaseDate, GetType(DateTime))
            result.Columns.Add(ConnectionSchemaColumn_Resources__RemovalDate, GetType(DateTime))
            result.Columns.Add(ConnectionSchemaColumn_Resources__MessageSource, GetType(String))
            result.Columns.Add(ConnectionSchemaColumn_Resources__SortOrder, GetType(UInt64))
            result.Columns.Add(ConnectionSchemaColumn_Resources__SortDirection, GetType(String))
            result.Columns.Add(ConnectionSchemaColumn_Resources__AssociatedCollection, GetType(String))
            Me.FillSchema(result)
            Return result
        End Function

        ''' <summary>
        ''' Executes a query through a new command on this same connection, so the connection must
        ''' be open; each row read adds one table row, most columns get fixed values and only a few
        ''' are copied from the reader by column name.
        ''' </summary>
        Private Sub FillSchema(ByVal table As System.Data.DataTable)
            Using command As New SharePointCommand("select * from SCOLConfig.SchemaInfo", Me)
                Using resultReader As SharePointDataReader = command.ExecuteReader
                    While resultReader.Read
                        Dim newRow As System.Data.DataRow = table.NewRow
                        newRow.Item(ConnectionSchemaColumn_CollectionName) = Nothing
                        newRow.Item(ConnectionSchemaColumn_NumberOfRestrictions) = Nothing
                        newRow.Item(ConnectionSchemaColumn_NumberOfIdentifierParts) = resultReader.GetString(resultReader.GetOrdinal(ConnectionSchemaColumn_NumberOfIdentifierParts))
                        newRow.Item(ConnectionSchemaColumn_Resources__Name) = ConnectionSchemaKeywords_Collections
                        newRow.Item(ConnectionSchemaColumn_Resources__Privilege) = ConnectionSchemaPrivilege
                        newRow.Item(ConnectionSchemaColumn_Resources__DisplayName) = 0
                        newRow.Item(ConnectionSchemaColumn_Resources__Description) = Nothing
                        ' The Int32 from the reader is widened to UInt64 through Convert, which
                        ' throws OverflowException for a negative value.
                        newRow.Item(ConnectionSchemaColumn_Resources__Direction) = Convert.ToUInt64(resultReader.GetInt32(resultReader.GetOrdinal(ConnectionSchemaColumn_Resources__Direction)))
                        newRow.Item(ConnectionSchemaColumn_Resources__SupportMode) = 0
                        newRow.Item(ConnectionSchemaColumn_Resources__DefaultValue) = 0
                        newRow.Item(ConnectionSchemaColumn_Resources__LegalValues) = 0
                        newRow.Item(ConnectionSchemaColumn_Resources__Normalization) = 0
                        newRow.Item(ConnectionSchemaColumn_Resources__Restriction) = 0
                        newRow.Item(ConnectionSchemaColumn_Resources__Metrics) = 0
                        newRow.Item(ConnectionSchemaColumn_SupportedRequestAssertions) = resultReader.GetDateTime(resultReader.GetOrdinal(ConnectionSchemaColumn_SupportedRequestAssertions))
                        newRow.Item(ConnectionSchemaColumn_Resources__ReleaseDate) = resultReader.GetDateTime(resultReader.GetOrdinal(ConnectionSchemaColumn_Resources__ReleaseDate))
                        ' Every row gets DateTime.MinValue for this column rather than a value
                        ' from the query.
                        newRow.Item(ConnectionSchemaColumn_Resources__RemovalDate) = DateTime.MinValue
                        newRow.Item(ConnectionSchemaColumn_Resources__MessageSource) = Nothing
                        newRow.Item(ConnectionSchemaColumn_Resources__SortOrder) = 0
                        newRow.Item(ConnectionSchemaColumn_Resources__SortDirection) = Nothing
                        newRow.Item(ConnectionSchemaColumn_Resources__AssociatedCollection) = resultReader.GetString(resultReader.GetOrdinal(ConnectionSchemaColumn_Resources__AssociatedCollection))
                        table.Rows.Add(newRow)
                    End While
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Builds an empty collections table with a fixed column layout, then passes it to thirteen
        ''' type converters in turn, each looked up by a fixed key, through SetDSInfo; the
        ''' converters receive the same table instance and run in the order listed.
        ''' </summary>
        Private Function GetCollectionSchema() As System.Data.DataTable
            Dim collections As New System.Data.DataTable(ConnectionSchema_Collections)
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_Name, GetType(String)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_NumberOfRestrictions, GetType(Int32)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_NumberOfIdentifierParts, GetType(Int64)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_MSName, GetType(String)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_TypeName, GetType(String)))

            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_CanCreateBatch, GetType(String)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_ClearAllBookmarks, GetType(Boolean)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_CloneSupportsCommand, GetType(Boolean)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_CloneSupportsDataReader, GetType(Boolean)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_CloneSupportsRowSet, GetType(Boolean)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_GroupBookmarks, GetType(Boolean)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_HoldRowsAcrossClear, GetType(Boolean)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_HoldRowsAcrossCommit, GetType(Boolean)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_LitIntBookmarks, GetType(Boolean)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_LitStrBookmarks, GetType(Boolean)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_OtherClearRevertsPending, GetType(Boolean)))

            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_MinimumBulkOperationSize, GetType(Int16)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_MaximumBulkOperationSize, GetType(Int16)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_CanUpdateAsynchronously, GetType(Boolean)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_CanDeleteAsynchronously, GetType(Boolean)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_OptionMask, GetType(String)))
            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_OptionRange, GetType(String)))

            collections.Columns.Add(New System.Data.DataColumn(ConnectionSchemaColumn_DescriptionID, GetType(String)))


            ' No query is issued here, so this path depends only on the converters and on the
            ' open-session check in GetSchema.
            SharePointTypeConverter.GetConverter(ApplicationName).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(ApplicationVersion).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(ApplicationVersionName).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(ApplicationOrganization).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(ApplicationBuild).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(ApplicationRevision).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(ApplicationComments).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(MaxChunkSize).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(MaxStatementLength).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(MaxRecursionLevel).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(RecursionMode).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(AllowExistingReader).SetDSInfo(collections)
            SharePointTypeConverter.GetConverter(NamedParameters).SetDSInfo(collections)
            Return collections
        End Function

#End Region

#End Region

    End Class

End Namespace
