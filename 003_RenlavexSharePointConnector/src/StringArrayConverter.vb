' Converts between String arrays and SharePoint's ";#"-delimited multi-value text.
' ConvertFromSystemType normalises callers' values to String(). ConvertToSharePoint checks each
' entry against the row's Id list and writes it between ";#" markers, and ConvertFromSharePoint
' splits that form back into an array. SetDSInfo registers a single "text" schema row typed as
' Object.
Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion

Friend NotInheritable Class StringArrayConverter
    Inherits SharePointTypeConverter

    Public Overrides Function CanConvertFromSystemType(ByVal sourceType As System.Type) As Boolean
        Select Case Type.GetTypeCode(sourceType)
            Case TypeCode.DBNull
                Return True
        End Select

        ' Any enumerable type is accepted, which also covers String because it implements
        ' IEnumerable.
        If GetType(IEnumerable).IsAssignableFrom(sourceType) Then
            Return True
        End If

        Select Case Type.GetTypeCode(sourceType)
            Case TypeCode.String
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' A String() passes through unchanged, while DBNull and an empty string give DBNull.
    ''' </summary>
    Public Overrides Function ConvertFromSystemType(ByVal value As Object) As Object
        If IsDBNull(value) Then Return value
        If TypeOf (value) Is String() Then Return value

        If TypeOf value Is String Then

            If Not String.IsNullOrEmpty(DirectCast(value, String)) Then
                ' Splits on commas without trimming, so "a, b" gives {"a", " b"};
                ' ConvertToSharePoint trims each entry later.
                Return DirectCast(value, String).Split(New [Char]() {","c})
            Else
                Return DBNull.Value
            End If
        End If

        If TypeOf value Is IEnumerable Then
            Try
                ' Cast(Of String) only casts and does not convert, so a list of integers fails
                ' here. ToArray forces the lazy cast inside the Try, so the InvalidCastException
                ' is caught and rewrapped.
                Return DirectCast(value, System.Collections.IEnumerable).Cast(Of String)().ToArray()
            Catch ex As InvalidCastException
                Throw SharepointConnectorException.Create("System value cannot be converted to String().")
            End Try
        End If

        Throw SharepointConnectorException.Create(String.Format("Unrecognized system value type ('{0}').", value.[GetType]().Name))
    End Function

    ''' <summary>
    ''' Pieces that are empty or whitespace are dropped, but kept pieces are not trimmed: ";#A;#B;#"
    ''' splits into {"", "A", "B", ""} and yields {"A", "B"}. Text with no non-blank piece gives
    ''' DBNull.
    ''' </summary>
    Public Overrides Function ConvertFromSharePoint(ByVal value As String) As Object
        If Not String.IsNullOrEmpty(value) Then
            Dim split As String() = System.Text.RegularExpressions.Regex.Split(value, ";#")
            Dim output As New List(Of String)()
            For i As Integer = 0 To split.Length - 1
                If Not String.IsNullOrEmpty(split(i).Trim()) Then
                    output.Add(split(i))
                End If
            Next
            If output.Count > 0 Then
                Return output.ToArray()
            Else
                Return DBNull.Value
            End If
        End If
        Return DBNull.Value
    End Function

    Public Overrides Function ConvertToSharePoint(ByVal sourceRow As DataRow, ByVal value As Object, ByVal spTargetField As String, ByVal strictMode As Boolean) As SharePointCAMLField
        ' DBNull is sent as an empty field. Any other value must already be a String(), as
        ' ConvertFromSystemType produces, or DirectCast throws.
        If Not IsDBNull(value) Then

            Dim val As String() = DirectCast(value, String())
            ' The text opens with ";#" and each trimmed entry is followed by ";#", so {"A", " B"}
            ' becomes ";#A;#B;#" and an empty array becomes just ";#".
            Dim sharepointString As String = ";#"
            For i As Integer = 0 To val.Length - 1
                ' Each entry must be a whole item of the row's comma-separated list. It is
                ' regex-escaped so that its characters match literally, and the match ignores
                ' case. A failed match throws with the row's Name and the target field.
                If Not System.Text.RegularExpressions.Regex.IsMatch(CStr(sourceRow(GeneralColumns.Id)), "(^|,)" & System.Text.RegularExpressions.Regex.Escape(val(i).Trim()) & "(,|$)", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline) Then
                    Throw SharepointConnectorException.[New](CStr(sourceRow(GeneralColumns.Name)), "text", spTargetField)
                End If
                sharepointString += val(i).Trim()
                sharepointString += ";#"

            Next

            Return New SharePointCAMLField(sharepointString, True)
        End If

        Return New SharePointCAMLField(String.Empty, True)
    End Function

    Public Overrides Function GetConversionType() As System.Type
        Return GetType(String())
    End Function

    Public Overrides Sub SetDSInfo(ByVal info As System.Data.DataTable)
        ' Adds a single row describing the String array under the name "text", unlike the alias
        ' loops of the Boolean and DateTime converters.
        Dim row As DataRow = info.NewRow()
        row(DataColumns.ColumnName) = "text"
        row(DataColumns.DataType) = SharePointDbType.Object
        row(DataColumns.ColumnOrder) = 0
        row(DataColumns.SharePointColumnName) = "text"
        row(DataColumns.SharePointOutputColumnName) = Nothing
        row(DataColumns.SharePointDataType) = "System.String[]"
        row(DataColumns.IsNullable) = False
        row(DataColumns.CanInsert) = True
        row(DataColumns.CanUpdate) = False
        row(DataColumns.IsReadOnly) = True
        row(DataColumns.IsValueList) = True
        row(DataColumns.CanFilter) = False
        row(DataColumns.CanSort) = True
        row(DataColumns.CanGroup) = True
        row(DataColumns.IsHidden) = False
        row(DataColumns.IsUnsigned) = False
        row(DataColumns.Precision) = 0
        row(DataColumns.Scale) = 0
        row(DataColumns.DefaultValue) = DBNull.Value
        row(DataColumns.IsUnique) = False
        row(DataColumns.BaseSchemaName) = Nothing
        row(DataColumns.BaseTableName) = Nothing
        row(DataColumns.BaseColumnName) = Nothing

        info.Rows.Add(row)

    End Sub

    Public Overrides Function GetSharePointDbType() As SharePointDbType
        Return SharePointDbType.[Object]
    End Function
End Class
