' Provides the functions the query engine calls while it evaluates rows: sample statistics, text
' slicing, and null-tolerant min/max and type conversions that give DBNull instead of failing. It
' also compiles a function-call node tree into a ValueHolder. That holder's Values list holds
' literal values, column positions boxed in IntBox, and nested ValueHolders for client functions.
' BuildCommand starts at the node's left child, and CompileArgumentNode walks comma nodes depth
' first, left before right. Field nodes are matched against the ItemIdentity catalogue, and the
' matched field's resolved name is then located in the DataColumnCollection. FindColumnName and
' FindColumn do the same catalogue lookup without the column step. Three comparer classes provide
' case-insensitive value equality, DBNull-first ordering and whole-row equality.
Imports Renlavex.SharePointConnector.Data

''' <summary>
''' Functions used by the query engine: statistics, text and conversion helpers, and the
'''   compilation of parsed expressions against the available fields and columns.
''' </summary>
Friend Module DataFunctions

    ''' <summary>
    ''' Sample variance, dividing the summed squared deviations by n-1. For 2, 4, 6 the mean is 4
    ''' and the squares sum to 8, so the result is 4. A single value gives 0/0, which is NaN. An
    ''' empty sequence makes Average throw. The source is enumerated three times, by Average,
    ''' Aggregate and Count.
    ''' </summary>
    Function Variance(ByVal a As IEnumerable(Of Double)) As Double
        Dim mean As Double = a.Average()
        Dim sum As Double = a.Aggregate(0.0, Function(acc, x) acc + (x - mean) ^ 2)
        Return sum / (a.Count - 1)
    End Function

    ''' <summary>
    ''' Square root of the sample variance, so 2, 4, 6 gives 2, and one value still gives NaN.
    ''' </summary>
    Function StandardDeviation(ByVal a As IEnumerable(Of Double)) As Double
        Return Math.Sqrt(Variance(a))
    End Function

    ''' <summary>
    ''' Reverses the string one Char at a time, so "abc" becomes "cba". A Nothing string throws from
    ''' ToCharArray.
    ''' </summary>
    Function ReverseText(ByVal a As String) As String
        Dim c = a.ToCharArray()
        Array.Reverse(c)
        Return New String(c)
    End Function

    ''' <summary>
    ''' StrConv ProperCase capitalises the first letter of each word and lowercases the rest, so
    ''' "hELLO world" becomes "Hello World".
    ''' </summary>
    Function ToProperCase(ByVal a As String) As String
        Return StrConv(a, VbStrConv.ProperCase)
    End Function

    ''' <summary>
    ''' Returns the whole string when it is no longer than length, so Left("abc", 5) gives "abc"
    ''' instead of throwing. A negative length still reaches Substring and throws.
    ''' </summary>
    Function Left(ByVal a As String, ByVal length As Integer) As String
        If (a.Length <= length) Then Return (a)
        Return a.Substring(0, length)
    End Function

    ''' <summary>
    ''' Takes the last length characters, so Right("abcdef", 2) starts at index 6 - 2 = 4 and gives
    ''' "ef". Strings no longer than length are returned whole.
    ''' </summary>
    Function Right(ByVal a As String, ByVal length As Integer) As String
        If (a.Length <= length) Then Return (a)
        Return a.Substring(a.Length - length)
    End Function

    ''' <summary>
    ''' Any exception from Max, such as a null array or values whose types cannot be compared with
    ''' each other, becomes DBNull. Because Object is a reference type, an empty array makes Max
    ''' return Nothing rather than throw, so it does not reach the Catch.
    ''' </summary>
    Function SafeMax(ByVal a() As Object) As Object
        Try
            Return a.Max
        Catch
            Return DBNull.Value
        End Try
    End Function

    Function SafeMin(ByVal a() As Object) As Object
        Try
            Return a.Min
        Catch
            Return DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' Returns the largest projected value, not the element that produced it. With a value-type
    ''' TResult, an empty array makes Max throw, and the Catch turns that into DBNull.
    ''' </summary>
    Function SafeMaxBy(Of TResult)(ByVal a() As Object, ByVal selector As Func(Of Object, TResult)) As Object
        Try
            Return a.Max(selector)
        Catch
            Return DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' Mirrors SafeMaxBy. The result is the smallest selector result, and any failure, including an
    ''' empty array with a value-type TResult, becomes DBNull.
    ''' </summary>
    Function SafeMinBy(Of TResult)(ByVal a() As Object, ByVal selector As Func(Of Object, TResult)) As Object
        Try
            Return a.Min(selector)
        Catch
            Return DBNull.Value
        End Try
    End Function

    ''' <summary>
    ''' Only DBNull entries are skipped; IsDBNull(Nothing) is False. So for {DBNull, Nothing, 5},
    ''' Nothing is picked first and If turns it into DBNull, not 5. An array with no non-DBNull
    ''' entries also gives DBNull.
    ''' </summary>
    Function FirstNonNull(ByVal a() As Object) As Object
        Return If((From value In a Where Not IsDBNull(value)).FirstOrDefault(), DBNull.Value)
    End Function

    ''' <summary>
    ''' A value that SqlDataProcessor cannot read as an Integer becomes DBNull, so a bad input
    ''' yields a SQL null rather than an error. The two functions below follow the same pattern for
    ''' Double and Date.
    ''' </summary>
    Function ToIntegerOrNull(ByVal a As Object) As Object
        Dim result As Integer
        If SqlDataProcessor.TryGetInt(a, result) Then Return result
        Return DBNull.Value
    End Function

    Function ToDoubleOrNull(ByVal a As Object) As Object
        Dim result As Double
        If SqlDataProcessor.TryGetDouble(a, result) Then Return result
        Return DBNull.Value
    End Function

    Function ToDateOrNull(ByVal a As Object) As Object
        Dim result As Date
        If SqlDataProcessor.TryGetDateTime(a, result) Then Return result
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Unlike the conversions above, this never gives DBNull. It always returns the boxed result of
    ''' IsTruthy.
    ''' </summary>
    Function ToBooleanValue(ByVal a As Object) As Object
        Return SqlDataProcessor.IsTruthy(a)
    End Function

    ''' <summary>
    ''' Compile the node tree passed into a flat list of values for the expression engine.
    ''' </summary>
    Public Function BuildCommand(ByVal colFunction As CommandRequest, _
                                 ByVal colParameters As SharePointParameterCollection, _
                                 ByVal lFields As List(Of ItemIdentity), _
                                 ByVal rColumns As DataColumnCollection) As ValueHolder

        ' Only the left child is compiled, as it holds the argument list. The node's own text
        ' names the function and is stored separately.
        Dim lArguments As New List(Of Object)
        CompileArgumentNode(colFunction.LeftChild, lArguments, colParameters, lFields, rColumns)

        Dim colExpression As New ValueHolder

        ' The name is upper-cased so every compiled holder carries one casing of the function
        ' name.
        colExpression.Text = colFunction.Text.ToUpper
        colExpression.Values = lArguments
        Return colExpression

    End Function

    ''' <summary>
    ''' Recursively compile the node passed.
    ''' </summary>
    Private Sub CompileArgumentNode(ByVal colSourceNode As CommandRequest, _
                                    ByVal lExpression As List(Of Object), _
                                    ByVal colParameters As SharePointParameterCollection, _
                                    ByVal lFields As List(Of ItemIdentity), _
                                    ByVal rColumns As DataColumnCollection)

        ' A missing child compiles to nothing, so a call with no arguments yields an empty Values
        ' list.
        If colSourceNode Is Nothing Then
            Exit Sub
        End If

        Select Case colSourceNode.OperationType
            ' Commas only join arguments. Recursing into the left side before the right appends
            ' the leaves in written order, so f(a, b, c) gives [a, b, c] whichever way the commas
            ' nest.
            Case SqlTokenKind.DELIMITER_COMMA
                CompileArgumentNode(colSourceNode.LeftChild, lExpression, colParameters, lFields, rColumns)
                CompileArgumentNode(colSourceNode.RightChild, lExpression, colParameters, lFields, rColumns)
            Case SqlTokenKind.EXPRESSION_FIELD, SqlTokenKind.EXPRESSION_FIELD_DELIMITER
                ' A field is resolved to its column position once, here, and stored in an IntBox
                ' so evaluation can read each row by index. Passing Nothing as the context text
                ' selects the default-query error messages.
                lExpression.Add(New IntBox With {.Value = FindColumnIndex(colSourceNode, lFields, rColumns, Nothing)})
            Case SqlTokenKind.EXPRESSION_CLIENT_FUNCTION
                ' A nested client function becomes a single element: its own ValueHolder with its
                ' own compiled arguments.
                lExpression.Add(BuildCommand(colSourceNode, colParameters, lFields, rColumns))
            ' A function node is not evaluated here. It is looked up as a catalogue field whose
            ' SourceText equals the node's text and then read as a column, like a plain field.
            Case SqlTokenKind.EXPRESSION_FUNCTION
                lExpression.Add(New IntBox With {.Value = FindColumnIndex(colSourceNode, lFields, rColumns, Nothing)})
            Case SqlTokenKind.EXPRESSION_VARCHAR, _
                 SqlTokenKind.EXPRESSION_NUMERIC, _
                 SqlTokenKind.EXPRESSION_BOOLEAN, _
                 SqlTokenKind.EXPRESSION_DELIMITED_LIST, _
                 SqlTokenKind.EXPRESSION_ASTERISK, _
                 SqlTokenKind.EXPRESSION_PARAMETER, _
                 SqlTokenKind.EXPRESSION_NULL

                ' Literals, lists, parameters, asterisks and nulls are evaluated now, and the
                ' compiled list keeps the resulting values.
                lExpression.Add(EvaluateValue(colSourceNode, colParameters))

            Case SqlTokenKind.CALL, _
                 SqlTokenKind.INNER_JOIN, _
                 SqlTokenKind.LEFT_JOIN, _
                 SqlTokenKind.ON, _
                 SqlTokenKind.REGEXP, _
                 SqlTokenKind.NOT_IN, _
                 SqlTokenKind.NOT_LIKE, _
                 SqlTokenKind.CONTAINS, _
                 SqlTokenKind.NOT_CONTAINS, _
                 SqlTokenKind.LIKE_ENDS_WITH, _
                 SqlTokenKind.NOT_LIKE_ENDS_WITH, _
                 SqlTokenKind.NOT, _
                 SqlTokenKind.EXPLAIN, _
                 SqlTokenKind.UNION, _
                 SqlTokenKind.UNION_DISTINCT, _
                 SqlTokenKind.LAST_INSERT_ID, _
                 SqlTokenKind.EXPRESSION_TABLE, _
                 SqlTokenKind.DELIMITER_TABLE, _
                 SqlTokenKind.INSERT, _
                 SqlTokenKind.UPDATE, _
                 SqlTokenKind.DELETE, _
                 SqlTokenKind.FROM, _
                 SqlTokenKind.WHERE, _
                 SqlTokenKind.SET, _
                 SqlTokenKind.VALUES, _
                 SqlTokenKind.GROUP_BY, _
                 SqlTokenKind.ORDER_BY, _
                 SqlTokenKind.ORDER_BY_EXPRESSION, _
                 SqlTokenKind.ORDER_BY_EXPRESSION_ASC, _
                 SqlTokenKind.ORDER_BY_EXPRESSION_DESC, _
                 SqlTokenKind.LIMIT, _
                 SqlTokenKind.SHOW_TABLES, _
                 SqlTokenKind.SHOW_FIELDS, _
                 SqlTokenKind.SHOW_VIEWS, _
                 SqlTokenKind.SHOW_CONTENT_TYPES, _
                 SqlTokenKind.AS, _
                 SqlTokenKind.EXPRESSION_DEFAULT, _
                 SqlTokenKind.USE
                ' Statement-level tokens are rejected with the same message as any other unhandled
                ' kind. Both branches throw a plain Exception, unlike EvaluateValue, which throws
                ' QueryException.
                Throw New Exception(String.Format(Localisation.ResourceManager.GetString("UnknownExpression"), colSourceNode.OperationType.ToString))

            Case Else
                Throw New Exception(String.Format(Localisation.ResourceManager.GetString("UnknownExpression"), colSourceNode.OperationType.ToString))
        End Select

    End Sub

    Public Function EvaluateValue(ByVal colSourceNode As CommandRequest, ByVal colParameters As SharePointParameterCollection) As Object

        Select Case colSourceNode.OperationType
            Case SqlTokenKind.EXPRESSION_BOOLEAN
                ' Boolean.Parse accepts "true" or "false" in any casing. Any other text throws
                ' FormatException.
                Return Boolean.Parse(colSourceNode.Text)
            Case SqlTokenKind.EXPRESSION_NULL
                Return DBNull.Value
            Case SqlTokenKind.EXPRESSION_VARCHAR
                Return colSourceNode.Text
            Case SqlTokenKind.EXPRESSION_NUMERIC
                Dim dDoubleVal As Double
                Dim iIntVal As Integer
                ' Integer is tried first, so "42" gives Integer 42. "1.5" and "3000000000" fail as
                ' Int32 and are parsed as Double with the invariant culture, where the period is
                ' the decimal separator. Text that fits neither stays a String.
                If Integer.TryParse(colSourceNode.Text, iIntVal) Then
                    Return iIntVal
                ElseIf (Double.TryParse(colSourceNode.Text, Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture().NumberFormat, dDoubleVal)) Then
                    Return dDoubleVal
                Else
                    Return colSourceNode.Text
                End If
            Case SqlTokenKind.EXPRESSION_DELIMITED_LIST
                Dim colChild As CommandRequest
                Dim lValues As New List(Of Object)
                ' Walks the chain down its right children. Each comma node contributes its left
                ' child, and a non-comma node contributes itself. For a right-nested Comma(1,
                ' Comma(2, 3)) this adds 1, then 2, then 3. Nested lists come back as nested
                ' List(Of Object).
                colChild = colSourceNode.LeftChild
                While Not colChild Is Nothing
                    If colChild.OperationType = SqlTokenKind.DELIMITER_COMMA Then
                        lValues.Add(EvaluateValue(colChild.LeftChild, colParameters))
                    Else
                        lValues.Add(EvaluateValue(colChild, colParameters))
                    End If
                    colChild = colChild.RightChild
                End While
                Return lValues

            Case SqlTokenKind.EXPRESSION_PARAMETER
                ' Contains is checked before the indexer, so an unknown name or a missing
                ' collection raises the ParameterNotDefined error rather than a lookup failure.
                If colParameters Is Nothing OrElse Not colParameters.Contains(colSourceNode.Text) Then
                    Throw SharepointConnectorException.CreateInvalidOperationException(String.Format(Localisation.ResourceManager.GetString("ParameterNotDefined"), colSourceNode.Text))
                End If
                Return colParameters(colSourceNode.Text).Value
            Case SqlTokenKind.EXPRESSION_ASTERISK
                ' An asterisk is represented by the shared NullSentinel instance, not by a data
                ' value.
                Return NullSentinel.Instance
            Case Else
                Throw New QueryException(String.Format(Localisation.ResourceManager.GetString("UnknownExpression"), colSourceNode.OperationType.ToString))
        End Select

    End Function

    ''' <summary>
    ''' Find the field passed in the field catalogue and return its index within the columns.
    ''' </summary>
    Public Function FindColumnIndex(ByVal colSourceNode As CommandRequest, _
                                    ByVal lFields As List(Of ItemIdentity), _
                                    ByVal rColumns As DataColumnCollection, _
                                    ByVal Text As String) As Integer

        'Find the field name.
        Const iNotFound As Integer = -1
        ' Both Find methods below repeat this lookup. A plain name is matched with MatchesName,
        ' and a qualified name uses MatchesIdentity with the left and right child texts. Functions
        ' need a catalogue entry whose SourceText equals the node's ToString. The first match
        ' wins, and any other node kind leaves colField as Nothing and so reports UnknownField.
        Dim colField As ItemIdentity = Nothing
        Dim iFieldNo As Integer = iNotFound

        If lFields Is Nothing Then
            Throw New ArgumentNullException(NameOf(lFields))
        End If
        If rColumns Is Nothing Then
            Throw New ArgumentNullException(NameOf(rColumns))
        End If

        If (colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FIELD) Then
            colField = (From c As ItemIdentity In lFields Where c.MatchesName(colSourceNode.Text)).FirstOrDefault
        ElseIf (colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FIELD_DELIMITER) Then
            colField = (From c As ItemIdentity In lFields Where c.MatchesIdentity(colSourceNode.LeftChild.Text, colSourceNode.RightChild.Text)).FirstOrDefault
        ElseIf (colSourceNode.OperationType = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION OrElse colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FUNCTION) Then
            colField = (From c As ItemIdentity In lFields Where c.SourceText = colSourceNode.ToString).FirstOrDefault
        End If

        If colField Is Nothing Then
            ' A non-empty Text names the clause being checked and is added to the message as a
            ' second argument.
            If Not String.IsNullOrEmpty(Text) Then
                Throw New QueryException(String.Format(Localisation.ResourceManager.GetString("UnknownField"), colSourceNode.ToString, Text))
            Else
                Throw New QueryException(String.Format(Localisation.ResourceManager.GetString("UnknownField"), colSourceNode.ToString))
            End If
        End If

        ' The catalogue entry is turned into a column name with ResolveName, and IndexOf returns
        ' -1 when the column is absent. So a field known to the catalogue but not among the
        ' fetched columns still fails here, with a separate message.
        iFieldNo = rColumns.IndexOf(colField.ResolveName())
        If (iFieldNo = iNotFound) Then
            If Not String.IsNullOrEmpty(Text) Then
                Throw New QueryException(String.Format(Localisation.ResourceManager.GetString("FieldIsNotAvailableForTestInClause"), colField.ResolveName(), Text))
            Else
                Throw New QueryException(String.Format(Localisation.ResourceManager.GetString("FieldIsNotAvailableForTestInDefaultQuery"), colField.ResolveName()))
            End If
        End If

        Return iFieldNo

    End Function

    Public Function GetColumnOrdinal(ByVal colSourceNode As CommandRequest, rColumns As DataColumnCollection, ByVal Text As String) As Integer

        ' Skips the catalogue and looks the name up directly in the columns. Any node that is not
        ' a plain or qualified field, including Nothing, returns -1 instead of throwing.
        If colSourceNode IsNot Nothing AndAlso (colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FIELD Or colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FIELD_DELIMITER) Then
            If rColumns Is Nothing Then
                Throw New QueryException(String.Format(Localisation.ResourceManager.GetString("InvalidInSingleTableContext"), colSourceNode.Text, Text))
            End If

            Dim filteredColumn As DataColumn
            If colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FIELD Then
                filteredColumn = rColumns.Item(colSourceNode.Text)
            Else
                ' For a qualified name only the right child, the column part, is looked up, so the
                ' qualifier plays no part in the match.
                filteredColumn = rColumns.Item(colSourceNode.RightChild.Text)
            End If
            ' The string indexer of DataColumnCollection returns Nothing for an unknown name, so
            ' this check turns that into a query error.
            If filteredColumn Is Nothing Then
                Throw New QueryException(String.Format(Localisation.ResourceManager.GetString("FieldIsNotAvailableForTestInClause"), colSourceNode.ToString, Text))
            Else
                Return filteredColumn.Ordinal
            End If
        End If

        Return -1

    End Function

    ''' <summary>
    ''' Find the field passed in the field catalogue and return its resolved name.
    ''' </summary>
    Public Function FindColumnName(ByVal colSourceNode As CommandRequest, _
                                   ByVal lFields As List(Of ItemIdentity), _
                                   ByVal Text As String) As String

        'Find the field name.
        Dim colField As ItemIdentity = Nothing

        ' Does the same catalogue lookup as FindColumnIndex but stops at the resolved name. It
        ' needs no column collection, and the field does not have to be among the fetched columns.
        If lFields Is Nothing Then
            Throw New ArgumentNullException(NameOf(lFields))
        End If

        If (colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FIELD) Then
            colField = (From c As ItemIdentity In lFields Where c.MatchesName(colSourceNode.Text)).FirstOrDefault
        ElseIf (colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FIELD_DELIMITER) Then
            colField = (From c As ItemIdentity In lFields Where c.MatchesIdentity(colSourceNode.LeftChild.Text, colSourceNode.RightChild.Text)).FirstOrDefault
        ElseIf (colSourceNode.OperationType = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION OrElse colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FUNCTION) Then
            colField = (From c As ItemIdentity In lFields Where c.SourceText = colSourceNode.ToString).FirstOrDefault
        End If

        If colField Is Nothing Then
            If Not String.IsNullOrEmpty(Text) Then
                Throw New QueryException(String.Format(Localisation.ResourceManager.GetString("UnknownField"), colSourceNode.ToString, Text))
            Else
                Throw New QueryException(String.Format(Localisation.ResourceManager.GetString("UnknownField"), colSourceNode.ToString))
            End If
        End If

        Return colField.ResolveName()

    End Function

    ''' <summary>
    ''' Find the field passed in the field catalogue.
    ''' </summary>
    Public Function FindColumn(ByVal colSourceNode As CommandRequest, _
                               ByVal lFields As List(Of ItemIdentity)) As ItemIdentity

        'Find the field name.
        Dim colField As ItemIdentity = Nothing

        ' Returns the catalogue entry itself. Its error message never includes context text,
        ' because this method takes none.
        If lFields Is Nothing Then
            Throw New ArgumentNullException(NameOf(lFields))
        End If

        If (colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FIELD) Then
            colField = (From c As ItemIdentity In lFields Where c.MatchesName(colSourceNode.Text)).FirstOrDefault
        ElseIf (colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FIELD_DELIMITER) Then
            colField = (From c As ItemIdentity In lFields Where c.MatchesIdentity(colSourceNode.LeftChild.Text, colSourceNode.RightChild.Text)).FirstOrDefault
        ElseIf (colSourceNode.OperationType = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION OrElse colSourceNode.OperationType = SqlTokenKind.EXPRESSION_FUNCTION) Then
            colField = (From c As ItemIdentity In lFields Where c.SourceText = colSourceNode.ToString).FirstOrDefault
        End If

        If colField Is Nothing Then
            Throw New QueryException(String.Format(Localisation.ResourceManager.GetString("UnknownField"), colSourceNode.ToString))
        End If

        Return colField

    End Function

End Module

''' <summary>
''' Equality comparer that compares strings case insensitively and all other values as they are.
''' </summary>
Friend NotInheritable Class CaseInsensitiveValueComparer
    Implements IEqualityComparer(Of Object)

    Public Overloads Function Equals(ByVal x As Object, ByVal y As Object) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of Object).Equals

        ' Only a string-to-string pair is compared ignoring case, under the invariant culture. A
        ' mixed pair such as "1" and 1 falls through to Object.Equals and is unequal. Two DBNull
        ' values are equal because DBNull.Value is a single instance.
        If TypeOf (x) Is String Then
            If TypeOf (y) Is String Then
                Return String.Compare(DirectCast(x, String), DirectCast(y, String), StringComparison.InvariantCultureIgnoreCase) = 0
            End If
        End If
        Return Object.Equals(x, y)
    End Function

    Public Overloads Function GetHashCode(ByVal obj As Object) As Integer Implements System.Collections.Generic.IEqualityComparer(Of Object).GetHashCode
        ' Hashes must agree with Equals, so strings are hashed by the same case-insensitive
        ' comparer, making "ABC" and "abc" collide. Nothing hashes to 0.
        If obj Is Nothing Then Return 0
        If TypeOf obj Is String Then Return StringComparer.InvariantCultureIgnoreCase.GetHashCode(obj)
        Return obj.GetHashCode
    End Function

