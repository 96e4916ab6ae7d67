Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion

''' <summary>
''' Read-only converter for generic values. Every write-side member throws NotSupportedException.
''' </summary>
Friend NotInheritable Class ObjectTypeConverter
    Inherits SharePointTypeConverter

    ''' <summary>
    ''' Unlike the multi-value converter, which answers False, this throws even for the capability
    ''' check, so no source type can be probed here.
    ''' </summary>
    Public Overrides Function CanConvertFromSystemType(ByVal sourceType As System.Type) As Boolean
        Throw New NotSupportedException()
    End Function

    Public Overrides Function ConvertFromSystemType(ByVal value As Object) As Object
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' Input has the form "code;#value". For example, "21;#3.5" sends "3.5" to the float converter
    ''' and returns whatever that converter produces, so the result type changes with the code.
    ''' </summary>
    Public Overrides Function ConvertFromSharePoint(ByVal value As String) As Object
        If Not String.IsNullOrEmpty(value) Then
            ' Splitting on ";#" turns "19;#42" into {"19", "42"}, which then goes to the int32
            ' converter. Input must have exactly two parts, so a value with no separator or with
            ' extra ";#" throws.
            Dim strArr As String() = System.Text.RegularExpressions.Regex.Split(value, ";#")
            If strArr.Length = 2 Then
                ' The code part picks the converter. 19 is int32, 20 is datetime, 21 is float and
                ' 22 is boolean. Any other code throws.
                Select Case strArr(0)
                    Case "22"
                        Return SharePointTypeConverter.GetConverter("boolean").ConvertFromSharePoint(strArr(1))
                    Case "21"
                        Return SharePointTypeConverter.GetConverter("float").ConvertFromSharePoint(strArr(1))
                    Case "20"
                        Return SharePointTypeConverter.GetConverter("datetime").ConvertFromSharePoint(strArr(1))
                    Case "19"
                        Return SharePointTypeConverter.GetConverter("int32").ConvertFromSharePoint(strArr(1))
                    Case Else
                        ' A well-formed pair whose code is not one of the four handled ones ends
                        ' here, as in "23;#x".
                        Throw SharepointConnectorException.Create("Invalid generic type value : '{0}'")
                End Select
            Else
                ' Reached when the split gives one part or more than two, as in "42" or
                ' "19;#4;#2".
                Throw SharepointConnectorException.Create("Invalid generic type value : '{0}'")
            End If
        End If
        ' Null or empty input gives DBNull instead of throwing.
        Return DBNull.Value
    End Function

    Public Overrides Function ConvertToSharePoint(ByVal sourceRow As DataRow, ByVal value As Object, ByVal spTargetField As String, ByVal strictMode As Boolean) As SharePointCAMLField
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' Declared as Object because the actual value comes from the boolean, float, datetime or int32
    ''' converter chosen by the code, or is DBNull for empty input.
    ''' </summary>
    Public Overrides Function GetConversionType() As Type
        Return GetType([Object])
    End Function

    ''' <summary>
    ''' Builds one schema row for a column named "variant". The flags mark it read-only, with no
    ''' insert, update or filter, which matches the write methods that throw, but still allow
    ''' sorting and grouping.
    ''' </summary>
    Public Overrides Sub SetDSInfo(ByVal info As System.Data.DataTable)
        Dim row As DataRow = info.NewRow()
        row(DataColumns.ColumnName) = "variant"
        ' Same value that GetSharePointDbType returns, so the schema row and the converter report
        ' the same type.
        row(DataColumns.DataType) = SharePointDbType.Object
        row(DataColumns.ColumnOrder) = 0
        row(DataColumns.SharePointColumnName) = "variant"
        row(DataColumns.SharePointOutputColumnName) = Nothing
        row(DataColumns.SharePointDataType) = "System.Object"
        row(DataColumns.IsNullable) = False
        row(DataColumns.CanInsert) = False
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
        ' Matches the DBNull.Value that ConvertFromSharePoint returns for null or empty input.
        row(DataColumns.DefaultValue) = DBNull.Value
        row(DataColumns.IsUnique) = False
        row(DataColumns.BaseSchemaName) = Nothing
        row(DataColumns.BaseTableName) = Nothing
        row(DataColumns.BaseColumnName) = Nothing

        ' NewRow only creates a detached row with the table's columns, and the row becomes part of
        ' info only once it is added here.
        info.Rows.Add(row)

    End Sub

    ''' <summary>
    ''' Kept in line with the DataType written by SetDSInfo.
    ''' </summary>
    Public Overrides Function GetSharePointDbType() As SharePointDbType
        Return SharePointDbType.Object
    End Function

End Class
