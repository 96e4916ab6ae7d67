''' <summary>
''' One node of a parsed SQL command, and the parser that builds the tree. Every node is binary: a
''' clause keeps its content in Left and the next clause in Right, and lists chain to the right,
''' COMMA(a, COMMA(b, c)). The pieces of the engine read the same members under several names.
''' </summary>
Partial Friend NotInheritable Class CommandRequest

    ''' <summary>
    ''' Error codes carried by ErrorCodeException: 1 for a token that does not fit the grammar or an
    ''' unexpected character, 2 for a string or quoted name with no closing mark, 3 for a first word
    ''' (or word after SHOW) the parser does not know.
    ''' </summary>
    Private Const SyntaxError As Integer = 1
    Private Const UnterminatedText As Integer = 2
    Private Const UnknownStatement As Integer = 3

    ''' <summary>
    ''' Matched after upper-casing, so the case of the name in the command does not matter. COUNT(*)
    ''' reaches this list as COUNT_ALL because FunctionCall renames it. No name here is also in
    ''' ClientFunctions, so each aggregate call stays EXPRESSION_FUNCTION.
    ''' </summary>
    Private Shared ReadOnly Aggregates As String() = {"COUNT", "MIN", "MAX", "SUM", "COUNT_ALL", "COUNT_DISTINCT", "STRING_AGG", "ARRAY_AGG", "STDEV", "VARIANCE"}
    ''' <summary>
    ''' The functions RowExpressionEvaluator computes per row; any other name is left to the list service.
    ''' </summary>
    Private Shared ReadOnly ClientFunctions As String() = ("LENGTH LOWER UPPER TRIM LTRIM RTRIM LEFT RIGHT INDEXOF REPLACE CAST YEAR MONTH DAY HOUR MINUTE SECOND " &
        "DAYOFWEEK STR_DAYOFWEEK WEEKOFYEAR FORMAT GETDATE TRUNC FLOOR CEILING ABS SIGN ROUND STR_FORMAT ISNULL COALESCE NVL ARRAY_GET ARRAY_STR CONCAT_ARRAY ITSELF").Split(" "c)
    ''' <summary>
    ''' An unquoted word in this list is never a name to the parser (IsName), and QuoteName brackets
    ''' a name equal to one of them. Reserved words can still be function names: Operand checks for
    ''' "(" before it checks IsName, so LEFT(x, 2) parses as a call.
    ''' </summary>
    Private Shared ReadOnly Reserved As String() = ("SELECT FROM WHERE GROUP BY HAVING ORDER ASC DESC LIMIT UNION ALL DISTINCT EXPLAIN INSERT INTO VALUES UPDATE SET DELETE " &
        "SHOW USE CALL AS AND OR NOT IS NULL LIKE REGEXP IN CONTAINS DEFAULT TRUE FALSE INNER LEFT OUTER JOIN ON").Split(" "c)
    ''' <summary>
    ''' The tokenizer only compares two-character slices against this list, so only the
    ''' two-character entries matter there. The single-character ones come from the symbol set
    ''' instead.
    ''' </summary>
    Private Shared ReadOnly Comparisons As String() = {"=", "<>", "!=", "<", ">", "<=", ">="}
    ''' <summary>
    ''' Parallel to Comparisons, index for index; "!=" and "&lt;&gt;" both give NOT_EQUAL, so
    ''' ToString writes "!=" back as " &lt;&gt; ".
    ''' </summary>
    Private Shared ReadOnly ComparisonKinds As SqlTokenKind() = {SqlTokenKind.EQUAL, SqlTokenKind.NOT_EQUAL, SqlTokenKind.NOT_EQUAL, SqlTokenKind.LESS, SqlTokenKind.HIGHER, SqlTokenKind.LESS_OR_EQUAL, SqlTokenKind.HIGHER_OR_EQUAL}

    ''' <summary>
    ''' Nodes written as "left op right".
    ''' </summary>
    Private Shared ReadOnly Infix As New Dictionary(Of SqlTokenKind, String) From {
        {SqlTokenKind.EQUAL, " = "}, {SqlTokenKind.NOT_EQUAL, " <> "}, {SqlTokenKind.LESS, " < "}, {SqlTokenKind.HIGHER, " > "},
        {SqlTokenKind.LESS_OR_EQUAL, " <= "}, {SqlTokenKind.HIGHER_OR_EQUAL, " >= "}, {SqlTokenKind.LIKE, " LIKE "}, {SqlTokenKind.LIKE_ENDS_WITH, " LIKE "},
        {SqlTokenKind.NOT_LIKE, " NOT LIKE "}, {SqlTokenKind.NOT_LIKE_ENDS_WITH, " NOT LIKE "}, {SqlTokenKind.REGEXP, " REGEXP "}, {SqlTokenKind.NOT_REGEXP, " NOT REGEXP "},
        {SqlTokenKind.IN, " IN "}, {SqlTokenKind.NOT_IN, " NOT IN "}, {SqlTokenKind.CONTAINS, " CONTAINS "}, {SqlTokenKind.NOT_CONTAINS, " NOT CONTAINS "},
        {SqlTokenKind.AND, " AND "}, {SqlTokenKind.OR, " OR "}, {SqlTokenKind.AS, " AS "}, {SqlTokenKind.VALUES, " VALUES "}, {SqlTokenKind.DELIMITER_COMMA, ", "},
        {SqlTokenKind.EXPRESSION_FIELD_DELIMITER, "."}, {SqlTokenKind.DELIMITER_TABLE, "."}}

    ''' <summary>
    ''' Nodes written as "keyword left right"; those without children are the keyword alone.
    ''' </summary>
    Private Shared ReadOnly Prefix As New Dictionary(Of SqlTokenKind, String) From {
        {SqlTokenKind.SELECT, "SELECT"}, {SqlTokenKind.FROM, "FROM"}, {SqlTokenKind.WHERE, "WHERE"}, {SqlTokenKind.GROUP_BY, "GROUP BY"},
        {SqlTokenKind.HAVING, "HAVING"}, {SqlTokenKind.ORDER_BY, "ORDER BY"}, {SqlTokenKind.LIMIT, "LIMIT"}, {SqlTokenKind.UNION, "UNION"},
        {SqlTokenKind.UNION_DISTINCT, "UNION DISTINCT"}, {SqlTokenKind.EXPLAIN, "EXPLAIN"}, {SqlTokenKind.INSERT, "INSERT INTO"}, {SqlTokenKind.UPDATE, "UPDATE"},
        {SqlTokenKind.SET, "SET"}, {SqlTokenKind.DELETE, "DELETE"}, {SqlTokenKind.USE, "USE"}, {SqlTokenKind.CALL, "CALL"}, {SqlTokenKind.ON, "ON"},
        {SqlTokenKind.INNER_JOIN, "INNER JOIN"}, {SqlTokenKind.LEFT_JOIN, "LEFT JOIN"}, {SqlTokenKind.NOT, "NOT"}, {SqlTokenKind.SHOW_TABLES, "SHOW TABLES"},
        {SqlTokenKind.SHOW_DATABASES, "SHOW DATABASES"}, {SqlTokenKind.SHOW_ALL_DATABASES, "SHOW ALL DATABASES"}, {SqlTokenKind.SHOW_FIELDS, "SHOW FIELDS FROM"},
        {SqlTokenKind.SHOW_VIEWS, "SHOW VIEWS FROM"}, {SqlTokenKind.SHOW_CONTENT_TYPES, "SHOW CONTENT TYPES FROM"}, {SqlTokenKind.LAST_INSERT_ID, "SELECT LAST_INSERT_ID()"},
        {SqlTokenKind.EXPRESSION_NULL, "NULL"}, {SqlTokenKind.EXPRESSION_DEFAULT, "DEFAULT"}, {SqlTokenKind.EXPRESSION_ASTERISK, "*"}}

    ''' <summary>
    ''' Nodes written as "left suffix".
    ''' </summary>
    Private Shared ReadOnly Suffix As New Dictionary(Of SqlTokenKind, String) From {
        {SqlTokenKind.NULL, " IS NULL"}, {SqlTokenKind.NOT_NULL, " IS NOT NULL"}, {SqlTokenKind.ORDER_BY_EXPRESSION, ""},
        {SqlTokenKind.ORDER_BY_EXPRESSION_ASC, " ASC"}, {SqlTokenKind.ORDER_BY_EXPRESSION_DESC, " DESC"}, {SqlTokenKind.EXPRESSION_DELIMITED_LIST_MULTI, ""}}

    ''' <summary>
    ''' The node kind, which decides both how ToString writes the node and which of Left, Right and
    ''' Value it uses.
    ''' </summary>
    Public Property Type As SqlTokenKind
    ''' <summary>
    ''' The text of a leaf: a name, a literal without its quotes, a parameter with its @ or ?, or a function name.
    ''' </summary>
    Public Property Value As String
    ''' <summary>
    ''' For a clause, its content; for an operator or function, its first operand or argument list.
    ''' </summary>
    Public Property Left As CommandRequest
    ''' <summary>
    ''' For a clause, the next clause of the same statement; for a binary operator, its second
    ''' operand.
    ''' </summary>
    Public Property Right As CommandRequest

    Public Sub New(ByVal kind As SqlTokenKind, Optional ByVal text As String = Nothing, Optional ByVal leftNode As CommandRequest = Nothing, Optional ByVal rightNode As CommandRequest = Nothing)
        Type = kind
        Value = text
        Left = leftNode
        Right = rightNode
    End Sub

#Region " Other names of the same members "

    Public Function Kind() As SqlTokenKind
        Return Type
    End Function

    Public Function TokenKind() As SqlTokenKind
        Return Type
    End Function

    Public Function DmlType() As SqlTokenKind
        Return Type
    End Function

    Public Function OperationType() As SqlTokenKind
        Return Type
    End Function

    Public Function LeftChild() As CommandRequest
        Return Left
    End Function

    Public Function GetSubCommand() As CommandRequest
        Return Left
    End Function

    Public Function RightChild() As CommandRequest
        Return Right
    End Function

    Public Function GetNextCommand() As CommandRequest
        Return Right
    End Function

    Public Function Text() As String
        Return Value
    End Function

    Public Function Literal() As String
        Return Value
    End Function

    Public Function ItemName() As String
        Return Value
    End Function

    ''' <summary>
    ''' The number of nodes below this one: COUNT(c) has 1, COUNT(t.c) has 3, NOW() has none.
    ''' </summary>
    Public Function ChildCount() As Integer
        ' Each child that is present adds one for itself plus its own count. For COUNT(t.c), Left
        ' is the t.c node, which has two leaf children: 1 + (1 + 0) + (1 + 0) = 3.
        Return If(Left Is Nothing, 0, 1 + Left.ChildCount()) + If(Right Is Nothing, 0, 1 + Right.ChildCount())
    End Function

