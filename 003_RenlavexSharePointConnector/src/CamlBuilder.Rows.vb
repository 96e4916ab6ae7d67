' Supplies the reading side of CamlBuilder, serving values from one of three sources chosen by
' CurrentOperation: the in-memory _versionTable, SelectResult, or the attributes of the XML
' ResultNodes returned by the SharePoint lists service. LoadVersions builds _versionTable from
' per-field version histories and fills _rowCount and _columnCount, which RowCount, ColumnCount
' and MoveNext then rely on. StartIndex is the shared cursor that every CellValue branch reads
' from. Value conversions in this file go through SharePointTypeConverter, keyed by a field's type
' name: ReadValue and ConvertForSharePoint handle reading, while CreatePendingValue,
' CreateExpressionValue and ToCamlField handle writing. GetFieldSchema describes the columns, and
' LoadListId resolves a list id through ListCache before asking the service.
Imports System.Globalization
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion

Partial Friend NotInheritable Class CamlBuilder
 Implements IDisposable

#Region "Member variables"

#End Region

 ''' <summary>
 ''' Builds one row per distinct version timestamp and one column per requested field, merging the
 ''' separate version histories the service returns for each field. It replaces _versionTable and
 ''' resets _rowCount and _columnCount, so the cursor methods reflect only this result afterwards.
 ''' </summary>
 Private Sub LoadVersions(ByVal listname As String, ByVal itemId As Integer, ByVal fieldsToResolve As String())

  ' The list's field schema is loaded first; each requested field is matched against its rows to
  ' learn the name the service expects and the type name used for conversion.
  Dim listSchema As DataTable = LoadListTable(_context, listname, Nothing, True, Nothing, Nothing, Nothing, Nothing)

  ' The lists service is addressed by the name stored in the schema table's extended properties,
  ' not by the listname argument.
  Dim internalListName As String = CType(listSchema.ExtendedProperties(StringLookup.GetText(-1842993723)), String)

  ' Column 0 holds DateTime values and column 1 holds Integer values; the merge loop below
  ' compares column 0 positionally, so these two columns must stay first and in this order.
  _versionTable = New DataTable(StringLookup.GetText(-1842991591))
  _versionTable.Columns.Add(StringLookup.GetText(-1842995460), GetType(DateTime)) 'Added extra modified field.
  _versionTable.Columns.Add(StringLookup.GetText(-1842987671), GetType(Integer)) 'Added extra field to store version number.

  ' Column index that the current field's values are written to; it starts after the two fixed
  ' columns and grows by one per field.
  Dim columnsIndex As Integer = 2 'Because we added two extra fields in datatable.

  For Each field As String In fieldsToResolve
   Dim resolveFieldName As String = Nothing
   Dim resolveFieldType As String = Nothing
   For Each dr As DataRow In listSchema.Rows
    ' Matching is case-insensitive against the trimmed request, so " title " and "Title" both find
    ' the same schema row.
    If String.Compare(CType(dr(StringLookup.GetText(-1842991837)), String), field.Trim(), True, CultureInfo.InvariantCulture) = 0 Then
     resolveFieldName = CType(dr(StringLookup.GetText(-1842992217)), String)
     resolveFieldType = CType(dr(StringLookup.GetText(-1842991397)), String)
     ' The column is then named with the schema's own spelling, so ColumnIndex later finds it
     ' under that spelling rather than the caller's.
     field = CType(dr(StringLookup.GetText(-1842991837)), String)
     Exit For
    End If
   Next

   ' An unmatched field aborts the whole load with an exception instead of producing an empty
   ' column.
   If resolveFieldName Is Nothing Then
    Throw SharepointConnectorException.CannotFindSharePointField(field, StringLookup.GetText(-1842992313))
   End If

   _versionTable.Columns.Add(field, ConvertToType(resolveFieldType))

   ' Each field needs its own service call; the returned node's children are one entry per
   ' version, with the field's value in an attribute named after the resolved field name.
   Dim versionNodes As XmlNode = _context.GetListsClient().GetVersionCollection(internalListName, itemId.ToString(), resolveFieldName)

   'Following code concerns with adding version and modified field values to a versioned Data Table.
   For Each node As XmlNode In versionNodes.ChildNodes
    ' For the first field, each version simply becomes a new row holding the timestamp, the number
    ' and the value.
    If columnsIndex = 2 Then
     _versionTable.Rows.Add(ReadValue(StringLookup.GetText(-1842996071), node.Attributes(StringLookup.GetText(-1842995460)).Value), ReadValue(StringLookup.GetText(-1842996029), node.Attributes(StringLookup.GetText(-1842987671)).Value), ReadValue(resolveFieldType, node.Attributes(resolveFieldName).Value))
    Else
     ' For later fields, the row is located by timestamp, because another field's history may
     ' contain versions the table does not have yet.
     Dim mod_time As DateTime = DirectCast(ReadValue(StringLookup.GetText(-1842996071), node.Attributes(StringLookup.GetText(-1842995460)).Value), DateTime)
     Dim row_index As Integer = -1

     ' try to insert the new column value, either into the matching modified time row, or if one is not available
     ' in the right order chronologically.  Here when it is missing we insert it at what should be the correct
     ' timing to keep the table in order
     For ix As Integer = 0 To _versionTable.Rows.Count - 1
      ' The table is kept in descending time order. A node's time either hits an existing row, or
      ' is inserted before the first row that is earlier. Example: with rows 10:00 and 08:00, a
      ' node at 09:00 skips row 0, finds 08:00 < 09:00 at row 1, and is inserted there, giving
      ' 10:00, 09:00, 08:00.
      If DirectCast(_versionTable.Rows(ix)(0), DateTime) = mod_time Then
       row_index = ix
       Exit For
       ' else insert a new row at the correct chronological point.
      ElseIf DirectCast(_versionTable.Rows(ix)(0), DateTime) < mod_time Then
       Dim newRow As DataRow = _versionTable.NewRow()
       ' Setting only two items leaves every field column of the inserted row DBNull, including
       ' columns of fields processed earlier.
       newRow.ItemArray = New Object() {ReadValue(StringLookup.GetText(-1842996071), node.Attributes(StringLookup.GetText(-1842995460)).Value), ReadValue(StringLookup.GetText(-1842996029), node.Attributes(StringLookup.GetText(-1842987671)).Value)}
       _versionTable.Rows.InsertAt(newRow, ix)
       row_index = ix
       Exit For
      End If
     Next
     ' if the modified date was not found, just append it on the end
     If row_index = -1 Then
      ' A time earlier than every existing row goes to the end; for example, 07:00 against 10:00
      ' and 08:00 is appended.
      _versionTable.Rows.Add(ReadValue(StringLookup.GetText(-1842996071), node.Attributes(StringLookup.GetText(-1842995460)).Value), ReadValue(StringLookup.GetText(-1842996029), node.Attributes(StringLookup.GetText(-1842987671)).Value))
      row_index = _versionTable.Rows.Count - 1
     End If

     _versionTable.Rows(row_index)(columnsIndex) = ReadValue(resolveFieldType, node.Attributes(resolveFieldName).Value)
    End If
   Next
   ' Advanced once per field, after all of that field's versions are placed, keeping it equal to
   ' the column added above.
   columnsIndex += 1
  Next

  ' Cached here so RowCount, ColumnCount and MoveNext need not touch the table.
  _rowCount = _versionTable.Rows.Count
  _columnCount = _versionTable.Columns.Count
 End Sub

#Region "Public methods"

 '''<summary>
 ''' Returns the current read position.
 '''</summary>
 Public Function CurrentRow() As Integer
  Return StartIndex
 End Function

 '''<summary>
 '''Returns the number of records in the current set.
 '''</summary>
 '''<returns>Number of records as integer.</returns>
 Public Function RowCount() As Integer
  Return _rowCount
 End Function

 '''<summary>
 ''' Moves to the next record if one exists.
 '''</summary>
 Public Function MoveNext() As Boolean
  ' The cursor stops at _rowCount - 1. With 3 rows, MoveNext succeeds while StartIndex is 0 or 1
  ' and returns False once it reaches 2, leaving StartIndex unchanged. With _rowCount at 0 or -1
  ' it never advances.
  If StartIndex < _rowCount - 1 Then
   StartIndex += 1
   Return True
  End If
  Return False
 End Function

 '''<summary>
 ''' Returns the number of fields in a record.
 '''</summary>
 '''<returns>Number of fields as integer.</returns>
 Public Function ColumnCount() As Integer
  Return _columnCount
 End Function

 '''<summary>
 ''' Returns the name of the column at the given index.
 '''</summary>
 Public Function ColumnName(ByVal index As Integer, ByVal prefixed As Boolean) As String
  ' Table-backed operations read names straight from _versionTable; SelectQuery reads from
  ' SelectResult; every other operation derives names from the Columns entries.
  Select Case CurrentOperation
   Case AttachmentAction.Attachments, AttachmentAction.Versions, AttachmentAction.Lists, AttachmentAction.Webs, AttachmentAction.Expression, AttachmentAction.Folders
    Return _versionTable.Columns(index).ColumnName

   Case AttachmentAction.SelectQuery
    Return SelectResult.Columns(index).ColumnName

   Case Else
    ' The prefixed form is the attribute name looked up on result nodes in CellValue, which is why
    ' CellValue passes True.
    If prefixed Then
     Return StringLookup.GetText(-1842987684) & Columns.ElementAt(index).InternalName()
    End If
    If _context.GetSettings().DecodeNames() Then
     ' XmlConvert.DecodeName turns escaped names back into readable ones; for example,
     ' "Due_x0020_Date" becomes "Due Date".
     Return XmlConvert.DecodeName(Columns.ElementAt(index).AttributeName())
    End If
    Return Columns.ElementAt(index).AttributeName()
  End Select
 End Function

 '''<summary>
 ''' Returns the type name of the field
 '''</summary>
 Public Function ColumnTypeName(ByVal index As Integer) As String
  Select Case CurrentOperation
   Case AttachmentAction.SelectQuery, AttachmentAction.Attachments, AttachmentAction.Versions, AttachmentAction.Lists, AttachmentAction.Webs, AttachmentAction.Expression, AttachmentAction.Folders
    ' Columns backed by a DataTable carry no SharePoint type name, so an empty string is returned
    ' for them.
    Return String.Empty

   Case Else
    Return Columns.ElementAt(index).TypeName()
  End Select
 End Function

 '''<summary>
 ''' Indicates the System DataType of the column specified by the column index parameter
 '''</summary>
 '''<param name="columnIndex">The column index as an <see cref="Integer" /></param>
 '''<returns> Type information of the column to use as an System <see cref="Type" /></returns>
 Public Function ColumnType(ByVal columnIndex As Integer) As Type
  Select Case CurrentOperation
   Case AttachmentAction.Attachments, AttachmentAction.Versions, AttachmentAction.Lists, AttachmentAction.Webs, AttachmentAction.Folders
    Return _versionTable.Columns(columnIndex).DataType
   Case AttachmentAction.Expression
    ' Expression columns may be typed as a generic delegate, such as Func(Of Integer). Returning
    ' the first generic argument (Integer here) reports the type that CellValue produces when it
    ' invokes the delegate.
    If _versionTable.Columns(columnIndex).DataType.IsGenericType Then
     Return _versionTable.Columns(columnIndex).DataType.GetGenericArguments()(0)
    End If
    Return _versionTable.Columns(columnIndex).DataType

   Case AttachmentAction.SelectQuery
    Return SelectResult.Columns(columnIndex).DataType

   Case Else
    ' For node-backed results, the type comes from the converter registered for the column's
    ' SharePoint type name.
    Return ConvertToType(Columns.ElementAt(columnIndex).TypeName())
  End Select
 End Function

 '''<summary>
 ''' Indicates the value for the column in the current row
 '''</summary>
 '''<param name="columnIndex">The column index as an <see cref="Integer" /></param>
 Public Function CellValue(ByVal columnIndex As Integer) As Object
  'Get the value of the column
  Select Case CurrentOperation
   Case AttachmentAction.Attachments, AttachmentAction.Versions, AttachmentAction.Lists, AttachmentAction.Webs, AttachmentAction.Folders
    Return _versionTable.Rows(StartIndex)(columnIndex)

   Case AttachmentAction.Expression
    ' if the column type is a delegate, evaluate it, otherwise
    ' return the stored value
    If _versionTable.Columns(columnIndex).DataType.BaseType.Equals(GetType([MulticastDelegate])) Then
     Try
      ' The delegate is invoked with no arguments on every read, so the value is computed afresh
      ' each time the cell is read.
      Return DirectCast(_versionTable.Rows(StartIndex)(columnIndex), [MulticastDelegate]).DynamicInvoke()
     Catch err As System.Reflection.TargetInvocationException
      ' if a method invoke threw an exception, let's not wrap it with
      ' reflection data, just throw the original exception up
      Throw err.InnerException
     End Try
    End If
    Return _versionTable.Rows(StartIndex)(columnIndex)

   ' One looked-up column name is special: its value is downloaded via DownloadContent, using the
   ' string in another looked-up column of the same row. Other columns are read from SelectResult
   ' by name rather than by index.
   Case AttachmentAction.VersionedItems
    Dim field_name As String = ColumnName(columnIndex, False)
    If field_name = StringLookup.GetText(-1842993983) Then
     Return DownloadContent(DirectCast(SelectResult.Rows(StartIndex)(StringLookup.GetText(-1842993939)), String), False)
    End If
    Return SelectResult.Rows(StartIndex)(field_name)

   Case AttachmentAction.SelectQuery
    Return SelectResult.Rows(StartIndex)(columnIndex)

   Case Else
    Dim field_name As String = ColumnName(columnIndex, True)
    ' Return the node value of the attribute
    Dim data_attribute As XmlAttribute = ResultNodes.Item(StartIndex).Attributes(field_name)

    If Not data_attribute Is Nothing Then
     ' Only with the WSS setting and for one looked-up field is the text post-processed. The
     ' pattern is built around the current _listId, escaped with Regex.Escape so characters such
     ' as braces in the id match literally. Case is ignored, and every match is removed.
     If _context.GetSettings().UseWSS() AndAlso field_name = StringLookup.GetText(-1842987695) Then
      Return Regex.Replace(CStr(ReadAttributeValue(columnIndex, data_attribute.Value)), StringLookup.GetText(-1842987715) & Regex.Escape(_listId) & StringLookup.GetText(-1842987723), String.Empty, RegexOptions.IgnoreCase)
     End If
     Return ReadAttributeValue(columnIndex, data_attribute.Value)
    End If
    Return ReadAttributeValue(columnIndex, Nothing)
  End Select
 End Function

 '''<summary>
 ''' Get the index of a particular field by name.
 '''</summary>
 Public Function ColumnIndex(ByVal name As String) As Integer
  ' DataColumnCollection returns Nothing for an unknown name, so reading Ordinal then throws
  ' NullReferenceException; the catch turns that into the same ColumnNameUndefined error the
  ' node-backed branch raises.
  Try
   Select Case CurrentOperation
    Case AttachmentAction.Attachments, AttachmentAction.Versions, AttachmentAction.Lists, AttachmentAction.Webs, AttachmentAction.Expression, AttachmentAction.Folders
     Return _versionTable.Columns(name).Ordinal
    Case AttachmentAction.SelectQuery
     Return SelectResult.Columns(name).Ordinal
    Case Else
     For fieldIndex As Integer = 0 To Columns.Count - 1
      ' Names are compared in the same form ColumnName returns, either decoded or raw depending on
      ' the DecodeNames setting, so a name obtained from ColumnName maps back to its index.
      If _context.GetSettings().DecodeNames() Then
       If XmlConvert.DecodeName(Columns(fieldIndex).AttributeName()) = name Then
        Return fieldIndex
       End If
      Else
       If Columns(fieldIndex).AttributeName() = name Then
        Return fieldIndex
       End If
      End If
     Next
     Throw SharepointConnectorException.ColumnNameUndefined(name)
   End Select
  Catch ex As System.NullReferenceException
   Throw SharepointConnectorException.ColumnNameUndefined(name)
  End Try
 End Function

 '''<summary>
 ''' Returns the overridden record count
 '''</summary>
 '''<returns> The visible record count as an <see cref="Integer" /></returns>
 Public Function VisibleRowCount() As Integer
  ' A positive _changeCount takes precedence, as does an unknown row count of -1. Example:
  ' _changeCount 3 with _rowCount 10 gives 3, while _changeCount 0 with _rowCount 10 gives 10.
  If _changeCount > 0 Or _rowCount = -1 Then
   Return _changeCount
  Else
   Return _rowCount
  End If
 End Function

 Public Function LastInsertedId() As Integer
  Return _lastInsertedId
 End Function

#End Region

 ''' <summary>
 ''' Converts a node attribute's text using the SharePoint type name of the column at that index.
 ''' </summary>
 Private Function ReadAttributeValue(ByVal index As Integer, ByVal value As String) As Object
  Return ReadValue(Columns.ElementAt(index).TypeName(), value)
 End Function

 Private Function ConvertToType(ByVal typeName As String) As Type
  Return SharePointTypeConverter.GetConverter(typeName).GetConversionType()
 End Function

 ''' <summary>
 ''' Turns a caller-supplied value into a FieldEntry tied to a schema row. Parameters are unwrapped
 ''' first. Function tokens are routed to CreateExpressionValue. When normalize is set, plain
 ''' strings have their apostrophes escaped; an unwrapped parameter value skips that escaping.
 ''' </summary>
 Private Function CreatePendingValue(ByVal row As DataRow, ByVal value As Object, ByVal fieldName As String, ByVal normalize As Boolean) As FieldEntry
  Dim typeName As String
  Dim converter As SharePointTypeConverter
  Dim actualValue As Object
  If TypeOf value Is SharePointParameter Then
   actualValue = DirectCast(value, SharePointParameter).Value
  Else
   If TypeOf value Is CommandRequest Then
    If DirectCast(value, CommandRequest).TokenKind() = SqlTokenKind.EXPRESSION_FUNCTION OrElse DirectCast(value, CommandRequest).TokenKind() = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION Then
     Return CreateExpressionValue(row, DirectCast(value, CommandRequest), fieldName)
    End If
   End If
   If normalize AndAlso TypeOf value Is String Then
    actualValue = Helper.EscapeApostrophes(DirectCast(value, String))
   Else
    actualValue = value
   End If
  End If
  typeName = CStr(row(StringLookup.GetText(-1842991397)))
  converter = SharePointTypeConverter.GetConverter(typeName)
  ' A value of Nothing cannot be converted, so it fails here with the field's type and the row's
  ' looked-up name in the message rather than failing later.
  If actualValue Is Nothing Then
   Throw SharepointConnectorException.ConversionFailed(String.Format(StringLookup.GetText(-1842987730), typeName, CStr(row(StringLookup.GetText(-1842992217))), fieldName))
  End If
  If converter.CanConvertFromSystemType(actualValue.GetType()) Then
   ' The entry records the row's position in _versionTable, which ToCamlField later uses to find
   ' the row again; a row not in that table gives position -1.
   Return New FieldEntry(converter.ConvertFromSystemType(actualValue), _versionTable.Rows.IndexOf(row), fieldName)
  End If
  Throw SharepointConnectorException.ConversionFailed(String.Format(StringLookup.GetText(-1842987571), actualValue.GetType().Name, typeName, CStr(row(StringLookup.GetText(-1842992217))), fieldName))
 End Function

 ''' <summary>
 ''' Same unwrapping and converter check as CreatePendingValue but without a schema row; index
 ''' appears only in the error message.
 ''' </summary>
 Private Function ConvertValue(ByVal index As Integer, ByVal typeName As String, ByVal value As Object) As Object
  Dim converter As SharePointTypeConverter
  Dim actualValue As Object
  If TypeOf value Is SharePointParameter Then
   actualValue = DirectCast(value, SharePointParameter).Value
  Else
   actualValue = value
  End If
  converter = SharePointTypeConverter.GetConverter(typeName)
  If converter.CanConvertFromSystemType(actualValue.GetType()) Then
   Return converter.ConvertFromSystemType(actualValue)
  End If
  Throw SharepointConnectorException.ConversionFailed(String.Format(StringLookup.GetText(-1842990473), actualValue.GetType().Name, typeName, index.ToString()))
 End Function

 Private Function CreateExpressionValue(ByVal row As DataRow, ByVal request As CommandRequest, ByVal fieldName As String) As FieldEntry
  Dim typeName As String = CStr(row(StringLookup.GetText(-1842991397)))
  Dim converter As SharePointTypeConverter = SharePointTypeConverter.GetConverter(typeName)
  ' Lets a converter turn a database function name into a value for its type; the FieldEntry is
  ' built the same way as in CreatePendingValue.
  If converter.CanConvertFromDbFunction(request.FunctionName()) Then
   Return New FieldEntry(converter.ConvertFromDbFunction(request.FunctionName()), _versionTable.Rows.IndexOf(row), fieldName)
  End If
  Throw SharepointConnectorException.ConversionFailed(String.Format(StringLookup.GetText(-1842990549), typeName, CStr(row(StringLookup.GetText(-1842992217))), fieldName))
 End Function

 Private Function ReadValue(ByVal typeName As String, ByVal value As String) As Object
  Return ConvertForSharePoint(_context, typeName, value)
 End Function

 Private Shared Function ConvertForSharePoint(ByVal connection As SharePointConnection2, ByVal typeName As String, ByVal value As String) As Object
  ' A missing value becomes DBNull before any converter runs, so converters never see Nothing
  ' through this path.
  If value Is Nothing Then
   Return DBNull.Value
  End If
  Dim converter As SharePointTypeConverter = SharePointTypeConverter.GetConverter(typeName)
  Return converter.ConvertFromSharePointInContext(value, connection)
 End Function

 Private Function ToCamlField(ByVal entry As FieldEntry) As SharePointCAMLField
  ' DBNull produces an empty CAML field with the flag set, without consulting the row or a
  ' converter.
  If IsDBNull(entry.Value()) Then
   Return New SharePointCAMLField(String.Empty, True)
  End If
  ' The row is found again by the index stored when the entry was created, and its type name
  ' selects the converter.
  Dim row As DataRow = _versionTable.Rows(entry.RowIndex())
  Dim typeName As String = CStr(row(StringLookup.GetText(-1842991397)))
  Return SharePointTypeConverter.GetConverter(typeName).ConvertToSharePoint(row, entry.Value(), entry.FieldName(), _context.GetSettings().ConversionSettings())
 End Function

 ''' <summary>
 ''' Strings hash in lower case, so "Tasks" and "tasks" yield the same cache key. Nothing hashes to
 ''' 0, which leaves a XOR-combined key unchanged.
 ''' </summary>
 Private Shared Function HashValue(ByVal value As Object) As Integer
  If value Is Nothing Then
   Return 0
  End If
  If TypeOf value Is String Then
   Return DirectCast(value, String).ToLower().GetHashCode()
  End If
  Return value.GetHashCode()
 End Function

 Public Function GetFieldSchema() As DataTable
  Dim fieldRow As DataRow
  ' Operations backed by the version table get no schema at all; SelectQuery, Expression and
  ' node-backed operations do.
  If CurrentOperation = AttachmentAction.Attachments Or CurrentOperation = AttachmentAction.Versions Or CurrentOperation = AttachmentAction.Lists Or CurrentOperation = AttachmentAction.Webs Or CurrentOperation = AttachmentAction.Folders Then
   Return Nothing
  End If
  Dim schema As New DataTable(StringLookup.GetText(-1842990376))
  schema.Columns.Add(StringLookup.GetText(-1842990390), GetType(String))
  schema.Columns.Add(StringLookup.GetText(-1842990411), GetType(Integer))
  schema.Columns.Add(StringLookup.GetText(-1842995541), GetType(Integer))
  schema.Columns.Add(StringLookup.GetText(-1842990431), GetType(Integer))
  schema.Columns.Add(StringLookup.GetText(-1842990450), GetType(Integer))
  schema.Columns.Add(StringLookup.GetText(-1842990213), GetType(Boolean))
  schema.Columns.Add(StringLookup.GetText(-1842990232), GetType(Boolean))
  schema.Columns.Add(StringLookup.GetText(-1842990244), GetType(String))
  schema.Columns.Add(StringLookup.GetText(-1842990262), GetType(String))
  schema.Columns.Add(StringLookup.GetText(-1842990287), GetType(String))
  schema.Columns.Add(StringLookup.GetText(-1842990308), GetType(String))
  schema.Columns.Add(StringLookup.GetText(-1842995348), GetType(Type))
  schema.Columns.Add(StringLookup.GetText(-1842990328), GetType(Boolean))
  schema.Columns.Add(StringLookup.GetText(-1842990086), GetType(Integer))
  schema.Columns.Add(StringLookup.GetText(-1842990105), GetType(Boolean))
  schema.Columns.Add(StringLookup.GetText(-1842990121), GetType(Boolean))
  schema.Columns.Add(StringLookup.GetText(-1842990144), GetType(Boolean))
  schema.Columns.Add(StringLookup.GetText(-1842990157), GetType(Boolean))
  schema.Columns.Add(StringLookup.GetText(-1842990183), GetType(Boolean))
  schema.Columns.Add(StringLookup.GetText(-1842990198), GetType(Boolean))
  schema.Columns.Add(StringLookup.GetText(-1842995217), GetType(Boolean))
  schema.Columns.Add(StringLookup.GetText(-1842990981), GetType(Boolean))

  ' One schema row is produced per entry in Columns, with its ordinal and its reported type taken
  ' from ColumnType.
  For i As Integer = 0 To Columns.Count - 1
   Dim entry As AttachmentEntry = Columns.ElementAt(i)
   Dim fieldType As Type = ColumnType(i)
   Dim schemaRow As DataRow = schema.NewRow()
   If _context.GetSettings().DecodeNames() Then
    schemaRow(StringLookup.GetText(-1842990390)) = XmlConvert.DecodeName(entry.AttributeName())
   Else
    schemaRow(StringLookup.GetText(-1842990390)) = entry.AttributeName()
   End If
   schemaRow(StringLookup.GetText(-1842990411)) = i
   schemaRow(StringLookup.GetText(-1842995348)) = fieldType
   schemaRow(StringLookup.GetText(-1842990086)) = CInt(SharePointTypeConverter.GetConverter(entry.TypeName()).GetSharePointDbType())
   schemaRow(StringLookup.GetText(-1842995217)) = False
   schemaRow(StringLookup.GetText(-1842990183)) = False
   schemaRow(StringLookup.GetText(-1842990213)) = False
   schemaRow(StringLookup.GetText(-1842990287)) = _context.GetSettings().SiteName()
   schemaRow(StringLookup.GetText(-1842990244)) = Nothing
   schemaRow(StringLookup.GetText(-1842990308)) = ListTitle
   schemaRow(StringLookup.GetText(-1842990262)) = entry.InternalName()
   ' Size and flag details are copied from the first row whose looked-up name equals the column's
   ' internal name. If no row matches, those cells stay DBNull.
   For Each fieldRow In _versionTable.Rows
    If entry.InternalName() = CStr(fieldRow(StringLookup.GetText(-1842992217))) Then
     If Not IsDBNull(fieldRow(StringLookup.GetText(-1842990998))) Then
      schemaRow(StringLookup.GetText(-1842995541)) = CInt(fieldRow(StringLookup.GetText(-1842990998)))
     End If
     ' Integer columns get 10 and Double columns get 15; other types leave this cell DBNull.
     If fieldType.Equals(GetType(Integer)) Then
      schemaRow(StringLookup.GetText(-1842990431)) = 10
     ElseIf fieldType.Equals(GetType(Double)) Then
      schemaRow(StringLookup.GetText(-1842990431)) = 15
     End If
     If Not IsDBNull(fieldRow(StringLookup.GetText(-1842991014))) Then
      schemaRow(StringLookup.GetText(-1842990450)) = CInt(fieldRow(StringLookup.GetText(-1842991014)))
     End If
     If Not IsDBNull(fieldRow(StringLookup.GetText(-1842994511))) Then
      ' This flag is stored negated relative to the source column.
      schemaRow(StringLookup.GetText(-1842990328)) = Not CBool(fieldRow(StringLookup.GetText(-1842994511)))
     End If
     If Not IsDBNull(fieldRow(StringLookup.GetText(-1842994522))) Then
      schemaRow(StringLookup.GetText(-1842990981)) = CBool(fieldRow(StringLookup.GetText(-1842994522)))
     End If
     If Not IsDBNull(fieldRow(StringLookup.GetText(-1842994649))) Then
      schemaRow(StringLookup.GetText(-1842990232)) = CBool(fieldRow(StringLookup.GetText(-1842994649)))
     End If
     If Not IsDBNull(fieldRow(StringLookup.GetText(-1842994649))) Then
      schemaRow(StringLookup.GetText(-1842990157)) = CBool(fieldRow(StringLookup.GetText(-1842994649)))
     End If
     Exit For
    End If
   Next
   schema.Rows.Add(schemaRow)
  Next
  Return schema
 End Function

 ''' <summary>
 ''' Resolves listId from ListCache when a cached entry is still within the cache timeout; otherwise
 ''' it asks the lists service and caches the result. The key combines the server, site and list
 ''' name hashes with fixed terms, so one list name maps to the same entry within a site.
 ''' </summary>
 Private Sub LoadListId(ByVal listName As String, ByRef listId As String)
  Dim cachedList As ListCache
  Dim key As Integer = HashValue(_context.GetSettings().ServerName()) Xor HashValue(_context.GetSettings().SiteName()) Xor HashValue(listName) Xor HashValue(Nothing) Xor HashValue(False) Xor HashValue(Nothing) Xor 762349902
  cachedList = Nothing
  If ListCache.Resolve(key, cachedList, _context.GetSettings().CacheTimeout()) Then
   ' Touch is called on each cache hit.
   cachedList.Touch()
   listId = cachedList.ListId()
   _listId = listId
   Return
  End If
  Dim listNode As XmlNode = _context.GetListsClient().GetList(listName)
  ' If the service returns no node, or the node lacks the attribute, listId keeps whatever value
  ' the caller passed in.
  If listNode IsNot Nothing AndAlso listNode.Attributes(StringLookup.GetText(-1842994947)) IsNot Nothing Then
   listId = listNode.Attributes(StringLookup.GetText(-1842994947)).Value
   _listId = listId
  End If
  ' The value is cached even when the lookup found nothing, so later calls within the timeout
  ' reuse it without calling the service.
  ListCache.Store(key, Nothing, Nothing, listId, Guid.Empty)
 End Sub
End Class
