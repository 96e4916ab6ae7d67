' Runs a parsed SQL-like command against SharePoint web services and leaves its outcome in the
' builder's shared state for later readers. ExecuteCommand can log the command text, then parses
' CommandText into a CommandRequest. It records the kind of work in CurrentOperation and sends the
' request to one unit of work, turning service faults into connector errors. The load methods fill
' _versionTable or ResultNodes and set _rowCount and _columnCount. ExecuteSelect instead returns a
' DataTable that goes into SelectResult, after combining UNION branches and applying ORDER BY and
' LIMIT in memory.
Imports System.Xml
Imports System.Text
Imports System.ServiceModel
Imports Renlavex.SharePointConnector.Data

Partial Friend NotInheritable Class CamlBuilder

#Region "Fields"

#End Region

#Region "Execute Method"

    ''' <summary>
    ''' Metadata does two jobs: it enables logging, and for SELECT or EXPLAIN it chooses in-memory
    ''' execution through ExecuteSelect over fetching list items directly with LoadListItems.
    ''' </summary>
    Public Sub ExecuteCommand(Metadata As Boolean)
        Dim cmd As CommandRequest

        ' Write Command to Log file
        If (Metadata AndAlso Not String.IsNullOrEmpty(_context.GetSettings().LogFile)) Then
            Try
                ' Each log line holds the general date and time, a tab, Behavior, a tab, the
                ' command text and a newline. Only an IOException is caught, and it is rethrown as
                ' a general error that names the log file.
                Dim ostrData() As String = {Now.ToString("G"), vbTab, Me.Behavior.ToString(), vbTab, Me.CommandText, vbNewLine}
                IO.File.AppendAllText(_context.GetSettings().LogFile, String.Concat(ostrData))
            Catch ioEx As IO.IOException
                Throw SharepointConnectorException.GeneralError(String.Format(My.Resources.EXECUTOR_ERROR_ACCESSING_APP_DATA_FILE, _context.GetSettings().LogFile))
            End Try
        End If

        Try
            ' A parse failure is rethrown as a general error with the same message; other
            ' exception types propagate unchanged.
            cmd = CommandRequest.Parse(Me.CommandText)
        Catch cfException As ErrorCodeException
            Throw SharepointConnectorException.GeneralError(cfException.Message)
        End Try

        Try
            ' Each branch sets CurrentOperation before calling its loader, so the operation is
            ' recorded even if the loader then throws.
            Select Case cmd.Type
                Case SqlTokenKind.SHOW_TABLES 'Show Lists
                    Me.CurrentOperation = AttachmentAction.ShowTables
                    Me.LoadShowTables(cmd)
                Case SqlTokenKind.SHOW_DATABASES, SqlTokenKind.SHOW_ALL_DATABASES
                    Me.CurrentOperation = AttachmentAction.ShowDatabases
                    ' SHOW ALL DATABASES passes True so that every sub-web is listed; plain SHOW
                    ' DATABASES lists only the user's webs.
                    Me.LoadWebCollection(cmd.Type = SqlTokenKind.SHOW_ALL_DATABASES)
                Case SqlTokenKind.SHOW_FIELDS
                    Me.CurrentOperation = AttachmentAction.ShowFields
                    Me.LoadListData(cmd)
                Case SqlTokenKind.SHOW_VIEWS
                    Me.CurrentOperation = AttachmentAction.ShowViews
                    Me.LoadViews(cmd)
                Case SqlTokenKind.SHOW_CONTENT_TYPES
                    Me.CurrentOperation = AttachmentAction.ShowContentTypes
                    Me.LoadContentTypes(cmd)
                Case SqlTokenKind.SELECT, SqlTokenKind.EXPLAIN
                    Dim TypeExecution As String = Nothing
                    ' The third WalkClauses argument receives the view name. When it matches the
                    ' function execution-type resource (case-insensitive), metadata is turned off,
                    ' so the request reaches LoadListItems, which checks the same name again and
                    ' loads attachments.
                    Me.WalkClauses(cmd, Nothing, TypeExecution)
                    If (TypeExecution IsNot Nothing AndAlso String.Compare(TypeExecution, My.Resources.STORED_PROC_EXECUTIONTYPE_FUNCTION, True) = 0) Then
                        Metadata = False
                    End If

                    ' If CommandBehavior is SchemaOnly then there is no need of metadata retrieving, only the structure of tables
                    If Me.Behavior And CommandBehavior.SchemaOnly Then
                        Metadata = False
                    End If

                    ' On this path the result goes into SelectResult and the method returns early,
                    ' skipping LoadListItems. A QueryException becomes a general error.
                    If Metadata Then 'Select
                        Me.CurrentOperation = AttachmentAction.Function
                        Try
                            Me.SelectResult = ExecuteSelect(cmd)
                            Return
                        Catch qException As QueryException
                            Throw SharepointConnectorException.GeneralError(qException.Message)
                        End Try
                    End If

                    Me.CurrentOperation = AttachmentAction.Select
                    LoadListItems(cmd)
                Case SqlTokenKind.INSERT
                    CurrentOperation = AttachmentAction.Insert
                    ' INSERT, UPDATE and DELETE share SyncListItems, and only CurrentOperation
                    ' tells them apart.
                    SyncListItems(cmd)
                Case SqlTokenKind.UPDATE
                    CurrentOperation = AttachmentAction.Update
                    SyncListItems(cmd)
                Case SqlTokenKind.DELETE 'Delete from list
                    CurrentOperation = AttachmentAction.Delete
                    SyncListItems(cmd)
                Case SqlTokenKind.CALL
                    ' The product license check for Standard mode runs before CurrentOperation
                    ' changes or the procedure runs.
                    LicenseChecker.CheckProduct(ConnectionMode.Standard)
                    Me.CurrentOperation = AttachmentAction.ExecutingSP
                    ExecuteStoredProcedure(cmd)
                Case SqlTokenKind.USE
                    Me.CurrentOperation = AttachmentAction.UseDatabase
                    UseDatabase(cmd)
                Case SqlTokenKind.LAST_INSERT_ID
                    Me.CurrentOperation = AttachmentAction.Function
                    ' LAST_INSERT_ID makes no service call: the table is built from the id the
                    ' context last stored.
                    Me.BuildIdTable(Me._context.GetLastInsertId())
                Case Else
                    ' Any other command kind is rejected, and the error carries the command type.
                    Throw SharepointConnectorException.ExecutionError(cmd.Type)
            End Select
        Catch faultEx As FaultException
            ' Only FaultException is translated here, matched by message. The first known message
            ' maps to a fixed error.
            If faultEx.Message = My.Resources.WEBSERVICE_FAULT_MESSAGE_01 Then
                Throw SharepointConnectorException.ExecutionError(My.Resources.EXECUTOR_ERROR_FAULT_01, faultEx)
            End If
            ' For these faults the command is walked again just to get the list name for the
            ' message, with a generic error if none is found. Every other fault message is wrapped
            ' as is.
            If faultEx.Message = My.Resources.WEBSERVICE_FAULT_MESSAGE_02 OrElse faultEx.Message.Contains(My.Resources.WEBSERVICE_FAULT_MESSAGE_03) Then
                Dim ListName As String = Nothing
                Me.WalkClauses(cmd, ListName, Nothing)
                If ListName Is Nothing Then
                    Throw SharepointConnectorException.ExecutionError(My.Resources.EXECUTOR_ERROR_FAULT_02, faultEx)
                End If
                Throw SharepointConnectorException.ExecutionError(String.Format(My.Resources.EXECUTOR_ERROR_FAULT_03, ListName), faultEx)
            End If
            Throw SharepointConnectorException.ExecutionError(String.Format(My.Resources.EXECUTOR_ERROR_FAULT_04, faultEx.Message), faultEx)
        End Try
    End Sub

