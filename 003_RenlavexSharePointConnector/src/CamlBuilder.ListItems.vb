' Runs list-related commands against the list web services and turns their XML replies into
' DataTables and counters. Each command entry point first calls WalkClauses to get the list and
' view names from the request. Field metadata is loaded into _versionTable, and results go into
' SelectResult or _versionTable. The shared fields _rowCount, _columnCount, _changeCount and
' _lastInsertedId are set last, from what was actually produced. Query, batch and option XML is
' built by joining looked-up fragments with escaped values and then parsing the result into
' elements.
Imports Renlavex.SharePointConnector.Data
Imports System.Globalization
Imports System.IO
Imports System.Security
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Friend NotInheritable Class CamlBuilder
    Implements IDisposable

#Region "SELECT"

    Private Sub UseDatabase(request As CommandRequest)

        ' Only the list name is used; it becomes the target of the context's reconnect, and the
        ' view name WalkClauses returns is thrown away.
        Dim viewName As String
        Dim listName As String = Nothing
        viewName = Nothing
        WalkClauses(request, listName, viewName)
        _context.Reconnect(listName)

    End Sub

    Private Sub BuildIdTable(id As Integer)

        ' Replaces any earlier result with a one-column, one-row table holding the given id, so
        ' both counters are always 1 here.
        SelectResult = New DataTable()
        SelectResult.Columns.Add(StringLookup.ve(-1842993197), GetType(Integer))
        SelectResult.Rows.Add(New Object() {id})
        _rowCount = 1
        _columnCount = 1

    End Sub

    Private Function QueryItemIds(listName As String, queryValue As String, whereText As String, folder As String) As List(Of Integer)

        ' The same key names the single view field requested and the row attribute read back in
        ' the loop below, so the two must stay in step.
        Dim idField As String = StringLookup.ve(-1842994869)
        Dim fieldsDocument As New XmlDocument()
        Dim query As XmlElement
        Dim queryOptions As XmlElement
        Dim resultNode As XmlNode
        Dim folderOption As String
        Dim viewFields As XmlElement = fieldsDocument.CreateElement(StringLookup.ve(-1842991412))
        viewFields.InnerXml = StringLookup.ve(-1842997977) & idField & StringLookup.ve(-1842998162)

        folderOption = Nothing
        ' Folder is escaped before it goes into the options XML; when it is Nothing or empty, the
        ' fragment stays Nothing and adds nothing to the concatenation.
        If Not String.IsNullOrEmpty(folder) Then
            folderOption = StringLookup.ve(-1842993224) & SecurityElement.Escape(folder) & StringLookup.ve(-1842993239)
        End If

        Dim optionsDocument As New XmlDocument()
        queryOptions = optionsDocument.CreateElement(StringLookup.ve(-1842991425))
        queryOptions.InnerXml = StringLookup.ve(-1842993255) & folderOption & StringLookup.ve(-1842994161) & _context.GetSettings().ViewScope.ToString() & StringLookup.ve(-1842991206)

        query = Nothing
        ' A query element exists only when there is some condition. With neither queryValue nor
        ' whereText, query stays Nothing and every item in scope is returned.
        If queryValue IsNot Nothing OrElse whereText IsNot Nothing Then
            Dim queryDocument As New XmlDocument()
            query = queryDocument.CreateElement(StringLookup.ve(-1842991220))
        End If

        If queryValue IsNot Nothing Then
            Dim whereXml As String = String.Empty
            ' When both inputs are given, the extra leading and trailing fragments wrap the
            ' queryValue test and whereText together into one combined condition. whereText is
            ' inserted as it is, so it must already be valid query XML.
            If whereText IsNot Nothing Then
                whereXml &= StringLookup.ve(-1842997899)
            End If
            whereXml &= StringLookup.ve(-1842997966)
            whereXml &= StringLookup.ve(-1842991232)
            whereXml = whereXml & StringLookup.ve(-1842997855) & SecurityElement.Escape(queryValue) & StringLookup.ve(-1842997803)
            whereXml &= StringLookup.ve(-1842997814)
            If whereText IsNot Nothing Then
                whereXml &= whereText
                whereXml &= StringLookup.ve(-1842997911)
            End If
            query.InnerXml = StringLookup.ve(-1842992047) & whereXml & StringLookup.ve(-1842992057)
        ElseIf whereText IsNot Nothing Then
            query.InnerXml = StringLookup.ve(-1842992047) & whereText & StringLookup.ve(-1842992057)
        End If

        ' IIf evaluates both branches, so LimitNumber is read even when it is not above zero. A value
        ' of zero or less passes Nothing as the row limit.
        resultNode = _context.GetListsClient().GetListItems(listName, Nothing, query, viewFields, CStr(IIf(_context.GetSettings().LimitNumber > 0, _context.GetSettings().LimitNumber, Nothing)), queryOptions, Nothing)

        If resultNode IsNot Nothing Then
            Dim ids As List(Of Integer)
            Dim rows As XmlNodeList
            ' Prefixes are registered with the URIs the reply itself declares, so the XPath below
            ' matches whatever namespaces the service used.
            Dim namespaces As New XmlNamespaceManager(resultNode.OwnerDocument.NameTable)
            namespaces.AddNamespace(StringLookup.ve(-1842991950), resultNode.GetNamespaceOfPrefix(StringLookup.ve(-1842991950)))
            namespaces.AddNamespace(StringLookup.ve(-1842991963), resultNode.GetNamespaceOfPrefix(StringLookup.ve(-1842991963)))
            rows = resultNode.SelectNodes(StringLookup.ve(-1842991971), namespaces)
            ids = New List(Of Integer)()

            ' Each matching row adds one id through CInt, so a missing or non-numeric attribute
            ' throws instead of being skipped.
            For Each row As XmlNode In rows
                ids.Add(CInt(row.Attributes(idField).Value))
            Next

            Return ids
        End If

        ' Nothing, not an empty list, signals that the service returned no reply; callers must
        ' tell it apart from zero matches.
        Return Nothing

    End Function

    Private Sub LoadAttachments(request As CommandRequest)

        ' Fixes the operation before anything else, so later steps of this object treat the
        ' command as a read of item attachments.
        CurrentOperation = AttachmentAction.VersionedItems
        SelectResult = New DataTable()
        SelectResult.Columns.Add(StringLookup.ve(-1842993939), GetType(String))
        SelectResult.Columns.Add(StringLookup.ve(-1842993955), GetType(String))
        SelectResult.Columns.Add(StringLookup.ve(-1842993966), GetType(Integer))
        SelectResult.Columns.Add(StringLookup.ve(-1842993983), GetType(Byte()))

        Dim listName As String = Nothing
        Dim itemId As Integer
        Dim attachmentsResult As XmlNode
        Dim entries As Dictionary(Of String, AttachmentEntry)
        Dim viewName As String = Nothing
        entries = New Dictionary(Of String, AttachmentEntry)()
        Dim conditions As New Dictionary(Of String, FieldEntry)()
        itemId = -1

        ' The field table must be loaded before CollectWhereClause, which resolves the selected
        ' entries and conditions against this list and view.
        WalkClauses(request, listName, viewName)

        _versionTable = LoadListTable(_context, listName, viewName, True, Nothing, Nothing, Nothing, _listId)
        CollectWhereClause(request, listName, viewName, entries, conditions)

        ' Exactly one condition is accepted, and it must be on the item-id key; any other filter
        ' shape fails before any service call.
        If conditions.Count <> 1 OrElse conditions.First().Key <> StringLookup.ve(-1842993966) Then
            Throw SharepointConnectorException.InvalidArgument(StringLookup.ve(-1842993990))
        End If

        itemId = Integer.Parse(ToCamlField(conditions.First().Value).Value)

        ' With no explicit selection, every field whose flag column in the field table is true
        ' becomes an output column; otherwise the requested entries are used in dictionary key
        ' order.
        If entries.Count = 0 Then
            For Each fieldRow As DataRow In _versionTable.Rows
                If CBool(fieldRow(StringLookup.ve(-1842991377))) Then
                    Columns.Add(New AttachmentEntry(CStr(fieldRow(StringLookup.ve(-1842992217))), Nothing, CStr(fieldRow(StringLookup.ve(-1842991397)))))
                End If
            Next
        Else
            For Each entryName As String In entries.Keys
                Columns.Add(entries(entryName))
            Next
        End If

        attachmentsResult = _context.GetListsClient().GetAttachmentCollection(listName, CStr(itemId))

        If attachmentsResult Is Nothing Then
            Throw SharepointConnectorException.ServiceError(StringLookup.ve(-1842991552))
        End If

        ' Only child elements with the looked-up name count as attachments. Each adds its URL, the
        ' file name taken from it, the item id, and DBNull for content, which is never downloaded
        ' here.
        For Each fileWithContent As XmlElement In attachmentsResult.ChildNodes

            If fileWithContent.Name = StringLookup.ve(-1842993813) Then
                SelectResult.Rows.Add(fileWithContent.InnerText, Path.GetFileName(fileWithContent.InnerText), itemId, DBNull.Value)
            End If

        Next

        ' Rows come from the result table, but the column count comes from Columns, which may
        ' differ from the four table columns.
        _rowCount = SelectResult.Rows.Count
        _columnCount = Columns.Count

    End Sub