#End Region

    ''' <summary>
    ''' The function as the type converters match it, e.g. "NOW()".
    ''' </summary>
    Public Function FunctionName() As String
        ' FunctionCall has already upper-cased the name, so a call written as now() also gives
        ' "NOW()".
        Return ToString()
    End Function

    Public Function IsAggregateFunction() As Boolean
        ' Only EXPRESSION_FUNCTION nodes qualify. CALL also builds its procedure as
        ' EXPRESSION_FUNCTION, so a procedure named like an aggregate is reported as one.
        Return Type = SqlTokenKind.EXPRESSION_FUNCTION AndAlso IsBuiltinAggregate(Value)
    End Function

    Public Shared Function IsBuiltinAggregate(ByVal name As String) As Boolean
        ' Nothing gives False instead of failing on ToUpperInvariant.
        Return name IsNot Nothing AndAlso Array.IndexOf(Aggregates, name.ToUpperInvariant()) >= 0
    End Function

    Public Function Clone() As CommandRequest
        ' A deep copy of the whole subtree. GetSelectSubCommandCollection relinks the tree it is
        ' given, so a Clone keeps the caller's tree intact.
        Return New CommandRequest(Type, Value, If(Left Is Nothing, Nothing, Left.Clone()), If(Right Is Nothing, Nothing, Right.Clone()))
    End Function

    ''' <summary>
    ''' A key for caching what is built from this tree. With withValues, literal values are part of
    ''' it; parameters always count by name.
    ''' </summary>
    Public Function GetFingerPrint(ByVal withValues As Boolean) As String
        ' Without values, strings, numbers and booleans are all written as "?", so WHERE a = 1 and
        ' WHERE a = 2 share one key. EXPRESSION_PARAMETER is not in the list, so @p and @q give
        ' different keys.
        Dim text As String = Value
        If Not withValues AndAlso (Type = SqlTokenKind.EXPRESSION_VARCHAR OrElse Type = SqlTokenKind.EXPRESSION_NUMERIC OrElse Type = SqlTokenKind.EXPRESSION_BOOLEAN) Then text = "?"
        ' The length before the text marks where a value ends, so a value holding spaces or
        ' parentheses cannot be mistaken for structure. A leaf field a gives "(<kind number> 1:a -
        ' -)". A missing value or child is "-", while a value that is itself "-" is written "1:-".
        Return "(" & CInt(Type) & " " & If(text Is Nothing, "-", text.Length & ":" & text) & " " &
            If(Left Is Nothing, "-", Left.GetFingerPrint(withValues)) & " " & If(Right Is Nothing, "-", Right.GetFingerPrint(withValues)) & ")"
    End Function

    ''' <summary>
    ''' The node as SQL that Parse reads back to the same tree.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim l As String = If(Left Is Nothing, "", Left.ToString())
        Dim r As String = If(Right Is Nothing, "", Right.ToString())
        ' The parser builds OR from AND terms and AND from predicates, both from left to right,
        ' and NOT applies to a single predicate. A node whose grouping breaks that order must have
        ' its parentheses written back.
        If Type = SqlTokenKind.AND OrElse Type = SqlTokenKind.OR OrElse Type = SqlTokenKind.NOT Then
            ' Parentheses keep the grouping that reading from left to right would change.
            If (Left.Type = SqlTokenKind.OR AndAlso Type <> SqlTokenKind.OR) OrElse (Left.Type = SqlTokenKind.AND AndAlso Type = SqlTokenKind.NOT) Then l = "(" & l & ")"
            ' A right operand of the same kind, as in a AND (b AND c), is bracketed so the tree
            ' reads back with the same shape and not regrouped to the left. An OR on the right of
            ' an AND is bracketed for precedence.
            If Right IsNot Nothing AndAlso (Right.Type = SqlTokenKind.OR OrElse Right.Type = Type) Then r = "(" & r & ")"
        End If
        ' Sources chains its items as COMMA(a, COMMA(b, c)), so the item after this comma is Right
        ' itself or, when Right is another comma, Right.Left.
        If Type = SqlTokenKind.DELIMITER_COMMA Then
            ' A join follows the source before it without a comma.
            Dim following As SqlTokenKind = If(Right.Type = SqlTokenKind.DELIMITER_COMMA, Right.Left, Right).Type
            ' The join node prints as "INNER JOIN b ON cond", so "a INNER JOIN b ON x = y, c"
            ' round-trips.
            If following = SqlTokenKind.INNER_JOIN OrElse following = SqlTokenKind.LEFT_JOIN Then Return l & " " & r
        End If
        ' The three tables share no kind. Statements print through Prefix: SELECT writes its list
        ' and then its Right, which is the FROM clause and so on down the chain, and INSERT writes
        ' "INSERT INTO t" followed by its VALUES node.
        If Infix.ContainsKey(Type) Then
            Return l & Infix(Type) & r
        ElseIf Prefix.ContainsKey(Type) Then
            ' Keyword-only kinds such as NULL, DEFAULT, * and the SHOW TABLES family have no
            ' children and print as the keyword alone.
            Return Prefix(Type) & If(Left Is Nothing, "", " " & l) & If(Right Is Nothing, "", " " & r)
        ElseIf Suffix.ContainsKey(Type) Then
            ' ORDER_BY_EXPRESSION and EXPRESSION_DELIMITED_LIST_MULTI have empty suffixes and
            ' print just their child, e.g. "(1, 2), (3, 4)" for several INSERT rows.
            Return l & Suffix(Type)
        End If
        Select Case Type
            Case SqlTokenKind.EXPRESSION_FIELD, SqlTokenKind.EXPRESSION_TABLE
                ' Aliases are built with these kinds too, so they are quoted the same way.
                Return QuoteName(Value)
            Case SqlTokenKind.EXPRESSION_VARCHAR
                ' Doubling quotes matches the tokenizer, which reads '' inside a string as one
                ' quote: it's becomes 'it''s'.
                Return "'" & Value.Replace("'", "''") & "'"
            Case SqlTokenKind.EXPRESSION_FUNCTION, SqlTokenKind.EXPRESSION_CLIENT_FUNCTION
                ' COUNT(*) prints as COUNT_ALL(*). Read back, that name is no longer COUNT, so it
                ' stays COUNT_ALL and the tree is unchanged.
                Return Value & "(" & l & ")"
            Case SqlTokenKind.EXPRESSION_DELIMITED_LIST
                Return "(" & l & ")"
        End Select
        ' Numbers, booleans and parameters print their stored text. A parameter keeps its @ or ?.
        Return Value
    End Function

    Private Shared Function QuoteName(ByVal name As String) As String
        ' A name stays bare only if the tokenizer would read it back as that same single name: a
        ' letter or "_" first, then word characters, and not reserved. "Due Date" becomes [Due
        ' Date], a]b becomes [a]]b], and order becomes [order].
        If name.Length > 0 AndAlso (Char.IsLetter(name(0)) OrElse name(0) = "_"c) AndAlso name.All(AddressOf IsWordChar) AndAlso Not IsReserved(name) Then Return name
        Return "[" & name.Replace("]", "]]") & "]"
    End Function

    Private Shared Function IsWordChar(ByVal c As Char) As Boolean
        ' "/" counts as a word character, so list/folder is one name token. The tokenizer and
        ' QuoteName share this test, which keeps bare names round-tripping.
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "/"c
    End Function

    Private Shared Function IsReserved(ByVal word As String) As Boolean
        ' Case-insensitive, so Select and select are both reserved.
        Return Array.IndexOf(Reserved, word.ToUpperInvariant()) >= 0
    End Function

    Public Shared Function Parse(ByVal sql As String) As CommandRequest
        ' Reads exactly one statement with at most one trailing ";". Anything else throws
        ' ErrorCodeException.
        Return New Reader(sql).Statement()
    End Function

    ''' <summary>
    ''' Reads a list name (list, list.view, list/folder, or one in [ ]); Nothing when the text is not one.
    ''' </summary>
    Public Shared Function GetTable(ByVal name As String) As CommandRequest
        ' The whole text must be one list reference. "Tasks.[All Items]" gives a DELIMITER_TABLE
        ' node, but "Tasks.All Items" gives Nothing, because ALL is reserved and cannot be a bare
        ' name.
        Try
            Return New Reader(name).Table()
        Catch ex As ErrorCodeException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Splits a UNION into its parts: the first SELECT, each UNION node (its Left is the next
    ''' SELECT), then the ORDER BY and LIMIT that end the last SELECT and apply to the whole result.
    ''' The tree is cut in place, so callers pass a Clone. unionBranch is True for a SELECT that a
    ''' UNION node already stands for.
    ''' </summary>
    Public Shared Sub GetSelectSubCommandCollection(ByVal request As CommandRequest, ByVal commands As List(Of CommandRequest), ByVal unionBranch As Boolean)
        ' For SELECT a FROM x UNION SELECT b FROM y ORDER BY c LIMIT 5, commands gets the first
        ' SELECT, the UNION node, ORDER BY, then LIMIT. A SELECT with no UNION is added alone and
        ' its tree is left as it is.
        If Not unionBranch Then commands.Add(request)
        Dim previous As CommandRequest = request
        Do While previous.Right IsNot Nothing
            Dim current As CommandRequest = previous.Right
            If current.Type = SqlTokenKind.UNION OrElse current.Type = SqlTokenKind.UNION_DISTINCT Then
                ' Cutting here leaves the first SELECT's chain ending at its own last clause. The
                ' rest now lives only under the UNION node.
                previous.Right = Nothing
                commands.Add(current)
                GetSelectSubCommandCollection(current.Left, commands, True)
                Exit Do
            ElseIf unionBranch AndAlso (current.Type = SqlTokenKind.ORDER_BY OrElse current.Type = SqlTokenKind.LIMIT) Then
                previous.Right = current.Right
                current.Right = Nothing
                commands.Add(current)
            Else
                previous = current
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Position is the zero-based index of the token's first character; error messages add one.
    ''' Text holds s and q tokens without their quotes, and p tokens with their @ or ?.
    ''' </summary>
    Private NotInheritable Class Token
        ''' <summary>
        ''' w word, q name in [ ] or ` `, s string, n number, p parameter, o symbol, e end.
        ''' </summary>
        Public Kind As Char
        Public Text As String
        Public Position As Integer
    End Class

    ''' <summary>
    ''' Tokenizer and recursive-descent parser for one command. Keywords are case-insensitive.
    ''' </summary>
    Private NotInheritable Class Reader
        ''' <summary>
        ''' Always ends with exactly one "e" token, which Peek relies on.
        ''' </summary>
        Private ReadOnly _tokens As New List(Of Token)
        ''' <summary>
        ''' Never moves past the end token: Take stops there, and the other advances only follow a
        ''' matched word, symbol or name.
        ''' </summary>
        Private _pos As Integer

        Public Sub New(ByVal sql As String)
            ' Nothing is read as empty text, which yields only the end token. Statement then
            ' reports an unknown statement.
            sql = If(sql, String.Empty)
            Dim i As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                Dim start As Integer = i
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "'"c OrElse c = "["c OrElse c = "`"c Then
                    ' Strings close with ', names in [ ] with ], names in backticks with a
                    ' backtick. A doubled closing mark stands for one, so [a]]b] is the name a]b.
                    Dim close As Char = If(c = "["c, "]"c, c)
                    Dim text As New System.Text.StringBuilder()
                    i += 1
                    Do
                        If i >= sql.Length Then Throw New ErrorCodeException(UnterminatedText, String.Format("Unterminated {0} starting at position {1}.", If(c = "'"c, "string", "name"), start + 1))
                        If sql(i) = close Then
                            ' A closing mark followed by a second one is kept as text, and the
                            ' loop skips past the pair.
                            If i + 1 >= sql.Length OrElse sql(i + 1) <> close Then Exit Do
                            i += 1
                        End If
                        text.Append(sql(i))
                        i += 1
                    Loop
                    i += 1
                    Add(If(c = "'"c, "s"c, "q"c), text.ToString(), start)
                ElseIf Char.IsDigit(c) OrElse (c = "-"c AndAlso i + 1 < sql.Length AndAlso Char.IsDigit(sql(i + 1))) Then
                    i += 1
                    While i < sql.Length AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c)
                        i += 1
                    End While
                    Add("n"c, sql.Substring(start, i - start), start)
                ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "?"c Then
                    i += 1
                    While i < sql.Length AndAlso IsWordChar(sql(i))
                        i += 1
                    End While
                    Add(If(c = "@"c OrElse c = "?"c, "p"c, "w"c), sql.Substring(start, i - start), start)
                ElseIf i + 1 < sql.Length AndAlso Array.IndexOf(Comparisons, sql.Substring(i, 2)) >= 0 Then
                    i += 2
                    Add("o"c, sql.Substring(start, 2), start)
                ElseIf "=<>(),.*;".IndexOf(c) >= 0 Then
                    i += 1
                    Add("o"c, c.ToString(), start)
                Else
                    Throw New ErrorCodeException(SyntaxError, String.Format("Unexpected character '{0}' at position {1}.", c, start + 1))
                End If
            End While
            ' The end token sits at the text length, so an error at the end reports length + 1.
            Add("e"c, String.Empty, sql.Length)
        End Sub

        Private Sub Add(ByVal kind As Char, ByVal text As String, ByVal position As Integer)
            _tokens.Add(New Token With {.Kind = kind, .Text = text, .Position = position})
        End Sub

        Private Function Peek() As Token
            Return _tokens(_pos)
        End Function

        Private Function Take() As Token
            Dim t As Token = _tokens(_pos)
            ' Once at the end, repeated Take calls keep returning the end token.
            If t.Kind <> "e"c Then _pos += 1
            Return t
        End Function

        Private Function IsAt(ByVal word As String) As Boolean
            Dim t As Token = Peek()
            ' Only words and symbols match, so a quoted [FROM] is never taken for the keyword.
            Return (t.Kind = "w"c OrElse t.Kind = "o"c) AndAlso String.Equals(t.Text, word, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function Accept(ByVal word As String) As Boolean
            If Not IsAt(word) Then Return False
            _pos += 1
            Return True
        End Function

        Private Sub Expect(ByVal word As String)
            If Not Accept(word) Then Throw Fail("'" & word & "' expected")
        End Sub

        ''' <summary>
        ''' Returns the exception instead of throwing it, so callers write Throw Fail(...). Example
        ''' message: "'FROM' expected at position 10, found 'x'."
        ''' </summary>
        Private Function Fail(ByVal message As String, Optional ByVal t As Token = Nothing) As ErrorCodeException
            t = If(t, Peek())
            Return New ErrorCodeException(SyntaxError, String.Format("{0} at position {1}, found {2}.", message, t.Position + 1, If(t.Kind = "e"c, "the end of the command", "'" & t.Text & "'")))
        End Function

        Private Shared Function IsName(ByVal t As Token) As Boolean
            ' Parameters, strings and numbers are never names. A string is accepted as a list name
            ' only by TableName.
            Return t.Kind = "q"c OrElse (t.Kind = "w"c AndAlso Not IsReserved(t.Text))
        End Function

        Private Sub ExpectEnd()
            ' Allows one trailing semicolon; any other token after the statement is an error.
            Accept(";")
            If Peek().Kind <> "e"c Then Throw Fail("End of command expected")
        End Sub

        Public Function Table() As CommandRequest
            Dim result As CommandRequest = TableRef()
            ExpectEnd()
            Return result
        End Function

        Public Function Statement() As CommandRequest
            Dim result As CommandRequest
            Dim first As Token = Take()
            ' A first token that is not a word falls to Case Else and is reported as an unknown
            ' statement with its own text.
            Select Case If(first.Kind = "w"c, first.Text.ToUpperInvariant(), String.Empty)
                Case "SELECT"
                    ' Checked first, so a field named LAST_INSERT_ID must be bracketed to be the
                    ' first item of a select list.
                    result = If(Accept("LAST_INSERT_ID"), LastInsertId(), SelectBody())
                Case "LAST_INSERT_ID"
                    result = LastInsertId()
                Case "EXPLAIN"
                    Expect("SELECT")
                    result = New CommandRequest(SqlTokenKind.EXPLAIN, Nothing, SelectBody())
                Case "INSERT"
                    ' INTO is optional. The column list is required and comes before VALUES.
                    Accept("INTO")
                    Dim target As CommandRequest = TableRef()
                    Dim columns As CommandRequest = ValueList()
                    Expect("VALUES")
                    Dim rows As CommandRequest = List(AddressOf ValueList)
                    ' One row stays a bare DELIMITED_LIST; several rows are wrapped in MULTI so
                    ' the node can be told apart from one row.
                    If rows.Type = SqlTokenKind.DELIMITER_COMMA Then rows = New CommandRequest(SqlTokenKind.EXPRESSION_DELIMITED_LIST_MULTI, Nothing, rows)
                    result = New CommandRequest(SqlTokenKind.INSERT, Nothing, target, New CommandRequest(SqlTokenKind.VALUES, Nothing, columns, rows))
                Case "UPDATE"
                    Dim target As CommandRequest = TableRef()
                    Expect("SET")
                    ' The tree is UPDATE(target, SET(assignments, WHERE or Nothing)), so the WHERE
                    ' hangs off SET as the next clause.
                    result = New CommandRequest(SqlTokenKind.UPDATE, Nothing, target, New CommandRequest(SqlTokenKind.SET, Nothing, List(AddressOf Assignment), WhereClause()))
                Case "DELETE"
                    Expect("FROM")
                    ' The WHERE hangs off the FROM node as its next clause, or is Nothing.
                    result = New CommandRequest(SqlTokenKind.DELETE, Nothing, New CommandRequest(SqlTokenKind.FROM, Nothing, TableRef(), WhereClause()))
                Case "SHOW"
                    result = Show()
                Case "USE"
                    ' USE takes a single name or string, not list.view.
                    result = New CommandRequest(SqlTokenKind.USE, Nothing, TableName())
                Case "CALL"
                    Dim name As Token = Take()
                    ' Any bare word is accepted, reserved or not; a quoted name is refused.
                    If name.Kind <> "w"c Then Throw Fail("Procedure name expected", name)
                    result = New CommandRequest(SqlTokenKind.CALL, Nothing, FunctionCall(name.Text, True))
                Case Else
                    Throw New ErrorCodeException(UnknownStatement, String.Format("Unknown statement '{0}'.", first.Text))
            End Select
            ExpectEnd()
            Return result
        End Function

        Private Function LastInsertId() As CommandRequest
            ' The parentheses are optional but must come as a pair.
            If Accept("(") Then Expect(")")
            Return New CommandRequest(SqlTokenKind.LAST_INSERT_ID)
        End Function

        Private Function Show() As CommandRequest
            Dim kind As SqlTokenKind
            If Accept("TABLES") Then
                Return New CommandRequest(SqlTokenKind.SHOW_TABLES)
            ElseIf Accept("DATABASES") Then
                Return New CommandRequest(SqlTokenKind.SHOW_DATABASES)
            ElseIf Accept("ALL") Then
                Expect("DATABASES")
                Return New CommandRequest(SqlTokenKind.SHOW_ALL_DATABASES)
            ElseIf Accept("FIELDS") Then
                kind = SqlTokenKind.SHOW_FIELDS
            ElseIf Accept("VIEWS") Then
                kind = SqlTokenKind.SHOW_VIEWS
            ElseIf Accept("CONTENT") Then
                Expect("TYPES")
                kind = SqlTokenKind.SHOW_CONTENT_TYPES
            Else
                Throw New ErrorCodeException(UnknownStatement, String.Format("Unknown statement 'SHOW {0}'.", Peek().Text))
            End If
            ' FROM or IN may be left out, so SHOW FIELDS Tasks is read like SHOW FIELDS FROM
            ' Tasks.
            If Not Accept("FROM") Then Accept("IN")
            Return New CommandRequest(kind, Nothing, TableRef())
        End Function

        ''' <summary>
        ''' SELECT list FROM sources [WHERE] [GROUP BY] [HAVING] then UNION [ALL|DISTINCT] SELECT ...,
        ''' or [ORDER BY] [LIMIT n | LIMIT offset, count]; each clause is the Right of the one before.
        ''' </summary>
        Private Function SelectBody() As CommandRequest
            Dim clauses As New List(Of CommandRequest)
            clauses.Add(New CommandRequest(SqlTokenKind.SELECT, Nothing, List(AddressOf SelectItem)))
            Expect("FROM")
            clauses.Add(New CommandRequest(SqlTokenKind.FROM, Nothing, Sources()))
            ' WhereClause gives Nothing when there is no WHERE; RemoveAll drops it before the
            ' clauses are linked.
            clauses.Add(WhereClause())
            If Accept("GROUP") Then
                Expect("BY")
                clauses.Add(New CommandRequest(SqlTokenKind.GROUP_BY, Nothing, List(AddressOf Operand)))
            End If
            If Accept("HAVING") Then clauses.Add(New CommandRequest(SqlTokenKind.HAVING, Nothing, Condition()))
            If Accept("UNION") Then
                Dim kind As SqlTokenKind = If(Accept("DISTINCT"), SqlTokenKind.UNION_DISTINCT, SqlTokenKind.UNION)
                If kind = SqlTokenKind.UNION Then Accept("ALL")
                Expect("SELECT")
                ' The nested SelectBody takes the rest of the command, including a final ORDER BY
                ' and LIMIT. GetSelectSubCommandCollection later lifts those out of the last
                ' branch.
                clauses.Add(New CommandRequest(kind, Nothing, SelectBody()))
            Else
                If Accept("ORDER") Then
                    Expect("BY")
                    clauses.Add(New CommandRequest(SqlTokenKind.ORDER_BY, Nothing, List(AddressOf OrderItem)))
                End If
                If Accept("LIMIT") Then
                    Dim count As CommandRequest = Number()
                    ' LIMIT 10, 20 becomes COMMA(10, 20).
                    If Accept(",") Then count = New CommandRequest(SqlTokenKind.DELIMITER_COMMA, Nothing, count, Number())
                    clauses.Add(New CommandRequest(SqlTokenKind.LIMIT, Nothing, count))
                End If
            End If
            clauses.RemoveAll(Function(clause) clause Is Nothing)
            For i As Integer = 0 To clauses.Count - 2
                ' Links each clause to the next through Right. clauses(0) is always the SELECT, so
                ' it heads the chain.
                clauses(i).Right = clauses(i + 1)
            Next
            Return clauses(0)
        End Function

        Private Function WhereClause() As CommandRequest
            If Not Accept("WHERE") Then Return Nothing
            Return New CommandRequest(SqlTokenKind.WHERE, Nothing, Condition())
        End Function

        Private Function List(ByVal item As Func(Of CommandRequest)) As CommandRequest
            Dim first As CommandRequest = item()
            ' Lists nest to the right: a, b, c gives COMMA(a, COMMA(b, c)). A single item comes
            ' back with no comma node, so callers must expect both shapes.
            If Not Accept(",") Then Return first
            Return New CommandRequest(SqlTokenKind.DELIMITER_COMMA, Nothing, first, List(item))
        End Function

        Private Function SelectItem() As CommandRequest
            If Accept("*") Then Return New CommandRequest(SqlTokenKind.EXPRESSION_ASTERISK)
            Return WithAlias(Operand(), SqlTokenKind.EXPRESSION_FIELD)
        End Function

        Private Function OrderItem() As CommandRequest
            Dim item As CommandRequest = Operand()
            If Accept("ASC") Then Return New CommandRequest(SqlTokenKind.ORDER_BY_EXPRESSION_ASC, Nothing, item)
            If Accept("DESC") Then Return New CommandRequest(SqlTokenKind.ORDER_BY_EXPRESSION_DESC, Nothing, item)
            Return New CommandRequest(SqlTokenKind.ORDER_BY_EXPRESSION, Nothing, item)
        End Function

        Private Function WithAlias(ByVal node As CommandRequest, ByVal aliasKind As SqlTokenKind) As CommandRequest
            ' Without AS, a following non-reserved word or quoted name is still taken as the
            ' alias: "Tasks t" aliases Tasks as t. A reserved word such as FROM or WHERE ends the
            ' item instead.
            If Not Accept("AS") AndAlso Not IsName(Peek()) Then Return node
            ' After an explicit AS, a name is required.
            If Not IsName(Peek()) Then Throw Fail("Alias expected")
            Return New CommandRequest(SqlTokenKind.AS, Nothing, node, New CommandRequest(aliasKind, Take().Text))
        End Function

        ''' <summary>
        ''' The FROM list: sources separated by commas or joined, COMMA(a, COMMA(INNER_JOIN(b, ON(c)), ...)).
        ''' </summary>
        Private Function Sources() As CommandRequest
            ' Comma-separated sources and joins go into one flat list and are then folded from the
            ' right, so [a, join b, c] gives COMMA(a, COMMA(JOIN(b, ON), c)).
            Dim items As New List(Of CommandRequest) From {WithAlias(TableRef(), SqlTokenKind.EXPRESSION_TABLE)}
            Do
                ' A bare JOIN and INNER JOIN both give INNER_JOIN. LEFT takes an optional OUTER.
                Dim kind As SqlTokenKind = SqlTokenKind.INNER_JOIN
                If Accept(",") Then
                    items.Add(WithAlias(TableRef(), SqlTokenKind.EXPRESSION_TABLE))
                    Continue Do
                ElseIf Accept("LEFT") Then
                    kind = SqlTokenKind.LEFT_JOIN
                    Accept("OUTER")
                ElseIf Not Accept("INNER") AndAlso Not IsAt("JOIN") Then
                    Exit Do
                End If
                Expect("JOIN")
                Dim joined As CommandRequest = WithAlias(TableRef(), SqlTokenKind.EXPRESSION_TABLE)
                Expect("ON")
                items.Add(New CommandRequest(kind, Nothing, joined, New CommandRequest(SqlTokenKind.ON, Nothing, Condition())))
            Loop
            Dim chain As CommandRequest = items(items.Count - 1)
            For i As Integer = items.Count - 2 To 0 Step -1
                chain = New CommandRequest(SqlTokenKind.DELIMITER_COMMA, Nothing, items(i), chain)
            Next
            Return chain
        End Function

        Private Function TableName() As CommandRequest
            Dim t As Token = Peek()
            ' A string literal works as a list name, so 'My List' and [My List] give the same
            ' node.
            If Not IsName(t) AndAlso t.Kind <> "s"c Then Throw Fail("List name expected")
            _pos += 1
            Return New CommandRequest(SqlTokenKind.EXPRESSION_TABLE, t.Text)
        End Function

        Private Function TableRef() As CommandRequest
            Dim list As CommandRequest = TableName()
            If Not Accept(".") Then Return list
            Dim view As CommandRequest = TableName()
            ' Value holds "list.view" for callers that want the whole text. ToString prints from
            ' the two children instead.
            Return New CommandRequest(SqlTokenKind.DELIMITER_TABLE, list.Value & "." & view.Value, list, view)
        End Function

        Private Function Number() As CommandRequest
            Dim t As Token = Take()
            ' The token has already been taken, so the error points at it and not at the next one.
            If t.Kind <> "n"c Then Throw Fail("Number expected", t)
            Return New CommandRequest(SqlTokenKind.EXPRESSION_NUMERIC, t.Text)
        End Function

        Private Function Assignment() As CommandRequest
            Dim field As CommandRequest = Operand()
            Expect("=")
            Return New CommandRequest(SqlTokenKind.EQUAL, Nothing, field, Operand())
        End Function

        Private Function ValueList() As CommandRequest
            Expect("(")
            Dim items As CommandRequest = List(AddressOf Operand)
            Expect(")")
            ' Even one value gets this wrapper, so ToString writes the parentheses back.
            Return New CommandRequest(SqlTokenKind.EXPRESSION_DELIMITED_LIST, Nothing, items)
        End Function

        ''' <summary>
        ''' A literal, parameter, NULL, DEFAULT, *, field, list.field or function call.
        ''' </summary>
        Private Function Operand() As CommandRequest
            Dim t As Token = Take()
            Select Case t.Kind
                Case "s"c
                    Return New CommandRequest(SqlTokenKind.EXPRESSION_VARCHAR, t.Text)
                Case "n"c
                    Return New CommandRequest(SqlTokenKind.EXPRESSION_NUMERIC, t.Text)
                Case "p"c
                    Return New CommandRequest(SqlTokenKind.EXPRESSION_PARAMETER, t.Text)
                Case "o"c
                    ' "*" is the only symbol that is an operand; any other falls through to the
                    ' error below.
                    If t.Text = "*" Then Return New CommandRequest(SqlTokenKind.EXPRESSION_ASTERISK)
                Case "w"c, "q"c
                    ' A bare word followed by "(" is always a call, even a reserved one such as
                    ' LEFT. A quoted name followed by "(" is not a call.
                    If t.Kind = "w"c AndAlso IsAt("(") Then Return FunctionCall(t.Text, False)
                    ' A quoted name yields an empty string here, so [NULL] is a field and not the
                    ' NULL value.
                    Select Case If(t.Kind = "w"c, t.Text.ToUpperInvariant(), String.Empty)
                        Case "NULL"
                            Return New CommandRequest(SqlTokenKind.EXPRESSION_NULL)
                        Case "DEFAULT"
                            Return New CommandRequest(SqlTokenKind.EXPRESSION_DEFAULT)
                        Case "TRUE", "FALSE"
                            Return New CommandRequest(SqlTokenKind.EXPRESSION_BOOLEAN, t.Text.ToUpperInvariant())
                    End Select
                    If IsName(t) Then
                        ' Exactly one dot is allowed: t.c gives FIELD_DELIMITER(TABLE t, FIELD c).
                        If Not Accept(".") Then Return New CommandRequest(SqlTokenKind.EXPRESSION_FIELD, t.Text)
                        Dim field As Token = Take()
                        If Not IsName(field) Then Throw Fail("Field name expected", field)
                        Return New CommandRequest(SqlTokenKind.EXPRESSION_FIELD_DELIMITER, Nothing, New CommandRequest(SqlTokenKind.EXPRESSION_TABLE, t.Text), New CommandRequest(SqlTokenKind.EXPRESSION_FIELD, field.Text))
                    End If
            End Select
            Throw Fail("Value or field expected", t)
        End Function

        ''' <summary>
        ''' name(args): an aggregate or a name the evaluator does not know is EXPRESSION_FUNCTION, the
        ''' others EXPRESSION_CLIENT_FUNCTION; a procedure is always EXPRESSION_FUNCTION. COUNT(*) is COUNT_ALL.
        ''' </summary>
        Private Function FunctionCall(ByVal name As String, ByVal procedure As Boolean) As CommandRequest
            Dim args As CommandRequest = Nothing
            Expect("(")
            ' With empty parentheses, args stays Nothing, as for NOW().
            If Not Accept(")") Then
                args = List(AddressOf Operand)
                Expect(")")
            End If
            name = name.ToUpperInvariant()
            ' Only when * is the sole argument; COUNT(*, x) has a comma node as args and stays
            ' COUNT.
            If name = "COUNT" AndAlso args IsNot Nothing AndAlso args.Type = SqlTokenKind.EXPRESSION_ASTERISK Then name = "COUNT_ALL"
            Dim kind As SqlTokenKind = SqlTokenKind.EXPRESSION_FUNCTION
            ' An unknown name is left as EXPRESSION_FUNCTION, as is every aggregate, since none of
            ' them is in ClientFunctions.
            If Not procedure AndAlso Array.IndexOf(ClientFunctions, name) >= 0 Then kind = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION
            Return New CommandRequest(kind, name, args)
        End Function

        Private Function Condition() As CommandRequest
            Dim node As CommandRequest = Conjunction()
            ' OR binds loosest and groups to the left: a OR b OR c gives OR(OR(a, b), c).
            While Accept("OR")
                node = New CommandRequest(SqlTokenKind.OR, Nothing, node, Conjunction())
            End While
            Return node
        End Function

        Private Function Conjunction() As CommandRequest
            Dim node As CommandRequest = Predicate()
            ' AND binds tighter than OR, so a OR b AND c gives OR(a, AND(b, c)).
            While Accept("AND")
                node = New CommandRequest(SqlTokenKind.AND, Nothing, node, Predicate())
            End While
            Return node
        End Function

        Private Function Predicate() As CommandRequest
            ' NOT covers one predicate: NOT a = 1 AND b = 2 gives AND(NOT(a = 1), b = 2).
            If Accept("NOT") Then Return New CommandRequest(SqlTokenKind.NOT, Nothing, Predicate())
            If Accept("(") Then
                Dim inner As CommandRequest = Condition()
                Expect(")")
                ' The parentheses leave no node of their own. The grouping lives only in the
                ' tree's shape, which ToString turns back into parentheses.
                Return inner
            End If
            Dim operand1 As CommandRequest = Operand()
            Dim index As Integer = Array.IndexOf(Comparisons, Peek().Text)
            ' The kind check keeps a string literal such as '=' from being read as an operator.
            If Peek().Kind = "o"c AndAlso index >= 0 Then
                _pos += 1
                Return New CommandRequest(ComparisonKinds(index), Nothing, operand1, Operand())
            End If
            If Accept("IS") Then
                Dim kind As SqlTokenKind = If(Accept("NOT"), SqlTokenKind.NOT_NULL, SqlTokenKind.NULL)
                Expect("NULL")
                Return New CommandRequest(kind, Nothing, operand1)
            End If
            ' A NOT after the operand must be followed by LIKE, REGEXP, IN or CONTAINS.
            Dim negated As Boolean = Accept("NOT")
            If Accept("LIKE") Then
                ' A pattern that only starts with % matches the end of the text.
                Dim pattern As CommandRequest = Operand()
                ' Only string literals are examined. '%abc' gives LIKE_ENDS_WITH, while '%abc%',
                ' 'abc%' and any parameter pattern stay LIKE. Both print as LIKE, and reading the
                ' same literal back picks the same kind.
                If pattern.Type = SqlTokenKind.EXPRESSION_VARCHAR AndAlso pattern.Value.StartsWith("%") AndAlso Not pattern.Value.EndsWith("%") Then
                    Return New CommandRequest(If(negated, SqlTokenKind.NOT_LIKE_ENDS_WITH, SqlTokenKind.LIKE_ENDS_WITH), Nothing, operand1, pattern)
                End If
                Return New CommandRequest(If(negated, SqlTokenKind.NOT_LIKE, SqlTokenKind.LIKE), Nothing, operand1, pattern)
            ElseIf Accept("REGEXP") Then
                Return New CommandRequest(If(negated, SqlTokenKind.NOT_REGEXP, SqlTokenKind.REGEXP), Nothing, operand1, Operand())
            ElseIf Accept("IN") Then
                ' IN and CONTAINS both need a parenthesized list, so their right side is always a
                ' DELIMITED_LIST.
                Return New CommandRequest(If(negated, SqlTokenKind.NOT_IN, SqlTokenKind.IN), Nothing, operand1, ValueList())
            ElseIf Accept("CONTAINS") Then
                Return New CommandRequest(If(negated, SqlTokenKind.NOT_CONTAINS, SqlTokenKind.CONTAINS), Nothing, operand1, ValueList())
            ElseIf negated Then
                Throw Fail("LIKE, REGEXP, IN or CONTAINS expected")
            End If
            ' A lone operand is a predicate of its own, as in WHERE Active.
            Return operand1
        End Function
    End Class

End Class
