' Converts single integer SharePoint fields to and from Int32. Values from .NET code are accepted
' as Int32, numeric strings, DBNull, or smaller integer types widened to Int32, and SharePoint
' text is parsed the same way. When writing, ConvertToSharePoint can check the value against
' limits in the caller's DataRow (IsPercentage, MinValue, MaxValue, Name) before building the CAML
' field. SetDSInfo appends schema rows for ID, Version and Title.
Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion

Friend Class IntTypeConverter
  Inherits SharePointTypeConverter

  Public Overrides Function CanConvertFromSystemType(ByVal fromType As System.Type) As Boolean
    Select Case System.Type.GetTypeCode(fromType)
      ' Only types whose whole range fits in Int32 are listed, so Int64, UInt32 and floating-point
      ' types are refused.
      Case TypeCode.Int32, TypeCode.String, TypeCode.DBNull, TypeCode.Int16, TypeCode.SByte, TypeCode.Byte, TypeCode.UInt16
        Return True
    End Select
    Return False
  End Function

  Public Overrides Function ConvertFromSystemType(ByVal value As Object) As Object
    If TypeOf value Is Int32 Then
      Return value
    ElseIf TypeOf value Is String Then
      Dim s As String = (DirectCast(value, String))

      If Not String.IsNullOrEmpty(s) Then
        Dim i As Int32

        ' Null or empty text maps to DBNull. Non-empty text that does not parse as an Int32, such
        ' as "12.5" or "3000000000", throws.
        If Not Int32.TryParse(s, i) Then
          Throw SharepointConnectorException.ConversionFailed("Cannot convert value to SharePointIntegerField")
        End If

        Return i
      End If

      Return DBNull.Value
    Else
      If IsDBNull(value) Then
        Return value
      End If

      Select Case System.Type.GetTypeCode(value.GetType)
        Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16
          ' Widening to Int32 cannot overflow for these four types, so for example a UInt16 of
          ' 65535 stays 65535.
          Return Convert.ChangeType(value, TypeCode.Int32)
        Case Else
          Throw SharepointConnectorException.ConversionFailed(String.Format("Cannot convert value of type {0} to a SharePointIntegerField", value.GetType.Name))
      End Select
    End If
  End Function

  Public Overrides Function ConvertFromSharePoint(ByVal value As String) As Object
    ' The same parsing rules as the string branch above apply: empty text gives DBNull, and
    ' unparseable text throws.
    If Not String.IsNullOrEmpty(value) Then
      Dim i As Int32

      If Int32.TryParse(value, i) Then
        Return i
      End If

      Throw SharepointConnectorException.ConversionFailed("Invalid SharePoint IntegerField value")
    Else
      Return DBNull.Value
    End If
  End Function

  Public Overrides Function ConvertToSharePoint(ByVal datarow As System.Data.DataRow, ByVal value As Object, ByVal sharepointFieldName As String, ByVal validateValue As Boolean) As SharePointCAMLField
    If validateValue Then
      Dim i As Int32 = DirectCast(value, Int32)
      ' For percentage fields the value is multiplied by 100 before the range checks, so 5 is
      ' compared as 500 against MinValue and MaxValue, but the unscaled value is what gets
      ' written. A DBNull limit skips that check. The row must contain IsPercentage, MinValue,
      ' MaxValue and Name columns.
      If Not IsDBNull(datarow("IsPercentage")) AndAlso CType(datarow("IsPercentage"), Boolean) Then
        i *= 100
      End If

      If Not IsDBNull(datarow("MinValue")) AndAlso i < CType(datarow("MinValue"), Int32) Then
        Throw SharepointConnectorException.InvalidValue(String.Format("Value entered in field ""{0}"" is less than the minimun allowed value ({2}) for SharePoint field ""{1}""", CStr(datarow("Name")), sharepointFieldName, CType(datarow("MinValue"), Int32)))
      End If

      If Not IsDBNull(datarow("MaxValue")) AndAlso i > CType(datarow("MaxValue"), Int32) Then
        Throw SharepointConnectorException.InvalidValue(String.Format("Value entered in field ""{0}"" is greater than the maximum allowed value ({2}) for SharePoint field ""{1}""", CStr(datarow("Name")), sharepointFieldName, CType(datarow("MaxValue"), Int32)))
      End If
    End If

    ' The four-argument constructor, with "ID" as an extra argument, is used only when both the
    ' SharePoint field name and the row's Name are "ID". Every other field uses the two-argument
    ' form.
    If sharepointFieldName = "ID" AndAlso DirectCast(datarow("Name"), String) = "ID" Then
      Return New SharePointCAMLField(CStr(value), "ID", False, True)
    Else
      Return New SharePointCAMLField(CStr(value), True)
    End If
  End Function

  Public Overrides Function GetConversionType() As System.Type
    Return GetType(Int32)
  End Function

  Public Overrides Sub SetDSInfo(ByVal table As System.Data.DataTable)
    Dim row As DataRow

    For Each name As String In New String() {"ID", "Version", "Title"}
      row = table.NewRow
      row("COL_NAME") = name
      row("TYPE_NAME") = SharePointDbType.Integer_Int32
      row("COL_SIZE") = 0
      row("COL_CAPTION") = name
      row("COL_PRECISION") = Nothing
      row("COL_TYPE") = StringLookup.ve(-1842986903)
      ' Version is the only column flagged as sparse. Otherwise the three rows differ only in
      ' their name and caption.
      row("COL_ISSPARSE") = (name = "Version")
      row("COL_ISREQUIRED") = True
      row("COL_ISFILTER") = False
      row("COL_ISREADONLY") = True
      row("COL_ISREQUIREDALWAYS") = True
      row("COL_ISMULTIVALUE") = False
      row("COL_ISPRIMARY") = True
      row("COL_ISCALCULATED") = True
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
    Next
  End Sub

  Public Overrides Function GetSharePointDbType() As SharePointDbType
    Return SharePointDbType.Integer_Int32
  End Function
End Class