#End Region

#Region "Show Databases Unit of work"

    ''' <summary>
    ''' Fetches the web collection XML, either all sub-webs or the user's webs, and turns it into a
    ''' two-column string table.
    ''' </summary>
    Private Sub LoadWebCollection(SystemWebsSelected As Boolean)

        ' Websites, Doc libraries & Lists            
        Dim webs As Xml.XmlNode

        If SystemWebsSelected Then
            webs = _context.GetWebsClient().GetAllSubWebCollection()
        Else
            ' User Webs                
            webs = _context.GetWebsClient().GetWebCollection()
        End If

        ' A missing response is an execution error rather than an empty table.
        If webs Is Nothing Then Throw SharepointConnectorException.ExecutionError(My.Resources.WEBSERVICE_ERROR_NORESULT)

        _versionTable = New DataTable(My.Resources.EXECUTOR_SHOWDATABASES_TABLE)
        _versionTable.Columns.Add(My.Resources.EXECUTOR_SHOWDATABASES_FIELD01, GetType(String))
        _versionTable.Columns.Add(My.Resources.EXECUTOR_SHOWDATABASES_FIELD02, GetType(String))

        ' Add Namespace Manager to look for the nodes
        Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(webs.OwnerDocument.NameTable)
        ' XPath prefixes must be bound in a namespace manager built on the response document's
        ' name table, or SelectNodes cannot match the service's namespaced nodes.
        nsmgr.AddNamespace(My.Resources.XML_WEBS_NODE_NSPREFIX, My.Resources.XML_WEBS_NODE_NAMESPACE)

        ' Lists of websites
        Dim ndWebsite As XmlNode
        For Each ndWebsite In webs.SelectNodes(My.Resources.XML_WEBS_NODE_PATH, nsmgr)
            ' Each matching web node gives one row from two attributes. The second attribute is
            ' looked up by the second column's field name, and a missing attribute makes .Value
            ' throw.
            _versionTable.Rows.Add(ndWebsite.Attributes(My.Resources.EXECUTOR_SHOWDATABASES_FIELD01_ATTRIBUTE).Value, ndWebsite.Attributes(My.Resources.EXECUTOR_SHOWDATABASES_FIELD02).Value)
        Next

        ' Set Rows and Coulumn count
        Me._rowCount = Me._versionTable.Rows.Count
        ' These counts are what readers of _versionTable rely on, so they must follow every
        ' rebuild of the table.
        Me._columnCount = Me._versionTable.Columns.Count

    End Sub

