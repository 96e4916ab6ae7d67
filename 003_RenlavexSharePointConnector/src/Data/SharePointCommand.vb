' Implements an ADO.NET command for a SharePoint connection that turns command text into a SQL
' statement, executes it through a CamlBuilder and returns a SharePointDataReader.
' ExecuteReader(behavior, returnScalar) is the single execution path, and ExecuteNonQuery,
' ExecuteScalar and the DbCommand overrides all route through it. The command holds its connection
' and only a weak reference to its open reader, and it registers itself with the connection after
' each execution. Closing or swapping the connection, or disposing the command, goes through the
' detach helpers, which close that reader and unregister the command.
Imports System.Data.Common
Imports System.Data

Namespace Data

    ''' <summary>
    ''' Represents a Transact-SQL statement or stored procedure to execute against a SharePoint database.
    ''' </summary>
    ''' <remarks>When instantiating multiple commands, it is advisable to use a <see cref="SharePointConnection"/> and pass it as 
    ''' a parameter to the command constructor. This manner of instantiating a <see cref="SharePointCommand"/> shares a 
    ''' <see cref="SharePointConnection"/> object, rather than copying the <see cref="SharePointConnection"/> for each instance.</remarks>
    Public NotInheritable Class SharePointCommand
        Inherits DbCommand
        Implements ICloneable

