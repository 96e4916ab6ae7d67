' Turns a parsed SQL statement tree of CommandRequest nodes into the parts a SharePoint query or
' list change needs: table and view names, selected columns with aliases and aggregates, the
' filter, the ordering, the limit, and the field values of INSERT, UPDATE and DELETE. Each clause
' walker follows a chain in which a clause node keeps its content in Left and the remaining
' clauses in Right, so recursing on Right moves to the next clause. The walkers return results
' through ByRef strings and caller-supplied dictionaries and lists; ResolveFieldName and
' FindEntryOrFail turn nodes into column names and value entries. Any token a walker does not
' expect raises a SharepointConnectorException.
Imports System.Text
Imports System.Xml
Imports Renlavex.SharePointConnector.Data

Partial Friend NotInheritable Class CamlBuilder
    Implements IDisposable

#Region " Fields "
    Private CommandText As String
    ''' <summary>
    ''' Set from the constructor's returnScalar argument.
    ''' </summary>
    Private UseRawQuery As Boolean = False
    Private _context As SharePointConnection2
    Private CurrentOperation As AttachmentAction
    Private _versionTable As DataTable
    Private ListTitle As String
    Private SelectResult As DataTable
    Private _parameters As SharePointParameterCollection
    Private ResultNodes As XmlNodeList
    Private Columns As New List(Of AttachmentEntry)
    Private _listId As String
    ''' <summary>
    ''' These start at -1, a value that no real count or index can take.
    ''' </summary>
    Private StartIndex As Integer = -1
    Private _rowCount As Integer = -1
    Private _columnCount As Integer = -1
    Private _changeCount As Integer = 0
    Private _lastInsertedId As Integer = 0
    Private Behavior As CommandBehavior = CommandBehavior.Default
    Private _isPrepared As Boolean = False
