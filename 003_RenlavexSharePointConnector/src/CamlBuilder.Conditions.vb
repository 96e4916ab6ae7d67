' Turns parsed SQL condition and value trees, made of CommandRequest nodes, into text appended to
' a StringBuilder, with every literal fragment taken from StringLookup.ve. AppendCondition walks a
' WHERE tree recursively. It calls ResolveFieldName to find the column name and
' FindEntryOrFail/FindRowEntry to build a FieldEntry, which ToCamlField then renders. The
' remaining helpers flatten value lists, gather function arguments and bind them to types, and
' resolve table and view names. The class fields _parameters and _versionTable are shared by these
' helpers: the first supplies parameter values by name, and the second holds the field-definition
' rows that are searched by name.
Imports System.Text
Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion

Partial Friend NotInheritable Class CamlBuilder
    Implements IDisposable

#Region " Helper methods "

    ''' <summary>
    ''' Depth-first walk of one condition node. AND and OR wrap the output of the left subtree
    ''' followed by the right subtree. IN, LIKE, NULL and NOT_NULL emit their own shapes, and every
    ''' other kind is treated as a binary comparison. commandString is shared across the recursion,
    ''' so the text comes out in the same order as the tree.
    ''' </summary>
    Private Sub AppendCondition(ByVal parseNodeWhere As CommandRequest, _
                   ByRef commandString As StringBuilder, _
                   ByVal values As Dictionary(Of String, FieldEntry), _
                   ByVal selectColumns As Dictionary(Of String, AttachmentEntry), _
                   ByRef notPlainEquality As Boolean)
        ' An absent child adds nothing, so a branch with one missing side still emits its wrapper
        ' and the side that exists.
        If parseNodeWhere Is Nothing Then Return

        ' Any node other than a plain equality clears the dictionary and sets notPlainEquality, and
        ' nothing ever resets it. Since an AND or OR root is not EQUAL, the dictionary ends up
        ' holding an entry only when the whole condition is one equality and the caller passed
        ' notPlainEquality as False. The caller reads notPlainEquality back through ByRef.
        If parseNodeWhere.Type <> SqlTokenKind.EQUAL Then
            If values IsNot Nothing Then values.Clear()
            notPlainEquality = True
        End If

        If parseNodeWhere.Type = SqlTokenKind.AND Then
            ' The fragment before the recursion and the fragment after it bracket both operands,
            ' which keeps nested AND/OR groups balanced.
            commandString.Append(StringLookup.ve(-1842997899))
            AppendCondition(parseNodeWhere.Left, commandString, values, selectColumns, notPlainEquality)
            AppendCondition(parseNodeWhere.Right, commandString, values, selectColumns, notPlainEquality)
            commandString.Append(StringLookup.ve(-1842997911))
        ElseIf parseNodeWhere.Type = SqlTokenKind.OR Then
            commandString.Append(StringLookup.ve(-1842997924))
            AppendCondition(parseNodeWhere.Left, commandString, values, selectColumns, notPlainEquality)
            AppendCondition(parseNodeWhere.Right, commandString, values, selectColumns, notPlainEquality)
            commandString.Append(StringLookup.ve(-1842997935))
        ElseIf parseNodeWhere.Type = SqlTokenKind.IN Then
            ' IN accepts only a field on its left side. The right side is flattened into value
            ' nodes, and each value is emitted with the same fragments the EQUAL case uses.
            Dim fieldName As String = ResolveFieldName(parseNodeWhere.Left, Nothing, StringLookup.ve(-1842998143), selectColumns, Nothing)
            Dim inData As New List(Of CommandRequest)
            CollectValueRows(parseNodeWhere.Right, inData)
            For i As Integer = 0 To inData.Count - 1
                ' Every value except the last opens an OR fragment (the same one the OR branch
                ' uses), and the loop below closes them all together. With three values the output
                ' is open, v1, open, v2, v3, close, close, which nests right-leaning pairs. One
                ' value gets no wrapper, and an empty list appends nothing.
                If i < inData.Count - 1 Then commandString.Append(StringLookup.ve(-1842997924))
                Dim rawData As SharePointCAMLField = ToCamlField(FindEntryOrFail(inData(i), Nothing, fieldName, StringLookup.ve(-1842998143)))
                Dim lookupId As String = String.Empty
                If rawData.LookupId Then lookupId = StringLookup.ve(-1842997947)
                commandString.Append(StringLookup.ve(-1842997966))
                commandString.Append(StringLookup.ve(-1842997977) & fieldName & StringLookup.ve(-1842998004) & lookupId & StringLookup.ve(-1842998012))
                commandString.Append(StringLookup.ve(-1842997775) & rawData.Type & StringLookup.ve(-1842998004) & rawData.ValueOptions & StringLookup.ve(-1842997795) & rawData.Value & StringLookup.ve(-1842997803))
                commandString.Append(StringLookup.ve(-1842997814))
            Next
            ' Runs inData.Count - 1 times, which matches the openings from the first loop. When
            ' the list is empty the range 0 To -2 runs zero times.
            For i As Integer = 0 To inData.Count - 2
                commandString.Append(StringLookup.ve(-1842997935))
            Next
        ElseIf parseNodeWhere.Type = SqlTokenKind.LIKE Then
            Dim fieldName As String = ResolveFieldName(parseNodeWhere.Left, Nothing, StringLookup.ve(-1842998143), selectColumns, Nothing)
            ' The pattern is read straight from the right node's Value, so LIKE takes no parameter
            ' or function here. The lookup marker and the field type are not used in either LIKE
            ' shape.
            Dim rawDataString As String = parseNodeWhere.Right.Value
            ' A value with the marker at both ends is a contains-style match, and one character is
            ' dropped from each end. A five-character value keeps its middle three. Length > 2
            ' keeps the inner text non-empty. The text is XML-escaped, as comparison values are.
            If rawDataString.Length > 2 AndAlso rawDataString.StartsWith(StringLookup.ve(-1842997826)) AndAlso rawDataString.EndsWith(StringLookup.ve(-1842997826)) Then
                commandString.Append(StringLookup.ve(-1842997834))
                commandString.Append(StringLookup.ve(-1842997977) & fieldName & StringLookup.ve(-1842998162))
                commandString.Append(StringLookup.ve(-1842997855) & System.Security.SecurityElement.Escape(rawDataString.Substring(1, rawDataString.Length - 2)) & StringLookup.ve(-1842997803))
                commandString.Append(StringLookup.ve(-1842997877))
            ElseIf rawDataString.Length > 1 AndAlso rawDataString.EndsWith(StringLookup.ve(-1842997826)) Then
                ' A value with the marker only at its end uses a different fragment pair, and only
                ' the last character is dropped. A four-character value made of three letters plus
                ' the marker keeps the three letters.
                commandString.Append(StringLookup.ve(-1842992523))
                commandString.Append(StringLookup.ve(-1842997977) & fieldName & StringLookup.ve(-1842998162))
                commandString.Append(StringLookup.ve(-1842997855) & System.Security.SecurityElement.Escape(rawDataString.Substring(0, rawDataString.Length - 1)) & StringLookup.ve(-1842997803))
                commandString.Append(StringLookup.ve(-1842992538))
            Else
                ' Any other pattern throws, including one with the marker only at its start or
                ' with no marker at all.
                Throw SharepointConnectorException.InvalidCondition(fieldName, StringLookup.ve(-1842998143))
            End If
        ElseIf parseNodeWhere.Type = SqlTokenKind.NULL Then
            ' NULL and NOT_NULL emit only the field reference between their own fragment pairs,
            ' with no value part.
            commandString.Append(StringLookup.ve(-1842992558))
            commandString.Append(StringLookup.ve(-1842997977) & ResolveFieldName(parseNodeWhere.Left, Nothing, StringLookup.ve(-1842998143), selectColumns, Nothing) & StringLookup.ve(-1842998162))
            commandString.Append(StringLookup.ve(-1842992573))
        ElseIf parseNodeWhere.Type = SqlTokenKind.NOT_NULL Then
            commandString.Append(StringLookup.ve(-1842992589))
            commandString.Append(StringLookup.ve(-1842997977) & ResolveFieldName(parseNodeWhere.Left, Nothing, StringLookup.ve(-1842998143), selectColumns, Nothing) & StringLookup.ve(-1842998162))
            commandString.Append(StringLookup.ve(-1842992611))
        Else
            ' Both sides are passed in, so the field can be on either side of the operator. Both
            ' "col < 5" and "5 < col" resolve to col.
            Dim fieldName As String = ResolveFieldName(parseNodeWhere.Left, parseNodeWhere.Right, StringLookup.ve(-1842998143), selectColumns, Nothing)
            ' The right side is tried as the value first, then the left side. The field definition
            ' is looked up before the operator is checked, so an unknown field or a missing value
            ' throws before the Case Else below is reached.
            Dim fieldInfo As SharePointCAMLField = ToCamlField(FindEntryOrFail(parseNodeWhere.Right, parseNodeWhere.Left, fieldName, StringLookup.ve(-1842998143)))
            Dim lookupId As String = String.Empty
            ' An extra fragment is added to the field reference only when the resolved definition
            ' has LookupId set.
            If fieldInfo.LookupId Then lookupId = StringLookup.ve(-1842997947)
            Select Case parseNodeWhere.Type
                Case SqlTokenKind.EQUAL
                    ' The value is recorded only while notPlainEquality is still False. A second
                    ' FindEntryOrFail call builds the stored entry separately from fieldInfo.
                    If notPlainEquality = False AndAlso values IsNot Nothing Then values.Add(fieldName, FindEntryOrFail(parseNodeWhere.Right, parseNodeWhere.Left, fieldName, StringLookup.ve(-1842998143)))
                    commandString.Append(StringLookup.ve(-1842997966))
                    commandString.Append(StringLookup.ve(-1842997977) & fieldName & StringLookup.ve(-1842998004) & lookupId & StringLookup.ve(-1842998012))
                    commandString.Append(StringLookup.ve(-1842997775) & fieldInfo.Type & StringLookup.ve(-1842998004) & fieldInfo.ValueOptions & StringLookup.ve(-1842997795) & fieldInfo.Value & StringLookup.ve(-1842997803))
                    commandString.Append(StringLookup.ve(-1842997814))
                Case SqlTokenKind.NOT_EQUAL
                    commandString.Append(StringLookup.ve(-1842992626))
                    commandString.Append(StringLookup.ve(-1842997977) & fieldName & StringLookup.ve(-1842998004) & lookupId & StringLookup.ve(-1842998012))
                    commandString.Append(StringLookup.ve(-1842997775) & fieldInfo.Type & StringLookup.ve(-1842998004) & fieldInfo.ValueOptions & StringLookup.ve(-1842997795) & fieldInfo.Value & StringLookup.ve(-1842997803))
                    commandString.Append(StringLookup.ve(-1842992638))
                Case SqlTokenKind.LESS
                    commandString.Append(StringLookup.ve(-1842992399))
                    commandString.Append(StringLookup.ve(-1842997977) & fieldName & StringLookup.ve(-1842998004) & lookupId & StringLookup.ve(-1842998012))
                    commandString.Append(StringLookup.ve(-1842997775) & fieldInfo.Type & StringLookup.ve(-1842998004) & fieldInfo.ValueOptions & StringLookup.ve(-1842997795) & fieldInfo.Value & StringLookup.ve(-1842997803))
                    commandString.Append(StringLookup.ve(-1842992406))
                Case SqlTokenKind.HIGHER
                    commandString.Append(StringLookup.ve(-1842992418))
                    commandString.Append(StringLookup.ve(-1842997977) & fieldName & StringLookup.ve(-1842998004) & lookupId & StringLookup.ve(-1842998012))
                    commandString.Append(StringLookup.ve(-1842997775) & fieldInfo.Type & StringLookup.ve(-1842998004) & fieldInfo.ValueOptions & StringLookup.ve(-1842997795) & fieldInfo.Value & StringLookup.ve(-1842997803))
                    commandString.Append(StringLookup.ve(-1842992429))
                Case SqlTokenKind.LESS_OR_EQUAL
                    commandString.Append(StringLookup.ve(-1842992441))
                    commandString.Append(StringLookup.ve(-1842997977) & fieldName & StringLookup.ve(-1842998004) & lookupId & StringLookup.ve(-1842998012))
                    commandString.Append(StringLookup.ve(-1842997775) & fieldInfo.Type & StringLookup.ve(-1842998004) & fieldInfo.ValueOptions & StringLookup.ve(-1842997795) & fieldInfo.Value & StringLookup.ve(-1842997803))
                    commandString.Append(StringLookup.ve(-1842992453))
                Case SqlTokenKind.HIGHER_OR_EQUAL
                    commandString.Append(StringLookup.ve(-1842992466))
                    commandString.Append(StringLookup.ve(-1842997977) & fieldName & StringLookup.ve(-1842998004) & lookupId & StringLookup.ve(-1842998012))
                    commandString.Append(StringLookup.ve(-1842997775) & fieldInfo.Type & StringLookup.ve(-1842998004) & fieldInfo.ValueOptions & StringLookup.ve(-1842997795) & fieldInfo.Value & StringLookup.ve(-1842997803))
                    commandString.Append(StringLookup.ve(-1842992478))
                ' Reached for any token kind not listed above. The error carries the node kind.
                Case Else
                    Throw SharepointConnectorException.InvalidCondition(parseNodeWhere.Type, StringLookup.ve(-1842998143))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Fills tableName, and viewName for a qualified name, from a FROM-style node. AS recurses into
    ''' its left side, so the alias is ignored. Any other kind throws with the given clause text.
    ''' </summary>
    Private Sub ResolveTableName(ByVal parseNode As CommandRequest, _
            ByRef tableName As String, _
            ByRef viewName As String, _
            ByVal clause As String)
        If parseNode Is Nothing Then Return
        Select Case parseNode.Type
            Case SqlTokenKind.AS
                ResolveTableName(parseNode.Left, tableName, viewName, clause)
            Case SqlTokenKind.EXPRESSION_TABLE
                tableName = EscapeQuotes(parseNode.Value)
            Case SqlTokenKind.DELIMITER_TABLE
                tableName = EscapeQuotes(parseNode.Left.Value)
                viewName = EscapeQuotes(parseNode.Right.Value)
            Case Else
                Throw SharepointConnectorException.InvalidCondition(parseNode.Type, clause)
        End Select

        ' A case-insensitive match on one fixed name replaces tableName with that name's exact
        ' spelling. A null node returns earlier and leaves both outputs untouched.
        If String.Compare(tableName, StringLookup.ve(-1842992495), True) = 0 Then tableName = StringLookup.ve(-1842992495)
    End Sub

    ''' <summary>
    ''' Appends literal and parameter values to values in left-to-right order and records the
    ''' function name in commandName. The loop body runs once, so each call handles a single node
    ''' and recurses for its children.
    ''' </summary>
    Private Sub CollectValues(ByVal parseNode As CommandRequest, ByRef commandName As String, ByVal values As List(Of Object))
        Do While parseNode IsNot Nothing
            Select Case parseNode.Type
                Case SqlTokenKind.DELIMITER_COMMA, SqlTokenKind.CALL
                    CollectValues(parseNode.Left, commandName, values)
                    CollectValues(parseNode.Right, commandName, values)
                ' The name is set before the arguments are visited, so a function nested in the
                ' arguments overwrites it, and the last function visited wins.
                Case SqlTokenKind.EXPRESSION_FUNCTION
                    commandName = parseNode.Value
                    CollectValues(parseNode.Left, commandName, values)
                    CollectValues(parseNode.Right, commandName, values)
                Case SqlTokenKind.EXPRESSION_NUMERIC, SqlTokenKind.EXPRESSION_BOOLEAN
                    values.Add(parseNode.Value)
                Case SqlTokenKind.EXPRESSION_VARCHAR
                    ' String literals have their apostrophes escaped before they are stored, while
                    ' numeric and boolean literals keep the node's raw Value.
                    values.Add(Helper.EscapeApostrophes(parseNode.Value))
                Case SqlTokenKind.EXPRESSION_NULL
                    values.Add(DBNull.Value)
                Case SqlTokenKind.EXPRESSION_PARAMETER
                    ' A parameter must be present in _parameters, otherwise this throws with its
                    ' name. The value stored is the parameter's Value, not the parameter object.
                    If _parameters Is Nothing OrElse _parameters.Contains(parseNode.Value) = False Then Throw SharepointConnectorException.InvalidParameter(String.Format(StringLookup.ve(-1842992506), parseNode.Value, StringLookup.ve(-1842992313)))
                    values.Add(_parameters(parseNode.Value).Value)
                Case Else
                    Throw SharepointConnectorException.InvalidCondition(parseNode.Type, StringLookup.ve(-1842992313))
            End Select

            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Flattens one parenthesised list into its leaf nodes, in order. A list node unwraps only its
    ''' left child. Comma nodes recurse into both sides, and any other node counts as one value. The
    ''' loop body runs once per call.
    ''' </summary>
    Private Sub CollectValueRows(ByVal parseNode As CommandRequest, ByVal fieldList As List(Of CommandRequest))
        Do While parseNode IsNot Nothing
            If parseNode.Type = SqlTokenKind.EXPRESSION_DELIMITED_LIST Then
                CollectValueRows(parseNode.Left, fieldList)
            Else
                If parseNode.Type = SqlTokenKind.DELIMITER_COMMA Then
                    CollectValueRows(parseNode.Left, fieldList)
                    CollectValueRows(parseNode.Right, fieldList)
                Else
                    fieldList.Add(parseNode)
                End If
            End If

            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Overload for multi-row input, chosen by the list type passed in. Each list node becomes its
    ''' own row through the flat overload. A multi-row node unwraps its left child.
    ''' </summary>
    Private Sub CollectValueRows(ByVal parseNode As CommandRequest, ByVal values As List(Of List(Of CommandRequest)))
        If parseNode Is Nothing Then Return
        If parseNode.Type = SqlTokenKind.EXPRESSION_DELIMITED_LIST_MULTI Then
            CollectValueRows(parseNode.Left, values)
        ElseIf parseNode.Type = SqlTokenKind.EXPRESSION_DELIMITED_LIST Then
            Dim fieldList As List(Of CommandRequest) = New List(Of CommandRequest)
            CollectValueRows(parseNode, fieldList)
            values.Add(fieldList)
        ElseIf parseNode.Type = SqlTokenKind.DELIMITER_COMMA Then
            ' Commas between rows are walked left then right, which keeps the row order. Node
            ' kinds not handled here are skipped without error.
            CollectValueRows(parseNode.Left, values)
            CollectValueRows(parseNode.Right, values)
        End If
    End Sub

    ''' <summary>
    ''' Null and empty input come back unchanged. Otherwise each occurrence of one fixed string is
    ''' replaced with another.
    ''' </summary>
    Private Function EscapeQuotes(ByVal rawString As String) As String
        If String.IsNullOrEmpty(rawString) Then Return rawString
        Return rawString.Replace(StringLookup.ve(-1842992328), StringLookup.ve(-1842992333))
    End Function

    Private Function BindValues(ByVal commandName As String, ByVal values As List(Of Object), ByVal typeNames As String()) As List(Of Object)
        Dim target As List(Of Object)
        Dim i As Integer
        ' The value count must equal the type count. Three types with two values throws, and
        ' the message carries the command name, the expected count and the actual count.
        If values.Count <> typeNames.Count Then Throw SharepointConnectorException.InvalidArgument(String.Format(StringLookup.ve(-1842992341), commandName, typeNames.Count, values.Count))

        target = New List(Of Object)
        For i = 0 To typeNames.Count - 1
            ' ConvertValue receives a 1-based position. The second value is converted with
            ' position 2 and typeNames(1), and the results keep the input order.
            target.Add(ConvertValue(i + 1, typeNames(i), values(i)))
        Next

        Return target
    End Function

    ''' <summary>
    ''' Looks for a field on the left node first, then on the right. A kind not handled on the left
    ''' falls through to the right. If neither side yields a name, this throws with the clause.
    ''' fieldType is passed through ByRef to the overload that takes the name.
    ''' </summary>
    Private Function ResolveFieldName(ByVal contextNodeLeft As CommandRequest, ByVal contextNodeRight As CommandRequest, ByVal clause As String, ByVal selectColumns As Dictionary(Of String, AttachmentEntry), ByRef fieldType As String) As String
        If contextNodeLeft IsNot Nothing Then
            Select Case contextNodeLeft.Type
                Case SqlTokenKind.EXPRESSION_FIELD
                    Return ResolveFieldName(EscapeQuotes(contextNodeLeft.Value), clause, selectColumns, fieldType)
                Case SqlTokenKind.EXPRESSION_FIELD_DELIMITER
                    ' For a qualified field only the right part's Value is used, so the qualifier
                    ' is dropped.
                    Return ResolveFieldName(EscapeQuotes(contextNodeLeft.Right.Value), clause, selectColumns, fieldType)
                Case SqlTokenKind.AS
                    ' An aliased field resolves to the expression under the alias, and the alias
                    ' name itself is not used.
                    Return ResolveFieldName(contextNodeLeft.Left, Nothing, clause, selectColumns, fieldType)
            End Select
        End If

        If contextNodeRight IsNot Nothing Then
            Select Case contextNodeRight.Type
                Case SqlTokenKind.EXPRESSION_FIELD
                    Return ResolveFieldName(EscapeQuotes(contextNodeRight.Value), clause, selectColumns, fieldType)
                Case SqlTokenKind.EXPRESSION_FIELD_DELIMITER
                    Return ResolveFieldName(EscapeQuotes(contextNodeRight.Right.Value), clause, selectColumns, fieldType)
                Case SqlTokenKind.AS
                    Return ResolveFieldName(contextNodeRight.Left, Nothing, clause, selectColumns, fieldType)
            End Select
        End If

        Throw SharepointConnectorException.InvalidArgument(String.Format(StringLookup.ve(-1842992162), clause))
    End Function


    ''' <summary>
    ''' Returns the escaped right-hand name only when the node is an AS node. Any other node, or
    ''' Nothing, gives Nothing.
    ''' </summary>
    Private Function GetAliasName(ByVal contextNodeLeft As CommandRequest, ByVal destinationName As String) As String
        If contextNodeLeft IsNot Nothing Then
            Select Case contextNodeLeft.Type
                Case SqlTokenKind.AS
                    Return EscapeQuotes(contextNodeLeft.Right.Value)
                Case Else
                    Return Nothing
            End Select
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a pending value for the definition row named fieldName from a value-like node. Node
    ''' kinds that are not values return Nothing, which lets FindEntryOrFail try the other operand.
    ''' </summary>
    Private Function FindRowEntry(ByVal fieldExpression As CommandRequest, ByVal fieldName As String, ByVal clause As String) As FieldEntry
        Select Case fieldExpression.Type
            Case SqlTokenKind.EXPRESSION_BOOLEAN, SqlTokenKind.EXPRESSION_NUMERIC, SqlTokenKind.EXPRESSION_VARCHAR
                ' Rows are scanned in table order, and the first row whose key column equals
                ' fieldName wins.
                For Each row As DataRow In _versionTable.Rows
                    If CStr(row.Item(StringLookup.ve(-1842992217))) = fieldName Then
                        If fieldExpression.Type = SqlTokenKind.EXPRESSION_VARCHAR Then
                            ' Only string literals pass True as the last argument of
                            ' CreatePendingValue. Numeric and boolean literals pass False.
                            Return CreatePendingValue(row, fieldExpression.Value, clause, True)
                        Else
                            Return CreatePendingValue(row, fieldExpression.Value, clause, False)
                        End If
                    End If
                Next
            Case SqlTokenKind.EXPRESSION_PARAMETER
                ' A missing parameter throws before any row is scanned. The whole parameter object
                ' is passed on, not just its Value.
                If _parameters Is Nothing OrElse _parameters.Contains(fieldExpression.Value) = False Then Throw SharepointConnectorException.InvalidParameter(String.Format(StringLookup.ve(-1842992506), fieldExpression.Value, clause))
                For Each row As DataRow In _versionTable.Rows
                    If CStr(row.Item(StringLookup.ve(-1842992217))) = fieldName Then
                        Return CreatePendingValue(row, _parameters(fieldExpression.Value), clause, False)
                    End If
                Next
            Case SqlTokenKind.EXPRESSION_NULL
                For Each row As DataRow In _versionTable.Rows
                    If CStr(row.Item(StringLookup.ve(-1842992217))) = fieldName Then
                        Return CreatePendingValue(row, DBNull.Value, clause, False)
                    End If
                Next
            ' A function is passed on as the node itself rather than as an evaluated value.
            Case SqlTokenKind.EXPRESSION_FUNCTION, SqlTokenKind.EXPRESSION_CLIENT_FUNCTION
                ' Function nodes are accepted only when ChildCount is zero. Otherwise this throws with
                ' the node kind.
                If fieldExpression.ChildCount() > 0 Then Throw SharepointConnectorException.InvalidCondition(fieldExpression.Type, clause)
                For Each row As DataRow In _versionTable.Rows
                    If CStr(row.Item(StringLookup.ve(-1842992217))) = fieldName Then
                        Return CreatePendingValue(row, fieldExpression, clause, False)
                    End If
                Next
            Case Else
                ' Field references and other non-value kinds end up here, and this is how "not a
                ' value" is told apart from "field not defined".
                Return Nothing
        End Select

        ' Reached when a value kind matched but no definition row has this name.
        Throw SharepointConnectorException.FieldNotFound(fieldName, clause)
    End Function

    ''' <summary>
    ''' Resolves the value side of a comparison. The first node is tried, then the second, and this
    ''' throws with the clause only if neither is a value kind. For "Title = 'x'" the first node,
    ''' 'x', gives the entry. For "'x' = Title" the first node gives Nothing and the second supplies
    ''' it.
    ''' </summary>
    Private Function FindEntryOrFail(ByVal contextNodeLeft As CommandRequest, ByVal contextNodeRight As CommandRequest, ByVal fieldName As String, ByVal clause As String) As FieldEntry
        Dim res As FieldEntry

        res = FindRowEntry(contextNodeLeft, fieldName, clause)
        If res IsNot Nothing Then Return res
        ' A field that is missing from _versionTable throws inside FindRowEntry and does not reach
        ' this fallback.
        res = FindRowEntry(contextNodeRight, fieldName, clause)
        If res Is Nothing Then Throw SharepointConnectorException.InvalidArgument(String.Format(StringLookup.ve(-1842992232), clause))
        Return res
    End Function

#End Region

End Class