#End Region

#Region "INSERT/UPDATE/DELETE"

    Private Sub ApplyAttachmentAction(request As CommandRequest)

        Dim attachmentContent As Byte()
        Dim attachmentName As String, itemId As String
        Dim listName As String = Nothing
        Dim deleteName As String
        Dim valueRows As List(Of Dictionary(Of String, FieldEntry))
        Dim values As Dictionary(Of String, FieldEntry)
        Dim viewName As String = Nothing
        values = New Dictionary(Of String, FieldEntry)()
        valueRows = New List(Of Dictionary(Of String, FieldEntry))()
        Dim conditions As New Dictionary(Of String, FieldEntry)()
        Dim whereRequest As CommandRequest = Nothing
        itemId = Nothing
        deleteName = Nothing
        attachmentName = Nothing
        attachmentContent = Nothing

        WalkClauses(request, listName, viewName)

        _versionTable = LoadListTable(_context, listName, viewName, True, Nothing, Nothing, Nothing, _listId)
        ' Data changes are collected first because they also produce whereRequest.
        ' CollectCondition then turns that into conditions.
        CollectDataChanges(request, listName, viewName, valueRows, whereRequest)
        CollectCondition(whereRequest, conditions, True)

        ' Attachments can only be inserted or deleted; an update is refused before any service
        ' call.
        If CurrentOperation = AttachmentAction.Update Then
            Throw SharepointConnectorException.InvalidArgument(StringLookup.ve(-1842993830))
        End If

        If CurrentOperation = AttachmentAction.Delete Then

            ' A delete needs exactly two conditions, the item id and the attachment name. Any
            ' other key among the two is ignored, which leaves itemId or deleteName as Nothing.
            If conditions.Count <> 2 Then
                Throw SharepointConnectorException.InvalidArgument(StringLookup.ve(-1842993877))
            End If

            For Each condition As KeyValuePair(Of String, FieldEntry) In conditions
                If condition.Key = StringLookup.ve(-1842993966) Then
                    itemId = ToCamlField(condition.Value).Value
                ElseIf condition.Key = StringLookup.ve(-1842993939) Then
                    deleteName = ToCamlField(condition.Value).Value
                End If
            Next

        End If

        ' Only the first row of values is used; further rows from a multi-row insert are ignored.
        values = valueRows(0)

        If CurrentOperation = AttachmentAction.Insert Then

            For Each fieldRow As DataRow In _versionTable.Rows

                ' The field whose name matches the content key must always be supplied, even as an
                ' empty value, unlike other fields.
                If DirectCast(fieldRow(StringLookup.ve(-1842992217)), String) = StringLookup.ve(-1842993983) Then

                    If Not values.ContainsKey(CStr(fieldRow(StringLookup.ve(-1842992217)))) Then
                        Throw SharepointConnectorException.InvalidValue(String.Format(StringLookup.ve(-1842994537), CStr(fieldRow(StringLookup.ve(-1842992217)))))
                    End If

                Else

                    ' For other fields, one flag in the field row means the value must be present
                    ' and not empty. The second flag means a value must not be given at all.
                    If CBool(fieldRow(StringLookup.ve(-1842994511))) Then
                        If Not values.ContainsKey(CStr(fieldRow(StringLookup.ve(-1842992217)))) OrElse String.IsNullOrEmpty(ToCamlField(values(CStr(fieldRow(StringLookup.ve(-1842992217))))).Value) Then
                            Throw SharepointConnectorException.InvalidValue(String.Format(StringLookup.ve(-1842994537), CStr(fieldRow(StringLookup.ve(-1842992217)))))
                        End If
                    End If

                    If CBool(fieldRow(StringLookup.ve(-1842994522))) AndAlso values.ContainsKey(CStr(fieldRow(StringLookup.ve(-1842992217)))) Then
                        Throw SharepointConnectorException.InvalidValue(String.Format(StringLookup.ve(-1842994344), CStr(fieldRow(StringLookup.ve(-1842992217)))))
                    End If

                End If

                ' Only three keys are copied out: item id and name as text, and content cast
                ' directly to a byte array, so a non-binary value throws InvalidCastException.
                If values.ContainsKey(CStr(fieldRow(StringLookup.ve(-1842992217)))) Then

                    Select Case CStr(fieldRow(StringLookup.ve(-1842992217)))
                        Case StringLookup.ve(-1842993966)
                            itemId = ToCamlField(values(CStr(fieldRow(StringLookup.ve(-1842992217))))).Value
                        Case StringLookup.ve(-1842993955)
                            attachmentName = ToCamlField(values(CStr(fieldRow(StringLookup.ve(-1842992217))))).Value
                        Case StringLookup.ve(-1842993983)
                            attachmentContent = DirectCast(values(CStr(fieldRow(StringLookup.ve(-1842992217)))).Value(), Byte())
                    End Select

                End If

            Next

        End If

        Select Case CurrentOperation
            Case AttachmentAction.Insert
                _context.GetListsClient().AddAttachment(listName, itemId, attachmentName, attachmentContent)
            Case AttachmentAction.Delete
                _context.GetListsClient().DeleteAttachment(listName, itemId, deleteName)
        End Select

        ' A successful insert or delete always counts as one changed row.
        _changeCount = 1

    End Sub

