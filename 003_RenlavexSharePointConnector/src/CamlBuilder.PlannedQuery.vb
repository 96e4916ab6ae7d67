' Runs a parsed SQL-like request as a series of per-table fetches against SharePoint lists. It
' then joins, projects, filters, groups, orders, trims and renames the combined rows in memory,
' and can return a table of per-stage statistics instead of the data. ExecuteQueryWithStatistics
' drives the flow: CollectTableReferences gathers source tables, LoadListTable supplies their
' field rows as EntityRefs, and CommandRequest.BuildPlan turns these into plan steps while filling
' a shared ItemIdentity list. Each step's query goes through FetchTable, which opens a nested
' CamlBuilder and copies its output into a DataTable via FillTable. The method leaves
' _columnCount, _rowCount and StartIndex set to match whichever table it returns.
Imports System.ServiceModel
Imports System.ServiceModel.Security
Imports Renlavex.SharePointConnector.Data

Partial Friend NotInheritable Class CamlBuilder
    Implements IDisposable

#Region "Private Members"
#End Region 'Private Members

#Region "Internal Methods"
    ''' <summary>
    ''' Returns the final result table, or the statistics table when withStatistics is True;
    ''' startTime is the reference for the elapsed-milliseconds value of every statistics row.
    ''' </summary>
    Private Function ExecuteQueryWithStatistics(ByVal request As CommandRequest, ByVal withStatistics As Boolean, ByVal startTime As DateTime) As DataTable
        Dim plan As New QueryPlan()
        Dim statistics As DataTable = Nothing
        ' The statistics table has four text columns followed by four integer columns. Every row
        ' added below supplies values in that order: table name, query or clause text, a stage
        ' label, lookup text, row count, column count, elapsed milliseconds and last request
        ' milliseconds.
        If withStatistics Then
            statistics = New DataTable(StringLookup.GetString(-1842991992))
            statistics.Columns.Add(New DataColumn(StringLookup.GetString(-1842991746), GetType(String)))
            statistics.Columns.Add(New DataColumn(StringLookup.GetString(-1842991758), GetType(String)))
            statistics.Columns.Add(New DataColumn(StringLookup.GetString(-1842991397), GetType(String)))
            statistics.Columns.Add(New DataColumn(StringLookup.GetString(-1842991774), GetType(String)))
            statistics.Columns.Add(New DataColumn(StringLookup.GetString(-1842991785), GetType(Integer)))
            statistics.Columns.Add(New DataColumn(StringLookup.GetString(-1842991800), GetType(Integer)))
            statistics.Columns.Add(New DataColumn(StringLookup.GetString(-1842991810), GetType(Integer)))
            statistics.Columns.Add(New DataColumn(StringLookup.GetString(-1842991821), GetType(Integer)))
        End If

        Dim tables As List(Of DocumentInfo)
        tables = New List(Of DocumentInfo)()
        ' The walk starts with isSource False and no alias, so a table is recorded only when it is
        ' reached through the left branch of a FROM or join node.
        CollectTableReferences(request, tables, False, Nothing)

        Dim entities As New List(Of EntityRef)()
        For Each table As DocumentInfo In tables
            ' Each table's field table is read row by row for two strings and a Boolean under
            ' fixed column keys, producing one EntityRef per row.
            Dim fieldTable As DataTable = LoadListTable(_context, table.Title, table.ViewName, True, Nothing, table.ContentTypeName, Nothing, Nothing)
            For Each row As DataRow In fieldTable.Rows
                If table.AliasName Is Nothing Then
                    ' Each row of the field table becomes one EntityRef. The alias-qualified
                    ' overload is used only when the table has an alias.
                    entities.Add(New EntityRef(table.Title, DirectCast(row(StringLookup.GetString(-1842991837)), String), DirectCast(row(StringLookup.GetString(-1842992217)), String), DirectCast(row(StringLookup.GetString(-1842991377)), Boolean)))
                Else
                    entities.Add(New EntityRef(table.AliasName, table.Title, DirectCast(row(StringLookup.GetString(-1842991837)), String), DirectCast(row(StringLookup.GetString(-1842992217)), String), DirectCast(row(StringLookup.GetString(-1842991377)), Boolean)))
                End If
            Next
        Next

        Dim fields As New List(Of ItemIdentity)()
        ' The row limit handed to BuildPlan is at least 10000: a configured RowLimit of 500 gives
        ' 10000, while 25000 gives 25000. BuildPlan also fills fields, which the later stages read
        ' to project, group, remove, reorder and rename columns.
        plan.Steps = CommandRequest.BuildPlan(request, tables, entities, fields, If(_context.GetSettings().RowLimit > 10000, _context.GetSettings().RowLimit, 10000))

        ' The processor receives the same fields list that BuildPlan filled, together with the
        ' command parameters.
        Dim processor As New SqlDataProcessor(fields, _parameters)
        Dim result As DataTable = Nothing

        ' Steps run in plan order. The first fetched table becomes result, and each later one is
        ' joined onto it, so the plan's order fixes the join order.
        For stepIndex As Integer = 0 To plan.Steps.Count - 1
            Dim query As String = String.Empty
            Dim schemaOnly As Boolean = False

            ' Key lookups apply only once a result exists, the step has key fields and
            ' MaxLookupIds is positive. Every key field must yield ids; otherwise the step falls
            ' back to its plain query.
            If result IsNot Nothing AndAlso plan.Steps(stepIndex).KeyFields IsNot Nothing AndAlso plan.Steps(stepIndex).KeyFields.Count > 0 AndAlso _context.GetSettings().MaxLookupIds > 0 Then
                Dim lookups As New List(Of LabelledValues)()
                Dim allResolved As Boolean = True
                For Each keyField As String In plan.Steps(stepIndex).KeyFields
                    Dim ids As Integer() = Nothing
                    ' Ids are taken only from an Int32 column of the current result that has
                    ' between 1 and 100 rows, skipping nulls. For example, 40 rows with 3 nulls
                    ' give 37 ids, which are used only if MaxLookupIds is at least 37.
                    If result.Columns.Contains(keyField) AndAlso result.Rows.Count > 0 AndAlso result.Rows.Count <= 100 AndAlso Type.GetTypeCode(result.Columns(keyField).DataType) = TypeCode.Int32 Then
                        Dim columnIndex As Integer = result.Columns.IndexOf(keyField)
                        Dim idList As New List(Of Integer)()
                        For Each row As DataRow In result.Rows
                            If Not IsDBNull(row(columnIndex)) Then
                                idList.Add(DirectCast(row(columnIndex), Integer))
                            End If
                        Next
                        If idList.Count > 0 AndAlso idList.Count <= _context.GetSettings().MaxLookupIds Then
                            ids = idList.ToArray()
                        ElseIf idList.Count = 0 Then
                            schemaOnly = True
                        End If
                    End If
                    If ids IsNot Nothing Then
                        lookups.Add(New LabelledValues With {.Label = keyField, .Values = ids})
                    Else
                        allResolved = False
                        ' The first key field without ids ends the loop, so BuildQuery never
                        ' receives a partial lookup list.
                        Exit For
                    End If
                Next
                If allResolved Then
                    query = plan.Steps(stepIndex).BuildQuery(fields, lookups)
                Else
                    query = plan.Steps(stepIndex).BuildQuery()
                End If
            Else
                query = plan.Steps(stepIndex).BuildQuery()
            End If

            ' A joined step that follows an empty result is fetched schema-only: the join can add
            ' no rows, but the step's columns are still needed for the joined table.
            If plan.Steps(stepIndex).JoinCondition IsNot Nothing AndAlso result IsNot Nothing AndAlso result.Rows.Count = 0 Then
                schemaOnly = True
            End If

            ' Outside schema-only mode, the nested reader uses this reader's own Behavior.
            Dim stepTable As DataTable = FetchTable(plan.Steps(stepIndex).TableName, query, _context, _parameters, If(schemaOnly, CommandBehavior.SchemaOnly, Behavior))

            If withStatistics Then
                If plan.Steps(stepIndex).KeyFields IsNot Nothing Then
                    Dim filter As New QueryPlan.PlanFilterContext()
                    filter.Plan = plan
                    filter.StepIndex = stepIndex
                    ' The lookup text lists the names of the fields that IsStepField accepts for
                    ' this step, formatted and joined into one string. It is DBNull when there are
                    ' none.
                    Dim keyNames As IEnumerable(Of String) = fields.Where(AddressOf filter.IsStepField).Select(AddressOf SelectKeyName)
                    Dim lookupText As Object
                    If keyNames.Count() > 0 Then
                        lookupText = keyNames.Select(AddressOf FormatKeyName).Aggregate(AddressOf JoinKeyNames)
                    Else
                        lookupText = DBNull.Value
                    End If
                    ' The stage label is one of two strings chosen by schemaOnly. The last value
                    ' is the connection's time for its most recent request.
                    statistics.Rows.Add(New Object() {plan.Steps(stepIndex).TableName.ToLower(), query.ToLower(), If(schemaOnly, StringLookup.GetString(-1842991859), StringLookup.GetString(-1842997757)), lookupText, stepTable.Rows.Count, stepTable.Columns.Count, Now.Subtract(startTime).TotalMilliseconds, _context.GetLastRequestMilliseconds()})
                Else
                    statistics.Rows.Add(New Object() {plan.Steps(stepIndex).TableName.ToLower(), query.ToLower(), If(schemaOnly, StringLookup.GetString(-1842991859), StringLookup.GetString(-1842997757)), DBNull.Value, stepTable.Rows.Count, stepTable.Columns.Count, Now.Subtract(startTime).TotalMilliseconds, _context.GetLastRequestMilliseconds()})
                End If
            End If

            If result Is Nothing Then
                result = stepTable
            Else
                ' Each join adds a second statistics row carrying the join condition. Its request
                ' time is 0 because nothing is fetched.
                result = processor.JoinTables(result, stepTable, plan.Steps(stepIndex).JoinCondition)
                If withStatistics Then
                    statistics.Rows.Add(New Object() {plan.Steps(stepIndex).TableName.ToLower(), plan.Steps(stepIndex).JoinCondition.ToString().ToLower().Trim(), StringLookup.GetString(-1842991872), DBNull.Value, result.Rows.Count, result.Columns.Count, Now.Subtract(startTime).TotalMilliseconds, 0})
                End If
            End If
        Next

        ' The in-memory stages run in a fixed order: projection, WHERE, grouping, HAVING,
        ' ordering, column removal, reordering and renaming, and finally the limit. As a result,
        ' WHERE filters rows before grouping and HAVING filters the grouped rows.
        Dim projected As List(Of ItemIdentity) = fields.Where(AddressOf IsProjectedField).ToList()
        If projected.Count > 0 Then
            result = processor.ProjectColumns(result, projected)
            If withStatistics Then
                Dim projectedText As String = StringLookup.GetString(-1842991627) & projected.Select(AddressOf SelectProjectedName).Aggregate(AddressOf JoinProjectedNames) & StringLookup.GetString(-1842991635)
                statistics.Rows.Add(New Object() {StringLookup.GetString(-1842991643), projectedText, StringLookup.GetString(-1842991651), DBNull.Value, result.Rows.Count, result.Columns.Count, Now.Subtract(startTime).TotalMilliseconds, 0})
            End If
        End If

        If plan.Steps.WhereClause IsNot Nothing Then
            result = processor.FilterRows(result, plan.Steps.WhereClause)
            If withStatistics Then
                statistics.Rows.Add(New Object() {StringLookup.GetString(-1842991643), plan.Steps.WhereClause.ToString().ToLower().Trim(), StringLookup.GetString(-1842998143), DBNull.Value, result.Rows.Count, result.Columns.Count, Now.Subtract(startTime).TotalMilliseconds, 0})
            End If
        End If

        Dim grouped As List(Of ItemIdentity) = fields.Where(AddressOf IsGroupedField).ToList()
        ' Grouping runs when there is a GROUP BY clause or when any field passes IsGroupedField,
        ' even without a clause.
        If plan.Steps.GroupByClause IsNot Nothing OrElse grouped.Count > 0 Then
            result = processor.GroupRows(result, grouped, plan.Steps.GroupByClause)
            If withStatistics Then
                Dim groupText As String
                ' The group text takes one of three forms: grouped field names followed by the
                ' clause, the field names alone, or the clause alone.
                If grouped.Count > 0 AndAlso plan.Steps.GroupByClause IsNot Nothing Then
                    groupText = StringLookup.GetString(-1842991627) & grouped.Select(AddressOf SelectGroupedName).Aggregate(AddressOf JoinGroupedNames) & StringLookup.GetString(-1842991673) & plan.Steps.GroupByClause.ToString().ToLower().Trim() & StringLookup.GetString(-1842991635)
                ElseIf grouped.Count > 0 Then
                    groupText = StringLookup.GetString(-1842991627) & grouped.Select(AddressOf SelectGroupingName).Aggregate(AddressOf JoinGroupingNames) & StringLookup.GetString(-1842991635)
                Else
                    groupText = StringLookup.GetString(-1842991627) & plan.Steps.GroupByClause.ToString().ToLower().Trim() & StringLookup.GetString(-1842991635)
                End If
                statistics.Rows.Add(New Object() {StringLookup.GetString(-1842991643), groupText, StringLookup.GetString(-1842991687), DBNull.Value, result.Rows.Count, result.Columns.Count, Now.Subtract(startTime).TotalMilliseconds, 0})
            End If
        End If

        If plan.Steps.HavingClause IsNot Nothing Then
            result = processor.FilterRows(result, plan.Steps.HavingClause)
            If withStatistics Then
                statistics.Rows.Add(New Object() {StringLookup.GetString(-1842991643), plan.Steps.HavingClause.ToString().ToLower().Trim(), StringLookup.GetString(-1842991698), DBNull.Value, result.Rows.Count, result.Columns.Count, Now.Subtract(startTime).TotalMilliseconds, 0})
            End If
        End If

        If plan.Steps.OrderByClause IsNot Nothing Then
            result = processor.OrderRows(result, plan.Steps.OrderByClause)
            If withStatistics Then
                statistics.Rows.Add(New Object() {StringLookup.GetString(-1842991643), plan.Steps.OrderByClause.ToString().ToLower().Trim(), StringLookup.GetString(-1842998151), DBNull.Value, result.Rows.Count, result.Columns.Count, Now.Subtract(startTime).TotalMilliseconds, 0})
            End If
        End If

        ' Removed fields are dropped by resolved name before reordering, so the ordinals assigned
        ' below count only the columns that remain.
        For Each removedField As ItemIdentity In fields.Where(AddressOf IsRemovedField)
            result.Columns.Remove(removedField.ResolveName())
        Next

        Dim ordinal As Integer = 0
        ' Ordinals follow the order of the output fields, starting at 0. Each column is found by
        ' its resolved name before being renamed to OutputName, so later lookups still find the
        ' columns not yet renamed.
        For Each outputField As ItemIdentity In fields.Where(AddressOf IsOutputField)
            If result.Columns(outputField.ResolveName()).Ordinal <> ordinal Then
                result.Columns(outputField.ResolveName()).SetOrdinal(ordinal)
            End If
            ordinal += 1
            If Not String.IsNullOrEmpty(outputField.OutputName) Then
                result.Columns(outputField.ResolveName()).ColumnName = outputField.OutputName
            End If
        Next

        ' The final column list is recorded only when at least one field passes IsRenamedField.
        If withStatistics AndAlso fields.Where(AddressOf IsRenamedField).Count() > 0 Then
            Dim columns As DataColumn() = New DataColumn(result.Columns.Count - 1) {}
            result.Columns.CopyTo(columns, 0)
            statistics.Rows.Add(New Object() {StringLookup.GetString(-1842991643), columns.Select(AddressOf SelectColumnName).Aggregate(AddressOf JoinColumnNames), StringLookup.GetString(-1842991715), DBNull.Value, result.Rows.Count, result.Columns.Count, Now.Subtract(startTime).TotalMilliseconds, 0})
        End If

        Dim rowLimit As Integer = _context.GetSettings().RowLimit
        Dim offset As Integer = 0
        ' There are two LIMIT forms. The comma form, such as "5, 10", gives offset 5 and rowLimit
        ' 10, while a single number such as 10 sets only rowLimit. Without a LIMIT clause, the
        ' configured RowLimit stays in force. Integer.Parse throws on text that is not a number.
        If plan.Steps.LimitClause IsNot Nothing Then
            Select Case plan.Steps.LimitClause.Left.Kind
                Case SqlTokenKind.DELIMITER_COMMA
                    offset = Integer.Parse(plan.Steps.LimitClause.Left.Left.Text)
                    rowLimit = Integer.Parse(plan.Steps.LimitClause.Left.Right.Text)
                Case Else
                    rowLimit = Integer.Parse(plan.Steps.LimitClause.Left.Text)
            End Select
        End If

        ' _columnCount is taken from result here and is replaced in statistics mode below.
        _columnCount = result.Columns.Count
        If Not plan.Steps.NoLimit AndAlso rowLimit > 0 Then
            ' StartIndex is set to offset minus one and capped at the last row index; when offset
            ' is 0, StartIndex is left unchanged. _rowCount is the end position: offset 5, limit
            ' 10 and 100 rows give StartIndex 4 and _rowCount min(4+1+10, 100) = 15.
            If offset > 0 Then
                StartIndex = offset - 1
                If StartIndex > result.Rows.Count - 1 Then
                    StartIndex = result.Rows.Count - 1
                End If
            End If
            _rowCount = DirectCast(IIf(StartIndex + 1 + rowLimit < result.Rows.Count, StartIndex + 1 + rowLimit, result.Rows.Count), Integer)
        Else
            _rowCount = result.Rows.Count
        End If

        If withStatistics AndAlso plan.Steps.LimitClause IsNot Nothing Then
            ' The limited row count is _rowCount - StartIndex - 1, which is 15 - 4 - 1 = 10 in the
            ' example above.
            statistics.Rows.Add(New Object() {StringLookup.GetString(-1842991643), plan.Steps.LimitClause.ToString().ToLower().Trim(), StringLookup.GetString(-1842997745), DBNull.Value, _rowCount - StartIndex - 1, result.Columns.Count, Now.Subtract(startTime).TotalMilliseconds, 0})
        End If

        ' In statistics mode the paging state is switched to the statistics table, starting before
        ' its first row and covering all of its rows.
        If withStatistics Then
            _columnCount = statistics.Columns.Count
            StartIndex = -1
            _rowCount = statistics.Rows.Count
            Return statistics
        End If

        Return result
    End Function

    ''' <summary>
    ''' Each call opens a nested CamlBuilder for one statement. Using disposes it after FillTable
    ''' has copied everything out of it.
    ''' </summary>
    Private Shared Function FetchTable(ByVal tableName As String, ByVal statement As String, ByVal sharePointConnection As SharePointConnection2, ByVal parameters As SharePointParameterCollection, ByVal readerBehavior As CommandBehavior) As DataTable
        Using dataReader As New CamlBuilder(statement, sharePointConnection, parameters, False, readerBehavior)
            Return FillTable(tableName, dataReader, False)
        End Using
    End Function

    ''' <summary>
    ''' Runs the reader's command and maps three WCF failures to SharepointConnectorException with
    ''' resource messages. The connect-failure and timeout messages include the endpoint address;
    ''' other exceptions pass through unchanged.
    ''' </summary>
    Private Shared Function FillTable(ByVal tableName As String, ByVal dataReader As CamlBuilder, ByVal metadata As Boolean) As DataTable
        Try
            dataReader.ExecuteCommand(metadata)
        Catch ex As EndpointNotFoundException
            Throw SharepointConnectorException.FromException(String.Format(My.Resources.ErrMsgCannotConnect, dataReader._context.GetServiceEndpoint().Address.Uri), ex)
        Catch ex As MessageSecurityException
            Throw SharepointConnectorException.FromException(My.Resources.ErrMsgCannotAuthenticate, ex)
        Catch ex As TimeoutException
            Throw SharepointConnectorException.FromException(String.Format(My.Resources.ErrMsgTimeout, dataReader._context.GetServiceEndpoint().Address.Uri), ex)
        End Try


        Dim toReturn As DataTable
        toReturn = New DataTable(tableName)

        'add columns
        For i As Integer = 0 To dataReader.ColumnCount - 1
            ' Columns take their names and types from the reader in ordinal order, so each row
            ' array below lines up with them.
            toReturn.Columns.Add(dataReader.ColumnName(i, False), dataReader.ColumnType(i))
        Next

        'add rows
        While (dataReader.MoveNext())

            Dim rowData As Object()
            ' Each row gets a fresh array sized to the reader's column count, filled by ordinal.
            ReDim rowData(dataReader.ColumnCount - 1)
            For i As Integer = 0 To dataReader.ColumnCount - 1
                rowData(i) = dataReader.CellValue(i)
            Next

            toReturn.Rows.Add(rowData)
        End While

        Return toReturn
    End Function

    Private Shared Function FetchTableDetailed(ByVal tableName As String, ByVal statement As String, ByVal sharePointConnection As SharePointConnection2, ByVal parameters As SharePointParameterCollection, ByVal readerBehavior As CommandBehavior) As DataTable
        Using dataReader As New CamlBuilder(statement, sharePointConnection, parameters, False, readerBehavior)
            ' Same as FetchTable, but the command runs with metadata.
            Return FillTable(tableName, dataReader, True)
        End Using
    End Function

    ''' <summary>
    ''' Recursive walk of the request tree. FROM and join nodes visit their left side as a source
    ''' and their right side as not a source, and AS passes its alias text to its left side. Table
    ''' nodes are added only as sources, and every other node recurses with isSource unchanged and
    ''' the alias dropped.
    ''' </summary>
    Private Sub CollectTableReferences(ByVal node As CommandRequest, ByVal tables As List(Of DocumentInfo), ByVal isSource As Boolean, ByVal aliasName As String)
        Dim scope As New AliasScope()
        scope.CurrentAlias = aliasName
        If node IsNot Nothing Then
            Select Case node.Kind
                Case SqlTokenKind.FROM, SqlTokenKind.INNER_JOIN, SqlTokenKind.LEFT_JOIN
                    CollectTableReferences(node.Left, tables, True, Nothing)
                    CollectTableReferences(node.Right, tables, False, Nothing)
                Case SqlTokenKind.[AS]
                    CollectTableReferences(node.Left, tables, isSource, node.Right.Text)
                Case SqlTokenKind.EXPRESSION_TABLE, SqlTokenKind.DELIMITER_TABLE
                    If isSource Then
                        Dim state As New AliasScope.AliasState()
                        state.Scope = scope
                        state.TableName = Nothing
                        Dim viewName As String = Nothing
                        ' ResolveTableName fills state.TableName and viewName from the table node.
                        ResolveTableName(node, state.TableName, viewName, Nothing)
                        ' One specific name is stored in a fixed casing, and every other name is
                        ' lowercased, so references that differ only in case collapse into one
                        ' entry.
                        If String.Compare(state.TableName, StringLookup.GetString(-1842992495), True) = 0 Then
                            state.TableName = StringLookup.GetString(-1842992495)
                        Else
                            state.TableName = state.TableName.ToLower()
                        End If
                        ' A table that IsSameTable already finds in the list is not added again,
                        ' so the alias and view of its first reference are kept.
                        If tables.Where(AddressOf state.IsSameTable).Count() = 0 Then
                            tables.Add(New DocumentInfo(state.TableName, viewName, scope.CurrentAlias))
                        End If
                    End If
                Case Else
                    CollectTableReferences(node.Left, tables, isSource, Nothing)
                    CollectTableReferences(node.Right, tables, isSource, Nothing)
            End Select
        End If
    End Sub

#End Region 'Internal Methods

End Class