#Region " Private Variables "

        Private sText As String
        Private sType As CommandType
        Private oConnection As SharePointConnection
        Private bDesignTimeVisible As Boolean
        ''' <summary>
        ''' Weak so the command does not keep a finished reader alive; once the reader is collected,
        ''' IsAlive is false and the command may execute again.
        ''' </summary>
        Private wrReader As WeakReference
        Private oParameters As SharePointParameterCollection
        ''' <summary>
        ''' Copied from the reader on each execution so the values stay readable after the reader is
        ''' closed.
        ''' </summary>
        Private iLastInsertedId As Integer
        Private iLastRecordsAffected As Integer

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()

            ' Every constructor reaches this one through MyClass.New, so Text is the default
            ' command type.
            Me.sType = CommandType.Text
        End Sub

        Public Sub New(ByVal commandText As String)
            MyClass.New()

            Me.sText = commandText
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As SharePointConnection)
            MyClass.New()

            Me.sText = commandText
            Me.oConnection = connection
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Disposes the reader and unregisters from the connection but, unlike
        ''' CloseReaderAndDetach, keeps the connection reference so the command can run again on it.
        ''' </summary>
        Friend Sub DisposeReaderAndDetach()
            Me.CloseReader()

            If Not Me.oConnection Is Nothing Then
                Me.oConnection.UnregisterCommand(Me)
            End If
        End Sub

        Friend Sub ClearActiveReader()
            Me.wrReader = Nothing
        End Sub

        Private Sub CloseReader()
            ' Checking IsAlive first matters because Target becomes Nothing once the reader has
            ' been collected.
            If Not IsNothing(Me.wrReader) AndAlso Me.wrReader.IsAlive Then
                Dim oReader As IDisposable = CType(Me.wrReader.Target, IDisposable)

                If Not oReader Is Nothing Then
                    oReader.Dispose()
                End If

                ' Cleared only when a live reader was found; a dead weak reference is left in
                ' place, which ExecuteReader also accepts.
                Me.ClearActiveReader()
            End If
        End Sub

        ''' <summary>
        ''' Calls CloseSource rather than Dispose, leaves wrReader set, and then drops the
        ''' connection reference, so ExecuteReader fails with NoConnection until a connection is
        ''' assigned again.
        ''' </summary>
        Friend Sub CloseReaderAndDetach()
            If Me.wrReader IsNot Nothing AndAlso Me.wrReader.IsAlive Then
                Dim oReader As SharePointDataReader = CType(Me.wrReader.Target, SharePointDataReader)

                If Not oReader Is Nothing Then
                    oReader.CloseSource()
                End If
            End If

            If Not Me.oConnection Is Nothing Then
                Me.oConnection.UnregisterCommand(Me)

                Me.oConnection = Nothing
            End If
        End Sub

#End Region

#Region " DbCommand Overrides "

        Public Overrides Sub Cancel()
            'Cannot support this feature
            Throw New NotSupportedException()
        End Sub

        Public Overrides Property CommandText() As String
            Get
                Return Me.sText
            End Get
            Set(ByVal value As String)
                Me.sText = value
            End Set
        End Property

        ''' <summary>
        ''' Obsolete with error set to True makes any compile-time use of this property an error;
        ''' access through a base DbCommand reference still compiles and throws at run time.
        ''' </summary>
        <Obsolete("This method cannot be used. The TimeOut setting can only be modified via the ConnectionString property on the Connection.", True)>
        Public Overrides Property CommandTimeout() As Integer
            Get
                Throw New NotSupportedException("This method cannot be used. The TimeOut setting can only be modified via the ConnectionString property on the Connection.")
            End Get
            Set(ByVal value As Integer)
                Throw New NotSupportedException("This method cannot be used. The TimeOut setting can only be modified via the ConnectionString property on the Connection.")
            End Set
        End Property

        Public Overrides Property CommandType() As CommandType
            Get
                Return Me.sType
            End Get
            Set(ByVal value As CommandType)
                Me.sType = value
            End Set
        End Property

        ''' <summary>
        ''' The factory returns a new, unattached parameter; callers still have to add it to
        ''' Parameters themselves.
        ''' </summary>
        Protected Overrides Function CreateDbParameter() As DbParameter
            Return Me.CreateParameter()
        End Function

        Public Function CreateParameter() As SharePointParameter
            Return New SharePointParameter()
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Clearing parameters before detaching means a disposed command reports an empty,
            ' freshly created collection if Parameters is read again.
            If disposing Then
                Me.oParameters = Nothing
                Me.CloseReaderAndDetach()
                Me.CommandText = Nothing
            End If

            MyBase.Dispose(disposing)
        End Sub

        Protected Overrides Property DbConnection() As DbConnection
            Get
                Return Me.oConnection
            End Get
            Set(ByVal value As DbConnection)
                ' Any connection that is not a SharePointConnection fails this cast with
                ' InvalidCastException. Connection detaches the command from its old connection.
                Me.Connection = CType(value, SharePointConnection)
            End Set
        End Property

        Public Property Connection() As SharePointConnection
            Get
                Return Me.oConnection
            End Get
            Set(ByVal value As SharePointConnection)
                ' Assigning the current connection again is a no-op, so the reader is not closed
                ' needlessly.
                If value Is Me.oConnection Then Exit Property

                'Dissassociate Connection
                Me.CloseReaderAndDetach()

                ' The new connection does not learn of this command until ExecuteReader calls
                ' RegisterCommand.
                Me.oConnection = value
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection() As DbParameterCollection
            Get
                Return Me.Parameters
            End Get
        End Property

        Public ReadOnly Property Parameters() As SharePointParameterCollection
            Get
                ' Created lazily; ExecuteReader passes the oParameters field itself, so it is
                ' Nothing there when Parameters was never read.
                If Me.oParameters Is Nothing Then
                    Me.oParameters = New SharePointParameterCollection()
                End If
                Return Me.oParameters
            End Get
        End Property

        ''' <summary>
        ''' Transactions are always reported as Nothing and assignments are discarded, so the base
        ''' Transaction property never holds a value.
        ''' </summary>
        Protected Overrides Property DbTransaction() As DbTransaction
            Get
                Return Nothing
            End Get
            Set(ByVal value As DbTransaction)
                'Transactions not supported
            End Set
        End Property

        Public Overrides Property DesignTimeVisible() As Boolean
            Get
                Return Me.bDesignTimeVisible
            End Get
            Set(ByVal value As Boolean)
                Me.bDesignTimeVisible = value
            End Set
        End Property

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return Me.ExecuteReader(behavior)
        End Function

        Public Function ExecuteReader() As SharePointDataReader
            Return Me.ExecuteReader(CommandBehavior.Default)
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As SharePointDataReader
            Return Me.ExecuteReader(behavior, False)
        End Function

        ''' <summary>
        ''' Checks the connection, rejects a second open reader, builds the SQL text from
        ''' CommandType, executes it through CamlBuilder, then wraps the result in a reader and
        ''' records its counts on the command and the session.
        ''' </summary>
        Public Function ExecuteReader(ByVal behavior As CommandBehavior, ByVal returnScalar As Boolean) As SharePointDataReader

            If Me.oConnection Is Nothing Then
                Throw New InvalidOperationException(My.Resources.NoConnection)
            End If

            If Me.oConnection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException(String.Format(My.Resources.ReaderOpen, Me.oConnection.State.ToString()))
            End If

            Dim srcReader As SharePointDataReader

            ' A reader that is closed, or already collected, does not block a new execution; only
            ' a live, open reader does.
            If Me.wrReader IsNot Nothing AndAlso Me.wrReader.IsAlive Then
                srcReader = CType(Me.wrReader.Target, SharePointDataReader)
                If srcReader IsNot Nothing AndAlso Not srcReader.IsClosed Then
                    'DataReader already in use
                    Throw SharepointConnectorException.ReaderOpen()
                End If
            End If

            Dim builder As CamlBuilder

            Dim sqlStatement As String
            ' TableDirect wraps a known table name in the SelectAllFromTable template; GetTable
            ' returning Nothing means the text is not a recognised table.
            If Me.sType = CommandType.TableDirect Then
                'Check if the command text is a valid table
                Dim table As CommandRequest = CommandRequest.GetTable(Me.sText)
                If Not table Is Nothing Then
                    'Command text is a valid table name
                    sqlStatement = String.Format(My.Resources.SelectAllFromTable, table.ToString())
                Else
                    'Command text is not a valid table name
                    Throw SharepointConnectorException.InvalidCommandText((My.Resources.CommandTextNotValidTable))
                End If
            ElseIf Me.sType = CommandType.StoredProcedure Then
                ' The pattern accepts a letter or underscore followed by letters, digits or
                ' underscores, so "GetItems" passes while "dbo.GetItems" or "Get Items" is
                ' rejected.
                If Text.RegularExpressions.Regex.IsMatch(Me.sText, "^[a-zA-Z_][0-9a-zA-Z_]*$") Then
                    'Command text is a valid stored procedure name
                    sqlStatement = My.Resources.ExecOpener
                    sqlStatement &= Me.sText
                    sqlStatement &= My.Resources.ExecCloser
                    'Add each parameter as an EXEC parameter.
                    For i As Integer = 0 To Me.Parameters.Count - 1
                        sqlStatement &= Me.Parameters(i).ParameterName
                        If i < Me.Parameters.Count - 1 Then
                            sqlStatement &= My.Resources.ExecParamDelim
                        End If
                    Next

                    sqlStatement &= My.Resources.ExecParamsCloser
                Else
                    'Invalid character in CommandText
                    'Not strictly necessary, as CommandText is checked during exec, but worth breaking out distinctly here
                    Throw SharepointConnectorException.InvalidCommandText((My.Resources.InvalidStoredProcCommandText))
                End If
            Else
                ' Text passes through unchanged; the SQL is validated only inside
                ' CamlBuilder.From.
                sqlStatement = Me.sText
            End If

            builder = CamlBuilder.From(sqlStatement, Me.oConnection.GetSession(), Me.oParameters, returnScalar, behavior)

            'Verify the licence
            LicenseChecker.ValidateAssembly(Me.oConnection.GetSession().GetBaseUrl())

            Try
                ' Only these three exception types are wrapped as CouldNotConnect, with the
                ' endpoint URI in the message where one is shown; any other exception propagates
                ' unchanged.
                builder.ExecuteCommand(True)

            Catch ex As ServiceModel.EndpointNotFoundException
                Throw SharepointConnectorException.CouldNotConnect(String.Format(My.Resources.CouldNotConnect, Me.oConnection.GetSession().GetServiceEndpoint().Address.Uri), ex)

            Catch ex As ServiceModel.Security.MessageSecurityException
                Throw SharepointConnectorException.CouldNotConnect(My.Resources.SecurityExceptionCouldNotNegotiate, ex)

            Catch ex As TimeoutException
                Throw SharepointConnectorException.CouldNotConnect(String.Format(My.Resources.TimeoutExceptionConnectionFailed, Me.oConnection.GetSession().GetServiceEndpoint().Address.Uri), ex)
            End Try

            ' The reader is built after the command has run, so RecordsAffected and LastInsertedId
            ' are already known here.
            Dim reader As SharePointDataReader = New SharePointDataReader(Me, builder, behavior)

            'Copy these over to the command so that users can access them
            Me.iLastRecordsAffected = reader.RecordsAffected
            Me.iLastInsertedId = reader.LastInsertedId

            'Save a weak reference to the reader
            Me.wrReader = New WeakReference(reader)
            Me.oConnection.RegisterCommand(Me)

            ' Only a positive id updates the session, so statements that insert nothing leave the
            ' session's previous last-insert id in place.
            If Me.iLastInsertedId > 0 Then
                'Update the connection to the result of the last insert id
                Me.oConnection.GetSession().SetLastInsertId(Me.iLastInsertedId)
            End If

            Return reader
        End Function

        ''' <summary>
        ''' Closing before reading RecordsAffected lets the reader finish consuming results; the
        ''' count is whatever the reader reports after Close.
        ''' </summary>
        Public Overrides Function ExecuteNonQuery() As Integer

            Using dr As IDataReader = Me.ExecuteReader(CommandBehavior.Default)
                dr.Close()

                Return dr.RecordsAffected
            End Using
        End Function


        Public Overrides Function ExecuteScalar() As Object
            Dim returnValue As Object = Nothing

            ' Passing True as returnScalar tells CamlBuilder this is a scalar request.
            Using dr As IDataReader = Me.ExecuteReader(CommandBehavior.Default, True)
                ' Returns the first column of the first row; with no rows, or a row with no
                ' fields, the result is Nothing rather than DBNull.
                If dr.Read() Then
                    If dr.FieldCount > 0 Then
                        returnValue = dr.GetValue(0)
                    End If
                End If

                'Finish reading data in case it is falsely reported as records affected
                dr.Close()
            End Using

            Return returnValue
        End Function


        Public Overrides Sub Prepare()
            'Not supported in web proxy interface
            Throw New NotSupportedException()
        End Sub

        Public Overrides Property UpdatedRowSource() As UpdateRowSource
            Get
                Throw New NotSupportedException("This interface is intended for Transact-SQL only. This property is not applicable.")
            End Get
            Set(ByVal value As UpdateRowSource)
                Throw New NotSupportedException("This interface is intended for Transact-SQL only. This property is not applicable.")
            End Set
        End Property

        Public ReadOnly Property LastInsertedId() As Integer
            Get
                Return Me.iLastInsertedId
            End Get
        End Property

        Public ReadOnly Property LastRecordsAffected() As Integer
            Get
                Return Me.iLastRecordsAffected
            End Get
        End Property

        ''' <summary>
        ''' Private, so it is reachable only through ICloneable; the clone shares this command's
        ''' connection object, while each parameter is cloned through ICloneable.
        ''' </summary>
        Private Function Clone() As Object Implements ICloneable.Clone
            Dim oCommand As New SharePointCommand

            oCommand.CommandText = Me.CommandText
            oCommand.CommandType = Me.CommandType
            oCommand.Connection = Me.Connection
            oCommand.Transaction = Me.Transaction

            ' Reading the field first avoids creating an empty collection on the source just to
            ' copy it.
            If Not IsNothing(Me.oParameters) AndAlso Me.Parameters.Count > 0 Then
                For Each oParameter As ICloneable In Me.Parameters
                    oCommand.Parameters.Add(oParameter.Clone)
                Next
            End If

            Return oCommand
        End Function

#End Region

    End Class

End Namespace
