Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion

Friend NotInheritable Class GuidTypeConverter
  Inherits SharePointTypeConverter

  Public Overrides Function CanConvertFromSystemType(ByVal fromType As System.Type) As Boolean
    If fromType.Equals(GetType(Guid)) Then
      Return True
    End If

    If fromType.Equals(GetType(String)) Then
      Return True
    End If

    If fromType.Equals(GetType(DBNull)) Then
      Return True
    End If

    Return False
  End Function

  Public Overrides Function ConvertFromSystemType(ByVal value As Object) As Object
    If TypeOf value Is Guid Then
      Return value
    ElseIf TypeOf value Is String Then
      ' A null or empty string becomes DBNull, so blank input means no value. Non-empty text goes
      ' to the Guid constructor, whose own FormatException escapes for malformed text instead of a
      ' connector exception.
      If Not String.IsNullOrEmpty(CType(value, String)) Then
        Return New Guid(CType(value, String))
      Else
        Return DBNull.Value
      End If
    Else
      If IsDBNull(value) Then
        Return value
      Else
        Throw SharepointConnectorException.ConversionFailed(String.Format("Cannot convert value of type {0} to a SharePointGuidField", value.GetType().Name))
      End If
    End If
  End Function

  Public Overrides Function ConvertFromSharePoint(ByVal value As String) As Object
    ' SharePoint text takes the same path as a .NET string, so an empty field value gives DBNull.
    Return ConvertFromSystemType(value)
  End Function

  Public Overrides Function ConvertToSharePoint(ByVal datarow As System.Data.DataRow, ByVal value As Object, ByVal sharepointFieldName As String, ByVal validateValue As Boolean) As SharePointCAMLField
    ' Format "B" wraps the hyphenated digit groups in braces, for example
    ' {xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx}. The value must already be a boxed Guid.
    Return New SharePointCAMLField(DirectCast(value, Guid).ToString("B"), True)
  End Function

  Public Overrides Function GetConversionType() As System.Type
    Return GetType(Guid)
  End Function

  Public Overrides Sub SetDSInfo(ByVal table As System.Data.DataTable)
    Dim row As DataRow

    ' The table must already have every column named below, because NewRow and the row indexer
    ' reject unknown column names. The row is appended only after all of its columns are set.
    row = table.NewRow
    row("COL_NAME") = "UniqueId"
    row("TYPE_NAME") = SharePointDbType.Guid
    row("COL_SIZE") = 0
    row("COL_CAPTION") = "UniqueId"
    row("COL_PRECISION") = Nothing
    row("COL_TYPE") = StringLookup.ve(-1842986291)
    row("COL_ISSPARSE") = False
    row("COL_ISREQUIRED") = True
    row("COL_ISFILTER") = False
    row("COL_ISREADONLY") = True
    row("COL_ISREQUIREDALWAYS") = True
    row("COL_ISMULTIVALUE") = False
    row("COL_ISPRIMARY") = True
    row("COL_ISCALCULATED") = False
    row("COL_DISPLAYDEFAULTVALUE") = False
    row(StringLookup.ve(-1842995293)) = False
    row("COL_SCALE") = 0
    row("COL_NUMPRECISION") = 0
    row("COL_DEFAULTVALUE") = DBNull.Value
    row("COL_ISINDEXED") = False
    row("COL_CHOICES") = Nothing
    row("COL_ALIAS") = Nothing
    row("COL_DISPLAYNAME") = Nothing
    table.Rows.Add(row)
  End Sub

  Public Overrides Function GetSharePointDbType() As SharePointDbType
    Return SharePointDbType.Guid
  End Function
End Class
