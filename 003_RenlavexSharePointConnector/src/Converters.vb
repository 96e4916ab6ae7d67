Imports Renlavex.SharePointConnector.Data.TypeConversion
Imports Renlavex.SharePointConnector.Data

''' <summary>
''' These are SharePoint specific type converters. It will automatically be used by the interop layer when type converting fields retrieved from SharePoint.
''' </summary>
''' <remarks></remarks>
Friend Class TextConverter
    Inherits SharePointTypeConverter

    ''' <summary>
    ''' Only String and DBNull are accepted, matching what ConvertFromSystemType lets through.
    ''' </summary>
    Public Overrides Function CanConvertFromSystemType(ByVal t As System.Type) As Boolean
        Select Case True
            Case t.Equals(GetType(String))
                Return True
            Case t.Equals(GetType(DBNull))
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Strings and DBNull pass through unchanged; every other type raises a conversion exception
    ''' naming the type.
    ''' </summary>
    Public Overrides Function ConvertFromSystemType(ByVal val As Object) As Object
        Select Case True
            Case TypeOf (val) Is String
                Return val
            Case IsDBNull(val)
                Return val
            Case Else
                Throw SharepointConnectorException.ConversionException(String.Format("This type converter is not capable of converting type [{0}] into a sharepoint representation", val.GetType.Name))
        End Select
    End Function

    ''' <summary>
    ''' This is a string field. In the back end it is a string and in SharePoint it is simply returned as a string.
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ConvertFromSharePoint(ByVal s As String) As Object
        ' Returns the text exactly as received, including an empty string; NullableTextConverter
        ' overrides this to turn empty text into DBNull.
        Select Case True
            Case Else
                Return s
        End Select
    End Function

    ''' <summary>
    ''' Update the string field in SharePoint with the string value from SQL server.
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="val"></param>
    ''' <param name="columnName"></param>
    ''' <param name="strictMode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ConvertToSharePoint(ByVal row As System.Data.DataRow, ByVal val As Object, ByVal columnName As String, ByVal strictMode As Boolean) As SharePointCAMLField
        ' The length limit is enforced only in strict mode and only when the schema row gives a
        ' column size. With a size of 10, a 12-character value is rejected in strict mode and
        ' passes otherwise.
        If strictMode AndAlso Not (IsDBNull(row(FieldNameSchemaColumnSize))) AndAlso (DirectCast(val, String).Length > CInt(row(FieldNameSchemaColumnSize))) Then
            Throw SharepointConnectorException.Exception(String.Format("The value for the string field [{0}] is invalid. The column [{1}] in an sql based table will only permit a maximum length of [{2}].", CStr(row(FieldNameSchemaColumnName)), columnName, CInt(row(FieldNameSchemaColumnSize))))
        End If
        Return New SharePointCAMLField(DirectCast(val, String), True)
    End Function

    Public Overrides Function GetConversionType() As System.Type
        Return GetType(String)
    End Function

    ''' <summary>
    ''' This adds the rows of information needed to reconstruct the back end table in the Modter. It needs to be forward and reverse engineered back to SQL Server.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetDSInfo(ByVal ds As DataTable)
        ' Adds one Text metadata row for each of these eight fixed column names.
        For Each field In New String() {FieldNameTitle, FieldNameMetaDataName, FieldNameMetaDataBaseName, FieldNameMetaDataNameOrTitle, FieldNameMetaDataLinkTitleNoMenu, FieldNameMetaDataLinkTitle, FieldNameDocIcon, FieldNameItemChildCount}
            Dim dr As DataRow = ds.NewRow
            dr.Item(FieldNameMetaDataSqlColumn) = field
            dr.Item(FieldNameMetaDataSqlType) = SharePointDbType.Text
            dr.Item(FieldNameMetaDataSqlDataLength) = 0
            dr.Item(FieldNameMetaDataSharePointColumn) = field
            ' Only the Title column gets a display name; the others are left as Nothing.
            dr.Item(FieldNameMetadataSharePointDisplayName) = IIf(field = FieldNameTitle, FieldTitleDisplayName, Nothing)
            dr.Item(FieldNameMetaDataSharePointFieldType) = NVarCharPrimaryFieldType
            dr.Item(FieldNameMetaDataSharePointIsPrimarKey) = False
            dr.Item(FieldNameMetaDataSharePointStoredAsText) = True
            dr.Item(FieldNameMetaDataSharePointIsNullable) = False
            dr.Item(FieldNameMetaDataSharepointIsIndexed) = False
            dr.Item(FieldNameMetaDataSharepointUseDefault) = True
            dr.Item(FieldNameMetaDataSharepointIsInNewForm) = False
            dr.Item(FieldNameMetaDataSharepointIsInEditForm) = True
            dr.Item(FieldNameMetaDataSharepointHasLookupReference) = True
            dr.Item(FieldNameMetaDataSharePointIsDependentLookup) = True
            dr.Item(FieldNameMetaDataSharepointIsCalculated) = False
            dr.Item(FieldNameMetaDataSharepointKeyColumnType) = 0
            dr.Item(FieldNameMetaDataSharepointDataLength) = 0
            dr.Item(FieldNameMetaDataSharepointDefaultValue) = DBNull.Value
            dr.Item(FieldNameMetaDataSharepointIsReadOnly) = False
            dr.Item(FieldNameMetaDataSqlHasReferenceColumn) = Nothing
            dr.Item(FieldNameMetaDataSharePointChoices) = Nothing
            dr.Item(FieldNameMetaDataSharePointDisplayFormat) = Nothing
            ds.Rows.Add(dr)
        Next
    End Sub

    ''' <summary>
    ''' Matches the SqlType written into each SetDSInfo row.
    ''' </summary>
    Public Overrides Function GetSharePointDbType() As SharePointDbType
        Return SharePointDbType.Text
    End Function
