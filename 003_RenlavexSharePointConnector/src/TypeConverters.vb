' Converts between row values and SharePoint CAML fields. The base converter normalises text such
' as "a.png, 42" before sending and adds one column description to a column-list table. The URL
' converter reads only: it downloads a file from an HTTP or HTTPS address through the connection's
' web client and returns the bytes, or DBNull when the value does not qualify or the download
' fails. Its other directions throw NotSupportedException.
Imports System.Text.RegularExpressions
Imports System.Net
Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion

Friend Class SharePointFieldConverter
    Inherits NullableTextConverter

    ''' <summary>
    ''' Null or empty text gives an empty field. Otherwise, text before the first comma is trimmed
    ''' and the text after it loses its leading spaces: " a.png,   42" splits into " a.png" and "
    ''' 42" and becomes "a.png, 42".
    ''' </summary>
    Public Overrides Function ConvertToSharePoint(ByVal sourceDataRow As System.Data.DataRow, ByVal sourceValue As Object, ByVal targetColumnName As String, ByVal throwExceptionOnBadFormat As Boolean) As Renlavex.SharePointConnector.Data.TypeConversion.SharePointCAMLField
        ' DirectCast means sourceValue must be a String or Nothing; any other type throws
        ' InvalidCastException.
        If String.IsNullOrEmpty(DirectCast(sourceValue, String)) Then
            Return New Renlavex.SharePointConnector.Data.TypeConversion.SharePointCAMLField(String.Empty, True)
        Else
            ' The pattern is unanchored, so the check passes when any part of the value matches;
            ' the error names the row's Name column.
            If throwExceptionOnBadFormat AndAlso Not Regex.IsMatch(DirectCast(sourceValue, String), "[a-z0-9-]+\.(png|jpg|bmp)\, [0-9]*", RegexOptions.IgnoreCase) Then
                Throw SharepointConnectorException.InvalidDataFormat(CStr(sourceDataRow("Name")), "ImageCreateDate", targetColumnName)
            End If


            Dim spl() As String = DirectCast(sourceValue, String).Split(","c)
            If spl.Length > 1 Then
                spl(1) = spl(1).TrimStart             'Strip leading spaces
                ' Only the second piece is stripped; later pieces are rejoined unchanged, so
                ' "a.png, 1,2" stays "a.png, 1,2".
                Return New Renlavex.SharePointConnector.Data.TypeConversion.SharePointCAMLField(spl(0).Trim & ", " & String.Join(",", spl, 1, spl.Length - 1), True)
            Else
                ' Without a comma the value is sent as-is, without trimming.
                Return New Renlavex.SharePointConnector.Data.TypeConversion.SharePointCAMLField(DirectCast(sourceValue, String), True)
            End If

        End If

    End Function

    ''' <summary>
    ''' Appends one row per name in strFldNames; the table must already define every column assigned
    ''' below, or the row indexer throws.
    ''' </summary>
    Public Overrides Sub SetDSInfo(ByVal dtColumnList As System.Data.DataTable)


        Dim strFldNames(0) As String
        strFldNames(0) = "ImageCreateDate"

        For iter As Integer = 0 To strFldNames.Length - 1

            Dim nDr As System.Data.DataRow = dtColumnList.NewRow()

            nDr("Name") = strFldNames(iter)
            nDr("SharepointType") = SharePointDbType.[Text]
            nDr("ReadOnly") = 0
            nDr("DefaultValue") = strFldNames(iter)

            ' IIf evaluates both branches; with the single name listed, the converter is always
            ' "DateNow".
            nDr("TypeConverter") = IIf(strFldNames(iter) = "ImageCreateDate", "DateNow", Nothing)
            nDr("TabName") = "ImageMeta"

            nDr("SelectBack") = False
            nDr("SelectInsert") = True
            nDr("SelectUpdate") = False
            nDr("GroupBy") = False

            nDr("DropDownBoundTable") = True
            nDr("DropDownBoundTableKey") = False
            nDr("DropDownBoundTableField") = True


            nDr("JunctionTableName") = True
            nDr("JunctionKeyName") = True
            nDr("JunctionFieldName") = False
            nDr("JunctionSearchListFieldName") = 0


            nDr("SortOrder") = 0


            nDr("byteValue") = DBNull.Value
            nDr("doesExist") = False
            nDr("IsOptional") = Nothing
            nDr("IsList") = Nothing
            nDr("CAMLSchemaAddOn") = Nothing

            dtColumnList.Rows.Add(nDr)


        Next

    End Sub


End Class

Friend NotInheritable Class UrlFieldConverter
    Inherits SharePointFieldConverter

    Public Overrides Function CanConvertFromSystemType(ByVal typeToConvert As System.Type) As Boolean
        Return False
    End Function

    Public Overrides Function ConvertFromSystemType(ByVal value As Object) As Object
        Throw New NotSupportedException()
    End Function

    Public Overrides Function ConvertFromSharePoint(sourceValue As String) As Object
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' Returns downloaded bytes for a qualifying URL, and DBNull otherwise.
    ''' </summary>
    Friend Overrides Function ConvertFromSharePointInContext(ByVal pValue As String, ByVal client As SharePointConnection2) As Object

        Dim ba As Object
        Dim target As Uri = Nothing
        Try

            If Regex.IsMatch(pValue, "[A-Za-z]:.*\.(png|jpg|bmp|txt|doc|gif)", RegexOptions.IgnoreCase) _
                AndAlso Uri.TryCreate(pValue, UriKind.Absolute, target) _
                AndAlso (target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps) Then
                ' The web client comes from the connection, so any credentials it carries apply to
                ' the download; it is disposed once the download ends.
                Using w As System.Net.WebClient = client.CreateWebClient
                    ba = w.DownloadData(target)
                End Using
            Else
                ba = DBNull.Value
            End If

        Catch ex As System.Net.WebException
            'Discard extraneous issues
            ba = DBNull.Value
        End Try

        Return ba

    End Function


    Public Overrides Function ConvertToSharePoint(ByVal sourceDataRow As System.Data.DataRow, ByVal sourceValue As Object, ByVal targetColumnName As String, ByVal throwExceptionOnBadFormat As Boolean) As Renlavex.SharePointConnector.Data.TypeConversion.SharePointCAMLField
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' Reports a byte array because that is what a successful download returns.
    ''' </summary>
    Public Overrides Function GetConversionType() As System.Type
        Return GetType(Byte())
    End Function


End Class
