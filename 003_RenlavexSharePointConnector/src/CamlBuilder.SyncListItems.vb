' Turns one parsed command into a single batch of list-item methods, sends it to the SharePoint
' Lists service's UpdateListItems, and records the outcome in _changeCount and _lastInsertedId.
' SyncListItems reads the table and view names from the request and loads the list's column
' metadata into _versionTable. It then gathers the value rows and key condition and, for update or
' delete, resolves the target item ids. Those values become XML fragments under one batch element,
' and the service reply is checked for an error code. Requests whose view names the attachment
' case are passed to ApplyAttachmentAction, and the rest of this method does not run.
Imports Renlavex.SharePointConnector.Data
Imports System.Xml
Imports System.Text

Partial Friend NotInheritable Class CamlBuilder
    Implements IDisposable

    ''' <summary>
    ''' Reads CurrentOperation, _context, _parameters and _listId, and sets _versionTable,
    ''' _changeCount and _lastInsertedId. For update and delete, each value row is applied to every
    ''' resolved id, so 2 rows and 3 ids give 6 methods. Delete emits one method per id and ignores
    ''' the value rows.
    ''' </summary>
    Private Sub SyncListItems(request As CommandRequest)
        Dim batch As XmlElement
        Dim methods As StringBuilder
        Dim folderId As String
        Dim errorCodeNode As XmlNode
        Dim continueOnError As Boolean
        Dim errorTextNode As XmlNode
        Dim listPath As String
        Dim tableName As String
        Dim viewName As String
        Dim isMoveUser As Boolean
        Dim result As XmlNode
        Dim nsManager As XmlNamespaceManager
        Dim keyColumnName As String = Nothing
        Dim folderKeyColumn As String = Nothing
        Dim idsList As List(Of Integer)
        Dim valueRows As List(Of Dictionary(Of String, FieldEntry)) = New List(Of Dictionary(Of String, FieldEntry))()
        Dim folderPath As String
        Dim conditions As Dictionary(Of String, FieldEntry) = New Dictionary(Of String, FieldEntry)()
        Dim keyCondition As CommandRequest = Nothing

        ' tableName and viewName start as Nothing and are read back after WalkClauses, so a
        ' request without those clauses leaves them Nothing.
        folderId = Nothing
        idsList = Nothing
        isMoveUser = False
        tableName = Nothing
        viewName = Nothing

        WalkClauses(request, tableName, viewName)

        ' The view name is trimmed and lowercased before the comparison, so differences in case or
        ' surrounding spaces still match.
        If viewName IsNot Nothing AndAlso viewName.ToLower().Trim() = StringLookup.GetString(-1842992925) Then
            ApplyAttachmentAction(request)
            Return
        End If

        listPath = tableName
        folderPath = viewName

        Dim pathParts As String()
        ' Segment 0 becomes the list name, and the remaining segments, from index 1 to the end
        ' (Length - 1 of them), are rejoined into folderKeyColumn.
        If listPath.Contains(StringLookup.GetString(-1842997707)) Then
            ' then there is a folder involved in the path here
            pathParts = listPath.Split(New Char() {"/"c})
            listPath = pathParts(0)

            ' recomposing the list of paths
            folderKeyColumn = String.Join(StringLookup.GetString(-1842997707), pathParts, 1, pathParts.Length - 1)
            ' Trimming drops slashes left at either end, for example by an empty segment after a
            ' trailing slash in the path.
            folderKeyColumn = folderKeyColumn.Trim(New Char() {"/"c})
        End If

        ' folderId stays Nothing unless this load sets it, and the check below relies on that.
        _versionTable = LoadListTable(_context, listPath, folderPath, True, Nothing, folderId, Nothing, _listId)

        ' A folder path that was named but not resolved to an id is reported as not found, before
        ' any data is collected or sent.
        If Not String.IsNullOrEmpty(folderPath) AndAlso folderId Is Nothing Then
            Throw SharepointConnectorException.NotFound(String.Format(StringLookup.GetString(-1842991732), folderPath))
        End If

        ' Fills valueRows with one dictionary per row of values and sets keyCondition when the
        ' request carries one.
        CollectDataChanges(request, Nothing, Nothing, valueRows, keyCondition)

        If Not String.IsNullOrEmpty(folderKeyColumn) Then
            ' keyColumnName is later set as an attribute on the batch element whenever it is not
            ' empty.
            keyColumnName = _listId + StringLookup.GetString(-1842997707) + folderKeyColumn
        Else
            keyColumnName = _listId
        End If

        If CurrentOperation = AttachmentAction.Update Or CurrentOperation = AttachmentAction.Delete Then
            If keyCondition Is Nothing Then
                ' Without a key condition, every item in the list, or in the resolved folder,
                ' becomes a target.
                idsList = QueryItemIds(listPath, folderId, Nothing, keyColumnName)
            Else
                ' This shortcut runs only when there is no folder id and TryAddEquality returns
                ' False. In that case the metadata is scanned for the first column whose flag is
                ' set. If that column's name matches the first condition key, the condition value
                ' is used directly as the single id and no query is made; if it does not match,
                ' the scan stops.
                If String.IsNullOrEmpty(folderId) AndAlso Not TryAddEquality(keyCondition, conditions) Then
                    For Each metadataRow As DataRow In _versionTable.Rows
                        If CBool(metadataRow(StringLookup.GetString(-1842994649))) Then
                            If conditions.First().Key <> CStr(metadataRow(StringLookup.GetString(-1842992217))) Then
                                Exit For
                            End If

                            idsList = New List(Of Integer)
                            idsList.Add(CInt(conditions.First().Value.DataValue()))
                            Exit For
                        End If
                    Next
                End If

                ' When no id has been found yet, the server is queried. The two branches differ only
                ' in whether the query also names viewName.
                If idsList Is Nothing Then
                    If viewName IsNot Nothing Then
                        Using table As DataTable = FetchTableDetailed(StringLookup.GetString(-1842994666), String.Format(StringLookup.GetString(-1842994687), tableName, viewName, keyCondition.ToString()), _context, _parameters, CommandBehavior.Default)
                            ' RowToId maps each returned row to one integer item id.
                            idsList = table.AsEnumerable().Select(New Func(Of DataRow, Integer)(AddressOf RowToId)).ToList()
                        End Using
                    Else
                        Using table As DataTable = FetchTableDetailed(StringLookup.GetString(-1842994666), String.Format(StringLookup.GetString(-1842994470), tableName, keyCondition.ToString()), _context, _parameters, CommandBehavior.Default)
                            idsList = table.AsEnumerable().Select(New Func(Of DataRow, Integer)(AddressOf RowToId)).ToList()
                        End Using
                    End If
                End If
            End If
        End If

        ' Update or delete with no matching ids leaves _changeCount and _lastInsertedId unchanged.
        If CurrentOperation <> AttachmentAction.Create Then
            ' Create goes on even with no ids, because it does not target existing items.
            If idsList Is Nothing OrElse idsList.Count = 0 Then
                Return
            End If
        End If

        methods = New StringBuilder()

        If CurrentOperation <> AttachmentAction.Delete Then
            Dim methodCounter As Integer = 1

            ' methodCounter numbers the create methods 1, 2, 3 and so on, one per value row.
            ' Update and delete number their methods by item id.
            For Each values As Dictionary(Of String, FieldEntry) In valueRows
                Dim updateBlock As String = String.Empty

                For Each metadataRow As DataRow In _versionTable.Rows
                    Dim camlValue As String = Nothing
                    ' Columns are visited in _versionTable order, so a value whose key matches no
                    ' metadata column is never written to the batch.
                    If values.ContainsKey(CStr(metadataRow(StringLookup.GetString(-1842992217)))) Then
                        camlValue = ToCamlField(values(CStr(metadataRow(StringLookup.GetString(-1842992217))))).Value
                    End If

                    ' These checks run only when the settings ask for them. They test the same two
                    ' per-column flags: the first flag set with the second clear requires a
                    ' non-empty value on create, and on update it forbids an empty one when the
                    ' column is supplied. The second flag set with the first clear forbids
                    ' supplying the column at all.
                    If _context.GetSettings().ValidateMandatoryCriteria() Then
                        If CurrentOperation = AttachmentAction.Create AndAlso CBool(metadataRow(StringLookup.GetString(-1842994511))) _
                           AndAlso Not CBool(metadataRow(StringLookup.GetString(-1842994522))) Then
                            If Not values.ContainsKey(CStr(metadataRow(StringLookup.GetString(-1842992217)))) OrElse (String.IsNullOrEmpty(camlValue)) Then
                                Throw SharepointConnectorException.InvalidInput(String.Format(StringLookup.GetString(-1842994537), CStr(metadataRow(StringLookup.GetString(-1842992217)))))
                            End If
                        End If

                        If CurrentOperation = AttachmentAction.Update AndAlso CBool(metadataRow(StringLookup.GetString(-1842994511))) _
                           AndAlso Not CBool(metadataRow(StringLookup.GetString(-1842994522))) _
                           AndAlso values.ContainsKey(CStr(metadataRow(StringLookup.GetString(-1842992217)))) _
                           AndAlso (String.IsNullOrEmpty(camlValue)) Then
                            Throw SharepointConnectorException.InvalidInput(String.Format(StringLookup.GetString(-1842994537), CStr(metadataRow(StringLookup.GetString(-1842992217)))))
                        End If

                        If CurrentOperation <> AttachmentAction.Delete AndAlso _
                           CBool(metadataRow(StringLookup.GetString(-1842994522))) AndAlso _
                           Not CBool(metadataRow(StringLookup.GetString(-1842994511))) AndAlso _
                           values.ContainsKey(CStr(metadataRow(StringLookup.GetString(-1842992217)))) Then
                            Throw SharepointConnectorException.InvalidInput(String.Format(StringLookup.GetString(-1842994344), CStr(metadataRow(StringLookup.GetString(-1842992217)))))
                        End If
                    End If

                    If values.ContainsKey(CStr(metadataRow(StringLookup.GetString(-1842992217)))) Then
                        updateBlock = updateBlock & StringLookup.GetString(-1842994385) & CStr(metadataRow(StringLookup.GetString(-1842992217))) & StringLookup.GetString(-1842994405) & camlValue & StringLookup.GetString(-1842994414)
                        ' isMoveUser is not reset between value rows, so once one row sets it,
                        ' later rows also use that update variant.
                        If CStr(metadataRow(StringLookup.GetString(-1842992217))) = StringLookup.GetString(-1842994429) Then
                            isMoveUser = True
                        End If
                    End If
                Next

                ' On create inside a resolved folder, the folder fragment is added unless the row
                ' already supplies that key itself.
                If CurrentOperation = AttachmentAction.Create AndAlso folderId IsNot Nothing AndAlso Not values.ContainsKey(StringLookup.GetString(-1842994197)) Then
                    updateBlock = updateBlock & StringLookup.GetString(-1842994219) & folderId & StringLookup.GetString(-1842994414)
                End If

                If CurrentOperation = AttachmentAction.Create Then
                    methods.Append(StringLookup.GetString(-1842994252) & CStr(methodCounter) & StringLookup.GetString(-1842994271))
                    methods.Append(updateBlock)
                    methods.Append(StringLookup.GetString(-1842994286))
                Else
                    For Each id As Integer In idsList
                        If CurrentOperation = AttachmentAction.Update Then
                            If isMoveUser Then
                                methods.Append(StringLookup.GetString(-1842994252) & CStr(id) & StringLookup.GetString(-1842994302))
                            Else
                                methods.Append(StringLookup.GetString(-1842994252) & CStr(id) & StringLookup.GetString(-1842995094))
                            End If
                        Else
                            methods.Append(StringLookup.GetString(-1842994252) & CStr(id) & StringLookup.GetString(-1842995120))
                        End If
                        methods.Append(updateBlock)
                        ' Each update or delete method gets the shared field fragment followed by
                        ' an id fragment for its own item.
                        methods.Append(StringLookup.GetString(-1842995138) & CStr(id) & StringLookup.GetString(-1842994414))
                        methods.Append(StringLookup.GetString(-1842994286))
                    Next
                End If

                methodCounter = methodCounter + 1
            Next
        End If

        If CurrentOperation = AttachmentAction.Delete Then
            For Each id As Integer In idsList
                methods.Append(StringLookup.GetString(-1842994252) & CStr(id) & StringLookup.GetString(-1842995120))
                methods.Append(StringLookup.GetString(-1842995138) & CStr(id) & StringLookup.GetString(-1842994414))
                methods.Append(StringLookup.GetString(-1842994286))
            Next
        End If

        batch = Nothing
        ' InnerXml parses the concatenated fragments, so fragments that do not form well-formed
        ' XML raise an XmlException here, before anything is sent.
        Dim batchDocument As New XmlDocument()
        batch = batchDocument.CreateElement(StringLookup.GetString(-1842995162))
        batch.SetAttribute(StringLookup.GetString(-1842995174), StringLookup.GetString(-1842995192))
        If Not String.IsNullOrEmpty(keyColumnName) Then
            batch.SetAttribute(StringLookup.GetString(-1842994947), keyColumnName)
        End If
        batch.InnerXml = methods.ToString()

        ' The whole batch goes out in one call. A Nothing reply is reported as a service error.
        result = _context.GetListsClient().UpdateListItems(listPath, batch)
        If result Is Nothing Then
            Throw SharepointConnectorException.ServiceError(StringLookup.GetString(-1842991552))
        End If

        ' The prefixes are registered on the reply's own name table so that the XPath lookups
        ' below can resolve them.
        nsManager = New XmlNamespaceManager(result.OwnerDocument.NameTable)
        nsManager.AddNamespace(StringLookup.GetString(-1842999268), StringLookup.GetString(-1842999276))
        nsManager.AddNamespace(StringLookup.GetString(-1842991963), StringLookup.GetString(-1842994964))

        ' Only the first error code node and the first error text node are examined, even when the
        ' batch held many methods.
        errorCodeNode = result.SelectSingleNode(StringLookup.GetString(-1842994984), nsManager)
        errorTextNode = result.SelectSingleNode(StringLookup.GetString(-1842995012), nsManager)
        continueOnError = False

        ' One code value counts as success and a second is tolerated by setting continueOnError.
        ' Any other code throws with the code and the text.
        If errorCodeNode IsNot Nothing AndAlso errorCodeNode.InnerText <> StringLookup.GetString(-1842995040) Then
            Select Case errorCodeNode.InnerText
                Case StringLookup.GetString(-1842995053)
                    continueOnError = True
                Case Else
                    Throw SharepointConnectorException.ServiceError(String.Format(StringLookup.GetString(-1842995070), errorCodeNode.InnerText, errorTextNode.InnerText))
            End Select
        End If

        If CurrentOperation = AttachmentAction.Create Then
            ' On create, the count is the number of rows sent, even when the tolerated error
            ' occurred. _lastInsertedId is the id on the last result node, or 0 when there is none.
            _changeCount = valueRows.Count
            _lastInsertedId = 0
            ' Reading the last node means that when several rows are created, _lastInsertedId
            ' holds the id from the final result node.
            Dim resultNodes As XmlNodeList = result.SelectNodes(StringLookup.GetString(-1842994851), nsManager)
            If resultNodes IsNot Nothing AndAlso resultNodes.Count > 0 Then
                Dim lastNode As XmlNode = resultNodes.Item(resultNodes.Count - 1)
                Dim idAttribute As XmlAttribute = lastNode.Attributes(StringLookup.GetString(-1842994869))
                If idAttribute IsNot Nothing Then
                    _lastInsertedId = CInt(idAttribute.Value)
                End If
            End If
        ElseIf Not continueOnError Then
            ' On update or delete, the count is the number of targeted ids. When the tolerated
            ' error occurred, _changeCount keeps its earlier value.
            _changeCount = idsList.Count
        End If
    End Sub

End Class