End Class

''' <summary>
''' This is another variation on a string field used by Forms. Empty values from SharePoint are returned as DBNull.
''' </summary>
''' <remarks></remarks>
Friend Class NullableTextConverter
    Inherits TextConverter

    ''' <summary>
    ''' This is a string field not a date field.
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ConvertFromSharePoint(ByVal s As String) As Object
        ' Empty or Nothing text becomes DBNull; anything else is returned unchanged by the base
        ' converter.
        Select Case String.IsNullOrEmpty(s)
            Case True
                Return DBNull.Value
            Case Else
                Return MyBase.ConvertFromSharePoint(s)
        End Select
    End Function

    Public Overrides Sub SetDSInfo(ByVal ds As DataTable)
        ' Writes the same metadata as TextConverter, but for FieldNameFormName and
        ' FieldNameFieldName only.
        For Each field In New String() {FieldNameFormName, FieldNameFieldName}
            Dim dr As DataRow = ds.NewRow
            dr.Item(FieldNameMetaDataSqlColumn) = field
            dr.Item(FieldNameMetaDataSqlType) = SharePointDbType.Text
            dr.Item(FieldNameMetaDataSqlDataLength) = 0
            dr.Item(FieldNameMetaDataSharePointColumn) = field
            ' A display name is set only if one of these fields equals FieldNameTitle; otherwise
            ' it is Nothing.
            dr.Item(FieldNameMetadataSharePointDisplayName) = IIf(field = FieldNameTitle, FieldTitleDisplayName, Nothing)
            dr.Item(FieldNameMetaDataSharePointFieldType) = NVarCharPrimaryFieldType
            dr.Item(FieldNameMetaDataSharePointIsPrimarKey) = False
            dr.Item(FieldNameMetaDataSharePointStoredAsText) = True
            dr.Item(FieldNameMetaDataSharePointIsNullable) = False
            dr.Item(FieldNameMetaDataSharepointIsIndexed) = False
            dr.Item(FieldNameMetaDataSharepointUseDefault) = True
            dr.Item(FieldNameMetaDataSharepointIsInNewForm) = False
            dr.Item(FieldNameMetaDataSharepointIsInEditForm) = True
            dr.Item(FieldNameMetaDataSharepointHasLookupReference) = True
            dr.Item(FieldNameMetaDataSharePointIsDependentLookup) = True
            dr.Item(FieldNameMetaDataSharepointIsCalculated) = False
            dr.Item(FieldNameMetaDataSharepointKeyColumnType) = 0
            dr.Item(FieldNameMetaDataSharepointDataLength) = 0
            dr.Item(FieldNameMetaDataSharepointDefaultValue) = DBNull.Value
            dr.Item(FieldNameMetaDataSharepointIsReadOnly) = False
            dr.Item(FieldNameMetaDataSqlHasReferenceColumn) = Nothing
            dr.Item(FieldNameMetaDataSharePointChoices) = Nothing
            dr.Item(FieldNameMetaDataSharePointDisplayFormat) = Nothing
            ds.Rows.Add(dr)
        Next
    End Sub
End Class
