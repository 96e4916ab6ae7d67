' Converts between SharePoint boolean field text, .NET values and CAML fields.
' CanConvertFromSystemType admits exactly the types that ConvertFromSystemType has a branch for.
' ConvertFromSharePoint reads "1" or "yes" as true, and ConvertToSharePoint writes "1" or "0"
' back. SetDSInfo registers the same Boolean schema under several type names.
Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion

Friend NotInheritable Class BooleanTypeConverter
    Inherits SharePointTypeConverter

    ''' <summary>
    ''' DBNull, Boolean, Int32 and String are the four type codes that ConvertFromSystemType
    ''' handles; any other type would reach its final throw.
    ''' </summary>
    Public Overrides Function CanConvertFromSystemType(ByVal sourceType As System.Type) As Boolean
        Select Case Type.GetTypeCode(sourceType)
            Case TypeCode.DBNull, TypeCode.Boolean, TypeCode.Int32, TypeCode.String
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' DBNull and Boolean pass through unchanged. Strings are lowercased first, so "YES" and "Yes"
    ''' map to True and "0" maps to False, while anything else, such as "true", throws. An Int32
    ''' must be exactly 1 or 0, so 2 throws.
    ''' </summary>
    Public Overrides Function ConvertFromSystemType(ByVal value As Object) As Object
        If IsDBNull(value) Then Return value
        If TypeOf (value) Is Boolean Then Return value

        If TypeOf value Is String Then
            Dim svalue As String = DirectCast(value, String).ToLower()
            If svalue = "yes" OrElse svalue = "1" Then
                Return True
            End If
            If svalue = "no" OrElse svalue = "0" Then
                Return False
            End If
            Throw SharepointConnectorException.Create("Unrecognized boolean value.")
        End If

        If TypeOf value Is Int32 Then
            If DirectCast(value, Int32) = 1 Then
                Return True
            End If
            If DirectCast(value, Int32) = 0 Then
                Return False
            End If
            Throw SharepointConnectorException.Create("Unrecognized boolean value. Should be 1 or 0.")
        End If


        Throw SharepointConnectorException.Create(String.Format("Unrecognized boolean type ('{0}').", value.[GetType]().Name))
    End Function

    ''' <summary>
    ''' Any text other than "1" or a case-insensitive "yes" gives False, so "0", "no" and "" all
    ''' read as False rather than throwing.
    ''' </summary>
    Public Overrides Function ConvertFromSharePoint(ByVal value As String) As Object
        'Boolean values come from sharepoint "0" or "1", irrespective of localization (note that true/false values do not work from sharepoint when filtering with fields as strings).
        Return (value = "1" OrElse value.ToLower() = "yes")
    End Function

    Public Overrides Function ConvertToSharePoint(ByVal sourceRow As DataRow, ByVal value As Object, ByVal spTargetField As String, ByVal strictMode As Boolean) As SharePointCAMLField
        ' The value must already be a Boolean, as ConvertFromSystemType yields for strings and
        ' Int32 input; DirectCast throws for anything else. True is sent as "1" and False as "0".
        Return New SharePointCAMLField(CStr(IIf(DirectCast(value, Boolean), "1", "0")), True)
    End Function

    Public Overrides Function GetConversionType() As System.Type
        Return GetType([Boolean])
    End Function

    Public Overrides Sub SetDSInfo(ByVal info As System.Data.DataTable)
        ' Adds one schema row per alias, five in all. The rows are identical apart from their
        ' names and are all typed SharePointDbType.Boolean, so each alias carries the same Boolean
        ' schema.
        For Each column As String In {"yesno", "yes/no", "boolean", "bool", "bit"}
            Dim row As DataRow = info.NewRow()
            row(DataColumns.ColumnName) = column
            row(DataColumns.DataType) = SharePointDbType.Boolean
            row(DataColumns.ColumnOrder) = 0
            row(DataColumns.SharePointColumnName) = column
            row(DataColumns.SharePointOutputColumnName) = Nothing
            row(DataColumns.SharePointDataType) = "System.Boolean"
            row(DataColumns.IsNullable) = True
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
        Next
    End Sub

    Public Overrides Function GetSharePointDbType() As SharePointDbType
        Return SharePointDbType.Boolean
    End Function
End Class
