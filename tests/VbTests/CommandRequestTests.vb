Imports Renlavex.SharePointConnector
Imports Xunit

''' <summary>
''' Checks CommandRequest's parser by printing each parsed tree in a compact form and comparing it
''' with the expected text. Shape writes a node as its kind without the EXPRESSION_ prefix, adds
''' ":value" when the node has a value, and adds "(left,right)" only when the node has a child. Each
''' statement row is checked twice: once as parsed, and once after ToString and a second parse, so
''' ToString must write text that parses back to the same tree. The facts cover UNION splitting,
''' function nodes, fingerprints, GetTable and the error codes for bad input.
''' </summary>
Public Class CommandRequestTests

    ''' <summary>
    ''' The tree as kind:value(left,right), without the EXPRESSION_ prefix.
    ''' </summary>
    Private Shared Function Shape(ByVal node As CommandRequest) As String
        ' A missing child prints as nothing, so a node with only a left child reads "X(A,)", as in
        ' ORDER_BY_DESC(FIELD:PublishedDate,).
        If node Is Nothing Then Return ""
        Dim text As String = node.Type.ToString().Replace("EXPRESSION_", "") & If(node.Value Is Nothing, "", ":" & node.Value)
        ' Leaves get no parentheses, so a field prints as FIELD:Title rather than FIELD:Title(,).
        If node.Left Is Nothing AndAlso node.Right Is Nothing Then Return text
        Return text & "(" & Shape(node.Left) & "," & Shape(node.Right) & ")"
    End Function

    ''' <summary>
    ''' Comma lists nest to the right: "Title, ID" is DELIMITER_COMMA(FIELD:Title,FIELD:ID), and
    ''' three items put a second DELIMITER_COMMA in the right child.
    ''' </summary>
    <Theory>
    <InlineData("select Title, ID from Posts where CategoryWithLink = 'News' or CategoryWithLink = 'Events' order by PublishedDate desc limit 5",
        "SELECT(DELIMITER_COMMA(FIELD:Title,FIELD:ID),FROM(TABLE:Posts,WHERE(OR(EQUAL(FIELD:CategoryWithLink,VARCHAR:News),EQUAL(FIELD:CategoryWithLink,VARCHAR:Events))," &
        "ORDER_BY(ORDER_BY_DESC(FIELD:PublishedDate,),LIMIT(NUMERIC:5,)))))")>
    <InlineData("SELECT p.Title AS t, COUNT(*) FROM Posts AS p LEFT JOIN Cats c ON p.Cat = c.ID, Docs/Folder INNER JOIN x ON x.a <> 1 GROUP BY p.Title HAVING COUNT(*) > 1",
        "SELECT(DELIMITER_COMMA(AS(FIELD_DELIMITER(TABLE:p,FIELD:Title),FIELD:t),FUNCTION:COUNT_ALL(ASTERISK,)),FROM(DELIMITER_COMMA(AS(TABLE:Posts,TABLE:p)," &
        "DELIMITER_COMMA(LEFT_JOIN(AS(TABLE:Cats,TABLE:c),ON(EQUAL(FIELD_DELIMITER(TABLE:p,FIELD:Cat),FIELD_DELIMITER(TABLE:c,FIELD:ID)),)),DELIMITER_COMMA(TABLE:Docs/Folder," &
        "INNER_JOIN(TABLE:x,ON(NOT_EQUAL(FIELD_DELIMITER(TABLE:x,FIELD:a),NUMERIC:1),))))),GROUP_BY(FIELD_DELIMITER(TABLE:p,FIELD:Title),HAVING(HIGHER(FUNCTION:COUNT_ALL(ASTERISK,),NUMERIC:1),))))")>
    <InlineData("SELECT * FROM T WHERE NOT (a = 1 OR b IS NULL) AND c IS NOT NULL AND d LIKE 'x%' AND e NOT LIKE '%y' AND f NOT REGEXP '^z' AND (g IN (1, 2) OR h NOT CONTAINS ('u'))",
        "SELECT(ASTERISK,FROM(TABLE:T,WHERE(AND(AND(AND(AND(AND(NOT(OR(EQUAL(FIELD:a,NUMERIC:1),NULL(FIELD:b,)),),NOT_NULL(FIELD:c,)),LIKE(FIELD:d,VARCHAR:x%))," &
        "NOT_LIKE_ENDS_WITH(FIELD:e,VARCHAR:%y)),NOT_REGEXP(FIELD:f,VARCHAR:^z)),OR(IN(FIELD:g,DELIMITED_LIST(DELIMITER_COMMA(NUMERIC:1,NUMERIC:2),)),NOT_CONTAINS(FIELD:h,DELIMITED_LIST(VARCHAR:u,)))),)))")>
    <InlineData("EXPLAIN SELECT * FROM [Shared Documents].[All Items] WHERE [Order] = -1.5;",
        "EXPLAIN(SELECT(ASTERISK,FROM(DELIMITER_TABLE:Shared Documents.All Items(TABLE:Shared Documents,TABLE:All Items),WHERE(EQUAL(FIELD:Order,NUMERIC:-1.5),))),)")>
    <InlineData("INSERT INTO Posts (Title, Body) VALUES (@title, 'It''s')",
        "INSERT(TABLE:Posts,VALUES(DELIMITED_LIST(DELIMITER_COMMA(FIELD:Title,FIELD:Body),),DELIMITED_LIST(DELIMITER_COMMA(PARAMETER:@title,VARCHAR:It's),)))")>
    <InlineData("INSERT INTO Posts (Title) VALUES ('a'), (DEFAULT)",
        "INSERT(TABLE:Posts,VALUES(DELIMITED_LIST(FIELD:Title,),DELIMITED_LIST_MULTI(DELIMITER_COMMA(DELIMITED_LIST(VARCHAR:a,),DELIMITED_LIST(DEFAULT,)),)))")>
    <InlineData("UPDATE Posts SET Title = @title, Done = TRUE WHERE ID = 7",
        "UPDATE(TABLE:Posts,SET(DELIMITER_COMMA(EQUAL(FIELD:Title,PARAMETER:@title),EQUAL(FIELD:Done,BOOLEAN:TRUE)),WHERE(EQUAL(FIELD:ID,NUMERIC:7),)))")>
    <InlineData("DELETE FROM Posts WHERE ID = ?id", "DELETE(FROM(TABLE:Posts,WHERE(EQUAL(FIELD:ID,PARAMETER:?id),)),)")>
    <InlineData("show tables", "SHOW_TABLES")>
    <InlineData("SHOW DATABASES", "SHOW_DATABASES")>
    <InlineData("SHOW ALL DATABASES", "SHOW_ALL_DATABASES")>
    <InlineData("SHOW FIELDS FROM Tasks.AllItems", "SHOW_FIELDS(DELIMITER_TABLE:Tasks.AllItems(TABLE:Tasks,TABLE:AllItems),)")>
    <InlineData("SHOW VIEWS FROM Tasks", "SHOW_VIEWS(TABLE:Tasks,)")>
    <InlineData("SHOW CONTENT TYPES FROM Tasks", "SHOW_CONTENT_TYPES(TABLE:Tasks,)")>
    <InlineData("USE 'http://server/sites/hr'", "USE(TABLE:http://server/sites/hr,)")>
    <InlineData("CALL DOWNLOAD('Shared Documents', '/sites/hr/a.docx')", "CALL(FUNCTION:DOWNLOAD(DELIMITER_COMMA(VARCHAR:Shared Documents,VARCHAR:/sites/hr/a.docx),),)")>
    <InlineData("CALL GetItems(@a, @b)", "CALL(FUNCTION:GETITEMS(DELIMITER_COMMA(PARAMETER:@a,PARAMETER:@b),),)")>
    <InlineData("SELECT LAST_INSERT_ID()", "LAST_INSERT_ID")>
    Public Sub ParsesEachStatementAndReadsItsTextBack(ByVal sql As String, ByVal expected As String)
        Dim request As CommandRequest = CommandRequest.Parse(sql)
        Assert.Equal(expected, Shape(request))
        ' The second parse catches ToString output that differs in meaning. For example, the value
        ' It's must be written back as 'It''s', or the quoted text would end early.
        Assert.Equal(expected, Shape(CommandRequest.Parse(request.ToString())))
    End Sub

    <Fact>
    Public Sub UnionSplitsIntoSelectsAndTheFinalOrderAndLimit()
        Dim request As CommandRequest = CommandRequest.Parse("SELECT a FROM t UNION DISTINCT SELECT b FROM u ORDER BY b LIMIT 2, 3")
        Dim parts As New List(Of CommandRequest)
        ' The split works on a clone, so the last assert can check that the original request still
        ' prints the full statement.
        CommandRequest.GetSelectSubCommandCollection(request.Clone(), parts, False)

        ' The statement splits into the first SELECT, then the UNION DISTINCT node that holds the
        ' second SELECT, then ORDER BY and LIMIT as separate parts.
        Assert.Equal({"SELECT", "UNION_DISTINCT", "ORDER_BY", "LIMIT"}, parts.Select(Function(part) part.Type.ToString()))
        Assert.Equal("SELECT a FROM t", parts(0).ToString())
        Assert.Equal("SELECT b FROM u", parts(1).GetSubCommand().ToString())
        ' In LIMIT 2, 3 the sub-command reads 2, and the next command after it holds the literal
        ' "3".
        Assert.Equal("3", parts(3).GetSubCommand().GetNextCommand().Literal)
        Assert.Equal("SELECT a FROM t UNION DISTINCT SELECT b FROM u ORDER BY b LIMIT 2, 3", request.ToString())
    End Sub

    <Fact>
    Public Sub FunctionsAreAggregatesOrClientFunctions()
        ' The SELECT's left child is the comma chain of the four select items; each step to the
        ' right moves to the next item.
        Dim list As CommandRequest = CommandRequest.Parse("SELECT count(Title), COUNT(p.Title), LENGTH(Title), NOW() FROM Posts").Left

        ' Lowercase count(Title) is still an aggregate; the test expects a child count of 1 for it
        ' and 3 for COUNT(p.Title).
        Assert.True(list.Left.IsAggregateFunction)
        Assert.Equal(1, list.Left.ChildCount)
        Assert.Equal(3, list.Right.Left.ChildCount)
        ' LENGTH is not an aggregate, so it parses as a client function.
        Assert.Equal(SqlTokenKind.EXPRESSION_CLIENT_FUNCTION, list.Right.Right.Left.Type)
        ' NOW() keeps its parentheses in FunctionName and has no children.
        Assert.Equal("NOW()", list.Right.Right.Right.FunctionName())
        Assert.Equal(0, list.Right.Right.Right.ChildCount())
    End Sub

    <Fact>
    Public Sub FingerPrintChangesWithLiteralsAndParameters()
        Dim one As CommandRequest = CommandRequest.Parse("SELECT * FROM T WHERE x = 1")

        ' The same text gives the same fingerprint. The next two lines show that a different
        ' literal (1 or 2) or a different parameter name (@a or @b) gives a different fingerprint.
        Assert.Equal(one.GetFingerPrint(True), CommandRequest.Parse("SELECT * FROM T WHERE x = 1").GetFingerPrint(True))
        Assert.NotEqual(one.GetFingerPrint(True), CommandRequest.Parse("SELECT * FROM T WHERE x = 2").GetFingerPrint(True))
        Assert.NotEqual(CommandRequest.Parse("SELECT * FROM T WHERE x = @a").GetFingerPrint(True), CommandRequest.Parse("SELECT * FROM T WHERE x = @b").GetFingerPrint(True))
    End Sub

    <Fact>
    Public Sub TableDirectNamesReadAsTables()
        ' The bracketed name comes back as a table node whose text parses as the single table
        ' "Shared Documents".
        Dim table As CommandRequest = CommandRequest.GetTable("[Shared Documents]")

        Assert.Equal("SELECT(ASTERISK,FROM(TABLE:Shared Documents,))", Shape(CommandRequest.Parse(String.Format("SELECT * FROM {0}", table.ToString()))))
        Assert.Equal(SqlTokenKind.DELIMITER_TABLE, CommandRequest.GetTable("Tasks.AllItems").Type)
        ' Without brackets, a name with a space is not a table, and GetTable returns Nothing.
        Assert.Null(CommandRequest.GetTable("Shared Documents"))
    End Sub

    <Theory>
    <InlineData("SELECT * FROM T WHERE a = 'x", 2)>
    <InlineData("DROP TABLE T", 3)>
    <InlineData("SELECT * FROM WHERE a = 1", 1)>
    Public Sub BadCommandsThrowErrorCodeException(ByVal sql As String, ByVal code As Integer)
        ' The test expects the code in each row: 2 for the unclosed string, 3 for DROP and 1 for
        ' the missing table name.
        Assert.Equal(code, Assert.Throws(Of ErrorCodeException)(Function() CommandRequest.Parse(sql)).GetErrorCode())
    End Sub

End Class