#End Region

#Region "Show Tables Unit of work"

    ''' <summary>
    ''' The command is not consulted: the whole list collection becomes the result table.
    ''' </summary>
    Private Sub LoadShowTables(cmd As CommandRequest)

        ' table Lists : Lists are a collection of information items, called list items, that are presented as row in a table with columns.            
        _versionTable = GetListCollectionAsDataTable(Me._context)

        Me._columnCount = Me._versionTable.Columns.Count
        Me._rowCount = Me._versionTable.Rows.Count

    End Sub

#End Region

#Region "Show Fields Unit of work"

    ''' <summary>
    ''' Loads the field table for one list and optional view. The list title, content type and view
    ''' id outputs are discarded here, but _listId is passed along with them.
    ''' </summary>
    Private Sub LoadListData(cmd As CommandRequest)
        Dim listTitleOutput As String = Nothing
        Dim listName As String = Nothing
        Dim viewName As String = Nothing
        Me.WalkClauses(cmd, listName, viewName)
        Dim contentTypeName As String = Nothing
        Dim viewId As String = Nothing
        _versionTable = LoadListTable(Me._context, listName, viewName, False, listTitleOutput, contentTypeName, viewId, _listId)
        Me._columnCount = Me._versionTable.Columns.Count
        Me._rowCount = Me._versionTable.Rows.Count
    End Sub

#End Region

#Region "Parse Select command"

    ''' <summary>
    ''' Builds the CAML parts (view fields, query options and an optional query) for one list, calls
    ''' GetListItems and keeps the returned row nodes in ResultNodes. A schema-only request stops
    ''' after the column set is known, without calling the service.
    ''' </summary>
    Private Sub LoadListItems(cmd As CommandRequest)
        Dim contentTypeName As String
        Dim rowLimit As Integer
        Dim s_ListName As String = Nothing
        Dim orderBy As String
        Dim WhereClause As XmlElement
        Dim QueryOptions As XmlElement
        Dim nsmgr As XmlNamespaceManager
        Dim listItemsNode As XmlNode
        Dim folderPath As String
        Dim folderName As String
        Dim selectColumns As Dictionary(Of String, AttachmentEntry)
        Dim start_dt As Date
        Dim s_ViewName As String = Nothing
        Dim ViewFields As XmlElement
        Dim ViewFieldsInner As String
        Dim viewId As String = Nothing

        folderPath = Nothing
        folderName = Nothing
        contentTypeName = Nothing
        selectColumns = New Dictionary(Of String, AttachmentEntry)
        Dim whereConditions As StringBuilder = New StringBuilder
        orderBy = Nothing
        rowLimit = -1
        Me.WalkClauses(cmd, s_ListName, s_ViewName)
        ' A view name equal to the function keyword (after lowercasing and trimming) means
        ' attachments are wanted, so the list-item path is skipped entirely.
        If s_ViewName IsNot Nothing Then
            If s_ViewName.ToLower().Trim() = My.Resources.STORED_PROC_EXECUTIONTYPE_FUNCTION Then
                LoadAttachments(cmd)
                Return
            End If
        End If

        Dim parts As String()
        Dim WhereClauseStr As String

        ' A list name with a path separator names a folder. Splitting on '/' makes the first
        ' segment the list, and the rest, rejoined with the separator resource and trimmed of '/',
        ' the folder; "Docs/Reports/Q1" gives list "Docs" and folder from "Reports" and "Q1".
        If s_ListName.Contains(My.Resources.GENERAL_PATH_SEPARATOR) Then
            parts = s_ListName.Split("/"c)
            s_ListName = parts(0)
            folderName = String.Join(My.Resources.GENERAL_PATH_SEPARATOR, parts, 1, parts.Length - 1).Trim("/"c)
        End If

        ' With ReturnInfinity set, no view given and schema-only behaviour, the schema view
        ' resource is used in place of the list's default view.
        If _context.GetSettings().ReturnInfinity AndAlso s_ViewName Is Nothing AndAlso (Behavior And CommandBehavior.SchemaOnly) <> 0 Then
            ' contentTypeName and viewId are set only by this call, and both are used further down
            ' for the content-type filter and GetListItems.
            _versionTable = LoadListTable(_context, s_ListName, My.Resources.EXECUTOR_SCHEMA_VIEW_NAME, True, ListTitle, contentTypeName, viewId, _listId)
        Else
            _versionTable = LoadListTable(_context, s_ListName, s_ViewName, True, ListTitle, contentTypeName, viewId, _listId)
        End If

        ' CollectSelectClauses fills the selected columns, WHERE markup, ORDER BY and row limit;
        ' rowLimit stays -1 when the query has no LIMIT.
        Me.CollectSelectClauses(cmd, Nothing, Nothing, selectColumns, whereConditions, orderBy, rowLimit)

        ' The folder path sent in the query options is _listId on its own, or _listId followed by
        ' the separator and the folder name.
        If Not String.IsNullOrEmpty(folderName) Then
            folderPath = _listId & My.Resources.GENERAL_PATH_SEPARATOR & folderName
        Else
            folderPath = _listId
        End If

        ' With no explicit columns, visible fields are used, and if none are visible, every field
        ' is used. Columns is only appended to here.
        If selectColumns.Count = 0 Then
            For Each visibleRow As DataRow In _versionTable.Rows
                If CBool(visibleRow(My.Resources.EXECUTOR_SHOWFIELDS_FIELD_VISIBLE)) Then
                    Columns.Add(New AttachmentEntry(CStr(visibleRow(My.Resources.EXECUTOR_SHOWDATABASES_FIELD01)), Nothing, CStr(visibleRow(My.Resources.EXECUTOR_SHOWFIELDS_FIELD_TYPE))))
                End If
            Next
            If Columns.Count = 0 Then
                For Each fieldRow As DataRow In _versionTable.Rows
                    Columns.Add(New AttachmentEntry(CStr(fieldRow(My.Resources.EXECUTOR_SHOWDATABASES_FIELD01)), Nothing, CStr(fieldRow(My.Resources.EXECUTOR_SHOWFIELDS_FIELD_TYPE))))
                Next
            End If
        Else
            ' Explicit columns are added in the order the dictionary enumerates its keys.
            For Each columnAlias As String In selectColumns.Keys
                Columns.Add(selectColumns(columnAlias))
            Next
        End If

        ' A schema-only request ends here with the columns known, zero rows and a request time of
        ' 0, and no list items are fetched.
        If (Behavior And CommandBehavior.SchemaOnly) <> 0 Then
            _columnCount = Columns.Count
            _rowCount = 0
            _context.SetLastRequestMilliseconds(0)
            Return
        End If

        ' CamlView columns
        Dim ListQuery_ViewFields As XmlDocument = New XmlDocument
        ViewFields = ListQuery_ViewFields.CreateElement(My.Resources.XML_VIEWFIELDS_NODE)
        ViewFieldsInner = String.Empty
        For Each viewColumn As AttachmentEntry In Columns
            ' Each column becomes one view-field node by wrapping its FieldName in the prefix and
            ' suffix resources.
            ViewFieldsInner = ViewFieldsInner & My.Resources.XML_VIEWFIELD_NODE_PREFIX & viewColumn.FieldName & My.Resources.XML_VIEWFIELD_NODE_SUFIX
        Next
        ' Set the node
        ViewFields.InnerXml = ViewFieldsInner

        ' Query Options
        Dim ListQuery_QueryOptions As XmlDocument = New XmlDocument
        QueryOptions = ListQuery_QueryOptions.CreateElement(My.Resources.XML_QUERYOPTIONS_NODE)
        ' Seven parts: fixed fragments alternate with three values, namely the UTC date flag, the
        ' folder path and the configured view scope.
        Dim queryOptionsParts As String() = New String(6) {}
        queryOptionsParts(0) = My.Resources.XML_QUERYOPTIONS_PART01
        queryOptionsParts(1) = CStr(IIf(_context.GetSettings().DateInUtc, My.Resources.XML_TRUE, My.Resources.XML_FALSE))
        queryOptionsParts(2) = My.Resources.XML_QUERYOPTIONS_PART02
        queryOptionsParts(3) = folderPath
        queryOptionsParts(4) = My.Resources.XML_QUERYOPTIONS_PART03
        queryOptionsParts(5) = _context.GetSettings().ViewScope.ToString()
        queryOptionsParts(6) = My.Resources.XML_QUERYOPTIONS_PART04
        QueryOptions.InnerXml = String.Concat(queryOptionsParts)

        ' Query
        WhereClause = Nothing
        ' The query element is created only when there is something to put in it. Otherwise it
        ' stays Nothing, which allows the default query below.
        If (contentTypeName IsNot Nothing OrElse whereConditions.Length > 0 OrElse orderBy IsNot Nothing) Then
            Dim ListQuery As XmlDocument = New XmlDocument
            WhereClause = ListQuery.CreateElement(My.Resources.XML_WHERE_NODE)
        End If

        If contentTypeName IsNot Nothing Then
            WhereClauseStr = String.Empty

            ' The And wrapper is added only when both the content-type filter and WHERE conditions
            ' exist. A single condition needs no And.
            If whereConditions.Length > 0 Then
                ' The And wrapper opened here is closed after the WHERE conditions at the second
                ' check of whereConditions.
                WhereClauseStr &= My.Resources.XML_AND_NODE_PREFIX
            End If
            WhereClauseStr &= My.Resources.XML_WHERE_FILTER_PREFIX
            WhereClauseStr &= My.Resources.XML_WHERE_FILTER_FIELDREF
            WhereClauseStr = WhereClauseStr & My.Resources.XML_VALUE_NODE_PREFIX & contentTypeName & My.Resources.XML_VALUE_NODE_SUFIX
            WhereClauseStr &= My.Resources.XML_WHERE_FILTER_SUFIX

            If whereConditions.Length > 0 Then
                WhereClauseStr &= whereConditions.ToString()
                WhereClauseStr &= My.Resources.XML_AND_NODE_SUFIX
            End If

            ' Both branches wrap the filter in the same begin-node prefix and suffix resources.
            WhereClause.InnerXml = My.Resources.XML_BEGIN_NODE_PREFIX & WhereClauseStr & My.Resources.XML_BEGIN_NODE_SUFIX
        ElseIf (whereConditions.Length > 0) Then
            WhereClause.InnerXml = My.Resources.XML_BEGIN_NODE_PREFIX & whereConditions.ToString() & My.Resources.XML_BEGIN_NODE_SUFIX
        End If

        If orderBy IsNot Nothing Then
            ' ORDER BY markup is appended inside the same element after any filter. With only
            ' ordering present, the element's InnerXml is empty before this.
            WhereClause.InnerXml = WhereClause.InnerXml & My.Resources.XML_ORDERBY_NODE_PREFIX & orderBy & My.Resources.XML_ORDERBY_NODE_SUFIX
        End If

        ' The default query is used only when no content-type filter, WHERE condition or ordering
        ' produced a query element.
        If _context.GetSettings().UseDefaultQuery AndAlso WhereClause Is Nothing Then
            Dim ListQuery_Default As XmlDocument = New XmlDocument
            WhereClause = ListQuery_Default.CreateElement(My.Resources.XML_WHERE_NODE)
            WhereClause.InnerXml = My.Resources.XML_DEFAULT_QUERY
        End If

        ' Get List Items
        start_dt = Now

        If UseRawQuery Then
            ' With UseRawQuery the maximum row limit resource is sent. Otherwise the query's LIMIT
            ' wins if positive, then the setting's LimitNumber if positive; for example rowLimit
            ' -1 and LimitNumber 50 sends "50".
            listItemsNode = _context.GetListsClient().GetListItems(s_ListName, viewId, WhereClause, ViewFields, My.Resources.EXECUTOR_ROWLIMIT_MAX, QueryOptions, Nothing)
        Else
            listItemsNode = _context.GetListsClient().GetListItems(s_ListName, viewId, WhereClause, ViewFields, CStr(IIf(rowLimit > 0, rowLimit, IIf(_context.GetSettings().LimitNumber > 0, _context.GetSettings().LimitNumber, Nothing))), QueryOptions, Nothing)
        End If

        ' Set Execution information for control
        _context.SetLastRequestMilliseconds(Convert.ToInt32(Now.Subtract(start_dt).TotalMilliseconds))

        If listItemsNode Is Nothing Then Throw SharepointConnectorException.ExecutionError(My.Resources.WEBSERVICE_ERROR_NORESULT)

        ' Add Namespace Manager to look for the nodes
        nsmgr = New XmlNamespaceManager(listItemsNode.OwnerDocument.NameTable)
        ' Both prefixes are resolved from the response node itself, so the XPath uses whatever
        ' namespace URIs the service returned.
        nsmgr.AddNamespace(My.Resources.XML_LISTITEMS_DATA_NODE_NSPREFIX, listItemsNode.GetNamespaceOfPrefix(My.Resources.XML_LISTITEMS_DATA_NODE_NSPREFIX))
        nsmgr.AddNamespace(My.Resources.XML_LISTITEMS_DATA_ROWSET_NODE_NSPREFIX, listItemsNode.GetNamespaceOfPrefix(My.Resources.XML_LISTITEMS_DATA_ROWSET_NODE_NSPREFIX))
        ' ResultNodes keeps the row nodes for later reading, and the row count comes from it; no
        ' node list gives 0.
        ResultNodes = listItemsNode.SelectNodes(My.Resources.XELSHAREPOINTNET_LISTITEMS_ROW_NODE, nsmgr)

        If ResultNodes IsNot Nothing Then
            _rowCount = ResultNodes.Count
        Else
            _rowCount = 0
        End If

        ' Set Columns Count 
        _columnCount = Columns.Count
    End Sub

