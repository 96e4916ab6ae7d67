' Runs the in-memory stages of a SQL-like query over DataTables: WHERE/HAVING filtering,
' nested-loop inner and left joins, ordering, grouping, column projection and row copying.
' Conditions arrive as CommandRequest trees. GenerateCondition and GenerateExpressionParameter
' turn a tree into a LINQ expression over one or two DataRows, which is compiled once and kept in
' a shared cache. Inside the compiled code, each comparison is a call to a private shared method
' of this class, found by reflection. The Value methods below and the converter helpers hold this
' file's rules for DBNull, mixed types and case-insensitive text. The constructor's field bindings
' resolve column references, and its parameter collection supplies constant values to conditions
' and to the row evaluators.
Imports System.Globalization
Imports System.Linq.Expressions
Imports System.Text.RegularExpressions

Imports Renlavex.SharePointConnector.Data

Friend NotInheritable Class SqlDataProcessor

#Region " Constructors "

  ''' <summary>
  ''' Holds compiled condition delegates and is shared by every instance, so concurrent queries read
  ''' and write it under SyncLock. Every delegate takes two rows; single-table filters leave the
  ''' second one unused.
  ''' </summary>
  Private Shared _dynamicMethodsCache As CompiledPredicateCache(Of Integer, Func(Of DataRow, DataRow, Boolean))

  Shared Sub New()
    _dynamicMethodsCache = New CompiledPredicateCache(Of Integer, Func(Of DataRow, DataRow, Boolean))(0, 30)
  End Sub

  ''' <summary>
  ''' The bindings hash is built only here. Calling SetFieldBindings later changes how columns
  ''' resolve, but the cache keys keep using the hash computed from the constructor's list.
  ''' </summary>
  Public Sub New(ByVal columns As List(Of ItemIdentity), ByVal parameters As SharePointParameterCollection)
    Me.SetFieldBindings(columns)
    Me.SetParameters(parameters)
    ' Combines each binding's hash with XOR, passing the binding's position as the seed. An empty
    ' list leaves the hash at 0, so the cache key is then just the condition fingerprint.
    For i As Integer = 0 To columns.Count - 1
      _bindingsHash = _bindingsHash Xor columns(i).HashWithSeedValue(i)
    Next
  End Sub

#End Region

#Region " Properties "

  Private _fieldBindings As List(Of ItemIdentity)
  Private _parameters As SharePointParameterCollection
  ''' <summary>
  ''' XORed with a condition fingerprint to form the cache key. The same condition over different
  ''' bindings then gets its own compiled delegate.
  ''' </summary>
  Private _bindingsHash As Integer

  Public Function GetFieldBindings() As List(Of ItemIdentity)

    Return _fieldBindings

  End Function

  Public Sub SetFieldBindings(ByVal value As List(Of ItemIdentity))

    _fieldBindings = value

  End Sub

  Public Function GetParameters() As SharePointParameterCollection

    Return _parameters

  End Function

  Public Sub SetParameters(ByVal value As SharePointParameterCollection)

    _parameters = value

  End Sub

#End Region

#Region " Public Methods "

  ''' <summary>
  ''' Removes the rows that fail a WHERE or HAVING condition, working in place on the table it was
  ''' given, and returns that same table. Any other condition kind returns Nothing, unless the table
  ''' is empty.
  ''' </summary>
  Public Function FilterRows(ByVal input As DataTable, ByVal condition As CommandRequest) As DataTable

    If condition.DmlType = SqlTokenKind.HAVING Then

      ' HAVING filters are applied for Grouping
      LicenseChecker.CheckProduct(ConnectionMode.ExecuteGroupBy)

    End If

    ' An empty table is returned before the condition kind is checked. An empty input therefore
    ' never returns Nothing and never compiles a delegate.
    If input.Rows.Count = 0 Then

      Return input

    End If

    If condition.DmlType = SqlTokenKind.WHERE Or condition.DmlType = SqlTokenKind.HAVING Then

      ' Example: a bindings hash of 6 and a fingerprint hash of 3 give key 5 (binary 110 XOR 011 =
      ' 101).
      Dim hashKey As Integer = _bindingsHash Xor condition.GetFingerPrint(True).GetHashCode
      Dim methodToApply As Func(Of DataRow, DataRow, Boolean)

      ' The lookup and the insert happen under one lock, so two threads cannot both see a missing
      ' key and compile the same condition at the same moment.
      SyncLock _dynamicMethodsCache

        methodToApply = _dynamicMethodsCache.GetItem(hashKey)

        If methodToApply Is Nothing Then

          Dim rowParameter As ParameterExpression = Expression.Parameter(GetType(DataRow), StringLookup.GetString(-1842982714))
          Dim body As Expression = Me.GenerateCondition(condition, rowParameter, Nothing, input.Columns, Nothing, SqlTokenKind.UNSPECIFIED)
          ' A second, unused row parameter is declared so that filter delegates share one delegate
          ' type and one cache with join delegates. GenerateCondition received Nothing for the
          ' other row, so the body never refers to it.
          Dim lambda As Expression(Of Func(Of DataRow, DataRow, Boolean)) = Expression.Lambda(Of Func(Of DataRow, DataRow, Boolean))(body, rowParameter, Expression.Parameter(GetType(DataRow), StringLookup.GetString(-1842982732)))
          methodToApply = lambda.Compile
          _dynamicMethodsCache.SetItem(hashKey, methodToApply)

        End If

      End SyncLock

      ' Rows are only marked during the For Each, because removing a row from a DataRowCollection
      ' while enumerating it would break the enumeration.
      Dim toBeRemoved As New List(Of Integer)
      Dim index As Integer = 0
      For Each dr As DataRow In input.Rows

        If methodToApply(dr, Nothing) = False Then

          toBeRemoved.Add(index)

        End If

        index += 1

      Next

      ' Removal runs from the highest index down, so earlier indexes stay valid. Example: marks 1
      ' and 3 in five rows; removing 3 first leaves row 1 where it was, while removing 1 first
      ' would shift the old row 3 to index 2.
      For i As Integer = toBeRemoved.Count - 1 To 0 Step -1

        input.Rows.RemoveAt(toBeRemoved(i))

      Next

      Return input

    Else

      Return Nothing

    End If

  End Function

  ''' <summary>
  ''' Builds a new table whose columns are the left table's followed by the right table's. Each pair
  ''' of rows that satisfies the ON condition becomes one output row. For a LEFT_JOIN, a left row
  ''' with no match is kept once. Other condition kinds return Nothing.
  ''' </summary>
  Public Function JoinTables(ByVal input As DataTable, ByVal other As DataTable, ByVal condition As CommandRequest) As DataTable

    LicenseChecker.CheckProduct(ConnectionMode.ExecuteInnerJoin)

    If condition.DmlType = SqlTokenKind.INNER_JOIN Or condition.DmlType = SqlTokenKind.LEFT_JOIN Then

      ' Columns are added by name, so a name that appears in both tables raises DataTable's
      ' duplicate-name exception here.
      Dim result As New DataTable(input.TableName)

      For Each col As DataColumn In input.Columns

        result.Columns.Add(col.ColumnName, col.DataType)

      Next

      For Each col As DataColumn In other.Columns

        result.Columns.Add(col.ColumnName, col.DataType)

      Next

      Dim hashKey As Integer = _bindingsHash Xor condition.GetFingerPrint(True).GetHashCode
      Dim methodToApply As Func(Of DataRow, DataRow, Boolean)

      SyncLock _dynamicMethodsCache

        methodToApply = _dynamicMethodsCache.GetItem(hashKey)

        If methodToApply Is Nothing Then

          ' The parameters are named after the tables. That only labels the expression and does
          ' not change the cache key.
          Dim rowParameter As ParameterExpression = Expression.Parameter(GetType(DataRow), input.TableName)
          Dim otherRowParameter As ParameterExpression = Expression.Parameter(GetType(DataRow), other.TableName)
          Dim body As Expression = Me.GenerateCondition(condition, rowParameter, otherRowParameter, input.Columns, other.Columns, SqlTokenKind.UNSPECIFIED)
          Dim lambda As Expression(Of Func(Of DataRow, DataRow, Boolean)) = Expression.Lambda(Of Func(Of DataRow, DataRow, Boolean))(body, rowParameter, otherRowParameter)
          methodToApply = lambda.Compile
          _dynamicMethodsCache.SetItem(hashKey, methodToApply)

        End If

      End SyncLock

      Dim colCount As Integer = input.Columns.Count
      Dim otherColCount As Integer = other.Columns.Count

      ' A plain nested loop: every left row is tested against every right row, so the work grows
      ' with the product of the two row counts.
      For Each dr As DataRow In input.Rows

        Dim joinedOne As Boolean = False

        For Each otherDr As DataRow In other.Rows

          If methodToApply(dr, otherDr) Then

            joinedOne = True
            ' Example: three left columns and two right columns give an array of five values, with
            ' the left values at 0–2 and the right values at 3–4.
            Dim values(0 To colCount + otherColCount - 1) As Object

            Array.Copy(dr.ItemArray, 0, values, 0, colCount)

            Array.Copy(otherDr.ItemArray, 0, values, colCount, otherColCount)
            result.Rows.Add(values)

          End If

        Next

        ' Adding the shorter left ItemArray fills only the leading columns. DataTable gives the
        ' right-hand columns their default value, which is DBNull unless a default is set.
        If Not joinedOne AndAlso condition.DmlType = SqlTokenKind.LEFT_JOIN Then

          result.Rows.Add(dr.ItemArray)

        End If

      Next


      Return result

    Else

      Return Nothing

    End If

  End Function

  ''' <summary>
  ''' Appends every source row to the destination by position. Column names are not matched, only
  ''' the column count is checked, and an ArgumentException from Rows.Add (for example a value that
  ''' cannot convert) is raised again as a QueryException.
  ''' </summary>
  Public Shared Sub CopyRows(ByVal source As DataTable, ByVal destination As DataTable)

    LicenseChecker.CheckProduct(ConnectionMode.ExecuteInsert)

    If source.Columns.Count <> destination.Columns.Count Then

      Throw New QueryException("SP_EXC_NUMBER_OF_COLUMNS_AND_VALUES_DIFFER")

    Else

      For Each dr As DataRow In source.Rows

        Try

          destination.Rows.Add(dr.ItemArray)

        Catch ex As ArgumentException

          Throw New QueryException("SP_EXC_COLUMN_NAME_NOT_FOUND_IN_SOURCE")

        End Try

      Next

    End If

  End Sub

  ''' <summary>
  ''' Orders using the instance's field bindings to find each sort column. SortTable does the same
  ''' by plain column name.
  ''' </summary>
  Public Function OrderRows(ByVal input As DataTable, ByVal condition As CommandRequest) As DataTable

    Return Order(input, condition, Me.GetFieldBindings())

  End Function

  ''' <summary>
  ''' When the table has rows and the condition is ORDER_BY, returns a new sorted table; otherwise
  ''' returns the input unchanged. With model Nothing, sort items resolve by column name; otherwise
  ''' they resolve through the bindings.
  ''' </summary>
  Private Shared Function Order(ByVal input As DataTable, ByVal condition As CommandRequest, ByVal model As List(Of ItemIdentity)) As DataTable

    If input.Rows.Count > 0 AndAlso condition.DmlType = SqlTokenKind.ORDER_BY Then

      Dim result As OrderedEnumerableRowCollection(Of DataRow)
      Dim orderTrees As New List(Of CommandRequest)

      result = Nothing

      ' Collects the sort items from left to right, so the first item in the clause becomes the
      ' primary key and later items break ties.
      RecoverOrderByList(condition, orderTrees)

      For index As Integer = 0 To orderTrees.Count - 1

        Dim columnIndex As Integer
        If model Is Nothing Then

          columnIndex = DataFunctions.GetColumnOrdinal(orderTrees(index).Left, input.Columns, "SP_EXC_UNDEFINED_ORDER_FIELD_ON_TABLE")

        Else

          columnIndex = DataFunctions.FindColumnIndex(orderTrees(index).Left, model, input.Columns, StringLookup.GetString(-1842998151))

        End If

        ' DbNullAwareComparer is handed to each key, so DBNull cells compare through that comparer
        ' rather than through the default comparer.
        Dim comparer As New DbNullAwareComparer

        Select Case orderTrees(index).DmlType

          Case SqlTokenKind.ORDER_BY_EXPRESSION, SqlTokenKind.ORDER_BY_EXPRESSION_ASC

            ' The first item starts the ordering with OrderBy and later items chain with ThenBy.
            ' columnIndex is declared inside the loop, so each key's lambda keeps its own index
            ' even though sorting runs only when the rows are copied.
            If index = 0 Then

              result = input.AsEnumerable.OrderBy(Function(row) row.Item(columnIndex), comparer)

            Else

              result = result.ThenBy(Function(row) row.Item(columnIndex), comparer)

            End If

          Case SqlTokenKind.ORDER_BY_EXPRESSION_DESC

            If index = 0 Then

              result = input.AsEnumerable.OrderByDescending(Function(row) row.Item(columnIndex), comparer)

            Else

              result = result.ThenByDescending(Function(row) row.Item(columnIndex), comparer)

            End If

        End Select

      Next

      ' Sorting is deferred until here. CopyToDataTable enumerates the ordered rows into a new
      ' table with the input's schema.
      Return result.CopyToDataTable

    End If

    Return input

  End Function

  Public Shared Function SortTable(ByVal input As DataTable, ByVal condition As CommandRequest) As DataTable

    Return Order(input, condition, Nothing)

  End Function

  ''' <summary>
  ''' Walks the tree depth-first, left before right, and stops at ORDER_BY_EXPRESSION nodes. Their
  ''' own subtrees are not searched.
  ''' </summary>
  Private Shared Sub RecoverOrderByList(ByVal current As CommandRequest, ByVal result As List(Of CommandRequest))

    If current IsNot Nothing Then

      Select Case current.DmlType

        Case SqlTokenKind.ORDER_BY_EXPRESSION, SqlTokenKind.ORDER_BY_EXPRESSION_ASC, SqlTokenKind.ORDER_BY_EXPRESSION_DESC

          result.Add(current)

        Case Else

          RecoverOrderByList(current.Left, result)
          RecoverOrderByList(current.Right, result)

      End Select

    End If

  End Sub

  ''' <summary>
  ''' Adds one computed column to the input table for each requested expression, then groups the
  ''' rows on at most one GROUP BY column. The first row of each group, after AggregateGroup has
  ''' mapped it, becomes one output row. An empty input is returned with the new columns but no
  ''' grouping.
  ''' </summary>
  Public Function GroupRows(ByVal input As DataTable, ByVal cols As List(Of ItemIdentity), ByVal condition As CommandRequest) As DataTable

    LicenseChecker.CheckProduct(ConnectionMode.ExecuteGroupBy)

    Dim computedColumns As New Dictionary(Of Integer, ValueHolder)

    ' This changes the caller's table. The dictionary maps each new column's ordinal (the last
    ' index right after it is added) to its compiled expression, for the evaluator to fill.
    For Each col As ItemIdentity In cols

      Dim compiled As ValueHolder = DataFunctions.BuildCommand(col.Source, Me.GetParameters(), Me.GetFieldBindings(), input.Columns)

      input.Columns.Add(col.ResolveName, RowExpressionEvaluator.GetResultType(compiled))
      computedColumns.Add(input.Columns.Count - 1, compiled)

    Next

    If input.Rows.Count > 0 Then

      Dim groupingBy As Integer = -1

      If condition IsNot Nothing Then

        Dim groupCondition As CommandRequest
        Dim groupByList As New List(Of CommandRequest)
        ' Gathers the field and function nodes. More than one, or none, is rejected, because the
        ' grouping key is a single column.
        RecoverExpressionByList(condition, groupByList)

        If groupByList.Count > 1 Then

          Throw New QueryException("SP_EXC_GROUP_BY_CONDITIONS_NOT_SUPPORTED")

        ElseIf groupByList.Count = 0 Then

          Throw New QueryException("SP_EXC_GROUP_BY_NO_CONDITIONS_DEFINED")

        Else

          groupCondition = groupByList(0)
          groupingBy = DataFunctions.FindColumnIndex(groupCondition, Me.GetFieldBindings(), input.Columns, "SP_EXC_UNDEFINED_GROUPING_FIELD_ON_TABLE")

        End If

      End If

      Dim result As New DataTable(input.TableName)

      For Each col As DataColumn In input.Columns

        result.Columns.Add(col.ColumnName, col.DataType)

      Next

      Dim evaluator As New RowExpressionEvaluator(computedColumns, result.Columns, Me.GetParameters())
      Dim groupedData As IEnumerable(Of IGrouping(Of Object, Object()))

      If groupingBy > -1 Then

        ' Rows are grouped on the value in the grouping column. Each row's values are passed
        ' through AggregateGroup as the group element.
        groupedData = (From dr As DataRow In input Select dr.ItemArray).GroupBy(Function(g) g(groupingBy), AddressOf evaluator.AggregateGroup)

      Else

        ' There is some function on params so we group it anyway but with a fixed factor in the group by
        groupedData = (From dr As DataRow In input Select dr.ItemArray).GroupBy(Function(g) True, AddressOf evaluator.AggregateGroup)

      End If

      ' Columns created with type Object get a concrete type taken from the first output row. A
      ' DataColumn's DataType can be changed only while the table holds no data, so this has to
      ' happen before the first Rows.Add.
      Dim populatedTypes As Boolean = False

      ' Each group contributes only its first element. Without a GROUP BY, the constant key True
      ' puts all rows in one group, so exactly one row comes out.
      For Each ds As Object() In (From grp In groupedData Select grp.First)

        If Not populatedTypes Then

          For Each c As DataColumn In result.Columns

            ' Only the first row is inspected. A column whose first value is DBNull stays typed as
            ' Object.
            If [Type].GetTypeCode(c.DataType) = TypeCode.Object AndAlso Not IsDBNull(ds(c.Ordinal)) Then

              c.DataType = ds(c.Ordinal).GetType

            End If

          Next
          populatedTypes = True

        End If

        result.Rows.Add(ds)

      Next

      Return result

    Else

      Return input

    End If

  End Function

  ''' <summary>
  ''' Collects field and function nodes depth-first, left before right, without descending into the
  ''' collected nodes.
  ''' </summary>
  Private Shared Sub RecoverExpressionByList(ByVal current As CommandRequest, ByVal result As List(Of CommandRequest))

    If current IsNot Nothing Then

      Select Case current.DmlType

        Case SqlTokenKind.EXPRESSION_FUNCTION, SqlTokenKind.EXPRESSION_CLIENT_FUNCTION, SqlTokenKind.EXPRESSION_FIELD, SqlTokenKind.EXPRESSION_FIELD_DELIMITER
          result.Add(current)

        Case Else

          RecoverExpressionByList(current.Left, result)
          RecoverExpressionByList(current.Right, result)

      End Select

    End If

  End Sub

  ''' <summary>
  ''' Adds one computed column to the input table for each requested expression, then builds a new
  ''' table in which every row is produced by the evaluator. An empty input is returned with the
  ''' added columns and no rows.
  ''' </summary>
  Public Function ProjectColumns(ByVal input As DataTable, ByVal cols As List(Of ItemIdentity)) As DataTable

    LicenseChecker.CheckProduct(ConnectionMode.ExecuteSelect)

    Dim computedColumns As New Dictionary(Of Integer, ValueHolder)

    For Each col As ItemIdentity In cols

      Dim compiled As ValueHolder = DataFunctions.BuildCommand(col.Source, Me.GetParameters(), Me.GetFieldBindings(), input.Columns)

      input.Columns.Add(col.ResolveName, RowExpressionEvaluator.GetResultType(compiled))
      computedColumns.Add(input.Columns.Count - 1, compiled)

    Next

    If input.Rows.Count > 0 Then

      Dim result As New DataTable(input.TableName)
      Dim populatedTypes As Boolean = False

      For Each col As DataColumn In input.Columns

        result.Columns.Add(col.ColumnName, col.DataType)

      Next

      Dim evaluator As New RowExpressionEvaluator(computedColumns, result.Columns, Me.GetParameters())

      ' EvaluateRow produces the full value array for each row, in the order of result.Columns,
      ' which copies the input's columns including the computed ones.
      For Each values As Object() In (From row As DataRow In input Select evaluator.EvaluateRow(row))

        If Not populatedTypes Then

          For Each c As DataColumn In result.Columns

            ' Fixes Object-typed columns from the first row's non-null values before any row is
            ' added, as in GroupRows.
            If [Type].GetTypeCode(c.DataType) = TypeCode.Object AndAlso Not IsDBNull(values(c.Ordinal)) Then

              c.DataType = values(c.Ordinal).GetType

            End If

          Next
          populatedTypes = True

        End If

        result.Rows.Add(values)

      Next

      Return result

    Else

      Return input

    End If

  End Function

#End Region

#Region " Private Methods "

  ''' <summary>
  ''' Generates the expression that evaluates a condition on one row or on a pair of joined rows.
  ''' </summary>
  Private Function GenerateCondition(ByVal condition As CommandRequest, ByVal rowParameter As ParameterExpression, ByVal otherRowParameter As ParameterExpression, ByVal columns As DataColumnCollection, ByVal otherColumns As DataColumnCollection, ByVal lastMethod As SqlTokenKind) As Expression

    ' Recurses down the tree, turning logic nodes into expression nodes and comparison nodes into
    ' calls to private shared methods. lastMethod carries the enclosing clause kind (join, WHERE
    ' or HAVING) down to GenerateExpressionParameter, which uses it to validate operands and to
    ' build error messages.
    Select Case condition.DmlType

      ' Join nodes keep the ON condition on the Right side, while WHERE and HAVING keep theirs on
      ' the Left.
      Case SqlTokenKind.INNER_JOIN

        Return Me.GenerateCondition(condition.Right, rowParameter, otherRowParameter, columns, otherColumns, condition.DmlType)

      Case SqlTokenKind.LEFT_JOIN

        Return Me.GenerateCondition(condition.Right, rowParameter, otherRowParameter, columns, otherColumns, condition.DmlType)

      Case SqlTokenKind.WHERE

        Return Me.GenerateCondition(condition.Left, rowParameter, otherRowParameter, columns, otherColumns, condition.DmlType)

      Case SqlTokenKind.HAVING

        Return Me.GenerateCondition(condition.Left, rowParameter, otherRowParameter, columns, otherColumns, condition.DmlType)

      ' ON passes the join kind it inherited, so operand checks still know they are inside a join.
      Case SqlTokenKind.[ON]

        Return Me.GenerateCondition(condition.Left, rowParameter, otherRowParameter, columns, otherColumns, lastMethod)

      Case SqlTokenKind.[AND]

        ' AndAlso and OrElse short-circuit in the compiled code, so the right operand is skipped
        ' once the left decides the result.
        Return Expression.AndAlso(Me.GenerateCondition(condition.Left, rowParameter, otherRowParameter, columns, otherColumns, lastMethod), Me.GenerateCondition(condition.Right, rowParameter, otherRowParameter, columns, otherColumns, lastMethod))

      Case SqlTokenKind.[OR]

        Return Expression.OrElse(Me.GenerateCondition(condition.Left, rowParameter, otherRowParameter, columns, otherColumns, lastMethod), Me.GenerateCondition(condition.Right, rowParameter, otherRowParameter, columns, otherColumns, lastMethod))

      Case SqlTokenKind.[NOT]

        Return Expression.Not(Me.GenerateCondition(condition.Left, rowParameter, otherRowParameter, columns, otherColumns, lastMethod))

      ' Parsed once while the expression is built. Text other than true or false (in any case)
      ' makes Boolean.Parse throw a FormatException.
      Case SqlTokenKind.EXPRESSION_BOOLEAN

        Return Expression.Equal(Expression.Constant([Boolean].Parse(condition.ItemName), GetType(Boolean)), Expression.Constant(True, GetType(Boolean)))

      Case SqlTokenKind.EXPRESSION_FUNCTION, SqlTokenKind.EXPRESSION_CLIENT_FUNCTION

        ' Equal with an explicit method calls that static method instead of using the operator.
        ' The method must accept the operand types (here the function value and a Boolean), and
        ' liftToNull False keeps the result a plain Boolean.
        Return Expression.Equal(Me.GenerateExpressionParameter(condition, rowParameter, otherRowParameter, columns, otherColumns, lastMethod), Expression.Constant(True, GetType(Boolean)), False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842982505), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

      Case Else

        ' Both operands are built before the kind is checked. A missing operand becomes a DBNull
        ' constant, which is how the one-sided null tests get their second argument.
        Dim left As Expression = Me.GenerateExpressionParameter(condition.Left, rowParameter, otherRowParameter, columns, otherColumns, lastMethod)
        Dim right As Expression = Me.GenerateExpressionParameter(condition.Right, rowParameter, otherRowParameter, columns, otherColumns, lastMethod)

        Select Case condition.DmlType

          Case SqlTokenKind.EQUAL

            ' Every comparison goes through a named static method, so DBNull, coercion between
            ' types and case-insensitive text follow the Value methods rather than the CLR
            ' operators.
            Return Expression.Equal(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842982527), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          Case SqlTokenKind.NOT_EQUAL

            Return Expression.NotEqual(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981264), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          Case SqlTokenKind.LESS

            Return Expression.LessThan(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981284), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          Case SqlTokenKind.LESS_OR_EQUAL

            Return Expression.LessThanOrEqual(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981304), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          Case SqlTokenKind.HIGHER

            Return Expression.GreaterThan(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981331), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          Case SqlTokenKind.HIGHER_OR_EQUAL

            Return Expression.GreaterThanOrEqual(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981350), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          ' Both null tests are built with Equal and differ only in the method they call.
          ' Comparing against the DBNull right operand is left to that method.
          Case SqlTokenKind.NULL

            Return Expression.Equal(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981128), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          Case SqlTokenKind.NOT_NULL

            Return Expression.Equal(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981142), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          Case SqlTokenKind.[LIKE], SqlTokenKind.LIKE_ENDS_WITH

            Return Expression.Equal(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981167), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          ' The negated forms reuse the positive method and wrap it in Not. A DBNull operand makes
          ' the positive test False, so the negated test then returns True.
          Case SqlTokenKind.NOT_LIKE, SqlTokenKind.NOT_LIKE_ENDS_WITH

            Return Expression.Not(Expression.Equal(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981167), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)))

          Case SqlTokenKind.REGEXP

            Return Expression.Equal(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981183), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          Case SqlTokenKind.NOT_REGEXP

            Return Expression.Not(Expression.Equal(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981183), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)))

          Case SqlTokenKind.[IN]

            Return Expression.Equal(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981197), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          Case SqlTokenKind.NOT_IN

            Return Expression.Not(Expression.Equal(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981197), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)))

          Case SqlTokenKind.CONTAINS

            Return Expression.Equal(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981215), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic))

          Case SqlTokenKind.NOT_CONTAINS

            Return Expression.Not(Expression.Equal(left, right, False, GetType(SqlDataProcessor).GetMethod(StringLookup.GetString(-1842981215), Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)))

          Case Else

            ' An unrecognized comparison kind stops compilation with its enum name attached to the
            ' message.
            Throw New QueryException(StringLookup.GetString(-1842981235) & condition.DmlType.ToString)

        End Select

    End Select

  End Function

  ''' <summary>
  ''' Generates the code that reads a value for the conditions of the query from the DataRows.
  ''' </summary>
  Private Function GenerateExpressionParameter(ByVal condition As CommandRequest, ByVal rowParameter As ParameterExpression, ByVal otherRowParameter As ParameterExpression, ByVal columns As DataColumnCollection, ByVal otherColumns As DataColumnCollection, ByVal lastMethod As SqlTokenKind) As Expression

    ' The accessor is a DataRow method taking a single Integer, so cells are read by ordinal at
    ' run time rather than by name.
    Dim parameters() As Type = New Type(0) {}
    parameters(0) = GetType(Integer)

    Dim rowAccessor As Reflection.MethodInfo = GetType(DataRow).GetMethod(StringLookup.GetString(-1842981015), parameters)
    ' A missing operand reads as DBNull, as in the unary null tests.
    If condition Is Nothing Then

      Return Expression.Constant(DBNull.Value, GetType(Object))

    ElseIf condition.DmlType = SqlTokenKind.EXPRESSION_FIELD OrElse condition.DmlType = SqlTokenKind.EXPRESSION_FIELD_DELIMITER OrElse condition.DmlType = SqlTokenKind.EXPRESSION_FUNCTION OrElse condition.DmlType = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION Then

      Dim binding As ItemIdentity = Nothing

      ' A plain field matches a binding by name. A delimited field matches on both of its parts,
      ' taken from the Left and Right nodes.
      If condition.DmlType = SqlTokenKind.EXPRESSION_FIELD Then

        binding = (From col As ItemIdentity In Me.GetFieldBindings() Where col.MatchesName(condition.ItemName)).FirstOrDefault

      ElseIf condition.DmlType = SqlTokenKind.EXPRESSION_FIELD_DELIMITER Then

        binding = (From col As ItemIdentity In Me.GetFieldBindings() Where col.MatchesIdentity(condition.Left.ItemName, condition.Right.ItemName)).FirstOrDefault

      ElseIf condition.DmlType = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION OrElse condition.DmlType = SqlTokenKind.EXPRESSION_FUNCTION Then

        ' Functions match by their source text, so the condition's ToString must produce exactly
        ' the same text as the binding's SourceText.
        binding = (From col As ItemIdentity In Me.GetFieldBindings() Where col.SourceText = condition.ToString).FirstOrDefault

      End If

      If binding Is Nothing Then

        ' An aggregate that is not among the bindings gets its own message, which names the
        ' function in upper case and the enclosing clause.
        If condition.DmlType = SqlTokenKind.EXPRESSION_FUNCTION AndAlso condition.IsAggregateFunction Then

          Throw New QueryException(String.Format(StringLookup.GetString(-1842981026), condition.ItemName.ToUpper, lastMethod))

        Else

          Throw New QueryException(String.Format(StringLookup.GetString(-1842982072), condition.ToString, lastMethod))

        End If

      End If

      ' A client function over an aggregate is accepted only under HAVING. Any client function
      ' is rejected inside a join condition.
      If binding.Kind = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION Then

        If lastMethod <> SqlTokenKind.HAVING AndAlso binding.UsesAggregate Then

          Throw New QueryException(String.Format(StringLookup.GetString(-1842980875), condition.ToString, lastMethod))

        ElseIf lastMethod = SqlTokenKind.INNER_JOIN OrElse lastMethod = SqlTokenKind.LEFT_JOIN Then

          Throw New QueryException(String.Format(StringLookup.GetString(-1842981762), condition.ItemName.ToUpper, lastMethod))

        End If

      End If

      ' With a single row, the index comes from the row's own columns. In a join, the left table's
      ' columns are searched first, so a name found in both tables reads from the left row.
      If otherRowParameter Is Nothing Then

        Return Expression.[Call](rowParameter, rowAccessor, Expression.Constant(columns.IndexOf(binding.ResolveName)))

      ElseIf columns.IndexOf(binding.ResolveName) > -1 Then

        Return Expression.[Call](rowParameter, rowAccessor, Expression.Constant(columns.IndexOf(binding.ResolveName)))

      ElseIf otherColumns.IndexOf(binding.ResolveName) > -1 Then

        Return Expression.[Call](otherRowParameter, rowAccessor, Expression.Constant(otherColumns.IndexOf(binding.ResolveName)))

      Else

        ' The message names the missing column and both table parameters.
        Throw New QueryException(String.Format(StringLookup.GetString(-1842981861), binding.ResolveName, rowParameter.Name, otherRowParameter.Name))

      End If

    Else

      ' A literal or parameter is evaluated once, while the expression is built, and stored as a
      ' constant in the compiled delegate.
      Return Expression.Constant(DataFunctions.EvaluateValue(condition, Me.GetParameters()), GetType(Object))

    End If

  End Function

#End Region

#Region " Value Methods "

  ''' <summary>
  ''' True when the tested value is DBNull. The second operand of a null test is the DBNull
  ''' constant that stands for the missing operand, so it is not looked at.
  ''' </summary>
  Private Shared Function ValueIsNull(ByVal a As Object, ByVal b As Object) As Boolean

    If IsDBNull(a) Then

      Return True

    Else

      Return False

    End If

  End Function

  Private Shared Function ValueIsNotNull(ByVal a As Object, ByVal b As Object) As Boolean

    If IsDBNull(a) Then

      Return False

    Else

      Return True

    End If

  End Function

  ''' <summary>
  ''' DBNull on either side gives False, so DBNull never equals DBNull here. Otherwise the first
  ''' matching type test decides the comparison, in the order Guid, DateTime, Boolean, Double,
  ''' Integer, String. If either side is of that type, both sides are converted to it, and a failed
  ''' conversion means not equal.
  ''' </summary>
  Private Shared Function ValueEqual(ByVal a As Object, ByVal b As Object) As Boolean

    If IsDBNull(a) OrElse IsDBNull(b) Then

      Return False

    ElseIf IsArrayValue(a) OrElse IsArrayValue(b) Then

      ' Arrays are equal only when their element types match and their elements are equal in
      ' order.
      If a.GetType.GetElementType Is b.GetType.GetElementType Then

        Return DirectCast(a, Object()).SequenceEqual(DirectCast(b, Object()))

      Else

        Return False

      End If

    Else

      If TypeOf a Is Guid OrElse TypeOf b Is Guid Then

        Dim guidA As Guid
        Dim guidB As Guid

        If Not TryGetGuid(a, guidA) OrElse Not TryGetGuid(b, guidB) OrElse Not guidA = guidB Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is DateTime OrElse TypeOf b Is DateTime Then

        Dim dateA As DateTime
        Dim dateB As DateTime

        If Not TryGetDateTime(a, dateA) OrElse Not TryGetDateTime(b, dateB) OrElse Not Date.Compare(dateA, dateB) = 0 Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is Boolean OrElse TypeOf b Is Boolean Then

        ' Both sides are reduced with IsTruthy. Example: True equals the Integer 1, and False
        ' equals "no" or any value that IsTruthy does not recognize.
        Return IsTruthy(a) = IsTruthy(b)

      ElseIf TypeOf a Is Double OrElse TypeOf b Is Double Then

        Dim doubleA As Double
        Dim doubleB As Double

        ' Example: 3.0 and the string "3" are equal, because Double.TryParse reads "3" as 3.
        If Not TryGetDouble(a, doubleA) OrElse Not TryGetDouble(b, doubleB) OrElse Not doubleA = doubleB Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is Integer OrElse TypeOf b Is Integer Then

        Dim intA As Integer
        Dim intB As Integer

        ' Example: Integer 5 and Long 5 are not equal. Neither is a Double, so the Integer branch
        ' runs, and TryGetInt rejects Int64.
        If Not TryGetInt(a, intA) OrElse Not TryGetInt(b, intB) OrElse Not intA = intB Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is String OrElse TypeOf b Is String Then

        ' Case is ignored here.
        Return String.Compare(DirectCast(a, String), DirectCast(b, String), True) = 0

      Else

        ' Types that none of the tests cover fall back to Object.Equals.
        Return Object.Equals(a, b)

      End If

    End If

  End Function

  ''' <summary>
  ''' DBNull gives False here as well, so a DBNull operand fails both the equal and the not-equal
  ''' tests.
  ''' </summary>
  Private Shared Function ValueNotEqual(ByVal a As Object, ByVal b As Object) As Boolean

    If IsDBNull(a) OrElse IsDBNull(b) Then

      Return False

    Else

      Return Not ValueEqual(a, b)

    End If

  End Function

  ''' <summary>
  ''' Coerces the operands the same way ValueEqual does. DBNull, array operands and types outside
  ''' the list all give False.
  ''' </summary>
  Private Shared Function ValueLessThan(ByVal a As Object, ByVal b As Object) As Boolean

    If IsDBNull(a) OrElse IsDBNull(b) Then

      Return False

    ElseIf IsArrayValue(a) OrElse IsArrayValue(b) Then

      Return False

    Else

      If TypeOf a Is Guid OrElse TypeOf b Is Guid Then

        Dim guidA As Guid
        Dim guidB As Guid

        ' Guids are ordered by comparing their hyphenated text ("d" format) as strings.
        If Not TryGetGuid(a, guidA) OrElse Not TryGetGuid(b, guidB) OrElse String.Compare(guidA.ToString("d"), guidB.ToString("d")) >= 0 Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is DateTime OrElse TypeOf b Is DateTime Then

        Dim dateA As DateTime
        Dim dateB As DateTime

        If Not TryGetDateTime(a, dateA) OrElse Not TryGetDateTime(b, dateB) OrElse Not Date.Compare(dateA, dateB) < 0 Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is Boolean OrElse TypeOf b Is Boolean Then

        ' In Visual Basic CInt(True) is -1 and CInt(False) is 0, so in this ordering True sorts
        ' before False. Example: a = True, b = False gives -1 < 0, so the result is True.
        Return CInt(IsTruthy(a)) < CInt(IsTruthy(b))
      ElseIf TypeOf a Is Double OrElse TypeOf b Is Double Then

        Dim doubleA As Double
        Dim doubleB As Double

        If Not TryGetDouble(a, doubleA) OrElse Not TryGetDouble(b, doubleB) OrElse Not doubleA < doubleB Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is Integer OrElse TypeOf b Is Integer Then

        Dim intA As Integer
        Dim intB As Integer

        If Not TryGetInt(a, intA) OrElse Not TryGetInt(b, intB) OrElse Not intA < intB Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is String OrElse TypeOf b Is String Then

        Return String.Compare(DirectCast(a, String), DirectCast(b, String), True) < 0

      Else

        Return False

      End If

    End If

  End Function

  ''' <summary>
  ''' Same coercion as ValueLessThan. For types outside the list, the result is whether the operands
  ''' are equal.
  ''' </summary>
  Private Shared Function ValueLessThanOrEqual(ByVal a As Object, ByVal b As Object) As Boolean

    If IsDBNull(a) OrElse IsDBNull(b) Then

      Return False

    ElseIf IsArrayValue(a) OrElse IsArrayValue(b) Then

      Return False

    Else

      If TypeOf a Is Guid OrElse TypeOf b Is Guid Then

        Dim guidA As Guid
        Dim guidB As Guid

        If Not TryGetGuid(a, guidA) OrElse Not TryGetGuid(b, guidB) OrElse String.Compare(guidA.ToString("d"), guidB.ToString("d")) > 0 Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is DateTime OrElse TypeOf b Is DateTime Then

        Dim dateA As DateTime
        Dim dateB As DateTime

        If Not TryGetDateTime(a, dateA) OrElse Not TryGetDateTime(b, dateB) OrElse Not Date.Compare(dateA, dateB) <= 0 Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is Boolean OrElse TypeOf b Is Boolean Then

        Return CInt(IsTruthy(a)) <= CInt(IsTruthy(b))

      ElseIf TypeOf a Is Double OrElse TypeOf b Is Double Then

        Dim doubleA As Double
        Dim doubleB As Double

        If Not TryGetDouble(a, doubleA) OrElse Not TryGetDouble(b, doubleB) OrElse Not doubleA <= doubleB Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is Integer OrElse TypeOf b Is Integer Then

        Dim intA As Integer
        Dim intB As Integer

        If Not TryGetInt(a, intA) OrElse Not TryGetInt(b, intB) OrElse Not intA <= intB Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is String OrElse TypeOf b Is String Then

        Return String.Compare(DirectCast(a, String), DirectCast(b, String), True) <= 0

      Else

        ' Unlike the strict comparisons, which return False for unlisted types, the inclusive ones
        ' fall back to equality.
        Return ValueEqual(a, b)

      End If

    End If

  End Function

  ''' <summary>
  ''' Same coercion as ValueLessThan, with the comparison reversed. Unlisted types give False.
  ''' </summary>
  Private Shared Function ValueGreaterThan(ByVal a As Object, ByVal b As Object) As Boolean

    If IsDBNull(a) OrElse IsDBNull(b) Then

      Return False

    ElseIf IsArrayValue(a) OrElse IsArrayValue(b) Then

      Return False

    Else

      If TypeOf a Is Guid OrElse TypeOf b Is Guid Then

        Dim guidA As Guid
        Dim guidB As Guid

        If Not TryGetGuid(a, guidA) OrElse Not TryGetGuid(b, guidB) OrElse String.Compare(guidA.ToString("d"), guidB.ToString("d")) <= 0 Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is DateTime OrElse TypeOf b Is DateTime Then

        Dim dateA As DateTime
        Dim dateB As DateTime

        If Not TryGetDateTime(a, dateA) OrElse Not TryGetDateTime(b, dateB) OrElse Not Date.Compare(dateA, dateB) > 0 Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is Boolean OrElse TypeOf b Is Boolean Then

        ' With True as -1, True > False is False, and False > True is True.
        Return CInt(IsTruthy(a)) > CInt(IsTruthy(b))

      ElseIf TypeOf a Is Double OrElse TypeOf b Is Double Then

        Dim doubleA As Double
        Dim doubleB As Double

        If Not TryGetDouble(a, doubleA) OrElse Not TryGetDouble(b, doubleB) OrElse Not doubleA > doubleB Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is Integer OrElse TypeOf b Is Integer Then

        Dim intA As Integer
        Dim intB As Integer

        If Not TryGetInt(a, intA) OrElse Not TryGetInt(b, intB) OrElse Not intA > intB Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is String OrElse TypeOf b Is String Then

        Return String.Compare(DirectCast(a, String), DirectCast(b, String), True) > 0

      Else

        Return False

      End If

    End If

  End Function

  ''' <summary>
  ''' Mirror of ValueLessThanOrEqual. Unlisted types fall back to equality.
  ''' </summary>
  Private Shared Function ValueGreaterThanOrEqual(ByVal a As Object, ByVal b As Object) As Boolean

    If IsDBNull(a) OrElse IsDBNull(b) Then

      Return False

    ElseIf IsArrayValue(a) OrElse IsArrayValue(b) Then

      Return False

    Else

      If TypeOf a Is Guid OrElse TypeOf b Is Guid Then

        Dim guidA As Guid
        Dim guidB As Guid

        If Not TryGetGuid(a, guidA) OrElse Not TryGetGuid(b, guidB) OrElse String.Compare(guidA.ToString("d"), guidB.ToString("d")) < 0 Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is DateTime OrElse TypeOf b Is DateTime Then

        Dim dateA As DateTime
        Dim dateB As DateTime

        If Not TryGetDateTime(a, dateA) OrElse Not TryGetDateTime(b, dateB) OrElse Not Date.Compare(dateA, dateB) >= 0 Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is Boolean OrElse TypeOf b Is Boolean Then

        Return CInt(IsTruthy(a)) >= CInt(IsTruthy(b))

      ElseIf TypeOf a Is Double OrElse TypeOf b Is Double Then

        Dim doubleA As Double
        Dim doubleB As Double

        If Not TryGetDouble(a, doubleA) OrElse Not TryGetDouble(b, doubleB) OrElse Not doubleA >= doubleB Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is Integer OrElse TypeOf b Is Integer Then

        Dim intA As Integer
        Dim intB As Integer

        If Not TryGetInt(a, intA) OrElse Not TryGetInt(b, intB) OrElse Not intA >= intB Then

          Return False

        Else

          Return True

        End If

      ElseIf TypeOf a Is String OrElse TypeOf b Is String Then

        Return String.Compare(DirectCast(a, String), DirectCast(b, String), True) >= 0

      Else

        Return ValueEqual(a, b)

      End If

    End If

  End Function

  ''' <summary>
  ''' Matches the text of a against the pattern in b. b must be a String, and a is compared through
  ''' its ToString.
  ''' </summary>
  Private Shared Function ValueLike(ByVal a As Object, ByVal b As Object) As Boolean

    If IsDBNull(a) OrElse IsDBNull(b) Then

      Return False

    Else

      ' Trim removes every leading and trailing '%'. Example: "%%ab%" becomes "ab".
      Dim valueToSeek As [String] = DirectCast(b, [String]).Trim(New Char() {"%"c})

      ' The marker tested at each end selects contains, ends-with or starts-with, all
      ' case-insensitive under the invariant culture. A pattern marked at neither end matches
      ' equal text.
      If DirectCast(b, [String]).StartsWith(StringLookup.GetString(-1842997826)) AndAlso DirectCast(b, [String]).EndsWith(StringLookup.GetString(-1842997826)) Then

        Return a.ToString.IndexOf(valueToSeek, StringComparison.InvariantCultureIgnoreCase) > -1

      ElseIf DirectCast(b, [String]).StartsWith(StringLookup.GetString(-1842997826)) Then

        Return a.ToString.EndsWith(valueToSeek, StringComparison.InvariantCultureIgnoreCase)

      ElseIf DirectCast(b, [String]).EndsWith(StringLookup.GetString(-1842997826)) Then

        Return a.ToString.StartsWith(valueToSeek, StringComparison.InvariantCultureIgnoreCase)

      Else

        Return String.Equals(a.ToString, valueToSeek, StringComparison.InvariantCultureIgnoreCase)

      End If

    End If

  End Function

  ''' <summary>
  ''' Runs a regular expression, with b as the pattern, against the text of a.
  ''' </summary>
  Private Shared Function ValueRegExp(ByVal a As Object, ByVal b As Object) As Boolean

    LicenseChecker.CheckProduct(ConnectionMode.RegExp)

    If IsDBNull(a) OrElse IsDBNull(b) Then

      ' There's a method parameter with null value, avoiding regexp execution
      Return False

    Else

      ' The match is unanchored, so it succeeds if the pattern occurs anywhere in the text. An
      ' invalid pattern makes Regex throw an ArgumentException.
      Return Regex.IsMatch(a.ToString, DirectCast(b, [String]))

    End If

  End Function

  ''' <summary>
  ''' True when a equals any item of the list in b, using the case-insensitive value comparer. If b
  ''' is anything other than a List(Of Object), the result is False.
  ''' </summary>
  Private Shared Function ValueIn(ByVal a As Object, ByVal b As Object) As Boolean

    LicenseChecker.CheckProduct(ConnectionMode.[In])

    If TypeOf b Is List(Of Object) Then

      Dim itemB As List(Of Object) = CType(b, List(Of Object))

      Return itemB.Contains(a, GetEquivalenceComparer())

    Else

      Return False

    End If

  End Function

  ''' <summary>
  ''' True when any item of the list b is among the elements of array a, using the case-insensitive
  ''' value comparer. An empty array, or operands of other shapes, give False.
  ''' </summary>
  Private Shared Function ValueContains(ByVal a As Object, ByVal b As Object) As Boolean

    LicenseChecker.CheckProduct(ConnectionMode.Contains)

    If TypeOf b Is List(Of Object) AndAlso TypeOf a Is Array Then

      If CType(a, Array).Length = 0 Then

        Return False

      End If

      ' An Integer() cannot be cast to Object(), because array covariance does not cover value
      ' types. Its elements are boxed through Cast first.
      If TypeOf a Is Integer() Then

        For Each itemB As Object In CType(b, List(Of Object))

          If CType(a, Integer()).Cast(Of Object).Contains(itemB, GetEquivalenceComparer()) Then

            Return True

          End If

        Next

      Else

        For Each itemB As Object In CType(b, List(Of Object))

          If CType(a, Object()).Contains(itemB, GetEquivalenceComparer()) Then

            Return True

          End If

        Next

      End If

      Return False

    Else

      Return False

    End If

  End Function

  ''' <summary>
  ''' Only the first argument is tested. The Boolean parameter exists to fit the True constant used
  ''' as the right operand in GenerateCondition.
  ''' </summary>
  Private Shared Function ValueIsTrue(ByVal a As Object, ByVal b As Boolean) As Boolean

    Return IsTruthy(a)

  End Function

#End Region

#Region " Converter "

  ''' <summary>
  ''' Accepts Int32 as is, parses strings with Integer.TryParse, and widens the smaller integer
  ''' types. Int64, the unsigned 32- and 64-bit types and all floating types return False, even when
  ''' the value would fit (for example 7L).
  ''' </summary>
  Friend Shared Function TryGetInt(ByVal input As Object, ByRef conversionResult As Integer) As Boolean

    Select Case [Type].GetTypeCode(input.GetType)

      Case TypeCode.Int32

        conversionResult = DirectCast(input, Integer)
        Return True

      Case TypeCode.String

        Return Integer.TryParse(DirectCast(input, String), conversionResult)

      Case TypeCode.Int16, TypeCode.Byte, TypeCode.SByte, TypeCode.UInt16

        conversionResult = DirectCast(Convert.ChangeType(input, TypeCode.Int32), Integer)
        Return True

      Case Else

        Return False

    End Select

  End Function

  ''' <summary>
  ''' Accepts Double as is, parses strings with Double.TryParse under the current culture, and
  ''' converts every integer type and Single. Decimal and other types return False. A Single widens
  ''' to its exact binary value, so 0.1F becomes about 0.100000001.
  ''' </summary>
  Friend Shared Function TryGetDouble(ByVal input As Object, ByRef conversionResult As Double) As Boolean

    Select Case [Type].GetTypeCode(input.GetType)

      Case TypeCode.[Double]

        conversionResult = DirectCast(input, Double)
        Return True

      Case TypeCode.String

        Return [Double].TryParse(DirectCast(input, String), conversionResult)

      Case TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Byte, TypeCode.SByte _
          , TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64, TypeCode.[Single]

        conversionResult = DirectCast(Convert.ChangeType(input, TypeCode.[Double]), Double)
        Return True

      Case Else

        Return False

    End Select

  End Function

  ''' <summary>
  ''' Reduces a value to a Boolean. A Boolean is itself, a string is true only when its lower-case
  ''' form is one of two looked-up words, and an Int32 is true only when it is 1. Every other type
  ''' gives False, so Int64 1 or Double 1.0 are false.
  ''' </summary>
  Friend Shared Function IsTruthy(ByVal input As Object) As Boolean

    Select Case [Type].GetTypeCode(input.GetType)

      Case TypeCode.Boolean

        Return DirectCast(input, Boolean)

      Case TypeCode.String

        Select Case DirectCast(input, String).ToLower

          Case StringLookup.GetString(-1842988529), StringLookup.GetString(-1842991942)

            Return True

          Case Else

            Return False

        End Select

      Case TypeCode.Int32

        If DirectCast(input, Integer) = 1 Then

          Return True

        Else

          Return False

        End If

      Case Else

        Return False

    End Select

  End Function

  ''' <summary>
  ''' DateTime values pass through. Strings must match one of six exact formats under the invariant
  ''' culture, and all other types give False.
  ''' </summary>
  Friend Shared Function TryGetDateTime(ByVal input As Object, ByRef conversionResult As DateTime) As Boolean

    Select Case [Type].GetTypeCode(input.GetType)

      Case TypeCode.DateTime

        conversionResult = DirectCast(input, DateTime)
        Return True

      Case TypeCode.String

        Dim inputS As String = DirectCast(input, String)
        Dim dateFormats As [String]() = New [String](5) {}

        dateFormats(0) = StringLookup.GetString(-1842983164)
        dateFormats(1) = StringLookup.GetString(-1842982932)
        dateFormats(2) = StringLookup.GetString(-1842993050)
        dateFormats(3) = StringLookup.GetString(-1842982959)
        dateFormats(4) = StringLookup.GetString(-1842982976)
        dateFormats(5) = StringLookup.GetString(-1842982993)

        Return DateTime.TryParseExact(inputS, dateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, conversionResult)

      Case Else

        Return False

    End Select

  End Function

  ''' <summary>
  ''' Strings go through the Guid constructor. A format exception is caught and reported as False.
  ''' </summary>
  Private Shared Function TryGetGuid(ByVal input As Object, ByRef conversionResult As Guid) As Boolean

    If TypeOf input Is Guid Then

      conversionResult = DirectCast(input, Guid)
      Return True

    ElseIf TypeOf input Is String Then

      Try

        conversionResult = New Guid(DirectCast(input, String))
        Return True

      Catch ex As Exception

        Return False

      End Try

    Else

      Return False

    End If

  End Function

  ''' <summary>
  ''' Strings are never treated as arrays. Any other Array, whatever its element type, is.
  ''' </summary>
  Private Shared Function IsArrayValue(ByVal input As Object) As Boolean

    If TypeOf input Is [String] OrElse Not TypeOf input Is Array Then

      Return False

    Else

      Return True

    End If

  End Function

#End Region

#Region " Comparer "

  Private Shared _equivalenceComparer As CaseInsensitiveValueComparer

  ''' <summary>
  ''' The comparer is created on first use and shared by every later IN and CONTAINS test.
  ''' </summary>
  Private Shared Function GetEquivalenceComparer() As IEqualityComparer(Of Object)

    If _equivalenceComparer Is Nothing Then _equivalenceComparer = New CaseInsensitiveValueComparer

    Return _equivalenceComparer

  End Function

#End Region


End Class