#End Region

    Private Sub LoadContentTypes(request As CommandRequest)

        ' The first column is the primary key, so two content types with the same value there make
        ' Rows.Add throw a ConstraintException.
        _versionTable = New DataTable(StringLookup.ve(-1842991591))
        _versionTable.Columns.Add(StringLookup.ve(-1842993723), GetType(String))
        _versionTable.Columns.Add(StringLookup.ve(-1842992217), GetType(String))
        _versionTable.Columns.Add(StringLookup.ve(-1842995475), GetType(String))
        _versionTable.Columns.Add(StringLookup.ve(-1842993732), GetType(String))
        _versionTable.PrimaryKey = New DataColumn() {_versionTable.Columns(0)}

        Dim contentTypesResult As XmlNode
        Dim listName As String = Nothing
        Dim viewName As String = Nothing
        WalkClauses(request, listName, viewName)

        contentTypesResult = _context.GetListsClient().GetListContentTypes(listName, Nothing)

        If contentTypesResult Is Nothing Then
            Throw SharepointConnectorException.ServiceError(StringLookup.ve(-1842991552))
        End If

        For Each contentType As XmlElement In contentTypesResult.ChildNodes

            ' Four attributes are copied straight into the row in the order the columns were
            ' added.
            _versionTable.Rows.Add(contentType.Attributes(StringLookup.ve(-1842993723)).InnerText, contentType.Attributes(StringLookup.ve(-1842992217)).InnerText, contentType.Attributes(StringLookup.ve(-1842995475)).InnerText, contentType.Attributes(StringLookup.ve(-1842993732)).InnerText)

        Next

        _columnCount = _versionTable.Columns.Count
        _rowCount = _versionTable.Rows.Count

    End Sub

    Private Sub LoadViews(request As CommandRequest)

        _versionTable = New DataTable(StringLookup.ve(-1842991591))
        _versionTable.Columns.Add(StringLookup.ve(-1842992217), GetType(String))
        _versionTable.Columns.Add(StringLookup.ve(-1842993744), GetType(String))
        _versionTable.Columns.Add(StringLookup.ve(-1842993758), GetType(Boolean))
        _versionTable.PrimaryKey = New DataColumn() {_versionTable.Columns(0)}

        Dim listName As String = Nothing
        Dim viewName As String = Nothing
        WalkClauses(request, listName, viewName)

        Dim viewsResult As XmlNode = _context.GetViewsClient().GetViewCollection(listName)

        If viewsResult Is Nothing Then
            Throw SharepointConnectorException.ServiceError(StringLookup.ve(-1842991552))
        End If

        For Each view As XmlElement In viewsResult.ChildNodes

            ' The third column holds whether the attribute exists at all, not its value, so an
            ' attribute present with any content reads as True.
            _versionTable.Rows.Add(view.Attributes(StringLookup.ve(-1842992217)).InnerText, view.Attributes(StringLookup.ve(-1842993744)).InnerText, Not (view.Attributes(StringLookup.ve(-1842993758)) Is Nothing))

        Next

        _columnCount = _versionTable.Columns.Count
        _rowCount = _versionTable.Rows.Count

    End Sub

    Private Sub AddAttachmentFromStream(listName As String, itemId As Integer, attachmentName As String, attachmentStream As Stream)

        ' The whole stream is read at once using its Length, so it must support Length.
        ' Convert.ToInt32 overflows for streams over Int32.MaxValue bytes. Disposing the reader
        ' also closes the stream.
        Using attachmentReader As New BinaryReader(attachmentStream)

            Me.AddAttachmentBytes(listName, itemId, attachmentName, attachmentReader.ReadBytes(Convert.ToInt32(attachmentStream.Length)))

        End Using

    End Sub

    Private Sub AddAttachmentBytes(listName As String, itemId As Integer, attachmentName As String, attachmentContent As Byte())

        ' The numeric item id is turned into the text form the service call expects;
        ' DeleteAttachment below does the same.
        _context.GetListsClient().AddAttachment(listName, Convert.ToString(itemId), attachmentName, attachmentContent)

    End Sub

    Private Sub DeleteAttachment(listName As String, itemId As Integer, attachmentName As String)

        _context.GetListsClient().DeleteAttachment(listName, Convert.ToString(itemId), attachmentName)

    End Sub

    Private Sub LoadAttachmentTable(listName As String, itemId As Integer, includeContent As Boolean, attachmentName As String)

        _versionTable = New DataTable(StringLookup.ve(-1842991591))
        _versionTable.Columns.Add(StringLookup.ve(-1842993939), GetType(String))
        _versionTable.Columns.Add(StringLookup.ve(-1842993955), GetType(String))
        _versionTable.Columns.Add(StringLookup.ve(-1842993966), GetType(Integer))

        ' When content is asked for, the column holds a Func delegate instead of bytes, so nothing
        ' is downloaded until a caller invokes it.
        If includeContent Then _versionTable.Columns.Add(StringLookup.ve(-1842993983), GetType(Func(Of Byte())))

        Dim attachmentsResult As XmlNode =
            _context.GetListsClient().GetAttachmentCollection(listName, Convert.ToString(itemId))

        If attachmentsResult Is Nothing Then
            Throw SharepointConnectorException.ServiceError(StringLookup.ve(-1842991552))
        End If

        For Each fileWithContent As XmlElement In attachmentsResult.ChildNodes

            If fileWithContent.Name = StringLookup.ve(-1842993813) Then

                Dim file As AttachmentFile = New AttachmentFile()
                file.Owner = Me
                file.Url = fileWithContent.InnerText

                ' A non-null attachmentName keeps only attachments whose file name matches without
                ' regard to case, using invariant culture. For example, "Report.PDF" matches a URL
                ' ending in "/report.pdf". Nothing keeps all of them.
                If attachmentName IsNot Nothing _
                    AndAlso String.Compare(attachmentName, Path.GetFileName(file.Url), True, CultureInfo.InvariantCulture) <> 0 _
                    Then Continue For

                If includeContent Then

                    ' The delegate is bound to this file's Download method, and Owner was set to
                    ' this object, so a later call fetches that one URL.
                    _versionTable.Rows.Add(file.Url, Path.GetFileName(file.Url), itemId, New Func(Of Byte())(AddressOf file.Download))

                Else

                    _versionTable.Rows.Add(file.Url, Path.GetFileName(file.Url), itemId)

                End If

            End If

        Next

        _rowCount = _versionTable.Rows.Count
        _columnCount = _versionTable.Columns.Count

    End Sub

    Private Function CheckInFile(pageUrl As String, comment As String, checkInType As Integer) As Boolean

        ' Only 0, 1 and 2 are accepted; the number is then sent as its decimal text.
        If checkInType < 0 Or checkInType > 2 Then
            Throw SharepointConnectorException.InvalidArgument(StringLookup.ve(-1842993780))
        End If

        Return _context.GetListsClient().CheckInFile(pageUrl, comment, checkInType.ToString())

    End Function

    Private Function CheckOutFile(pageUrl As String, checkOutToLocal As Boolean, lastModified As DateTime) As Boolean

        ' The flag picks one of two looked-up strings. A default DateTime, meaning New DateTime(),
        ' sends Nothing; any other value is formatted with the looked-up format string.
        Return _context.GetListsClient().CheckOutFile(pageUrl, If(checkOutToLocal, StringLookup.ve(-1842988529), StringLookup.ve(-1842988517)), If(lastModified.Equals(New DateTime()), Nothing, lastModified.ToString(StringLookup.ve(-1842988544))))

    End Function

    Private Function UndoCheckOut(pageUrl As String) As Boolean

        Return _context.GetListsClient().UndoCheckOut(pageUrl)

    End Function

    Private Sub EnsureFolderPath(listName As String, folderPath As String, contentTypeId As String)

        ' Each prefix of the path is checked in order. For "a/b/c" the loop looks up "a", then the
        ' prefix JoinPath builds from "a" and "b", then the one from all three segments.
        Dim segments As String() = folderPath.Split(New Char() {"/"c})
        Dim currentPath As List(Of String)
        currentPath = New List(Of String)()

        Dim folders As DataTable
        Dim ids As List(Of Integer)

        For index As Integer = 0 To segments.Length - 1

            currentPath.Add(segments(index))

            ' The segment and the regex-escaped cumulative path are values in the lookup query, so
            ' their quotes are doubled. listName goes into the format as it is.
            folders = FetchTableDetailed(StringLookup.ve(-1842988296), String.Format(StringLookup.ve(-1842988306), listName, Helper.SqlEscape(segments(index)), Helper.SqlEscape(Regex.Escape(currentPath.Aggregate(New Func(Of String, String, String)(AddressOf JoinPath))))), _context, _parameters, CommandBehavior.Default)

            Using folders

                ids = folders.AsEnumerable().Select(New Func(Of DataRow, Integer)(AddressOf RowToId)).ToList()

                ' A missing prefix is created by a batch update, and the loop moves on without
                ' checking deeper prefixes against the just-created folder. Using still disposes
                ' the table on Continue For.
                If ids.Count = 0 Then
                    Me.UpdateListItem(listName, currentPath.Aggregate(New Func(Of String, String, String)(AddressOf JoinPath)), contentTypeId)
                    Continue For
                End If

                ' An existing folder at the last segment raises an error, so this call only
                ' succeeds when the full path did not exist before.
                If index = segments.Length - 1 Then
                    Throw SharepointConnectorException.ServiceError(StringLookup.ve(-1842988395))
                End If

            End Using

        Next

    End Sub

    Private Sub UpdateListItem(listName As String, folderPath As String, contentTypeId As String)

        Dim batch As XmlElement
        Dim batchXml As String = String.Empty
        batchXml &= StringLookup.ve(-1842988211)
        batchXml &= StringLookup.ve(-1842988243)
        batchXml &= StringLookup.ve(-1842988274)
        ' The folder path and content type id are escaped before joining. The content type
        ' fragment is added only when an id is given.
        batchXml = batchXml & StringLookup.ve(-1842988058) & SecurityElement.Escape(folderPath) & StringLookup.ve(-1842994414)

        If Not String.IsNullOrEmpty(contentTypeId) Then
            batchXml = batchXml & StringLookup.ve(-1842994219) & SecurityElement.Escape(contentTypeId) & StringLookup.ve(-1842994414)
        End If

        batchXml &= StringLookup.ve(-1842994286)

        batch = Nothing
        Dim batchDocument As New XmlDocument()
        ' The batch element is built on its own document and filled by parsing batchXml, so
        ' malformed fragments throw XmlException here, before any service call.
        batch = batchDocument.CreateElement(StringLookup.ve(-1842995162))
        batch.SetAttribute(StringLookup.ve(-1842995174), StringLookup.ve(-1842995192))
        batch.InnerXml = batchXml

        Dim errorCode As XmlNode
        Dim errorText As XmlNode, resultRow As XmlNode
        Dim response As XmlNode = _context.GetListsClient().UpdateListItems(listName, batch)

        If response Is Nothing Then
            Throw SharepointConnectorException.ServiceError(StringLookup.ve(-1842991552))
        End If

        Dim namespaces As New XmlNamespaceManager(response.OwnerDocument.NameTable)
        namespaces.AddNamespace(StringLookup.ve(-1842999268), StringLookup.ve(-1842999276))
        namespaces.AddNamespace(StringLookup.ve(-1842991963), StringLookup.ve(-1842994964))

        errorCode = response.SelectSingleNode(StringLookup.ve(-1842994984), namespaces)
        errorText = response.SelectSingleNode(StringLookup.ve(-1842995012), namespaces)

        Dim idAttribute As XmlAttribute

        ' A missing error-code node, or one equal to the first looked-up value, is treated as
        ' success. Any other code goes through the cases below.
        If errorCode IsNot Nothing AndAlso errorCode.InnerText <> StringLookup.ve(-1842995040) Then

            Select Case errorCode.InnerText
                Case StringLookup.ve(-1842995053)
                    ' Accepted without raising an error.
                Case StringLookup.ve(-1842988092)
                    Throw SharepointConnectorException.ServiceError(String.Format(StringLookup.ve(-1842995070), errorCode.InnerText, StringLookup.ve(-1842988105)))
                Case StringLookup.ve(-1842988938)
                    Throw SharepointConnectorException.ServiceError(String.Format(StringLookup.ve(-1842995070), errorCode.InnerText, StringLookup.ve(-1842988959)))
                Case Else
                    ' Only unknown codes use the service's own error text; the two known codes
                    ' above get fixed messages.
                    Throw SharepointConnectorException.ServiceError(String.Format(StringLookup.ve(-1842995070), errorCode.InnerText, errorText.InnerText))
            End Select

        End If

        ' The change count is set before the ID is read, so a reply with no result row still
        ' reports one change.
        _changeCount = 1
        ' _lastInsertedId stays 0 when the response has no result row or no ID attribute.
        _lastInsertedId = 0

        resultRow = response.SelectSingleNode(StringLookup.ve(-1842994851), namespaces)

        If resultRow IsNot Nothing Then
            idAttribute = resultRow.Attributes(StringLookup.ve(-1842994869))
            If idAttribute IsNot Nothing Then
                ' CInt throws if the ID attribute holds non-numeric text.
                _lastInsertedId = CInt(idAttribute.Value)
            End If
        End If

    End Sub

End Class