#End Region

#Region "Rows unit of work"

    ''' <summary>
    ''' Runs a SELECT or EXPLAIN in memory. The command is cloned, EXPLAIN is unwrapped and the
    ''' statement is split into sub-commands. A statement with exactly one union-select part is run
    ''' directly with the original command. Otherwise the branches are combined into one table,
    ''' which is then sorted and windowed.
    ''' </summary>
    Private Function ExecuteSelect(ByVal cmd As CommandRequest) As DataTable
        ' Clone the command            
        Dim jointcmd As CommandRequest = cmd.Clone()
        Dim is_explain As Boolean
        Dim execution_start As Date = Now

        ' Check if the keyword explain is included in the command
        is_explain = (jointcmd.Type = SqlTokenKind.EXPLAIN)
        If is_explain Then jointcmd = jointcmd.GetSubCommand()

        Dim subcmds As List(Of CommandRequest) = New List(Of CommandRequest)
        CommandRequest.GetSelectSubCommandCollection(jointcmd, subcmds, False)

        ' With a single union-select part the original cmd, still holding any EXPLAIN, is passed
        ' on, not the unwrapped clone.
        If subcmds.Where(AddressOf IsUnionSelectCommand).Count() = 1 Then
            ' Simple select command
            Return ExecuteQueryWithStatistics(cmd, is_explain, execution_start)
        End If

        ' Compound select statement 
        Dim workingdatatable As DataTable = Nothing
        ' A SELECT sub-command creates the working table, and UNION branches then copy their rows
        ' into it, so a SELECT must come before any UNION branch.
        For Each union_cmd As CommandRequest In subcmds
            Dim ostrTebleName As String
            Dim cmdType As SqlTokenKind = union_cmd.Type
            If cmdType = SqlTokenKind.SELECT Then
                workingdatatable = ExecuteQueryWithStatistics(union_cmd, is_explain, execution_start)
            ElseIf cmdType = SqlTokenKind.UNION Then
                ' Plain UNION branches are appended as they are; duplicates are removed only when
                ' a UNION DISTINCT branch is reached.
                SqlDataProcessor.CopyRows(ExecuteQueryWithStatistics(union_cmd.GetSubCommand(), is_explain, execution_start), workingdatatable)
            ElseIf cmdType = SqlTokenKind.UNION_DISTINCT Then
                SqlDataProcessor.CopyRows(ExecuteQueryWithStatistics(union_cmd.GetSubCommand(), is_explain, execution_start), workingdatatable)
                ' CopyToDataTable throws on an empty sequence, so a table with no rows is kept
                ' as it is.
                If Not is_explain AndAlso workingdatatable.Rows.Count > 0 Then
                    ' Remove duplicates
                    ostrTebleName = workingdatatable.TableName
                    ' Distinct with DataRowComparer compares every column value. It runs on
                    ' everything gathered so far, so rows from earlier plain UNION branches are
                    ' deduplicated too. CopyToDataTable drops the table name, so it is saved and
                    ' restored.
                    workingdatatable = workingdatatable.AsEnumerable().Distinct(DataRowComparer.Default).CopyToDataTable()
                    workingdatatable.TableName = ostrTebleName
                End If
            End If
        Next

        ' EXPLAIN returns the combined rows with StartIndex at -1, without sorting or a limit.
        If is_explain Then
            Me._columnCount = workingdatatable.Columns.Count
            Me.StartIndex = -1
            Me._rowCount = workingdatatable.Rows.Count
            Return workingdatatable
        End If

        Dim orderByClause As CommandRequest
        ' Only the first ORDER BY sub-command is used, and it sorts the whole combined table.
        orderByClause = subcmds.Where(AddressOf IsOrderBySelectCommand).FirstOrDefault()
        If orderByClause IsNot Nothing Then
            workingdatatable = SqlDataProcessor.SortTable(workingdatatable, orderByClause)
        End If

        ' The limit defaults to the LimitNumber setting, and a LIMIT clause overrides it.
        Dim limitNumber As Integer = Me._context.GetSettings().LimitNumber
        Dim limitstart As Integer = 0
        ' Clause Limit
        Dim limitClause As CommandRequest = subcmds.Where(AddressOf IsLimitSelectCommand).FirstOrDefault()

        If (limitClause IsNot Nothing) Then
            Dim columnlimitType As SqlTokenKind = limitClause.GetSubCommand().Type
            ' "LIMIT a, b" arrives as a comma sub-command with the offset first and the count
            ' next, so LIMIT 10, 5 gives limitstart 10 and limitNumber 5; a single value sets only
            ' the count.
            If (columnlimitType = SqlTokenKind.DELIMITER_COMMA) Then
                limitstart = Integer.Parse(limitClause.GetSubCommand().GetSubCommand().Literal)
                limitNumber = Integer.Parse(limitClause.GetSubCommand().GetNextCommand().Literal)
            Else
                limitNumber = Integer.Parse(limitClause.GetSubCommand().Literal)
            End If
        End If

        Me._columnCount = workingdatatable.Columns.Count
        ' The limit is recorded, not applied. StartIndex becomes limitstart - 1, capped at the
        ' last row, and _rowCount becomes an end bound of StartIndex + 1 + limitNumber, capped at
        ' the row count; 100 rows with LIMIT 10, 5 give StartIndex 9 and _rowCount 15.
        If limitNumber > 0 Then
            If (limitstart > 0) Then
                Me.StartIndex = (limitstart - 1)
                If Me.StartIndex > (workingdatatable.Rows.Count - 1) Then
                    Me.StartIndex = (workingdatatable.Rows.Count - 1)
                End If
            End If

            Me._rowCount = CInt(IIf(Me.StartIndex + 1 + limitNumber < workingdatatable.Rows.Count, Me.StartIndex + 1 + limitNumber, workingdatatable.Rows.Count))
        Else
            ' With no positive limit every combined row counts.
            Me._rowCount = workingdatatable.Rows.Count
        End If

        ' The full table is returned; readers must apply the StartIndex and _rowCount window
        ' themselves.
        Return workingdatatable
    End Function

#End Region

End Class