#End Region

    ''' <summary>
    ''' Private, so instances are created only from within the class itself. It stores its arguments
    ''' as they are and does no parsing.
    ''' </summary>
    Private Sub New(ByVal statement As String, ByVal connection As SharePointConnection2, ByVal parameters As SharePointParameterCollection, ByVal returnScalar As Boolean, ByVal queryBehavior As CommandBehavior)
        Me.CommandText = statement
        Me._context = connection
        Me._parameters = parameters
        Me.UseRawQuery = returnScalar
        Me.Behavior = queryBehavior
    End Sub

    'Paso 0: extraer FROM
    Private Sub WalkClauses(ByVal statement As CommandRequest, ByRef fromTableName As String, ByRef viewName As String)
        ' Depth-first search for table references. A delimited-field node returns without visiting
        ' its children, an AS node visits only its Left so the alias side is ignored, and any
        ' other node visits both children. Each table node found is passed to ResolveTableName
        ' with no clause name.
        If statement IsNot Nothing Then
            If statement.Type = SqlTokenKind.EXPRESSION_FIELD_DELIMITER Then
                Return
            End If
            If (statement.Type = SqlTokenKind.EXPRESSION_TABLE Or statement.Type = SqlTokenKind.DELIMITER_TABLE) Then
                ResolveTableName(statement, fromTableName, viewName, Nothing)
            ElseIf statement.Type = SqlTokenKind.[AS] Then
                WalkClauses(statement.Left, fromTableName, viewName)
            Else
                WalkClauses(statement.Left, fromTableName, viewName)
                WalkClauses(statement.Right, fromTableName, viewName)
            End If
        End If
    End Sub

    'Paso 1: obtener tablas
    Private Sub CollectSelectClauses(ByVal statement As CommandRequest, ByRef from As String, ByRef viewName As String, ByVal selectColumns As Dictionary(Of String, AttachmentEntry), ByRef where As StringBuilder, ByRef orderby As String, ByRef limit As Integer)
        ' Walks the clause chain of a SELECT. Each case consumes its clause from Left and
        ' continues on Right. A null node ends the walk, so any clause may be absent. Clauses must
        ' appear in the chain the parser builds; a token not listed here throws.
        If statement IsNot Nothing Then
            Select Case statement.Type
                Case SqlTokenKind.SELECT
                    'Backup select columns
                    CollectAssignment(statement.Left, selectColumns)
                    CollectSelectClauses(statement.Right, from, viewName, selectColumns, where, orderby, limit)
                Case SqlTokenKind.FROM
                    'Backup from table
                    ResolveTableName(statement.Left, from, viewName, StringLookup.GetString(-1842997734))
                    CollectSelectClauses(statement.Right, from, viewName, selectColumns, where, orderby, limit)
                Case SqlTokenKind.WHERE
                    'Backup filtering expression
                    AppendCondition(statement.Left, where, Nothing, selectColumns, False)
                    CollectSelectClauses(statement.Right, from, viewName, selectColumns, where, orderby, limit)
                Case SqlTokenKind.ORDER_BY
                    'Backup ordering columns
                    BuildOrderByText(statement.Left, orderby, selectColumns)
                    CollectSelectClauses(statement.Right, from, viewName, selectColumns, where, orderby, limit)
                Case SqlTokenKind.LIMIT
                    'Backup limit
                    If statement.Left.Type = SqlTokenKind.EXPRESSION_NUMERIC Then
                        limit = Integer.Parse(statement.Left.Value)
                    Else
                        Throw SharepointConnectorException.InvalidToken(statement.Left.Type, "LIMIT")
                    End If
                Case Else
                    Throw SharepointConnectorException.InvalidToken(statement.Type)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Fills selectColumns for a select list. Comma nodes split the list, and * adds no entry.
    ''' Every other node becomes one AttachmentEntry of column, alias and typeName, keyed by its
    ''' alias when one is given and otherwise by its resolved column name.
    ''' </summary>
    Private Sub CollectAssignment(ByVal statement As CommandRequest, ByVal selectColumns As Dictionary(Of String, AttachmentEntry))
        Dim typeName As String
        Dim column As String
        Dim key As String
        If statement IsNot Nothing Then
            Select Case statement.Type
                Case SqlTokenKind.DELIMITER_COMMA
                    CollectAssignment(statement.Left, selectColumns)
                    CollectAssignment(statement.Right, selectColumns)
                Case SqlTokenKind.EXPRESSION_ASTERISK
                    'Do nothing
                Case Else
                    ' An AS node wraps the real column in its Left; the alias is still read from
                    ' the whole AS node.
                    Dim realColumn As CommandRequest
                    If statement.Type = SqlTokenKind.[AS] Then
                        realColumn = statement.Left
                    Else
                        realColumn = statement
                    End If
                    key = Nothing
                    column = Nothing
                    Dim [alias] As String = GetAliasName(statement, StringLookup.GetString(-1842997757))
                    typeName = Nothing
                    If realColumn.Type = SqlTokenKind.EXPRESSION_FUNCTION Then
                        'Bug 2969 An aggregate function in select clause is not recognized when an alias is specified
                        ' Función agregada como columna
                        Select Case realColumn.Value.ToUpper
                            Case "COUNT"
                                ' The argument must be either a single plain field or a delimited
                                ' field whose node has three children; anything else, including
                                ' COUNT(*), is rejected.
                                If ((realColumn.ChildCount = 1 AndAlso realColumn.Left.Type = SqlTokenKind.EXPRESSION_FIELD) OrElse (realColumn.ChildCount = 3 AndAlso realColumn.Left.Type = SqlTokenKind.EXPRESSION_FIELD_DELIMITER)) Then
                                    Dim originColumnType As String = Nothing
                                    column = ResolveFieldName(realColumn.Left, Nothing, StringLookup.GetString(-1842997757), Nothing, originColumnType)
                                    typeName = "COUNT"
                                    ' COUNT is accepted only when the argument's column type
                                    ' equals one fixed type name; typeName stays "COUNT".
                                    If originColumnType <> StringLookup.GetString(-1842997532) Then
                                        Throw SharepointConnectorException.InvalidStatement(String.Format(StringLookup.GetString(-1842997547), originColumnType, "COUNT"))
                                    End If
                                Else
                                    Throw SharepointConnectorException.InvalidStatement(String.Format(StringLookup.GetString(-1842997614), "COUNT"))
                                End If
                            Case "MIN", "MAX"
                                If ((realColumn.ChildCount = 1 AndAlso realColumn.Left.Type = SqlTokenKind.EXPRESSION_FIELD) OrElse (realColumn.ChildCount = 3 AndAlso realColumn.Left.Type = SqlTokenKind.EXPRESSION_FIELD_DELIMITER)) Then
                                    Dim originColumnType As String = Nothing
                                    column = ResolveFieldName(realColumn.Left, Nothing, StringLookup.GetString(-1842997757), Nothing, originColumnType)
                                    ' For example, MAX over a column of a permitted type gives
                                    ' typeName = "MAX" + separator + that type, so the result type
                                    ' travels with the aggregate.
                                    typeName = realColumn.Value.ToUpper & StringLookup.GetString(-1842997452) & originColumnType
                                    Select Case originColumnType
                                        ' Only these four column types pass; the empty branch
                                        ' accepts them, and every other type throws.
                                        Case StringLookup.GetString(-1842996029), StringLookup.GetString(-1842997460), StringLookup.GetString(-1842995843), StringLookup.GetString(-1842997469)
                                        Case Else
                                            Throw SharepointConnectorException.InvalidStatement(String.Format(StringLookup.GetString(-1842997547), originColumnType, realColumn.Value.ToUpper))
                                    End Select
                                Else
                                    Throw SharepointConnectorException.InvalidStatement(String.Format(StringLookup.GetString(-1842997614), realColumn.Value.ToUpper))
                                End If
                            Case Else
                                Throw SharepointConnectorException.InvalidStatement(String.Format(StringLookup.GetString(-1842997491), realColumn.Value.ToUpper))
                        End Select
                        ' Aggregates have no column key of their own, so an aggregate without an
                        ' alias is keyed by the node's text form.
                        If String.IsNullOrEmpty([alias]) Then
                            [alias] = realColumn.ToString()
                        End If
                    Else
                        'Normal field
                        column = ResolveFieldName(realColumn, Nothing, StringLookup.GetString(-1842997757), Nothing, typeName)
                        key = column
                    End If

                    ' An alias always wins over the column name as the key. Two selections with
                    ' the same key, such as a column listed twice, throw instead of overwriting.
                    If Not String.IsNullOrEmpty([alias]) Then
                        key = [alias]
                    End If
                    If Not selectColumns.ContainsKey(key) Then
                        selectColumns.Add(key, New AttachmentEntry(column, [alias], typeName))
                    Else
                        Throw SharepointConnectorException.InvalidStatement(String.Format(StringLookup.GetString(-1842997277), key))
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Appends one FieldRef element per ORDER BY item to orderBy in the order written, resolving
    ''' names with the select list available. A plain item and an ASC item produce the same text,
    ''' and DESC uses a different opening.
    ''' </summary>
    Private Sub BuildOrderByText(ByVal statement As CommandRequest, ByRef orderBy As String, ByVal selectColumns As Dictionary(Of String, AttachmentEntry))
        If statement IsNot Nothing Then
            Select Case statement.Type
                Case SqlTokenKind.DELIMITER_COMMA
                    BuildOrderByText(statement.Left, orderBy, selectColumns)
                    BuildOrderByText(statement.Right, orderBy, selectColumns)
                Case SqlTokenKind.ORDER_BY_EXPRESSION
                    orderBy &= "<FieldRef Name=""" & ResolveFieldName(statement.Left, Nothing, StringLookup.GetString(-1842998151), selectColumns, Nothing) & StringLookup.GetString(-1842998162)
                Case SqlTokenKind.ORDER_BY_EXPRESSION_ASC
                    orderBy &= "<FieldRef Name=""" & ResolveFieldName(statement.Left, Nothing, StringLookup.GetString(-1842998151), selectColumns, Nothing) & StringLookup.GetString(-1842998162)
                Case SqlTokenKind.ORDER_BY_EXPRESSION_DESC
                    orderBy &= StringLookup.GetString(-1842998182) & ResolveFieldName(statement.Left, Nothing, StringLookup.GetString(-1842998151), selectColumns, Nothing) & StringLookup.GetString(-1842998162)
                Case Else
                    Throw SharepointConnectorException.InvalidToken(statement.Type, StringLookup.GetString(-1842998151))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Walks the clause chain of INSERT, UPDATE or DELETE. The WHERE condition is stored as an
    ''' unevaluated node for a later step, and values receives one dictionary per SET clause or per
    ''' VALUES row.
    ''' </summary>
    Private Sub CollectDataChanges(ByVal statement As CommandRequest, ByRef from As String, ByRef viewName As String, ByVal values As List(Of Dictionary(Of String, FieldEntry)), ByRef where As CommandRequest)
        If statement IsNot Nothing Then
            Select Case statement.Type
                Case SqlTokenKind.INSERT
                    ResolveTableName(statement.Left, from, viewName, StringLookup.GetString(-1842998227))
                    CollectDataChanges(statement.Right, from, viewName, values, where)
                Case SqlTokenKind.UPDATE
                    ResolveTableName(statement.Left, from, viewName, StringLookup.GetString(-1842998241))
                    CollectDataChanges(statement.Right, from, viewName, values, where)
                Case SqlTokenKind.DELETE
                    ' DELETE holds its FROM chain in Left, so the walk continues there instead of
                    ' on Right.
                    CollectDataChanges(statement.Left, from, viewName, values, where)
                Case SqlTokenKind.FROM
                    ResolveTableName(statement.Left, from, viewName, StringLookup.GetString(-1842997734))
                    CollectDataChanges(statement.Right, from, viewName, values, where)
                Case SqlTokenKind.WHERE
                    where = statement.Left
                    CollectDataChanges(statement.Right, from, viewName, values, where)
                Case SqlTokenKind.SET
                    ' Each SET clause gets its own dictionary, so an UPDATE yields exactly one
                    ' entry in values per SET found.
                    Dim buffer As New Dictionary(Of String, FieldEntry)
                    CollectAssignment(statement.Left, buffer)
                    values.Add(buffer)
                    CollectDataChanges(statement.Right, from, viewName, values, where)
                Case SqlTokenKind.VALUES
                    ' VALUES ends the walk; its Left holds the column list and its Right the value
                    ' rows.
                    CollectValueRows(statement, values)
                Case Else
                    Throw SharepointConnectorException.InvalidToken(statement.Type)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Overload for SET assignments. Each column = value pair adds one entry keyed by the resolved
    ''' column name. Dictionary.Add throws if the same column is assigned twice.
    ''' </summary>
    Private Sub CollectAssignment(ByVal statement As CommandRequest, ByVal values As Dictionary(Of String, FieldEntry))
        Dim column As String

        If statement IsNot Nothing Then
            Select Case statement.Type
                Case SqlTokenKind.DELIMITER_COMMA
                    CollectAssignment(statement.Left, values)
                    CollectAssignment(statement.Right, values)
                Case SqlTokenKind.EQUAL
                    ' The right-hand node is passed along so that name resolution can see the
                    ' value being assigned.
                    column = ResolveFieldName(statement.Left, statement.Right, StringLookup.GetString(-1842998254), Nothing, Nothing)
                    ' A DEFAULT value adds no entry, so the column is left out of the change.
                    If (statement.Right.Type <> SqlTokenKind.EXPRESSION_DEFAULT) Then
                        'SQL Default values are INSERTed as a SharePoint empty string. Enables <SharePointMetadataTypes>.DateTime.Clear to work
                        values.Add(column, FindEntryOrFail(statement.Right, statement.Left, column, StringLookup.GetString(-1842998254)))
                    End If
                Case Else
                    Throw SharepointConnectorException.InvalidToken(statement.Type, StringLookup.GetString(-1842998254))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Expands INSERT ... VALUES into one dictionary per row. Every row is checked before any is
    ''' added, so a mismatch leaves values unchanged.
    ''' </summary>
    Private Sub CollectValueRows(ByVal statement As CommandRequest, ByVal values As List(Of Dictionary(Of String, FieldEntry)))
        Dim currentColumns As New List(Of CommandRequest)
        Dim counter As Integer
        Dim currentValues As New List(Of List(Of CommandRequest))
        CollectValueRows(statement.Left, currentColumns)
        CollectValueRows(statement.Right, currentValues)

        ' A statement with no columns or no value rows is rejected.
        If (currentColumns.Count = 0) Or (currentValues.Count = 0) Then
            Throw SharepointConnectorException.InvalidStatement(StringLookup.GetString(-1842998268))
        End If

        'Compruebo que todas las listas de valores tienen el mismo número de parámetros que columnas
        counter = 1
        ' counter is the 1-based row number used in the error. For example, with columns (A, B)
        ' and rows (1, 2) and (3), the second row fails with counter = 2.
        For Each item In currentValues
            If item.Count <> currentColumns.Count Then
                Throw SharepointConnectorException.InvalidStatement(String.Format(StringLookup.GetString(-1842998058), counter))
            End If
            counter += 1
        Next

        ' Column i of the list pairs with item i of every row. Column names are resolved again for
        ' each row.
        For Each item In currentValues
            Dim newvalue As New Dictionary(Of String, FieldEntry)
            Dim sharepointColumn As String
            'Add values
            For i = 0 To currentColumns.Count - 1
                sharepointColumn = ResolveFieldName(currentColumns.Item(i), Nothing, StringLookup.GetString(-1842998126), Nothing, Nothing)
                ' DEFAULT items are skipped, so a row may hold fewer entries than there are
                ' columns.
                If (item(i).Type <> SqlTokenKind.EXPRESSION_DEFAULT) Then
                    'SQL Default values are INSERTed as a SharePoint empty string. Enables <SharePointMetadataTypes>.DateTime.Clear to work
                    newvalue.Add(sharepointColumn, FindEntryOrFail(item.Item(i), Nothing, sharepointColumn, StringLookup.GetString(-1842998126)))
                End If
            Next

            values.Add(newvalue)
        Next
    End Sub

    ''' <summary>
    ''' Walks the SELECT, FROM and WHERE chain like CollectSelectClauses, but the filter is
    ''' collected as column/value equalities into values instead of being rendered as text. Any
    ''' other clause, such as ORDER BY or LIMIT, throws.
    ''' </summary>
    Private Sub CollectWhereClause(ByVal statement As CommandRequest, ByRef from As String, ByRef viewName As String, ByVal selectColumns As Dictionary(Of String, AttachmentEntry), ByVal values As Dictionary(Of String, FieldEntry))
        If (statement Is Nothing) Then
            Exit Sub
        End If
        Select Case statement.Type
            Case SqlTokenKind.SELECT
                CollectAssignment(statement.Left, selectColumns)
                CollectWhereClause(statement.Right, from, viewName, selectColumns, values)
            Case SqlTokenKind.FROM
                ResolveTableName(statement.Left, from, viewName, StringLookup.GetString(-1842997734))
                CollectWhereClause(statement.Right, from, viewName, selectColumns, values)
            Case SqlTokenKind.WHERE
                ' checking = False means an AND in this filter throws, so only a single equality
                ' is accepted here.
                CollectCondition(statement.Left, values, False)
                CollectWhereClause(statement.Right, from, viewName, selectColumns, values)
            Case Else
                Throw SharepointConnectorException.InvalidToken(statement.Type)
        End Select
    End Sub

    ''' <summary>
    ''' Gathers equality conditions into values. AND nodes are walked only when checking is True and
    ''' throw otherwise. A repeated column throws from Dictionary.Add, and any other operator
    ''' throws.
    ''' </summary>
    Private Sub CollectCondition(ByVal statement As CommandRequest, ByVal values As Dictionary(Of String, FieldEntry), ByVal checking As Boolean)
        Dim column As String
        If statement IsNot Nothing Then
            Select Case statement.Type
                Case SqlTokenKind.AND
                    If (checking = False) Then
                        Throw SharepointConnectorException.InvalidToken(statement.Type, StringLookup.GetString(-1842998143))
                    End If
                    CollectCondition(statement.Left, values, checking)
                    CollectCondition(statement.Right, values, checking)
                Case SqlTokenKind.EQUAL
                    column = ResolveFieldName(statement.Left, statement.Right, StringLookup.GetString(-1842998143), Nothing, Nothing)
                    values.Add(column, FindEntryOrFail(statement.Right, statement.Left, column, StringLookup.GetString(-1842998143)))
                Case Else
                    Throw SharepointConnectorException.InvalidToken(statement.Type, StringLookup.GetString(-1842998143))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the node is null or when a field/number = field/number equality was
    ''' resolved (and added when values is given). Returns True when the node is not such an
    ''' equality or could not be resolved.
    ''' </summary>
    Private Function TryAddEquality(ByVal statement As CommandRequest, ByVal values As Dictionary(Of String, FieldEntry)) As Boolean
        If statement IsNot Nothing Then
            ' Any operator other than = is reported through the True result rather than by an
            ' exception.
            If statement.Type <> SqlTokenKind.EQUAL Then
                Return True
            Else
                Try
                    ' Both sides must be a field, a delimited field or a number; a string literal
                    ' or an expression on either side gives True.
                    If Not IsValueNode(statement.Left) OrElse Not IsValueNode(statement.Right) Then
                        Return True
                    End If

                    Dim sharePointColumn As String = ResolveFieldName(statement.Left, statement.Right, StringLookup.GetString(-1842998143), Nothing, Nothing)
                    ' When values is Nothing, the column is still resolved, so the call acts as a
                    ' check only.
                    If values IsNot Nothing Then
                        values.Add(sharePointColumn, FindEntryOrFail(statement.Right, statement.Left, sharePointColumn, StringLookup.GetString(-1842998143)))
                    End If
                Catch exc As SharepointConnectorException
                    ' Only SharepointConnectorException is turned into True; the ArgumentException
                    ' from Dictionary.Add for a repeated column is not caught here.
                    Return True
                End Try
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' True only for a plain field, a delimited field or a numeric literal. The node must not be
    ''' null, because its Type is read directly.
    ''' </summary>
    Private Function IsValueNode(ByVal statement As CommandRequest) As Boolean
        Select Case statement.Type
            Case SqlTokenKind.EXPRESSION_FIELD, SqlTokenKind.EXPRESSION_FIELD_DELIMITER, SqlTokenKind.EXPRESSION_NUMERIC
                Return True
            Case Else
                Return False
        End Select
    End Function

End Class
