' Carries out document and list operations against a SharePoint server for CamlBuilder. Plain HTTP
' requests download and upload document bytes and send DELETE or MOVE requests with a Destination
' header. SOAP clients reached through _context save list items, change field settings, create
' lists, and read or change document versions. Each of the four HTTP helpers turns a WebException
' into a SharepointConnectorException chosen by response status, and closes any response in
' Finally. The version methods rebuild _versionTable with the same six columns and set _rowCount
' and _columnCount, while the edit methods record a change count in _changeCount.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Net

Imports Renlavex.SharePointConnector.Data

Partial Friend NotInheritable Class CamlBuilder
    Implements IDisposable

#Region "Utility methods"
    ''' <summary>
    ''' Sends one Save command for documentUrl through UpdateListItems, then reads the batch
    ''' result's error code to decide between throwing and recording a change.
    ''' </summary>
    Private Sub SetListProperty(ByVal listName As String, ByVal documentUrl As String)
        Dim commands As String

        commands = String.Empty
        ' The command is plain concatenation; the CDATA section keeps characters such as & in the
        ' URL from being parsed as markup when it is assigned to InnerXml below.
        commands = commands & "<Code Command=""Save"">"
        commands = commands & "<DocumentURL DocType=""1"">"
        commands = commands & "<![CDATA[" & documentUrl & "]]>"
        commands = commands & "</DocumentURL></Code>"

        Dim initQuery As XmlElement = Nothing

        ' The Query element only needs an owner document to exist; InnerXml parses the command
        ' string, so the string must be well-formed XML or the assignment throws XmlException.
        Dim xmlDoc As XmlDocument = New XmlDocument
        initQuery = xmlDoc.CreateElement("Query")
        initQuery.SetAttribute("Timestamp", "1900-01-01T00:00:00Z")
        initQuery.InnerXml = commands

        ' A Nothing result is treated as a failed update, since there is no batch result to
        ' inspect.
        Dim batchResults As XmlNode = _context.GetListsClient().UpdateListItems(listName, initQuery)

        If (batchResults Is Nothing) Then
            Throw SharepointConnectorException.CreateError(SharePointConstants.ERR_UPDATELISTITEMS)
        End If

        ' The namespace manager is built on the result's own NameTable so the z and rs prefixes in
        ' the XPath constants resolve against the returned document.
        Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(batchResults.OwnerDocument.NameTable)
        nsmgr.AddNamespace(SharePointConstants.PREFIX_Z, SharePointConstants.NAMESPACE_Z)
        nsmgr.AddNamespace(SharePointConstants.PREFIX_RS, SharePointConstants.NAMESPACE_RS)

        Dim batchErrorCode As XmlNode = batchResults.SelectSingleNode(SharePointConstants.XPATH_RESULT_ERRORS_CODE, nsmgr)
        Dim batchErrorInfo As XmlNode = batchResults.SelectSingleNode(SharePointConstants.XPATH_RESULT_ERRORS_TEXT, nsmgr)
        Dim isCheckoutError As Boolean = False

        ' A missing error-code node or the all-zero code counts as success. "0x81020012" is the
        ' only nonzero code that does not throw; any other code throws with both the code and the
        ' error text.
        If Not batchErrorCode Is Nothing AndAlso batchErrorCode.InnerText <> "0x00000000" Then
            Select Case batchErrorCode.InnerText
                Case "0x81020012"
                    isCheckoutError = True
                Case Else
                    Throw SharepointConnectorException.CreateError(String.Format(SharePointConstants.ERR_BATCH_CODE, batchErrorCode.InnerText, batchErrorInfo.InnerText))
            End Select
        End If

        ' _changeCount is set to 1 only on plain success; with the tolerated code it keeps
        ' whatever value it already had.
        If Not isCheckoutError Then
            _changeCount = 1
        End If
    End Sub
    ' Returns document contents.
    Private Function DownloadContent(ByVal url As String, _
            ByVal requiresCheckout As Boolean) As Byte()
        ' Declared outside the Try so Finally can close it both after a normal read and after the
        ' handler has taken it from ex.Response.
        Dim response As HttpWebResponse = Nothing
        Dim content() As Byte
        Try
            Dim copyRequest As HttpWebRequest
            ' The checkout flag is passed as a query string, so url is expected to carry no query
            ' string of its own; the suffix starts with '?'.
            If requiresCheckout Then
                copyRequest = _context.CreateHttpRequest(url & "?checkoutmode=2")
            Else
                copyRequest = _context.CreateHttpRequest(url)
            End If

            copyRequest.Method = "GET"

            response = CType(copyRequest.GetResponse(), HttpWebResponse)

            Using responseStream As Stream = response.GetResponseStream()
                Using outStream As MemoryStream = New MemoryStream
                    ' VB array bounds are inclusive, so buffer holds bufferSize + 1 bytes, and the
                    ' reads below pass buffer.Length so every slot is used.
                    Dim bufferSize As Integer = 512000
                    Dim buffer(bufferSize) As Byte
                    ' Read returns 0 only at end of stream, so the loop copies chunk by chunk
                    ' until then; an empty body yields an empty array rather than Nothing.
                    Dim size As Integer = responseStream.Read(buffer, 0, buffer.Length)

                    Do While size > 0
                        outStream.Write(buffer, 0, size)
                        size = responseStream.Read(buffer, 0, buffer.Length)
                    Loop

                    ' ToArray copies into an array of exact length before the MemoryStream is
                    ' disposed.
                    content = outStream.ToArray()
                End Using
            End Using
        Catch ex As WebException
            ' Protocol errors carry a response, while connection-level failures such as timeouts
            ' or name resolution do not; those are reported with the WebExceptionStatus name and
            ' the exception message.
            response = CType(ex.Response, HttpWebResponse)
            If response Is Nothing Then
                Throw SharepointConnectorException.CreateError(String.Format(SharePointConstants.ERR_HTTP_STATUS_CODE, (ex.Status).ToString(), ex.Message), ex)
            End If
            ' Only 404 gets its own message; any other status, for example 403, formats
            ' ERR_HTTP_CODE with the number 403 and the status description.
            Select Case response.StatusCode
                Case HttpStatusCode.NotFound
                    Throw SharepointConnectorException.CreateError(SharePointConstants.ERR_FILE_NOT_FOUND, ex)
                Case Else
                    Throw SharepointConnectorException.CreateError(String.Format(SharePointConstants.ERR_HTTP_CODE, CType(response.StatusCode, Integer), response.StatusDescription), ex)
            End Select
        Finally
            ' Finally also runs after the handler throws, so a response taken from ex.Response is
            ' closed before the exception leaves the method.
            If Not response Is Nothing Then
                response.Close()
                response = Nothing
            End If
        End Try
        ' Every Catch branch throws, so content has always been assigned when control reaches this
        ' line.
        Return content
    End Function
    ' Upload document contents.
    Private Sub UploadStream(ByVal url As String, ByVal contentStream As Stream)
        ' Sends an optional OPTIONS probe, then a PUT whose body is copied from contentStream in
        ' chunks, with the same status mapping as DownloadContent plus a separate message for 409.
        Dim response As HttpWebResponse = Nothing
        Dim copyRequest As HttpWebRequest = Nothing
        Try
            ' The probe runs only when write-stream buffering is off. A 404 from the probe is
            ' swallowed and the PUT still goes ahead; any other failure is rethrown to the outer
            ' handler.
            If Not _context.GetSettings().AllowWriteStreamBuffering() Then
                copyRequest = _context.CreateHttpRequest(url)
                copyRequest.Method = "OPTIONS"
                Try
                    response = CType(copyRequest.GetResponse(), HttpWebResponse)
                Catch exOptins As WebException
                    response = CType(exOptins.Response, HttpWebResponse)
                    If response Is Nothing OrElse response.StatusCode <> HttpStatusCode.NotFound Then
                        ' The outer handler reads this response's status and closes it.
                        response = Nothing
                        Throw exOptins
                    End If
                Finally
                    ' Closes the probe response on success or after a swallowed 404, and clears
                    ' the variable so the outer Finally does not close it a second time.
                    If Not response Is Nothing Then
                        response.Close()
                        response = Nothing
                    End If
                End Try
            End If

            'switch to PUT method
            copyRequest = _context.CreateHttpRequest(url)
            ' A new request object is needed because an HttpWebRequest can be sent only once.
            copyRequest.Method = "PUT"

            ' ContentLength comes from contentStream.Length, so the stream must support Length. It
            ' should also sit at position 0: bytesLeftToRead starts at the full Length, so a
            ' partly read stream reaches its end early and sends fewer bytes than declared.
            copyRequest.AllowWriteStreamBuffering = _context.GetSettings().AllowWriteStreamBuffering()
            copyRequest.ContentLength = contentStream.Length

            Using requestStream As Stream = copyRequest.GetRequestStream()
                Dim bufferSize As Integer = 512000
                ' Reads ask for bufferSize bytes, so the extra slot from VB's inclusive array
                ' bound is never filled.
                Dim buffer(bufferSize) As Byte
                Dim bytesLeftToRead As Long = contentStream.Length

                ' Example: a 1,200,000-byte stream is read as 512000, 512000 and 176000 bytes,
                ' after which bytesLeftToRead reaches 0 and the loop ends.
                While bytesLeftToRead > 0
                    Dim size As Integer = contentStream.Read(buffer, 0, bufferSize)

                    ' Stops if the stream ends before Length bytes have been read, instead of
                    ' looping on zero-length reads.
                    If size = 0 Then
                        Exit While
                    End If

                    requestStream.Write(buffer, 0, size)
                    bytesLeftToRead -= size
                End While
            End Using

            ' The response is fetched only to complete the PUT and surface error statuses; its
            ' body is not read, and Finally closes it.
            response = CType(copyRequest.GetResponse(), HttpWebResponse)
        Catch ex As WebException
            response = CType(ex.Response, HttpWebResponse)
            If response Is Nothing Then
                Throw SharepointConnectorException.CreateError(String.Format(SharePointConstants.ERR_HTTP_STATUS_CODE, (ex.Status).ToString(), ex.Message), ex)
            End If
            ' 404 and 409 get dedicated messages; every other status formats ERR_HTTP_CODE with
            ' its number and description.
            Select Case response.StatusCode
                Case HttpStatusCode.NotFound
                    Throw SharepointConnectorException.CreateError(SharePointConstants.ERR_FILE_NOT_FOUND, ex)
                Case HttpStatusCode.Conflict
                    Throw SharepointConnectorException.CreateError(SharePointConstants.ERR_CONFLICT, ex)
                Case Else
                    Throw SharepointConnectorException.CreateError(String.Format(SharePointConstants.ERR_HTTP_CODE, CType(response.StatusCode, Integer), response.StatusDescription), ex)
            End Select
        Finally
            If Not response Is Nothing Then
                response.Close()
                response = Nothing
            End If
        End Try

    End Sub
    ' Uploads document content.
    Private Sub UploadBytes(ByVal url As String, ByVal fileContents() As Byte)
        ' Wrapping the array puts the stream at position 0 with Length equal to the array length,
        ' which is what UploadStream's length and loop logic expect; a Nothing array makes the
        ' MemoryStream constructor throw ArgumentNullException.
        Dim contentStream As MemoryStream = New MemoryStream(fileContents)

        Try
            UploadStream(url, contentStream)
        Finally
            contentStream.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Sends an HTTP DELETE for sourceUrl with destinationUrl in a Destination header. A 410 Gone
    ''' becomes ERR_NOTEXISTS.
    ''' </summary>
    Private Sub PostWithHeader(ByVal sourceUrl As String, ByVal destinationUrl As String)
        Dim copyRequest As HttpWebRequest = Nothing
        Dim response As HttpWebResponse = Nothing
        Try
            copyRequest = _context.CreateHttpRequest(sourceUrl)
            copyRequest.Method = "DELETE"
            copyRequest.Headers.Add("Destination", destinationUrl)

            ' On success the response is not read, only closed in Finally.
            response = CType(copyRequest.GetResponse(), HttpWebResponse)

        Catch ex As WebException
            ' Unlike DownloadContent, a 404 here has no message of its own and falls into the
            ' ERR_HTTP_CODE branch.
            response = CType(ex.Response, HttpWebResponse)
            If response Is Nothing Then
                Throw SharepointConnectorException.CreateError(String.Format(SharePointConstants.ERR_HTTP_STATUS_CODE, (ex.Status).ToString(), ex.Message), ex)
            End If
            Select Case response.StatusCode
                Case HttpStatusCode.Gone
                    Throw SharepointConnectorException.CreateError(SharePointConstants.ERR_NOTEXISTS, ex)
                Case Else
                    Throw SharepointConnectorException.CreateError(String.Format(SharePointConstants.ERR_HTTP_CODE, CType(response.StatusCode, Integer), response.StatusDescription), ex)
            End Select
        Finally
            If Not response Is Nothing Then
                response.Close()
                response = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Sends a MOVE request for sourceUrl with destinationUrl in the Destination header.
    ''' No-response failures, a 410 Gone and all other statuses map to the same three errors as
    ''' PostWithHeader.
    ''' </summary>
    Private Sub PostWithOverride(ByVal sourceUrl As String, ByVal destinationUrl As String)
        Dim copyRequest As HttpWebRequest = Nothing
        Dim response As HttpWebResponse = Nothing
        Try
            copyRequest = _context.CreateHttpRequest(sourceUrl)
            copyRequest.Method = "MOVE"
            copyRequest.Headers.Add("Destination", destinationUrl)

            response = CType(copyRequest.GetResponse(), HttpWebResponse)
        Catch ex As WebException
            response = CType(ex.Response, HttpWebResponse)
            If response Is Nothing Then
                Throw SharepointConnectorException.CreateError(String.Format(SharePointConstants.ERR_HTTP_STATUS_CODE, (ex.Status).ToString(), ex.Message), ex)
            End If
            Select Case response.StatusCode
                Case HttpStatusCode.Gone
                    Throw SharepointConnectorException.CreateError(SharePointConstants.ERR_NOTEXISTS, ex)
                Case Else
                    Throw SharepointConnectorException.CreateError(String.Format(SharePointConstants.ERR_HTTP_CODE, CType(response.StatusCode, Integer), response.StatusDescription), ex)
            End Select
        Finally
            If Not response Is Nothing Then
                response.Close()
                response = Nothing
            End If
        End Try
    End Sub
#End Region

#Region "Archive support: Document versions"
    ' Gets a list of all the versions of the given document. 
    Private Sub LoadVersions(ByVal documentUrl As String)
        ' The table is created fresh on every call, replacing any earlier _versionTable, with the
        ' column order that the row arrays below must follow.
        Dim versions As XmlNode = _context.GetVersionsClient().GetVersions(documentUrl)

        _versionTable = New DataTable(SharePointConstants.TABLE_VERSIONS)
        _versionTable.Columns.Add(SharePointConstants.FIELD_VERSIONLABEL, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_ID, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_LAST_MODIFIED, GetType(DateTime))
        _versionTable.Columns.Add(SharePointConstants.FIELD_SIZE, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_MODIFIED_BY, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_COMMENTS, GetType(String))

        ' When the service returns Nothing, the table still has its six columns but no rows, and
        ' _rowCount is 0.
        If Not versions Is Nothing Then
            Dim node As XmlNode
            For Each node In versions.ChildNodes
                ' Only children named COPY_NODE_HISTORY become rows; other children are skipped.
                ' Each such node must carry all six attributes, because a missing one yields
                ' Nothing and reading its Value throws NullReferenceException.
                If node.Name = SharePointConstants.COPY_NODE_HISTORY Then
                    ' Add the row to the data table.
                    _versionTable.Rows.Add(New Object() _
                     {node.Attributes(SharePointConstants.COPY_ATTR_VERSIONLABEL).Value, _
                        node.Attributes(SharePointConstants.COPY_ATTR_VERSIONID).Value, _
                        ReadValue(SharePointConstants.FIELD_TYPE_DATETIME, node.Attributes(SharePointConstants.COPY_ATTR_MODIFIEDLUD).Value), _
                        node.Attributes(SharePointConstants.COPY_ATTR_VERSIONSIZE).Value, _
                        node.Attributes(SharePointConstants.COPY_ATTR_MODIFIEDBY).Value, _
                        node.Attributes(SharePointConstants.COPY_ATTR_COMMENTS).Value})
                End If
            Next

            ' _rowCount equals the number of history nodes added, for example 3 when three history
            ' children were returned.
            _rowCount = _versionTable.Rows.Count
        Else
            _rowCount = 0
        End If

        ' Set on both paths, so _columnCount is 6 whenever this method finishes, even with no
        ' rows.
        _columnCount = _versionTable.Columns.Count
    End Sub
    ' Deletes all the version of the given document.
    Private Sub RemoveAllVersions(ByVal documentUrl As String)
        ' The XML returned by DeleteAllVersions is parsed with the same rules as LoadVersions, so
        ' the table shows whatever history nodes the service reports back after the deletion.
        Dim versions As XmlNode = _context.GetVersionsClient().DeleteAllVersions(documentUrl)

        _versionTable = New DataTable(SharePointConstants.TABLE_VERSIONS)
        _versionTable.Columns.Add(SharePointConstants.FIELD_VERSIONLABEL, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_ID, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_LAST_MODIFIED, GetType(DateTime))
        _versionTable.Columns.Add(SharePointConstants.FIELD_SIZE, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_MODIFIED_BY, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_COMMENTS, GetType(String))

        If Not versions Is Nothing Then
            Dim node As XmlNode
            For Each node In versions.ChildNodes
                If node.Name = SharePointConstants.COPY_NODE_HISTORY Then
                    ' Add the row to the data table.
                    _versionTable.Rows.Add(New Object() _
                     {node.Attributes(SharePointConstants.COPY_ATTR_VERSIONLABEL).Value, _
                        node.Attributes(SharePointConstants.COPY_ATTR_VERSIONID).Value, _
                        ReadValue(SharePointConstants.FIELD_TYPE_DATETIME, node.Attributes(SharePointConstants.COPY_ATTR_MODIFIEDLUD).Value), _
                        node.Attributes(SharePointConstants.COPY_ATTR_VERSIONSIZE).Value, _
                        node.Attributes(SharePointConstants.COPY_ATTR_MODIFIEDBY).Value, _
                        node.Attributes(SharePointConstants.COPY_ATTR_COMMENTS).Value})
                End If
            Next

            _rowCount = _versionTable.Rows.Count
        Else
            _rowCount = 0
        End If

        _columnCount = _versionTable.Columns.Count
    End Sub
    ' Deletes or Restores a version of the given document.
    Private Sub ChangeVersion(ByVal documentUrl As String, ByVal versionLabel As String, ByVal isDeleteVersion As Boolean)
        ' isDeleteVersion chooses between DeleteVersion and RestoreVersion; both results feed the
        ' same table rebuild, and versionLabel is passed through unchanged.
        Dim versions As XmlNode
        If isDeleteVersion Then
            versions = _context.GetVersionsClient().DeleteVersion(documentUrl, versionLabel)
        Else
            versions = _context.GetVersionsClient().RestoreVersion(documentUrl, versionLabel)
        End If
        _versionTable = New DataTable(SharePointConstants.TABLE_VERSIONS)
        _versionTable.Columns.Add(SharePointConstants.FIELD_VERSIONLABEL, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_ID, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_LAST_MODIFIED, GetType(DateTime))
        _versionTable.Columns.Add(SharePointConstants.FIELD_SIZE, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_MODIFIED_BY, GetType(String))
        _versionTable.Columns.Add(SharePointConstants.FIELD_COMMENTS, GetType(String))
        ' Same parsing as LoadVersions: the modified-date attribute goes through ReadValue into
        ' the DateTime column, and size and the other values stay strings.
        If Not versions Is Nothing Then
            Dim node As XmlNode
            For Each node In versions.ChildNodes
                If node.Name = SharePointConstants.COPY_NODE_HISTORY Then
                    ' Add the row to the data table.
                    _versionTable.Rows.Add(New Object() _
                        {node.Attributes(SharePointConstants.COPY_ATTR_VERSIONLABEL).Value, _
                            node.Attributes(SharePointConstants.COPY_ATTR_VERSIONID).Value, _
                            ReadValue(SharePointConstants.FIELD_TYPE_DATETIME, node.Attributes(SharePointConstants.COPY_ATTR_MODIFIEDLUD).Value), _
                            node.Attributes(SharePointConstants.COPY_ATTR_VERSIONSIZE).Value, _
                            node.Attributes(SharePointConstants.COPY_ATTR_MODIFIEDBY).Value, _
                            node.Attributes(SharePointConstants.COPY_ATTR_COMMENTS).Value})
                End If
            Next
            _rowCount = _versionTable.Rows.Count
        Else
            _rowCount = 0
        End If
        _columnCount = _versionTable.Columns.Count
    End Sub
#End Region

#Region "Performing edits on the SharePoint server."
    ' Update the fields of a given list.
    Private Sub SetFieldFlags(ByVal listName As String, ByVal showInEditForm As Boolean, ByVal listFields() As String)
        ' listId starts as Guid.Empty; if LoadFieldMap leaves it that way, the cache invalidation
        ' at the end is skipped.
        Dim listId As Guid
        Dim fieldNodes As Dictionary(Of String, XmlNode) = LoadFieldMap(listName, listId)
        Dim fieldName As String
        Dim idSb As StringBuilder = New StringBuilder()

        ' commandIndex numbers each Method element from 1, so after the loop commandIndex - 1 is
        ' the number of fields actually sent. Example: three names with one already at the wanted
        ' value give IDs 1 and 2, commandIndex 3 and _changeCount 2.
        Dim commandIndex As Integer = 1
        For Each fieldName In listFields
            ' Trimming lets names arrive with surrounding spaces, such as " Title".
            fieldName = fieldName.Trim()
            Dim fieldNode As XmlNode = Nothing
            ' Lookups use the lowercased name, so the map's keys must be lowercase for a match. An
            ' unknown name throws before UpdateList is sent, so the server sees no changes from
            ' this call.
            If Not fieldNodes.TryGetValue(fieldName.ToLower(), fieldNode) Then
                Throw SharepointConnectorException.CreateInvalidFieldNameError(fieldName, "?")
            End If

            'get name of list column (or ID)
            Dim columnName As String = fieldNode.Attributes(SharePointConstants.SCHEMA_ATTR_NAME).Value

            'check access to the field
            If Not fieldNode.Attributes(SharePointConstants.SCHEMA_ATTR_READONLY) Is Nothing Then
                ' Both sides are uppercased, so "true", "True" and "TRUE" all mark the field as
                ' read-only and reject it.
                If fieldNode.Attributes(SharePointConstants.SCHEMA_ATTR_READONLY).Value.ToUpper() = True.ToString().ToUpper() Then
                    Throw SharepointConnectorException.CreateFieldAccessError(String.Format(SharePointConstants.ERR_READONLY, columnName))
                End If
            End If

            ' Hidden fields are rejected by the same case-insensitive comparison with "TRUE".
            If Not fieldNode.Attributes(SharePointConstants.SCHEMA_ATTR_HIDDEN) Is Nothing AndAlso _
                fieldNode.Attributes(SharePointConstants.SCHEMA_ATTR_HIDDEN).Value.ToUpper() = True.ToString().ToUpper() Then
                Throw SharepointConnectorException.CreateFieldAccessError(String.Format(SharePointConstants.ERR_HIDDEN, columnName))
            End If

            'check visiblity of the field
            If fieldNode.Attributes(SharePointConstants.SCHEMA_ATTR_SHOWINEDITFORM) Is Nothing Then
                ' A field with no ShowInEditForm attribute cannot be toggled, so it is rejected
                ' rather than given a new attribute.
                Throw SharepointConnectorException.CreateFieldAccessError(String.Format(SharePointConstants.ERR_FIELD_WITH_NO_SHOW, columnName))
            End If

            'check that we need to update list 
            If fieldNode.Attributes(SharePointConstants.SCHEMA_ATTR_SHOWINEDITFORM).Value.ToUpper() = CStr(IIf(showInEditForm, True.ToString(), False.ToString())).ToUpper() Then
                ' Fields whose current value already matches the requested one, compared
                ' case-insensitively, are skipped and add no Method.
                Continue For
            End If

            'update list with new visibility value for the field
            fieldNode.Attributes(SharePointConstants.SCHEMA_ATTR_SHOWINEDITFORM).Value = CStr(IIf(showInEditForm, True.ToString(), False.ToString()))
            ' The attribute was changed on the in-memory node just above, so the node's whole
            ' OuterXml, now carrying the new value, is sent as the field definition inside a
            ' numbered Method.
            idSb.AppendLine("<Method ID='" & commandIndex & "'>")
            idSb.AppendLine(fieldNode.OuterXml)
            idSb.AppendLine("</Method>")
            commandIndex += 1

        Next

        'apply list changes
        If commandIndex > 1 Then
            ' Runs only when at least one field changed; otherwise nothing is sent and
            ' _changeCount keeps its earlier value.
            Dim fields As XmlElement = Nothing
            Dim xmlDoc As XmlDocument = New XmlDocument()

            fields = xmlDoc.CreateElement("Fields")
            fields.InnerXml = idSb.ToString()
            ' Only the fields-to-update argument is filled; the other change sets are passed as
            ' Nothing.
            Dim resultNode As XmlNode = _context.GetListsClient().UpdateList(listName, Nothing, Nothing, fields, Nothing, Nothing)

            If (resultNode Is Nothing) Then
                Throw SharepointConnectorException.CreateError(SharePointConstants.ERR_UPDATELISTITEMS)
            End If

            Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(resultNode.OwnerDocument.NameTable)
            nsmgr.AddNamespace(SharePointConstants.PREFIX_Z, SharePointConstants.NAMESPACE_Z)
            nsmgr.AddNamespace(SharePointConstants.PREFIX_RS, SharePointConstants.NAMESPACE_RS)

            Dim batchErrorCode As XmlNode = resultNode.SelectSingleNode(SharePointConstants.XPATH_RESULT_ERRORS_CODE, nsmgr)
            Dim batchErrorInfo As XmlNode = resultNode.SelectSingleNode(SharePointConstants.XPATH_RESULT_ERRORS_TEXT, nsmgr)

            Dim isError As Boolean = False
            ' Same tolerance as SetListProperty: any nonzero code other than "0x81020012" throws.
            ' With that code the method still goes on to invalidate the cache and record the
            ' count.
            If Not batchErrorCode Is Nothing AndAlso batchErrorCode.InnerText <> "0x00000000" Then
                Select Case batchErrorCode.InnerText
                    Case "0x81020012"
                        isError = True
                    Case Else
                        Throw SharepointConnectorException.CreateError(String.Format(SharePointConstants.ERR_BATCH_CODE, batchErrorCode.InnerText, batchErrorInfo.InnerText))
                End Select
            End If

            ' Drops the cache entry for this list after the update, so the cache does not keep the
            ' previous field settings.
            If listId <> Guid.Empty Then
                ListCache.Invalidate(listId)
            End If
            ' Records how many Method elements were sent.
            _changeCount = commandIndex - 1
        End If
    End Sub

    ' Adds a list from a specified feature.
    Private Sub CreateList(ByVal listName As String, ByVal listDescription As String, ByVal templateType As String, ByVal featureId As Guid)
        Dim newListTemplateType As Integer
        Dim newListNode As XmlNode
        ' The template name is matched after lowercasing, so the constants must be lowercase to
        ' match. Each name maps to the integer template type passed to the service, and an unknown
        ' name throws before any server call.
        Select Case templateType.ToLower()
            Case SharePointConstants.CAML_ADDLIST_ANNOUNCEMENTS
                newListTemplateType = 104
            Case SharePointConstants.CAML_ADDLIST_CONTACTS
                newListTemplateType = 105
            Case SharePointConstants.CAML_ADDLIST_CUSTOMLIST
                newListTemplateType = 100
            Case SharePointConstants.CAML_ADDLIST_CUSTOMGRID
                newListTemplateType = 120
            Case SharePointConstants.CAML_ADDLIST_DATASOURCES
                newListTemplateType = 110
            Case SharePointConstants.CAML_ADDLIST_DISCUSSIONBOARD
                newListTemplateType = 108
            Case SharePointConstants.CAML_ADDLIST_DOCUMENTLIBRARY
                newListTemplateType = 101
            Case SharePointConstants.CAML_ADDLIST_CALENDAR
                newListTemplateType = 106
            Case SharePointConstants.CAML_ADDLIST_ELECTRONICFORMLIBRARY
                newListTemplateType = 115
            Case SharePointConstants.CAML_ADDLIST_ISSUETRACKING
                newListTemplateType = 1100
            Case SharePointConstants.CAML_ADDLIST_LINKS
                newListTemplateType = 103
            Case SharePointConstants.CAML_ADDLIST_PICTURELIBRARY
                newListTemplateType = 109
            Case SharePointConstants.CAML_ADDLIST_SURVEY
                newListTemplateType = 102
            Case SharePointConstants.CAML_ADDLIST_TASKS
                newListTemplateType = 107
            Case Else
                Throw SharepointConnectorException.CreateFieldAccessError(String.Format(SharePointConstants.ERR_INVALID_LISTTYPE, templateType))
        End Select

        ' A non-empty featureId creates the list from that feature; Guid.Empty uses the plain
        ' AddList call.
        If featureId <> Guid.Empty Then
            newListNode = _context.GetListsClient().AddListFromFeature(listName, listDescription, featureId, newListTemplateType)
        Else
            newListNode = _context.GetListsClient().AddList(listName, listDescription, newListTemplateType)
        End If

        ' A Nothing result is reported with the same error as a failed item update.
        If (newListNode Is Nothing) Then
            Throw SharepointConnectorException.CreateError(SharePointConstants.ERR_UPDATELISTITEMS)
        End If

        Dim nsmgr As XmlNamespaceManager = New XmlNamespaceManager(newListNode.OwnerDocument.NameTable)
        nsmgr.AddNamespace(SharePointConstants.PREFIX_Z, SharePointConstants.NAMESPACE_Z)
        nsmgr.AddNamespace(SharePointConstants.PREFIX_RS, SharePointConstants.NAMESPACE_RS)

        Dim batchErrorCode As XmlNode = newListNode.SelectSingleNode(SharePointConstants.XPATH_RESULT_ERRORS_CODE, nsmgr)
        Dim batchErrorInfo As XmlNode = newListNode.SelectSingleNode(SharePointConstants.XPATH_RESULT_ERRORS_TEXT, nsmgr)

        Dim isError As Boolean = False
        ' Any nonzero code other than "0x81020012" throws; with that code, execution falls through
        ' to record the change.
        If Not batchErrorCode Is Nothing AndAlso batchErrorCode.InnerText <> "0x00000000" Then
            Select Case batchErrorCode.InnerText
                Case "0x81020012"
                    isError = True
                Case Else
                    Throw SharepointConnectorException.CreateError(String.Format(SharePointConstants.ERR_BATCH_CODE, batchErrorCode.InnerText, batchErrorInfo.InnerText))
            End Select
        End If
        ' Set to 1 whenever no exception was thrown, including when the tolerated error code was
        ' returned.
        _changeCount = 1
    End Sub
#End Region

End Class
