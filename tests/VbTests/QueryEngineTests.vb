Imports Renlavex.SharePointConnector
Imports Xunit

''' <summary>
''' The in-memory half of a planned SELECT: BuildPlan's fields, then SqlDataProcessor and
''' RowExpressionEvaluator over the rows the steps would fetch.
''' </summary>
Public Class QueryEngineTests

    ''' <summary>
    ''' The order here is the order of values in Fetch's row arrays. Fetch finds each planned
    ''' field's position by InternalName.
    ''' </summary>
    Private Shared ReadOnly Orders As New List(Of EntityRef) From {
        New EntityRef("orders", "Category", "Category", True),
        New EntityRef("orders", "Amount", "Amount", True),
        New EntityRef("orders", "Title", "Title", True),
        New EntityRef("orders", "Note", "Note", False)}

    ''' <summary>
    ''' Plans the statement over the orders list and fills the step's table, in the step's column
    ''' names, with rows of Category, Amount, Title and Note.
    ''' </summary>
    Private Shared Function Fetch(ByVal sql As String, ByVal fields As List(Of ItemIdentity), ByRef plan As SqlNodeList, ByVal ParamArray rows As Object()()) As DataTable
        ' BuildPlan fills the caller's fields list, which the tests then filter by Kind and search
        ' with Column.
        plan = CommandRequest.BuildPlan(CommandRequest.Parse(sql), New List(Of DocumentInfo), Orders, fields, 10000)
        Dim table As New DataTable("orders")
        For Each field As ItemIdentity In plan(0).Fields
            ' Amount is the only Integer column; the rest are String.
            table.Columns.Add(field.ResolveName(), If(field.Name = "Amount", GetType(Integer), GetType(String)))
        Next
        For Each values As Object() In rows
            ' Each row's values are reordered to the step's field order. For a step fetching
            ' Amount then Title, a row {"A", 2, "t", "n"} is added as {2, "t"}.
            table.Rows.Add(plan(0).Fields.Select(Function(f) values(Orders.FindIndex(Function(e) e.InternalName = f.Name))).ToArray())
        Next
        Return table
    End Function

    Private Shared Function Column(ByVal table As DataTable, ByVal fields As List(Of ItemIdentity), ByVal name As String) As Object()
        ' A field is found by its name or its SQL text, and is read through ResolveName, the same
        ' column name that Fetch and the processor use.
        Dim field As ItemIdentity = fields.First(Function(f) f.MatchesName(name) OrElse f.SourceText = name)
        Return table.Rows.Cast(Of DataRow)().Select(Function(row) row(field.ResolveName())).ToArray()
    End Function

    <Fact>
    Public Sub GroupRowsAggregatesEachGroup()
        Dim fields As New List(Of ItemIdentity)
        Dim plan As SqlNodeList = Nothing
        Dim table As DataTable = Fetch("SELECT Category, COUNT(Note) AS n, MAX(Amount), MIN(Amount), SUM(Amount), COUNT(*), STRING_AGG(Title, '/') FROM Orders GROUP BY Category",
            fields, plan,
            New Object() {"B", 5, "y", "m"},
            New Object() {"A", 10, "x", "n"},
            New Object() {"A", 30, DBNull.Value, DBNull.Value},
            New Object() {"A", 20, "z", DBNull.Value})
        Dim processor As New SqlDataProcessor(fields, Nothing)

        ' Only EXPRESSION_FUNCTION fields are aggregated, and the plan's GROUP BY clause sets the
        ' keys.
        Dim grouped As DataTable = processor.GroupRows(table, fields.Where(Function(f) f.Kind = SqlTokenKind.EXPRESSION_FUNCTION).ToList(), plan.GroupByClause)

        ' Groups come out in first-seen order, B then A. COUNT(Note) counts non-null values: A has
        ' "n" and two nulls, which gives 1.
        Assert.Equal(New Object() {"B", "A"}, Column(grouped, fields, "Category"))
        Assert.Equal(New Object() {1, 1}, Column(grouped, fields, "n"))
        ' MAX and SUM come back as Double (30.0 and 10+30+20=60.0), while MIN keeps the Integer
        ' type.
        Assert.Equal(New Object() {5.0, 30.0}, Column(grouped, fields, "MAX(Amount)"))
        Assert.Equal(New Object() {5, 10}, Column(grouped, fields, "MIN(Amount)"))
        Assert.Equal(New Object() {5.0, 60.0}, Column(grouped, fields, "SUM(Amount)"))
        ' COUNT(*) is looked up as COUNT_ALL(*) and counts every row, nulls included: A has 3.
        Assert.Equal(New Object() {1, 3}, Column(grouped, fields, "COUNT_ALL(*)"))
        ' STRING_AGG skips A's null Title and joins "x" and "z" as "x/z".
        Assert.Equal(New Object() {"y", "x/z"}, Column(grouped, fields, "STRING_AGG(Title, '/')"))
    End Sub

    <Fact>
    Public Sub ProjectColumnsComputesClientFunctionsPerRow()
        Dim fields As New List(Of ItemIdentity)
        Dim plan As SqlNodeList = Nothing
        Dim table As DataTable = Fetch("SELECT LTRIM(Title), RTRIM(Title), COALESCE(Note, Title), UPPER(LEFT(Title, 3)), ROUND(Amount) FROM Orders",
            fields, plan,
            New Object() {"A", 2, "  ab  ", DBNull.Value},
            New Object() {"A", 3, "cdef", "n"})

        ' Only EXPRESSION_CLIENT_FUNCTION fields are computed, once for each fetched row.
        Dim result As DataTable = New SqlDataProcessor(fields, Nothing).ProjectColumns(table, fields.Where(Function(f) f.Kind = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION).ToList())

        Assert.Equal(New Object() {"ab  ", "cdef"}, Column(result, fields, "LTRIM(Title)"))
        Assert.Equal(New Object() {"  ab", "cdef"}, Column(result, fields, "RTRIM(Title)"))
        Assert.Equal(New Object() {"  ab  ", "n"}, Column(result, fields, "COALESCE(Note, Title)"))
        ' LEFT takes "  a" from "  ab  ", and UPPER makes it "  A". The second row gives "CDE".
        Assert.Equal(New Object() {"  A", "CDE"}, Column(result, fields, "UPPER(LEFT(Title, 3))"))
        ' ROUND returns Double even for Integer input.
        Assert.Equal(New Object() {2.0, 3.0}, Column(result, fields, "ROUND(Amount)"))
    End Sub

    ''' <summary>
    ''' Each row gives a query that is valid SQL but a bad function: LEFT with one argument, CAST to
    ''' 'xml', and UPPER on a column the list lacks. Each must fail as a QueryException during
    ''' projection.
    ''' </summary>
    <Theory>
    <InlineData("SELECT LEFT(Title) FROM Orders")>
    <InlineData("SELECT CAST(Title, 'xml') FROM Orders")>
    <InlineData("SELECT UPPER(Missing) FROM Orders")>
    Public Sub BadFunctionsFailAsQueryErrors(ByVal sql As String)
        Dim fields As New List(Of ItemIdentity)
        Dim plan As SqlNodeList = Nothing
        Dim table As DataTable = Fetch(sql, fields, plan, New Object() {"A", 1, "t", "n"})

        Assert.Throws(Of QueryException)(Function() New SqlDataProcessor(fields, Nothing).ProjectColumns(table, fields.Where(Function(f) f.Kind = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION).ToList()))
    End Sub

    <Fact>
    Public Sub SortTableOrdersByColumnNamesWithNullsFirst()
        Dim table As New DataTable()
        table.Columns.Add("Name", GetType(String))
        table.Columns.Add("Rank", GetType(Integer))
        table.Rows.Add("b", 1)
        table.Rows.Add("a", 1)
        table.Rows.Add("c", DBNull.Value)
        table.Rows.Add("d", 2)
        ' .Right.Right reaches the ORDER BY list in the parsed tree.
        Dim orderBy As CommandRequest = CommandRequest.Parse("SELECT * FROM t ORDER BY Rank, Name DESC").Right.Right

        Dim sorted As DataTable = SqlDataProcessor.SortTable(table, orderBy)

        ' Rank sorts ascending with the null first, and ties sort by Name descending. That gives c
        ' (null), then b and a (rank 1), then d (rank 2).
        Assert.Equal({"c", "b", "a", "d"}, sorted.Rows.Cast(Of DataRow)().Select(Function(row) CStr(row("Name"))))
        ' The input table keeps its order, so SortTable returns a new table.
        Assert.Equal({"b", "a", "c", "d"}, table.Rows.Cast(Of DataRow)().Select(Function(row) CStr(row("Name"))))
    End Sub

    <Fact>
    Public Sub CopyRowsAppendsByPositionAndRejectsOtherShapes()
        Dim source As New DataTable()
        source.Columns.Add("x", GetType(String))
        source.Rows.Add("1")
        Dim target As New DataTable()
        target.Columns.Add("y", GetType(Integer))
        target.Rows.Add(5)

        ' Rows are matched by column position, not name. The String "1" becomes the Integer 1 in
        ' column y.
        SqlDataProcessor.CopyRows(source, target)
        Assert.Equal({5, 1}, target.Rows.Cast(Of DataRow)().Select(Function(row) CInt(row("y"))))

        source.Rows.Add("one")
        ' "one" cannot become an Integer. After that, a target with two columns no longer matches
        ' the one-column source, which is also rejected.
        Assert.Throws(Of QueryException)(Sub() SqlDataProcessor.CopyRows(source, target))
        target.Columns.Add("z", GetType(Integer))
        Assert.Throws(Of QueryException)(Sub() SqlDataProcessor.CopyRows(source, target))
    End Sub

    <Fact>
    Public Sub ValuesAndRowComparisonsOfTheEngine()
        ' This path reaches the value list of the IN clause.
        Dim values As CommandRequest = CommandRequest.Parse("SELECT * FROM t WHERE a IN (42, 4.5, 'x', 3000000000)").Right.Right.Left.Right
        Dim rows As New DataTable()
        rows.Columns.Add("a", GetType(String))
        rows.Columns.Add("b", GetType(Integer))
        rows.Rows.Add("Ab", 1)
        rows.Rows.Add("aB", 1)
        rows.Rows.Add("ab", 2)

        ' 42 stays Integer and 4.5 becomes Double. 3000000000 exceeds the Int32 range and becomes
        ' Double.
        Assert.Equal(New Object() {42, 4.5, "x", 3000000000.0}, DirectCast(DataFunctions.EvaluateValue(values, Nothing), List(Of Object)).ToArray())
        ' "Ab",1 and "aB",1 count as one row, so strings are compared without case. "ab",2 differs
        ' in b, which leaves 2 distinct rows.
        Assert.Equal(2, rows.Rows.Cast(Of DataRow)().Distinct(Renlavex.SharePointConnector.DataRowComparer.Default).Count())
    End Sub

End Class