End Class

''' <summary>
''' Sort comparer that sorts DbNulls to the start of a sort (akin to SQL Server's 
'''   default for 'ORDER BY').  Other values are compared with the default comparer.
''' </summary>
Friend NotInheritable Class DbNullAwareComparer
    Implements IComparer(Of Object)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer(Of Object).Compare
        ' DBNull sorts before every other value, so {3, DBNull, 1} sorts as DBNull, 1, 3. A
        ' Nothing compared with DBNull gets 1, so it lands after DBNull. Against anything else,
        ' Comparer.Default puts Nothing first.
        If TypeOf (x) Is DBNull Then
            If TypeOf (y) Is DBNull Then
                Return 0
            Else
                Return -1
            End If
        End If

        If TypeOf (y) Is DBNull Then Return 1

        ' Comparer.Default compares strings with the current culture and case-sensitively, unlike
        ' the equality comparer above. It throws ArgumentException when neither value implements
        ' IComparable.
        Return System.Collections.Comparer.Default.Compare(x, y)
    End Function

End Class

''' <summary>
''' Equality comparer that compares two rows column by column.
''' </summary>
Friend NotInheritable Class DataRowComparer

    Implements IEqualityComparer(Of DataRow)
    ''' <summary>
    ''' A shared ready-made instance, so callers do not need to build their own.
    ''' </summary>
    Public Shared ReadOnly [Default] As New DataRowComparer()
    Dim DbNullEqualityComparer As New CaseInsensitiveValueComparer

    Public Overloads Function Equals(ByVal x As DataRow, ByVal y As DataRow) As Boolean Implements IEqualityComparer(Of DataRow).Equals

        ' The loop takes its column count from x and reads y at the same positions, so both rows
        ' are expected to share one column layout. String cells that differ only in case count as
        ' equal.
        For iCol = 0 To x.Table.Columns.Count - 1
            If Not DbNullEqualityComparer.Equals(x(iCol), y(iCol)) Then
                Return False
            End If
        Next

        Return True
    End Function

    Public Overloads Function GetHashCode(ByVal obj As System.Data.DataRow) As Integer Implements IEqualityComparer(Of DataRow).GetHashCode
        Dim iResult As Integer = 0

        For iCol = 0 To obj.Table.Columns.Count - 1
            ' Each cell is hashed with the same comparer that Equals uses, which keeps equal rows
            ' on equal hashes. XOR ignores column order and cancels repeats, so rows (1, 2) and
            ' (2, 1) share a hash, and ("a", "a") hashes to 0.
            iResult = iResult Xor DbNullEqualityComparer.GetHashCode(obj(iCol))
        Next

        Return iResult

    End Function

End Class
