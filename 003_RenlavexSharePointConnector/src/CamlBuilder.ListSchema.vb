' Builds DataTables that describe the fields of a SharePoint list, with one row per field node
' returned by the list, content-type and view clients reached through the connection.
' LoadListTable is the entry point. It checks ListCache under a key hashed from the connection
' settings and the call's inputs. On a miss it resolves viewName against the list's content types
' and then its views, fetches the list-and-view XML, and turns field nodes into rows through
' AddXmlFieldRow, which reads typed attribute values through ReadAttributeValue. The result is
' then stored in the cache. ResolveFieldName maps a caller's field name onto a row of the
' instance's _versionTable.
Imports System.Globalization
Imports System.Xml

Partial Friend NotInheritable Class CamlBuilder
    Implements IDisposable

    ''' <summary>
    ''' listTitle, resolvedViewName and listId are written only when the matching XML attribute is
    ''' found, so otherwise they keep the caller's values. contentTypeName is both an input, because
    ''' it is part of the cache key, and an output, because it is overwritten when viewName names a
    ''' content type.
    ''' </summary>
    Private Shared Function LoadListTable(ByVal connection As SharePointConnection2, ByVal listName As String, ByVal viewName As String, ByVal includeFields As Boolean, ByRef listTitle As String, ByRef contentTypeName As String, ByRef resolvedViewName As String, ByRef listId As String) As DataTable
        Dim listGuid As Guid
        ' When the looked-up marker appears, the name is cut at the first "/", so "A/B/C" becomes
        ' "A" and everything after it is ignored for both the lookup and the cache key.
        If listName.Contains(StringLookup.ve(-1842997707)) Then
            listName = listName.Split("/"c)(0)
        End If
        Dim cached As ListCache
        ' XOR folding makes the key independent of the order of the parts. contentTypeName is
        ' hashed as passed in, before this call can overwrite it, so a later call must pass the
        ' same value to reach the same entry.
        Dim cacheKey As Integer = HashValue(connection.GetSettings().ServerName()) Xor HashValue(connection.GetSettings().SiteName()) Xor HashValue(listName) Xor HashValue(viewName) Xor HashValue(includeFields) Xor HashValue(contentTypeName) Xor 623572389
        cached = Nothing
        ' On a hit that holds a table, only contentTypeName and listId are refreshed from the
        ' cache. listTitle and resolvedViewName are left as the caller passed them.
        If ListCache.Resolve(cacheKey, cached, connection.GetSettings().CacheTimeout) Then
            ' An entry that exists but holds no table is treated as a miss, and the whole schema
            ' is rebuilt below.
            If cached.Table() IsNot Nothing Then
                cached.Touch()
                contentTypeName = cached.ContentTypeName()
                listId = cached.ListId()
                Return cached.Table()
            End If
        End If
        Dim contentTypeId As String = Nothing
        Dim listNode As XmlNode
        Dim allFields As Boolean = False
        ' This special view name is checked only after the cache lookup. It returns the fixed rows
        ' from BuildDefaultViews without storing them and without touching any ByRef output.
        If viewName IsNot Nothing Then
            If viewName.ToLower().Trim() = StringLookup.ve(-1842992925) Then
                Return BuildDefaultViews(listName)
            End If
        End If
        Dim table As DataTable
        ' This second special value clears viewName, so GetListAndView receives Nothing. It also
        ' sets allFields, which later forces every field node into the table and passes showAll to
        ' AddXmlFieldRow.
        If viewName IsNot Nothing AndAlso viewName.ToLower().Trim() = StringLookup.ve(-1842991371) Then
            viewName = Nothing
            allFields = True
        ElseIf viewName IsNot Nothing Then
            ' Any other view name is first matched case-insensitively against the content types. A
            ' match captures the content type's id, overwrites contentTypeName and clears
            ' viewName, so the list is fetched with Nothing as the view.
            Dim contentTypesNode As XmlNode = connection.GetListsClient().GetListContentTypes(listName, Nothing)
            If contentTypesNode IsNot Nothing Then
                For Each contentTypeNode As XmlNode In contentTypesNode
                    ' Each content-type node must carry this attribute, because Attributes returns
                    ' Nothing for a missing one and reading .Value then throws.
                    If contentTypeNode.Attributes(StringLookup.ve(-1842992217)).Value.ToLower() = viewName.ToLower() Then
                        contentTypeId = contentTypeNode.Attributes(StringLookup.ve(-1842993723)).Value
                        contentTypeName = contentTypeNode.Attributes(StringLookup.ve(-1842992217)).Value
                        viewName = Nothing
                        Exit For
                    End If
                Next
            End If
            ' Views are searched only when no content type matched. The name is compared against a
            ' different attribute, whose key also names the column that AddViewRow fills from
            ' displayName. On a match viewName becomes the view's other attribute, and with no
            ' match viewName is passed on unchanged.
            If contentTypeId Is Nothing Then
                Dim viewsNode As XmlNode = connection.GetViewsClient().GetViewCollection(listName)
                If viewsNode IsNot Nothing Then
                    For Each viewNode As XmlNode In viewsNode
                        If viewNode.Attributes(StringLookup.ve(-1842993744)).Value.ToLower() = viewName.ToLower() Then
                            viewName = viewNode.Attributes(StringLookup.ve(-1842992217)).Value
                            resolvedViewName = viewNode.Attributes(StringLookup.ve(-1842992217)).Value
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        ' The table is created before the fetch, so a Nothing listNode still yields an empty table
        ' that carries the extended property and is cached.
        table = CreateListTable()
        listNode = connection.GetListsClient().GetListAndView(listName, viewName)
        If listNode IsNot Nothing Then
            Dim listElement As XmlNode
            ' The manager is bound to the response document's NameTable and registers the prefix
            ' that the XPath queries below use. It is reused for every query against listNode.
            Dim namespaces As New XmlNamespaceManager(listNode.OwnerDocument.NameTable)
            namespaces.AddNamespace(StringLookup.ve(-1842999268), StringLookup.ve(-1842999276))
            listElement = listNode.SelectSingleNode(StringLookup.ve(-1842991029), namespaces)
            ' If the element or its attribute is missing, or the value is not a GUID, the
            ' exception is discarded and listGuid stays Guid.Empty, which is what gets stored and
            ' written to the extended property.
            Try
                listGuid = New Guid(listElement.Attributes(StringLookup.ve(-1842993723)).Value)
            Catch ex As Exception
            End Try
            If listElement IsNot Nothing AndAlso listElement.Attributes(StringLookup.ve(-1842994947)) IsNot Nothing Then
                listId = listElement.Attributes(StringLookup.ve(-1842994947)).Value
            End If
            If listElement IsNot Nothing AndAlso listElement.Attributes(StringLookup.ve(-1842995626)) IsNot Nothing Then
                listTitle = listElement.Attributes(StringLookup.ve(-1842995626)).Value
            End If
            ' In content-type mode the visible rows come from a second request for that content
            ' type's own field nodes, each added with visible True and fromContentType False.
            If contentTypeId IsNot Nothing Then
                Dim contentTypeNode As XmlNode = connection.GetListsClient().GetListContentType(listName, contentTypeId)
                If contentTypeNode IsNot Nothing Then
                    Dim fieldNodes As XmlNodeList
                    Dim contentTypeNamespaces As New XmlNamespaceManager(contentTypeNode.OwnerDocument.NameTable)
                    contentTypeNamespaces.AddNamespace(StringLookup.ve(-1842999268), StringLookup.ve(-1842999276))
                    fieldNodes = contentTypeNode.SelectNodes(StringLookup.ve(-1842987056), contentTypeNamespaces)
                    If fieldNodes IsNot Nothing AndAlso fieldNodes.Count > 0 Then
                        For Each fieldNode As XmlNode In fieldNodes
                            AddXmlFieldRow(fieldNode, table, True, False, False)
                        Next
                    End If
                End If
            Else
                ' For each field the view lists, its name attribute is placed between two
                ' looked-up fragments to form an XPath that finds the full field node in the list
                ' XML. Names with no matching node are skipped.
                Dim viewFieldNodes As XmlNodeList = listNode.SelectNodes(StringLookup.ve(-1842991047), namespaces)
                If viewFieldNodes IsNot Nothing AndAlso viewFieldNodes.Count > 0 Then
                    For Each viewFieldNode As XmlNode In viewFieldNodes
                        Dim fieldNode As XmlNode
                        fieldNode = listNode.SelectSingleNode(StringLookup.ve(-1842991081) & viewFieldNode.Attributes(StringLookup.ve(-1842992217)).Value & StringLookup.ve(-1842990868), namespaces)
                        If fieldNode IsNot Nothing Then
                            AddXmlFieldRow(fieldNode, table, True, False, False)
                        End If
                    Next
                End If
            End If
            ' This pass runs after the visible rows. Because AddXmlFieldRow skips ids already in
            ' the table, fields added above keep visible True, and only the new ones take their
            ' visibility from showAll. In content-type mode these extra rows also get their
            ' read-only flag forced to False.
            If includeFields OrElse allFields Then
                Dim allFieldNodes As XmlNodeList = listNode.SelectNodes(StringLookup.ve(-1842990873), namespaces)
                If allFieldNodes IsNot Nothing AndAlso allFieldNodes.Count > 0 Then
                    For Each fieldNode As XmlNode In allFieldNodes
                        AddXmlFieldRow(fieldNode, table, False, contentTypeId IsNot Nothing, allFields)
                    Next
                End If
            End If
        End If
        ' The extended property is keyed by the same looked-up string as the first column, and the
        ' GUID is formatted with a looked-up format specifier.
        table.ExtendedProperties.Add(StringLookup.ve(-1842993723), listGuid.ToString(StringLookup.ve(-1842990908)))
        ' The table is stored under the key computed from the input values. The content-type name
        ' and list id resolved during this call are stored with it.
        ListCache.Store(cacheKey, table, contentTypeName, listId, listGuid)
        Return table
    End Function

    ''' <summary>
    ''' listName is not used here. The four rows are fixed: only the first is primary and hidden,
    ''' and the other three are read-only. Each row gets Guid.NewGuid, so every call produces
    ''' different ids.
    ''' </summary>
    Private Shared Function BuildDefaultViews(ByVal listName As String) As DataTable
        Dim table As DataTable = CreateListTable()
        AddViewRow(table, StringLookup.ve(-1842993939), StringLookup.ve(-1842993939), StringLookup.ve(-1842995981), True, False, True, StringLookup.ve(-1842990916))
        AddViewRow(table, StringLookup.ve(-1842993955), StringLookup.ve(-1842993955), StringLookup.ve(-1842995981), False, True, False, StringLookup.ve(-1842990957))
        AddViewRow(table, StringLookup.ve(-1842993966), StringLookup.ve(-1842993966), StringLookup.ve(-1842996019), False, True, False, StringLookup.ve(-1842990739))
        AddViewRow(table, StringLookup.ve(-1842993983), StringLookup.ve(-1842993983), StringLookup.ve(-1842996082), False, True, False, StringLookup.ve(-1842990797))
        Return table
    End Function

    ''' <summary>
    ''' Builds 42 columns. Their order matters because AddXmlFieldRow adds rows from a positional
    ''' object array that must line up one for one. The first column is the primary key, which is
    ''' what lets Rows.Find detect duplicate ids.
    ''' </summary>
    Private Shared Function CreateListTable() As DataTable
        Dim table As New DataTable(StringLookup.ve(-1842991591))
        table.Columns.Add(StringLookup.ve(-1842993723), GetType(Guid))
        table.Columns.Add(StringLookup.ve(-1842992217), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842991837), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842993744), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842991397), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842990998), GetType(Integer))
        table.Columns.Add(StringLookup.ve(-1842994511), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842994522), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842994649), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842990837), GetType(Double))
        table.Columns.Add(StringLookup.ve(-1842990595), GetType(Double))
        table.Columns.Add(StringLookup.ve(-1842991014), GetType(Double))
        table.Columns.Add(StringLookup.ve(-1842990601), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842990618), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842990639), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842990652), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842990665), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842990680), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842990696), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842990711), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842991377), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989446), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989467), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989487), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989501), GetType(Double))
        table.Columns.Add(StringLookup.ve(-1842989515), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989526), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989545), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989562), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989317), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989338), GetType(Integer))
        table.Columns.Add(StringLookup.ve(-1842989353), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989370), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989385), GetType(Integer))
        table.Columns.Add(StringLookup.ve(-1842995475), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989400), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989412), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989429), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989186), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989201), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989230), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989249), GetType(String))
        ' A primary-key column does not allow DBNull, so every row added to this table needs a
        ' non-null id.
        table.PrimaryKey = New DataColumn() {table.Columns(0)}
        Return table
    End Function

    ''' <summary>
    ''' Every Boolean column is first set to False and every other column to DBNull, so the columns
    ''' this method does not set still hold defined values. name is written to both the second and
    ''' the third column.
    ''' </summary>
    Private Shared Sub AddViewRow(ByVal table As DataTable, ByVal name As String, ByVal displayName As String, ByVal typeName As String, ByVal isPrimary As Boolean, ByVal isReadOnly As Boolean, ByVal isHidden As Boolean, ByVal description As String)
        Dim row As DataRow = table.NewRow()
        For Each column As DataColumn In table.Columns
            If column.DataType.Equals(GetType(Boolean)) Then
                row(column) = False
            Else
                row(column) = DBNull.Value
            End If
        Next
        row(StringLookup.ve(-1842993723)) = Guid.NewGuid()
        row(StringLookup.ve(-1842992217)) = name
        row(StringLookup.ve(-1842991837)) = name
        row(StringLookup.ve(-1842993744)) = displayName
        row(StringLookup.ve(-1842991397)) = typeName
        row(StringLookup.ve(-1842994649)) = isPrimary
        row(StringLookup.ve(-1842994511)) = isReadOnly
        row(StringLookup.ve(-1842995475)) = description
        ' The column set to True here is the same one AddXmlFieldRow fills with its visibility
        ' result, so these fixed rows always count as visible.
        row(StringLookup.ve(-1842991377)) = True
        row(StringLookup.ve(-1842994522)) = isHidden
        table.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' A node whose id is already in the table is skipped, and the first occurrence wins. The id
    ''' must be present and convertible, because a DBNull key cannot be added under the primary key.
    ''' </summary>
    Private Shared Sub AddXmlFieldRow(ByVal fieldNode As XmlNode, ByVal table As DataTable, ByVal visible As Boolean, ByVal fromContentType As Boolean, ByVal showAll As Boolean)
        If table.Rows.Find(ReadAttributeValue(fieldNode, StringLookup.ve(-1842993723), StringLookup.ve(-1842995970), Nothing)) Is Nothing Then
            Dim defaultValue, choices As Object
            ' The name and type attributes must exist on every field node, otherwise .Value
            ' throws.
            Dim name As String = fieldNode.Attributes(StringLookup.ve(-1842992217)).Value
            Dim typeName As String = fieldNode.Attributes(StringLookup.ve(-1842991397)).Value
            choices = DBNull.Value
            defaultValue = DBNull.Value
            ' For these two type names, choices starts as an empty string rather than DBNull. Each
            ' choice's text is wrapped between two looked-up fragments, using only the first child
            ' with the matching name. For choices A and B the result is open+A+close+open+B+close.
            If typeName = StringLookup.ve(-1842995996) Or typeName = StringLookup.ve(-1842995859) Then
                choices = String.Empty
                For Each child As XmlNode In fieldNode.ChildNodes
                    If child.Name = StringLookup.ve(-1842989267) Then
                        For Each choice As XmlNode In child.ChildNodes
                            choices = CStr(choices) & StringLookup.ve(-1842991627) & choice.InnerText & StringLookup.ve(-1842991635)
                        Next
                        Exit For
                    End If
                Next
            End If
            Dim valueNode As XmlNode
            ' The default value is the InnerText of the first child whose name equals the key of
            ' the table's last column. With no such child the column stays DBNull.
            For Each valueNode In fieldNode.ChildNodes
                If valueNode.Name = StringLookup.ve(-1842989249) Then
                    defaultValue = valueNode.InnerText
                    Exit For
                End If
            Next
            ' Values go into the table by position. The third value is XmlConvert.DecodeName of
            ' the name, which turns "My_x0020_Field" into "My Field". The read-only value is
            ' forced to False when fromContentType is set, and the hidden value is the OR of two
            ' attributes. In the visibility expression And binds tighter than Or, so it means
            ' showAll Or (visible And Not attribute). With showAll False, visible True and the
            ' attribute true, the result is False.
            table.Rows.Add(New Object() {
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842993723), StringLookup.ve(-1842995970), Nothing),
                name,
                XmlConvert.DecodeName(name),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842993744), StringLookup.ve(-1842995981), Nothing),
                typeName,
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842990998), StringLookup.ve(-1842996019), Nothing),
                CBool(IIf(fromContentType, False, CBool(ReadAttributeValue(fieldNode, StringLookup.ve(-1842994511), StringLookup.ve(-1842996053), Nothing)))),
                CBool(ReadAttributeValue(fieldNode, StringLookup.ve(-1842994522), StringLookup.ve(-1842996053), Nothing)) Or CBool(ReadAttributeValue(fieldNode, StringLookup.ve(-1842989277), StringLookup.ve(-1842996053), Nothing)),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842994649), StringLookup.ve(-1842996053), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842990837), StringLookup.ve(-1842996044), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842990595), StringLookup.ve(-1842996044), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842991014), StringLookup.ve(-1842996019), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842990601), StringLookup.ve(-1842996053), Nothing),
                choices,
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842990639), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842990652), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842990665), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842990680), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842990696), StringLookup.ve(-1842996053), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842990711), StringLookup.ve(-1842995981), Nothing),
                showAll Or visible And Not CBool(ReadAttributeValue(fieldNode, StringLookup.ve(-1842989304), StringLookup.ve(-1842996053), False)),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989446), StringLookup.ve(-1842996053), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989467), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989487), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989501), StringLookup.ve(-1842996044), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989515), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989526), StringLookup.ve(-1842996053), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989545), StringLookup.ve(-1842996053), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989562), StringLookup.ve(-1842996053), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989317), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989338), StringLookup.ve(-1842996019), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989353), StringLookup.ve(-1842996053), True),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989370), StringLookup.ve(-1842996053), True),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989385), StringLookup.ve(-1842996019), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842995475), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989400), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989412), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989429), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989186), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989201), StringLookup.ve(-1842995981), Nothing),
                ReadAttributeValue(fieldNode, StringLookup.ve(-1842989230), StringLookup.ve(-1842995981), Nothing),
                defaultValue
            })
        End If
    End Sub

    ''' <summary>
    ''' Looked-up type keys choose the conversion. The Boolean key never returns DBNull: it falls
    ''' back to CBool(defaultValue) and then to False. Three further keys are converted by
    ''' ConvertForSharePoint and fall back to defaultValue and then to DBNull. The plain-text key
    ''' ignores defaultValue, and any other key yields DBNull.
    ''' </summary>
    Private Shared Function ReadAttributeValue(ByVal node As XmlNode, ByVal attributeName As String, ByVal typeName As String, ByVal defaultValue As Object) As Object
        Select Case typeName
            Case StringLookup.ve(-1842996053)
                If node.Attributes(attributeName) IsNot Nothing Then
                    Return CBool(ConvertForSharePoint(Nothing, typeName, node.Attributes(attributeName).Value))
                End If
                If defaultValue IsNot Nothing Then
                    Return CBool(defaultValue)
                End If
                Return False
            Case StringLookup.ve(-1842995970), StringLookup.ve(-1842996019), StringLookup.ve(-1842996044)
                If node.Attributes(attributeName) IsNot Nothing Then
                    Return ConvertForSharePoint(Nothing, typeName, node.Attributes(attributeName).Value)
                End If
                If defaultValue IsNot Nothing Then
                    Return defaultValue
                End If
                Return DBNull.Value
            Case StringLookup.ve(-1842995981)
                If node.Attributes(attributeName) IsNot Nothing Then
                    Return node.Attributes(attributeName).Value
                End If
                Return DBNull.Value
        End Select
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' This instance method reads _versionTable. The looked-up substring is removed from the
    ''' requested name, and when entries holds a matching entry with a non-empty AliasName, that
    ''' entry's InternalName, stripped the same way, is searched instead.
    ''' </summary>
    Private Function ResolveFieldName(ByVal fieldName As String, ByVal clause As String, ByVal entries As Dictionary(Of String, AttachmentEntry), ByRef fieldType As String) As String
        Dim key As New LookupKey()
        key.FieldName = fieldName
        Dim searchName As String = key.FieldName.Replace(StringLookup.ve(-1842987684), String.Empty)
        If entries IsNot Nothing Then
            ' FirstOrDefault yields Nothing when no key matches, and the original name is then
            ' kept.
            Dim entry As AttachmentEntry = entries.Where(New Func(Of KeyValuePair(Of String, AttachmentEntry), Boolean)(AddressOf key.Matches)).Select(New Func(Of KeyValuePair(Of String, AttachmentEntry), AttachmentEntry)(AddressOf SelectEntry)).FirstOrDefault()
            If entry IsNot Nothing AndAlso Not String.IsNullOrEmpty(entry.AliasName()) Then
                searchName = entry.InternalName().Replace(StringLookup.ve(-1842987684), String.Empty)
            End If
        End If
        ' This is a linear scan using a case-insensitive invariant-culture comparison against the
        ' second and the third column. The first matching row wins: it sets fieldType from the
        ' type column and returns the second column's value.
        For Each row As DataRow In _versionTable.Rows
            If String.Compare(CStr(row(StringLookup.ve(-1842992217))), searchName, True, CultureInfo.InvariantCulture) = 0 OrElse String.Compare(CStr(row(StringLookup.ve(-1842991837))), searchName, True, CultureInfo.InvariantCulture) = 0 Then
                fieldType = CStr(row(StringLookup.ve(-1842991397)))
                Return CStr(row(StringLookup.ve(-1842992217)))
            End If
        Next
        ' The exception reports the name as the caller gave it, not the stripped or
        ' alias-substituted name that was actually searched for.
        Throw Renlavex.SharePointConnector.Data.SharepointConnectorException.FieldNotFound(key.FieldName, clause)
    End Function

    ''' <summary>
    ''' The table gets the same looked-up name as CreateListTable but a different set of 23 columns.
    ''' Its Guid first column is again the primary key, so its ids must be unique and non-null.
    ''' </summary>
    Private Shared Function CreateFieldTable() As DataTable
        Dim table As New DataTable(StringLookup.ve(-1842991591))
        table.Columns.Add(StringLookup.ve(-1842993723), GetType(Guid))
        table.Columns.Add(StringLookup.ve(-1842992217), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842995626), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842995475), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842995698), GetType(DateTime))
        table.Columns.Add(StringLookup.ve(-1842995460), GetType(DateTime))
        table.Columns.Add(StringLookup.ve(-1842989057), GetType(DateTime))
        table.Columns.Add(StringLookup.ve(-1842995682), GetType(Integer))
        table.Columns.Add(StringLookup.ve(-1842989079), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989099), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989123), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989141), GetType(Integer))
        table.Columns.Add(StringLookup.ve(-1842989164), GetType(Integer))
        table.Columns.Add(StringLookup.ve(-1842989304), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989184), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842989967), GetType(Integer))
        table.Columns.Add(StringLookup.ve(-1842989980), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842989997), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842990028), GetType(String))
        table.Columns.Add(StringLookup.ve(-1842990043), GetType(Integer))
        table.Columns.Add(StringLookup.ve(-1842987408), GetType(Integer))
        table.Columns.Add(StringLookup.ve(-1842990054), GetType(Boolean))
        table.Columns.Add(StringLookup.ve(-1842990077), GetType(Boolean))
        table.PrimaryKey = New DataColumn() {table.Columns(0)}
        Return table
    End Function

End Class
