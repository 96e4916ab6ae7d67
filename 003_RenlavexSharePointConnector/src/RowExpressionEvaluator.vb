''' <summary>
''' Evaluates query expression trees made of ValueHolder nodes against row arrays. EvaluateRow fills
''' every computed column of one DataRow, and AggregateGroup collapses a group of row arrays into
''' one row by running aggregate functions. Both read arguments through Digest and DigestEx, which
''' resolve each argument as one of three things: a column index held in an IntBox, a nested
''' expression evaluated recursively through Visit, or a literal. Most failed conversions in Visit
''' fall through to DBNull, while wrong argument counts, unknown functions and misplaced aggregates
''' raise QueryException. GetResultType maps a function name to a static column type without
''' evaluating anything.
''' </summary>
Friend NotInheritable Class RowExpressionEvaluator

    ''' <summary>
    ''' Set once when the evaluator is created, so GETDATE and TRUNC give every row evaluated by one
    ''' instance the same instant.
    ''' </summary>
    Private _timestamp As DateTime = DateTime.Now
    ''' <summary>
    ''' Walked in the dictionary's enumeration order by both EvaluateRow and AggregateGroup; each
    ''' value is the expression whose Text names the function to run.
    ''' </summary>
    Private computedColumns As Dictionary(Of Integer, ValueHolder)
    ''' <summary>
    ''' Read only by AggregateGroup, which checks the DataType of the result column (indexed by the
    ''' computedColumns key) to decide whether MAX, SUM, STDEV and VARIANCE yield a number or
    ''' DBNull.
    ''' </summary>
    Private columns As DataColumnCollection
    Private _parameters As Renlavex.SharePointConnector.Data.SharePointParameterCollection

    ''' <summary>
    ''' Each key of computedColumns is the index in the row array that receives the result of its
    ''' expression.
    ''' </summary>
    Public Sub New(ByVal computedColumns As Dictionary(Of Integer, ValueHolder), _
                   ByVal columns As DataColumnCollection, _
                   ByVal parameters As Renlavex.SharePointConnector.Data.SharePointParameterCollection)
        MyBase.New()
        Me.computedColumns = computedColumns
        Me.columns = columns
        Me._parameters = parameters
    End Sub

    ''' <summary>
    ''' Produces a grouping with exactly one row: the first row of the group, with each aggregate
    ''' slot overwritten by its result. Values must hold at least one row, because First throws on
    ''' an empty sequence, and it is enumerated once per aggregate, so it must be re-enumerable.
    ''' Expressions whose Text is not an aggregate listed here are not evaluated and keep the first
    ''' row's value.
    ''' </summary>
    Public Function AggregateGroup(ByVal key As Object, ByVal values As IEnumerable(Of Object())) As IGrouping(Of Object, Object())

        ' The first row doubles as the output row, so grouping columns that are not aggregated
        ' carry that row's values into the result.
        Dim parameters = values.First()

        For Each pair In Me.computedColumns
            Select Case pair.Value.Text
                ' Counts rows whose argument is not DBNull; a NullSentinel argument makes Digest
                ' throw instead of being counted.
                Case "COUNT"
                    Me.ValidateArguments(pair.Value, 1, 1)
                    parameters(pair.Key) = values.Count(Function(p)
                                                          Return Not Convert.IsDBNull(Me.Digest(0, p, pair.Value))
                                                      End Function)
                ' Unlike MAX, MIN is not gated on column type: it compares the raw argument values
                ' with the default comparer, so it can return a string or date as well as a
                ' number.
                Case "MIN"
                    Me.ValidateArguments(pair.Value, 1, 1)
                    parameters(pair.Key) = values.Min(Function(p)
                                                          Return Me.Digest(0, p, pair.Value)
                                                      End Function)
                Case "MAX"
                    Me.ValidateArguments(pair.Value, 1, 1)

                    ' The gate tests the type of the result column, not of the argument. Decimal,
                    ' DateTime and String columns are not listed, so MAX into a Decimal column
                    ' gives DBNull.
                    Select Case Type.GetTypeCode(Me.columns(pair.Key).DataType)
                        Case TypeCode.SByte,
                             TypeCode.Byte,
                             TypeCode.Int16,
                             TypeCode.UInt16,
                             TypeCode.Int32,
                             TypeCode.UInt32,
                             TypeCode.Int64,
                             TypeCode.UInt64,
                             TypeCode.Single,
                             TypeCode.Double
                            ' Every argument is widened to Double, so integer input such as 3 and
                            ' 7 yields 7.0 rather than an Integer.
                            parameters(pair.Key) = values.Max(Function(p)
                                                                      Return Convert.ToDouble(Me.Digest(0, p, pair.Value))
                                                                  End Function)

                        Case Else
                            parameters(pair.Key) = DBNull.Value
                    End Select

                ' Same numeric gate and Double widening as MAX; values 1, 2 and 3 sum to 6.0.
                Case "SUM"
                    Me.ValidateArguments(pair.Value, 1, 1)
                    Select Case Type.GetTypeCode(Me.columns(pair.Key).DataType)
                        Case TypeCode.SByte,
                             TypeCode.Byte,
                             TypeCode.Int16,
                             TypeCode.UInt16,
                             TypeCode.Int32,
                             TypeCode.UInt32,
                             TypeCode.Int64,
                             TypeCode.UInt64,
                             TypeCode.Single,
                             TypeCode.Double
                            parameters(pair.Key) = values.Sum(Function(p)
                                                                  Return Convert.ToDouble(Me.Digest(0, p, pair.Value))
                                                              End Function)

                        Case Else
                            parameters(pair.Key) = DBNull.Value
                    End Select
                ' Uses DigestEx rather than Digest, so NullSentinel arguments are counted instead
                ' of raising QueryException; only DBNull is skipped.
                Case "COUNT_ALL"
                    Me.ValidateArguments(pair.Value, 1, 1)
                    parameters(pair.Key) = values.Select(Function(p)
                                                             Return Me.DigestEx(0, p, pair.Value)
                                                         End Function).Where(Function(p)
                                                                                 Return Not Convert.IsDBNull(p)
                                                                             End Function).Count()
                ' Distinct relies on the default equality of the boxed values, so arguments 1, 1,
                ' 2 and DBNull count as 2.
                Case "COUNT_DISTINCT"
                    Me.ValidateArguments(pair.Value, 1, 1)
                    parameters(pair.Key) = values.Select(Function(p)
                                                             Return Me.DigestEx(0, p, pair.Value)
                                                         End Function).Where(Function(p)
                                                                                 Return Not Convert.IsDBNull(p)
                                                                             End Function).Distinct().Count()

                Case "STRING_AGG"
                    Me.ValidateArguments(pair.Value, 1, 2)
                    ' The optional second argument is evaluated once against the first row, not
                    ' per row, so a per-row delimiter is not supported.
                    Dim del As String = ","
                    If pair.Value.Values.Count = 2 Then
                        del = Convert.ToString(Me.Digest(1, parameters, pair.Value))
                    End If

                    Dim tmp As IEnumerable(Of Object) = values.Select(Function(p)
                                                                          Return Me.Digest(0, p, pair.Value)
                                                                      End Function).Where(Function(p)
                                                                                              Return Not Convert.IsDBNull(p)
                                                                                          End Function)
                    ' Count and Aggregate each enumerate the lazy query, so the argument is
                    ' evaluated twice per row.
                    If tmp.Count > 0 Then
                        ' Aggregate without a seed returns a lone element unchanged, so a group
                        ' with the single value 5 keeps Integer 5, while "a", DBNull and "b" with
                        ' delimiter "-" give "a-b".
                        parameters(pair.Key) = tmp.Aggregate(Function(v1, v2) Convert.ToString(v1) & del & Convert.ToString(v2))
                    Else
                        parameters(pair.Key) = DBNull.Value
                    End If

                ' DBNull values are dropped; a group with no other values yields an empty Object
                ' array, not DBNull.
                Case "ARRAY_AGG"
                    Me.ValidateArguments(pair.Value, 1, 1)
                    parameters(pair.Key) = values.Select(Function(v)
                                                             Return Me.Digest(0, v, pair.Value)
                                                         End Function).Where(Function(v)
                                                                                 Return Not Convert.IsDBNull(v)
                                                                             End Function).ToArray()

                ' Same numeric gate as MAX; the computation itself is delegated to
                ' DataFunctions.StandardDeviation over the Double-widened values.
                Case "STDEV"
                    Me.ValidateArguments(pair.Value, 1, 1)
                    Select Case Type.GetTypeCode(Me.columns(pair.Key).DataType)
                        Case TypeCode.SByte,
                             TypeCode.Byte,
                             TypeCode.Int16,
                             TypeCode.UInt16,
                             TypeCode.Int32,
                             TypeCode.UInt32,
                             TypeCode.Int64,
                             TypeCode.UInt64,
                             TypeCode.Single,
                             TypeCode.Double
                            parameters(pair.Key) = DataFunctions.StandardDeviation(values.Select(Function(p)
                                                                                                     Return Convert.ToDouble(Me.Digest(0, p, pair.Value))
                                                                                                 End Function))

                        Case Else
                            parameters(pair.Key) = DBNull.Value
                    End Select

                ' Same numeric gate as MAX, with the Double-widened values passed to
                ' DataFunctions.Variance.
                Case "VARIANCE"
                    Me.ValidateArguments(pair.Value, 1, 1)
                    Select Case Type.GetTypeCode(Me.columns(pair.Key).DataType)
                        Case TypeCode.SByte,
                             TypeCode.Byte,
                             TypeCode.Int16,
                             TypeCode.UInt16,
                             TypeCode.Int32,
                             TypeCode.UInt32,
                             TypeCode.Int64,
                             TypeCode.UInt64,
                             TypeCode.Single,
                             TypeCode.Double
                            parameters(pair.Key) = DataFunctions.Variance(values.Select(Function(p)
                                                                                            Return Convert.ToDouble(Me.Digest(0, p, pair.Value))
                                                                                        End Function))

                        Case Else
                            parameters(pair.Key) = DBNull.Value
                    End Select
            End Select
        Next

        ' The key is passed through unchanged; the grouping always wraps just the one rebuilt row.
        Return New RowGrouping(Of Object)(key, New Object()() {parameters})
    End Function

    ''' <summary>
    ''' Evaluates each computed column and writes the result into its slot of the row array. Because
    ''' results are stored as they are produced, an expression that references another computed
    ''' column's index sees the computed value only if that entry was enumerated earlier.
    ''' </summary>
    Public Function EvaluateRow(ByVal row As DataRow) As Object()
        Dim value As Object() = row.ItemArray
        For Each pair In Me.computedColumns
            value(pair.Key) = Me.Visit(value, pair.Value)
        Next
        Return value
    End Function

    ''' <summary>
    ''' Scalar function dispatcher, called for each top-level computed column and recursively for
    ''' nested arguments. Cases that fail a conversion leave the Select Case without returning and
    ''' reach the final DBNull, so a non-numeric LEFT length or an unparsable date gives DBNull
    ''' instead of an error.
    ''' </summary>
    Private Function Visit(ByVal v As Object(),
                           ByVal expression As ValueHolder) As Object
        Select Case expression.Text
            ' The string functions convert their argument with Convert.ToString first, so DBNull
            ' input does not come back as DBNull.
            Case "LENGTH"
                Me.ValidateArguments(expression, 1, 1)
                Return Convert.ToString(Me.Digest(0, v, expression)).Length

            Case "LOWER"
                Me.ValidateArguments(expression, 1, 1)
                ' ToLower and ToUpper use the current culture.
                Return Convert.ToString(Me.Digest(0, v, expression)).ToLower()

            Case "UPPER"
                Me.ValidateArguments(expression, 1, 1)
                Return Convert.ToString(Me.Digest(0, v, expression)).ToUpper()

            Case "TRIM"
                Me.ValidateArguments(expression, 1, 1)
                Return Convert.ToString(Me.Digest(0, v, expression)).Trim()

            Case "LTRIM"
                Me.ValidateArguments(expression, 1, 1)
                Return Convert.ToString(Me.Digest(0, v, expression)).TrimStart()

            Case "RTRIM"
                Me.ValidateArguments(expression, 1, 1)
                Return Convert.ToString(Me.Digest(0, v, expression)).TrimEnd()

            Case "LEFT"
                Me.ValidateArguments(expression, 2, 2)
                Dim len As Integer
                ' When the length cannot be read as an integer, the case falls through and the
                ' result is DBNull.
                If SqlDataProcessor.TryGetInt(Me.Digest(1, v, expression), len) Then
                    Return DataFunctions.Left(Convert.ToString(Me.Digest(0, v, expression)), len)
                End If

            Case "RIGHT"
                Me.ValidateArguments(expression, 2, 2)
                Dim len As Integer
                If SqlDataProcessor.TryGetInt(Me.Digest(1, v, expression), len) Then
                    Return DataFunctions.Right(Convert.ToString(Me.Digest(0, v, expression)), len)
                End If

            ' Case-insensitive and zero-based, returning -1 when not found: INDEXOF of "Hello" and
            ' "L" gives 2.
            Case "INDEXOF"
                Me.ValidateArguments(expression, 2, 2)
                Return Convert.ToString(Me.Digest(0, v, expression)).IndexOf(
                                        Convert.ToString(Me.Digest(1, v, expression)),
                                        StringComparison.InvariantCultureIgnoreCase
                                                )
            Case "REPLACE"
                Me.ValidateArguments(expression, 3, 3)
                ' String.Replace here is ordinal and case-sensitive, unlike INDEXOF.
                Return Convert.ToString(Me.Digest(0, v, expression)).Replace(
                                        Convert.ToString(Me.Digest(1, v, expression)),
                                        Convert.ToString(Me.Digest(2, v, expression)))
            Case "CAST"
                Me.ValidateArguments(expression, 2, 2)
                ' The type name is upper-cased, so 'int' and 'INT' behave alike; a value that
                ' fails its conversion falls through to DBNull.
                Dim typeName As String = Convert.ToString(Me.Digest(1, v, expression)).ToUpper()
                Select Case typeName
                    Case "DATETIME"
                        Dim i As DateTime
                        If SqlDataProcessor.TryGetDateTime(Me.Digest(0, v, expression), i) Then Return i

                    Case "BOOLEAN"
                        Return SqlDataProcessor.IsTruthy(Me.Digest(0, v, expression))

                    Case "DOUBLE", "SINGLE"
                        Dim i As Double
                        If SqlDataProcessor.TryGetDouble(Me.Digest(0, v, expression), i) Then Return i

                    Case "INT"
                        Dim i As Integer
                        If SqlDataProcessor.TryGetInt(Me.Digest(0, v, expression), i) Then Return i

                    Case "STR", "STRING"
                        'すでに文字列に解されているものだから・・・
                        Return Convert.ToString(Me.Digest(0, v, expression))

                    Case Else
                        ' An unknown type name is a query error rather than DBNull; the
                        ' expression's string form is put into the message.
                        Throw New QueryException(String.Format("{0} 関数の第２引数に指定されたデータ型名は不正です。", expression))
                End Select
            Case "YEAR"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As DateTime
                If SqlDataProcessor.TryGetDateTime(Me.Digest(0, v, expression), value) Then Return value.Year

            Case "MONTH"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As DateTime
                If SqlDataProcessor.TryGetDateTime(Me.Digest(0, v, expression), value) Then Return value.Month

            Case "DAY"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As DateTime
                If SqlDataProcessor.TryGetDateTime(Me.Digest(0, v, expression), value) Then Return value.Day

            Case "HOUR"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As DateTime
                If SqlDataProcessor.TryGetDateTime(Me.Digest(0, v, expression), value) Then Return value.Hour

            Case "MINUTE"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As DateTime
                If SqlDataProcessor.TryGetDateTime(Me.Digest(0, v, expression), value) Then Return value.Minute

            Case "SECOND"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As DateTime
                If SqlDataProcessor.TryGetDateTime(Me.Digest(0, v, expression), value) Then Return value.Second

            Case "DAYOFWEEK"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As DateTime
                ' DayOfWeek numbering: Sunday is 0 and Saturday is 6.
                If SqlDataProcessor.TryGetDateTime(Me.Digest(0, v, expression), value) Then Return CType(value.DayOfWeek, Integer)

            Case "STR_DAYOFWEEK"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As DateTime
                ' Invariant culture names, so the result is always English, such as "Sunday",
                ' whatever the current culture.
                If SqlDataProcessor.TryGetDateTime(Me.Digest(0, v, expression), value) Then Return Globalization.CultureInfo.InvariantCulture.DateTimeFormat.DayNames(CType(value.DayOfWeek, Integer))

            Case "WEEKOFYEAR"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As DateTime
                ' Weeks start on Monday and week 1 is the first week with at least four days in
                ' the new year; this calendar method can still report week 53 for late-December
                ' days that ISO 8601 places in week 1.
                If SqlDataProcessor.TryGetDateTime(Me.Digest(0, v, expression), value) Then Return Globalization.CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(value, Globalization.CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)

            Case "FORMAT"
                Me.ValidateArguments(expression, 2, 2)
                Dim value As DateTime
                ' A non-date first argument gives DBNull; an invalid format string raises
                ' FormatException, which is turned into DBNull.
                If SqlDataProcessor.TryGetDateTime(Me.Digest(0, v, expression), value) Then
                    Try
                        Return value.ToString(Convert.ToString(Me.Digest(1, v, expression)))
                    Catch ex As FormatException
                        Return DBNull.Value
                    End Try
                End If

            ' Returns the construction-time timestamp, not the current clock, so long queries get
            ' one consistent value.
            Case "GETDATE"
                Me.ValidateArguments(expression, 0, 0)
                Return Me._timestamp

            Case "TRUNC"
                Me.ValidateArguments(expression, 0, 0)
                ' Midnight of the construction-time timestamp.
                Return Me._timestamp.Date

                'Math
            Case "FLOOR"
                ' FLOOR, CEILING and ABS return Double, matching GetResultType; SIGN returns the
                ' Integer from Math.Sign.
                Me.ValidateArguments(expression, 1, 1)
                Dim value As Double
                If SqlDataProcessor.TryGetDouble(Me.Digest(0, v, expression), value) Then Return Math.Floor(value)
            Case "CEILING"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As Double
                If SqlDataProcessor.TryGetDouble(Me.Digest(0, v, expression), value) Then Return Math.Ceiling(value)
            Case "ABS"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As Double
                If SqlDataProcessor.TryGetDouble(Me.Digest(0, v, expression), value) Then Return Math.Abs(value)
            Case "SIGN"
                Me.ValidateArguments(expression, 1, 1)
                Dim value As Double
                If SqlDataProcessor.TryGetDouble(Me.Digest(0, v, expression), value) Then Return Math.Sign(value)
            Case "ROUND"
                ' Math.Round uses banker's rounding by default, so ROUND(2.5) gives 2 and
                ' ROUND(3.5) gives 4; the digits must lie between 0 and 15 or Math.Round throws.
                Me.ValidateArguments(expression, 1, 2)
                Dim digits As Integer = 0
                If expression.Values.Count = 2 Then SqlDataProcessor.TryGetInt(Me.Digest(1, v, expression), digits)

                Dim value As Double
                If SqlDataProcessor.TryGetDouble(Me.Digest(0, v, expression), value) Then Return Math.Round(value, digits)
            Case "STR_FORMAT"
                Me.ValidateArguments(expression, 2, 2)
                Dim value As Double
                ' Numeric .NET format string: 3.14159 with "0.00" gives "3.14"; a FormatException
                ' becomes DBNull.
                If SqlDataProcessor.TryGetDouble(Me.Digest(0, v, expression), value) Then
                    Try
                        Return value.ToString(Convert.ToString(Me.Digest(1, v, expression)))
                    Catch ex As FormatException
                        Return DBNull.Value
                    End Try
                End If

                'Conditional
            Case "ISNULL"
                Me.ValidateArguments(expression, 1, 1)
                ' Returns Boolean True only for DBNull; a NullSentinel argument throws inside
                ' Digest.
                Return IsDBNull(Me.Digest(0, v, expression))
            Case "COALESCE"
                ' Every argument is evaluated before the first non-null one is picked, so an error
                ' in a later argument is raised even when an earlier one has a value.
                Me.ValidateArguments(expression, 1, 50)
                Return DataFunctions.FirstNonNull(Me.Digest(v, expression, Nothing))
            Case "NVL"
                Me.ValidateArguments(expression, 1, 50)
                Dim valueType As Type = GetType(DBNull)
                ' valueType comes back ByRef as the runtime type of the first non-null argument
                ' and selects how the arguments are compared.
                Dim parameters As Object() = Me.Digest(v, expression, valueType)

                Select Case Type.GetTypeCode(valueType)
                    Case TypeCode.Byte,
                         TypeCode.SByte,
                         TypeCode.Int16,
                         TypeCode.UInt16,
                         TypeCode.Int32,
                         TypeCode.UInt32,
                         TypeCode.Int64,
                         TypeCode.UInt64,
                         TypeCode.Single,
                         TypeCode.Double
                        Return DataFunctions.SafeMaxBy(Of Object)(parameters, AddressOf DataFunctions.ToDoubleOrNull)
                    Case TypeCode.DateTime
                        Return DataFunctions.SafeMaxBy(Of Object)(parameters, AddressOf DataFunctions.ToDateOrNull)
                    Case TypeCode.Boolean
                        Return DataFunctions.SafeMaxBy(Of Object)(parameters, AddressOf DataFunctions.ToBooleanValue)
                    ' Reached when the type found is DBNull, in which case the result is DBNull
                    ' without any comparison.
                    Case TypeCode.DBNull
                        Return DBNull.Value
                    Case Else
                        Return DataFunctions.SafeMax(parameters)
                End Select
            Case "ARRAY_GET"
                Me.ValidateArguments(expression, 1, 50)
                Dim valueType As Type = GetType(DBNull)
                ' Same type detection as NVL, but the minimum is chosen instead: arguments 3, 9
                ' and 4 give 3.
                Dim parameters As Object() = Me.Digest(v, expression, valueType)

                Select Case Type.GetTypeCode(valueType)
                    Case TypeCode.Byte,
                         TypeCode.SByte,
                         TypeCode.Int16,
                         TypeCode.UInt16,
                         TypeCode.Int32,
                         TypeCode.UInt32,
                         TypeCode.Int64,
                         TypeCode.UInt64,
                         TypeCode.Single,
                         TypeCode.Double
                        Return DataFunctions.SafeMinBy(Of Object)(parameters, AddressOf DataFunctions.ToDoubleOrNull)
                    Case TypeCode.DateTime
                        Return DataFunctions.SafeMinBy(Of Object)(parameters, AddressOf DataFunctions.ToDateOrNull)
                    Case TypeCode.Boolean
                        Return DataFunctions.SafeMinBy(Of Object)(parameters, AddressOf DataFunctions.ToBooleanValue)
                    Case TypeCode.DBNull
                        Return DBNull.Value
                    Case Else
                        Return DataFunctions.SafeMin(parameters)
                End Select

            Case "ARRAY_STR"
                Me.ValidateArguments(expression, 1, 50)
                ' Evaluates exactly like COALESCE and returns the first non-null argument.
                Return DataFunctions.FirstNonNull(Me.Digest(v, expression, Nothing))

            Case "CONCAT_ARRAY"
                Me.ValidateArguments(expression, 1, 2)
                Dim del As String = ","
                If expression.Values.Count = 2 Then
                    del = Convert.ToString(Me.Digest(1, v, expression))
                End If

                Dim parameters As Object = Me.Digest(0, v, expression)

                ' Only Integer and String arrays are joined; any other value, including a scalar,
                ' gives DBNull, as does an empty array.
                If Not (TypeOf parameters Is Integer() OrElse TypeOf parameters Is String()) Then
                    Return DBNull.Value
                Else
                    If DirectCast(parameters, Array).Length = 0 Then
                        Return DBNull.Value
                    End If
                    If TypeOf parameters Is Integer() Then
                        ' Integers are turned into text before joining: {1, 2, 3} with delimiter
                        ' ";" gives "1;2;3".
                        Return DirectCast(parameters, Integer()).Select(Function(n) n.ToString()).Aggregate(Function(p, c) p & del & c)
                    Else
                        ' Array covariance lets a String array be read as Object array here; a
                        ' one-element array returns that element unchanged.
                        Return DirectCast(parameters, Object()).Aggregate(Function(p, c) Convert.ToString(p) & del & Convert.ToString(c))
                    End If
                End If

            Case "ITSELF"
                ' Returns the single argument as is, which lets a plain column reference or
                ' literal be wrapped as a computed column.
                Me.ValidateArguments(expression, 1, 1)

                Return Me.Digest(0, v, expression)

            Case Else
                ' Aggregates are handled only at the top level of AggregateGroup, so one nested
                ' inside another function, such as SUM(COUNT(x)), lands here and throws.
                If CommandRequest.IsBuiltinAggregate(expression.Text) Then
                    Throw New QueryException(String.Format("集約関数 ""{0}"" は Select 句/Having 句以外で使用できません。", expression))
                Else
                    Throw New QueryException(String.Format("関数 ""{0}"" は定義されていません。", expression))
                End If

        End Select

        ' Shared exit for every case whose conversion failed.
        Return DBNull.Value

    End Function

    ''' <summary>
    ''' Both bounds are inclusive: ROUND accepts one or two arguments and GETDATE accepts none.
    ''' </summary>
    Private Sub ValidateArguments(ByVal expr As ValueHolder, ByVal requiredMinCount As Integer, ByVal requiredMaxCount As Integer)
        If expr.Values.Count < requiredMinCount OrElse expr.Values.Count > requiredMaxCount Then
            Throw New QueryException(String.Format("{0} 関数の引数の数が不正です。", expr))
        End If
    End Sub

    ''' <summary>
    ''' Like DigestEx, but rejects a NullSentinel result with QueryException, so scalar functions
    ''' never see one; only COUNT_ALL and COUNT_DISTINCT call DigestEx directly to tolerate it.
    ''' </summary>
    Private Function Digest(ByVal i As Integer,
                            ByVal v As Object(),
                            ByVal expression As ValueHolder) As Object
        Dim f = Me.DigestEx(i, v, expression)
        If TypeOf f Is NullSentinel Then
            Throw New QueryException(String.Format("式 {0} 内の関数を集約関数で括ってください。", expression))
        Else
            Return f
        End If
    End Function

    ''' <summary>
    ''' Resolves argument i of the expression. An index past the argument list, or an IntBox column
    ''' index outside the row array, throws rather than yielding DBNull.
    ''' </summary>
    Private Function DigestEx(ByVal i As Integer,
                              ByVal v As Object(),
                              ByVal expression As ValueHolder) As Object
        Dim m As Object = expression.Values(i)

        If TypeOf m Is IntBox Then
            ' An IntBox is a column reference: its Value indexes the current row array.
            Return v(DirectCast(m, IntBox).Value)

        ElseIf TypeOf m Is ValueHolder Then
            ' A nested expression is evaluated recursively against the same row.
            Return Me.Visit(v, DirectCast(m, ValueHolder))

        Else
            ' Anything else is a literal and is returned without conversion.
            Return m
        End If
    End Function

    ''' <summary>
    ''' Evaluates every argument in order through the checking Digest and reports, through typeInfo,
    ''' the runtime type of the first non-null result; NVL and ARRAY_GET switch on that type.
    ''' </summary>
    Private Function Digest(ByVal v As Object(),
                            ByVal expression As ValueHolder,
                            ByRef typeInfo As Type
                           ) As Object()
        Dim r(expression.Values.Count - 1) As Object
        For i = 0 To expression.Values.Count - 1
            r(i) = Me.Digest(i, v, expression)
        Next
        typeInfo = DataFunctions.FirstNonNull(r).GetType()
        Return r
    End Function

    ''' <summary>
    ''' Static result type for a function name, independent of its arguments. A column typed Double
    ''' from this method passes the numeric check in AggregateGroup for MAX, SUM, STDEV and
    ''' VARIANCE.
    ''' </summary>
    Public Shared Function GetResultType(ByVal e As ValueHolder) As Type

        Select Case e.Text
            Case "MAX",
                 "SUM",
                 "STDEV",
                 "VARIANCE",
                 "FLOOR",
                 "CEILING",
                 "ROUND",
                 "ABS"
                Return GetType(Double)
            Case "COUNT_ALL",
                 "COUNT_DISTINCT",
                 "LENGTH",
                 "INDEXOF",
                 "YEAR",
                 "MONTH",
                 "DAY",
                 "HOUR",
                 "MINUTE",
                 "SECOND",
                 "DAYOFWEEK",
                 "WEEKOFYEAR",
                 "SIGN"
                Return GetType(Integer)
            Case "STRING_AGG",
                 "COALESCE",
                 "LOWER",
                 "UPPER",
                 "TRIM",
                 "LTRIM",
                 "RTRIM",
                 "LEFT",
                 "RIGHT",
                 "REPLACE",
                 "STR_DAYOFWEEK",
                 "FORMAT",
                 "STR_FORMAT",
                 "CONCAT_ARRAY"
                Return GetType(String)
            Case "ISNULL"
                Return GetType(Boolean)
            ' Functions not listed, such as COUNT, MIN, CAST, NVL, ARRAY_AGG and ITSELF, report
            ' Object because their result type depends on the data.
            Case Else
                Return GetType(Object)   '判定できない
        End Select
    End Function

End Class
