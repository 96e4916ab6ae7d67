Imports System.IO
Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion
Imports System.Data.Common

Friend NotInheritable Class ByteArrayTypeConverter
    Inherits SharePointTypeConverter

    ''' <summary>
    ''' Accepts byte arrays, any Stream subtype (checked with IsAssignableFrom, so a MemoryStream or
    ''' FileStream passes), and any type whose TypeCode is String. These are the same three cases
    ''' ConvertFromSystemType handles. A Nothing argument fails at the Equals call.
    ''' </summary>
    Public Overrides Function CanConvertFromSystemType(fromSystemType As System.Type) As Boolean
        If fromSystemType.Equals(GetType(Byte())) Then
            Return True
        ElseIf GetType(Stream).IsAssignableFrom(fromSystemType) Then
            Return True
        ElseIf Type.GetTypeCode(fromSystemType) = TypeCode.[String] Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Byte arrays and streams are returned as the same object, without copying or reading them.
    ''' Only strings are transformed. Each accepted kind is rejected when it carries nothing usable,
    ''' and any other runtime type ends in a conversion exception naming that type.
    ''' </summary>
    Public Overrides Function ConvertFromSystemType(input As Object) As Object
        If TypeOf input Is Byte() Then
            If DirectCast(input, Byte()).Length = 0 Then
                Throw SharepointConnectorException.CreateConversionException("The byte array must not be empty.")
            Else
                Return input
            End If
        ElseIf TypeOf input Is Stream Then
            ' Only readability is checked. Length and position are not, so an empty but readable
            ' stream passes, and it is handed on at whatever position the caller left it.
            If Not (DirectCast(input, Stream).CanRead) Then
                Throw SharepointConnectorException.CreateConversionException("The stream cannot be read.")
            Else
                Return input
            End If
        ElseIf TypeOf input Is [String] Then
            If [String].IsNullOrEmpty(DirectCast(input, String)) Then
                Throw SharepointConnectorException.CreateConversionException("The string must not be empty.")
            Else
                ' A string becomes its UTF-8 bytes. For example, "Aé" gives three bytes: 0x41,
                ' 0xC3 and 0xA9.
                Return System.Text.Encoding.UTF8.GetBytes(DirectCast(input, String))
            End If
        Else
            Throw SharepointConnectorException.CreateConversionException(String.Format("A value of type {0} cannot be converted to binary data.", input.[GetType]().Name))
        End If
    End Function

    ''' <summary>
    ''' Reading SharePoint text and writing CAML fields are not implemented for binary data. Callers
    ''' reach only the system-type direction and the schema metadata.
    ''' </summary>
    Public Overrides Function ConvertFromSharePoint(input As String) As Object
        Throw New NotSupportedException
    End Function

    Public Overrides Function ConvertToSharePoint(row As System.Data.DataRow, input As Object, fieldName As String, strictMode As Boolean _
        ) As SharePointCAMLField
        Throw New NotSupportedException
    End Function

    Public Overrides Function GetConversionType() As Type
        Return GetType(Byte())
    End Function

    ''' <summary>
    ''' Appends one row describing the Binary type to the supplied schema table. The table must
    ''' already have every DbMetaDataColumnNames column used here, or the indexer assignments throw.
    ''' Each call adds another row, so calling it twice duplicates the entry.
    ''' </summary>
    Public Overrides Sub SetDSInfo(SchemaTable As DataTable)
        Dim row As DataRow = SchemaTable.NewRow()
        row(DbMetaDataColumnNames.TypeName) = "Binary"
        row(DbMetaDataColumnNames.ProviderDbType) = SharePointDbType.Binary
        ' A column size of -1 goes together with IsLong True and IsFixedLength False below, so no
        ' fixed maximum length is advertised.
        row(DbMetaDataColumnNames.ColumnSize) = -1
        row(DbMetaDataColumnNames.CreateFormat) = "Binary"
        row(DbMetaDataColumnNames.CreateParameters) = Nothing
        row(DbMetaDataColumnNames.DataType) = "System.Byte[]"
        row(DbMetaDataColumnNames.IsAutoIncrementable) = False
        row(DbMetaDataColumnNames.IsBestMatch) = True
        row(DbMetaDataColumnNames.IsCaseSensitive) = False
        row(DbMetaDataColumnNames.IsFixedLength) = False
        row(DbMetaDataColumnNames.IsFixedPrecisionScale) = False
        row(DbMetaDataColumnNames.IsLong) = True
        row(DbMetaDataColumnNames.IsNullable) = True
        row(DbMetaDataColumnNames.IsSearchable) = False
        row(DbMetaDataColumnNames.IsSearchableWithLike) = False
        row(DbMetaDataColumnNames.IsUnsigned) = DBNull.Value
        row(DbMetaDataColumnNames.MaximumScale) = DBNull.Value
        row(DbMetaDataColumnNames.MinimumScale) = DBNull.Value
        row(DbMetaDataColumnNames.IsConcurrencyType) = DBNull.Value
        row(DbMetaDataColumnNames.IsLiteralSupported) = False
        row(DbMetaDataColumnNames.LiteralPrefix) = "0x"
        row(DbMetaDataColumnNames.LiteralSuffix) = DBNull.Value
        row(DbMetaDataColumnNames.NativeDataType) = DBNull.Value
        SchemaTable.Rows.Add(row)
    End Sub

    Public Overrides Function GetSharePointDbType() As SharePointDbType
        Return SharePointDbType.Binary
    End Function
End Class
