Imports System.Globalization

Partial Friend NotInheritable Class CommandRequest

    ''' <summary>
    ''' Splits a SELECT (or the SELECT an EXPLAIN wraps) into one fetch step per list, in FROM
    ''' order; a joined list's step carries its join. Fields receives the output fields in
    ''' select-list order, then every other column and function the clauses read. WHERE, GROUP BY,
    ''' HAVING, ORDER BY and LIMIT are kept on the returned list, to be applied in memory.
    ''' </summary>
    Friend Shared Function BuildPlan(ByVal request As CommandRequest, ByVal tables As List(Of DocumentInfo), ByVal entities As List(Of EntityRef), ByVal fields As List(Of ItemIdentity), ByVal rowLimit As Integer) As SqlNodeList
        Dim plan As New SqlNodeList()
        Dim statement As CommandRequest = request
        If statement.Kind = SqlTokenKind.EXPLAIN Then statement = statement.Left

        Dim clause As CommandRequest = statement.Right
        While clause IsNot Nothing
            Select Case clause.Kind
                Case SqlTokenKind.FROM
                    PlanSteps(clause.Left, Nothing, plan, rowLimit)
                Case SqlTokenKind.WHERE
                    plan.WhereClause = clause
                Case SqlTokenKind.GROUP_BY
                    plan.GroupByClause = clause.Left
                Case SqlTokenKind.HAVING
                    plan.HavingClause = clause
                Case SqlTokenKind.ORDER_BY
                    plan.OrderByClause = clause
                Case SqlTokenKind.LIMIT
                    plan.LimitClause = clause
            End Select
            clause = clause.Right
        End While

        PlanOutputs(statement.Left, entities, fields)
        For Each fetch As SqlClause In plan
            If fetch.JoinCondition IsNot Nothing Then PlanFields(fetch.JoinCondition.Right, entities, fields)
        Next
        For Each condition As CommandRequest In New CommandRequest() {plan.WhereClause, plan.HavingClause, plan.OrderByClause}
            If condition IsNot Nothing Then PlanFields(condition.Left, entities, fields)
        Next
        PlanFields(plan.GroupByClause, entities, fields)

        ' Each column is fetched by the step of its list.
        For Each field As ItemIdentity In fields.Where(Function(f) f.Kind = SqlTokenKind.EXPRESSION_FIELD)
            Dim table As String = field.Table
            Dim owner As SqlClause = plan.FirstOrDefault(Function(s) String.Compare(s.TableName, table, True, CultureInfo.InvariantCulture) = 0)
            If owner IsNot Nothing Then owner.Fields.Add(field)
        Next
        Return plan
    End Function

    ''' <summary>
    ''' Adds a step for each list of a FROM source; a join node gives its list's step the join.
    ''' </summary>
    Private Shared Sub PlanSteps(ByVal source As CommandRequest, ByVal join As CommandRequest, ByVal plan As SqlNodeList, ByVal rowLimit As Integer)
        If source Is Nothing Then Return
        Select Case source.Kind
            Case SqlTokenKind.INNER_JOIN, SqlTokenKind.LEFT_JOIN
                PlanSteps(source.Left, source, plan, rowLimit)
            Case SqlTokenKind.AS, SqlTokenKind.EXPRESSION_TABLE, SqlTokenKind.DELIMITER_TABLE
                Dim table As CommandRequest = If(source.Kind = SqlTokenKind.AS, source.Left, source)
                Dim fetch As New SqlClause()
                fetch.Source = table.ToString()
                If source.Kind = SqlTokenKind.AS Then
                    fetch.TableName = source.Right.Text
                ElseIf table.Kind = SqlTokenKind.DELIMITER_TABLE Then
                    fetch.TableName = table.Left.Text.ToLower()
                Else
                    fetch.TableName = table.Text.ToLower()
                End If
                fetch.JoinCondition = join
                fetch.RowLimit = rowLimit
                plan.Add(fetch)
            Case Else
                PlanSteps(source.Left, Nothing, plan, rowLimit)
                PlanSteps(source.Right, Nothing, plan, rowLimit)
        End Select
    End Sub

    ''' <summary>
    ''' Marks the fields of the select list as output: "*" gives the visible columns of every list.
    ''' A column keeps its internal name, and an aliased item takes the alias.
    ''' </summary>
    Private Shared Sub PlanOutputs(ByVal item As CommandRequest, ByVal entities As List(Of EntityRef), ByVal fields As List(Of ItemIdentity))
        If item Is Nothing Then Return
        Select Case item.Kind
            Case SqlTokenKind.DELIMITER_COMMA
                PlanOutputs(item.Left, entities, fields)
                PlanOutputs(item.Right, entities, fields)
            Case SqlTokenKind.EXPRESSION_ASTERISK
                For Each entity As EntityRef In entities.Where(Function(e) e.Visible)
                    Dim field As ItemIdentity = PlanColumn(entity, fields)
                    field.IsOutput = True
                    field.OutputName = field.Name
                Next
            Case Else
                Dim field As ItemIdentity = PlanField(If(item.Kind = SqlTokenKind.AS, item.Left, item), entities, fields)
                If field Is Nothing Then Return
                field.IsOutput = True
                If item.Kind = SqlTokenKind.AS Then
                    field.OutputName = item.Right.Text
                ElseIf field.Kind = SqlTokenKind.EXPRESSION_FIELD Then
                    field.OutputName = field.Name
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Adds the fields an expression reads.
    ''' </summary>
    Private Shared Sub PlanFields(ByVal node As CommandRequest, ByVal entities As List(Of EntityRef), ByVal fields As List(Of ItemIdentity))
        If node Is Nothing Then Return
        Select Case node.Kind
            Case SqlTokenKind.EXPRESSION_FIELD, SqlTokenKind.EXPRESSION_FIELD_DELIMITER, SqlTokenKind.EXPRESSION_FUNCTION, SqlTokenKind.EXPRESSION_CLIENT_FUNCTION
                PlanField(node, entities, fields)
            Case SqlTokenKind.AS
                PlanFields(node.Left, entities, fields)
            Case Else
                PlanFields(node.Left, entities, fields)
                PlanFields(node.Right, entities, fields)
        End Select
    End Sub

    ''' <summary>
    ''' The field of a column or function node, added once. A name that is no column of the lists
    ''' may be an output alias; a name that is neither gives Nothing, and the clause that reads it
    ''' reports it.
    ''' </summary>
    Private Shared Function PlanField(ByVal node As CommandRequest, ByVal entities As List(Of EntityRef), ByVal fields As List(Of ItemIdentity)) As ItemIdentity
        Select Case node.Kind
            Case SqlTokenKind.EXPRESSION_FIELD
                Dim name As String = node.Text
                Dim entity As EntityRef = entities.FirstOrDefault(Function(e) ItemIdentity.SameText(name, e.InternalName) OrElse ItemIdentity.SameText(name, e.DisplayName))
                If entity IsNot Nothing Then Return PlanColumn(entity, fields)
                Return fields.FirstOrDefault(Function(f) ItemIdentity.SameText(name, f.OutputName))
            Case SqlTokenKind.EXPRESSION_FIELD_DELIMITER
                Dim table As String = node.Left.Text
                Dim name As String = node.Right.Text
                Dim entity As EntityRef = entities.FirstOrDefault(Function(e) (ItemIdentity.SameText(table, e.Qualifier()) OrElse ItemIdentity.SameText(table, e.Table)) AndAlso (ItemIdentity.SameText(name, e.InternalName) OrElse ItemIdentity.SameText(name, e.DisplayName)))
                If entity IsNot Nothing Then Return PlanColumn(entity, fields)
                Return Nothing
            Case SqlTokenKind.EXPRESSION_FUNCTION, SqlTokenKind.EXPRESSION_CLIENT_FUNCTION
                Dim text As String = node.ToString()
                Dim existing As ItemIdentity = fields.FirstOrDefault(Function(f) f.Kind <> SqlTokenKind.EXPRESSION_FIELD AndAlso f.SourceText = text)
                If existing IsNot Nothing Then Return existing
                ' Arguments first, so an aggregate's column exists before a function over it.
                PlanFields(node.Left, entities, fields)
                Dim field As New ItemIdentity()
                field.Kind = node.Kind
                field.Source = node
                field.SourceText = text
                field.Column = text
                field.UsesAggregate = node.Kind = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION AndAlso PlanHasAggregate(node.Left)
                fields.Add(field)
                Return field
            Case Else
                PlanFields(node, entities, fields)
                Return Nothing
        End Select
    End Function

    Private Shared Function PlanColumn(ByVal entity As EntityRef, ByVal fields As List(Of ItemIdentity)) As ItemIdentity
        Dim existing As ItemIdentity = fields.FirstOrDefault(Function(f) f.Kind = SqlTokenKind.EXPRESSION_FIELD AndAlso ItemIdentity.SameText(f.Table, entity.Qualifier()) AndAlso ItemIdentity.SameText(f.Name, entity.InternalName))
        If existing IsNot Nothing Then Return existing
        Dim field As New ItemIdentity()
        field.Kind = SqlTokenKind.EXPRESSION_FIELD
        field.Table = entity.Qualifier()
        field.Name = entity.InternalName
        field.DisplayName = entity.DisplayName
        ' Columns are fetched under short generated names, unique across the joined lists.
        field.Column = "c" & fields.Count.ToString(CultureInfo.InvariantCulture)
        fields.Add(field)
        Return field
    End Function

    Private Shared Function PlanHasAggregate(ByVal node As CommandRequest) As Boolean
        If node Is Nothing Then Return False
        Return node.Kind = SqlTokenKind.EXPRESSION_FUNCTION OrElse PlanHasAggregate(node.Left) OrElse PlanHasAggregate(node.Right)
    End Function

End Class
