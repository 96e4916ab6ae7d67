' Converts multi-value integer fields between .NET Int32 arrays and SharePoint's ;#-delimited
' text. Values from .NET code may arrive as DBNull, an Int32 array, a comma-separated string or
' any enumerable of boxed Int32, and ConvertFromSystemType turns each into an Int32 array or
' DBNull. ConvertFromSharePoint parses the stored text, and ConvertToSharePoint builds the
' delimited text for a CAML field. SetDSInfo appends schema rows for the ID and Title columns,
' typed as Object.
Imports System.Text.RegularExpressions
Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion

Friend NotInheritable Class IntArrayTypeConverter
  Inherits SharePointTypeConverter

  Public Overrides Function CanConvertFromSystemType(ByVal fromType As System.Type) As Boolean
    Select Case System.Type.GetTypeCode(fromType)
      Case TypeCode.DBNull
        Return True
    End Select

    ' Any enumerable type is accepted here, including String, so this check already claims
    ' strings. ConvertFromSystemType still parses strings on their own path.
    If GetType(System.Collections.IEnumerable).IsAssignableFrom(fromType) Then
      Return True
    End If

    Select Case System.Type.GetTypeCode(fromType)
      Case TypeCode.String
        Return True
    End Select

    Return False
  End Function

  Public Overrides Function ConvertFromSystemType(ByVal value As Object) As Object
    If IsDBNull(value) Then
      Return value
    Else
      ' Int32 arrays pass through unchanged. The String test must come before the IEnumerable
      ' test, because a String is itself an enumerable of Char and would otherwise fail the Int32
      ' cast.
      If TypeOf value Is Integer() Then
        Return value
      ElseIf TypeOf value Is String Then
        Dim s As String
        Dim vals As String()
        Dim result As List(Of Int32)
        Dim conv As Int32

        s = CType(value, String)

        If Not String.IsNullOrEmpty(s) Then
          result = New List(Of Int32)
          ' Each comma-separated piece is trimmed and parsed, so "1, 2 ,3" gives {1, 2, 3}. An
          ' empty piece, such as the middle of "1,,2", fails TryParse and stops the whole
          ' conversion.
          vals = s.Split(","c)

          For Each item As String In vals
            conv = 0
            If Int32.TryParse(item.Trim, conv) Then
              result.Add(conv)
            Else
              Throw SharepointConnectorException.ConversionFailed("The specified value cannot be converted to a MultiChoiceList")
            End If
          Next

          Return result.ToArray
        End If

        Return DBNull.Value
      ElseIf TypeOf value Is System.Collections.IEnumerable Then
        Try
          ' Cast(Of Int32) only unboxes items that are already Int32, so a List(Of Long) fails.
          ' ToArray forces the lazy enumeration inside the Try, so the InvalidCastException is
          ' caught and rethrown as a connector exception.
          Return CType(value, System.Collections.IEnumerable).Cast(Of Int32)().ToArray
        Catch icex As InvalidCastException
          Throw SharepointConnectorException.ConversionFailed("One or more items in the enumerable could not be converted to an Integer")
        End Try
      Else
        Throw SharepointConnectorException.ConversionFailed(String.Format("Cannot convert value of type {0} to a SharePointMultiChoiceListField", value.GetType().Name))
      End If
    End If
  End Function

  Public Overrides Function ConvertFromSharePoint(ByVal value As String) As Object
    If Not String.IsNullOrEmpty(value) Then
      Dim vals As String()
      Dim result As List(Of Int32)
      Dim conv As Int32

      ' Regex.Split on ";#" gives alternating segments, and only the even-indexed ones are parsed.
      ' For example, "1;#A;#2;#B" splits into {1, A, 2, B} and returns {1, 2}. A non-numeric even
      ' segment throws.
      vals = Regex.Split(value, ";#")
      result = New List(Of Int32)

      For idx As Int32 = 0 To vals.Length - 1 Step 2
        If Int32.TryParse(vals(idx), conv) Then
          result.Add(conv)
        Else
          Throw SharepointConnectorException.ConversionFailed("Invalid SharePoint MultiChoiceListField value")
        End If
      Next

      If result.Count > 0 Then
        Return result.ToArray
      Else
        Return DBNull.Value
      End If
    End If

    Return DBNull.Value
  End Function

  Public Overrides Function ConvertToSharePoint(ByVal datarow As System.Data.DataRow, ByVal value As Object, ByVal sharepointFieldName As String, ByVal validateValue As Boolean) As SharePointCAMLField
    ' A DBNull value becomes empty CAML text. Any other value must already be an Int32 array, as
    ' produced by ConvertFromSystemType, or the CType cast fails.
    If Not IsDBNull(value) Then
      Dim ints As Int32() = CType(value, Int32())
      Dim result As String = String.Empty

      For idx As Int32 = 0 To ints.Length - 1
        result &= ints(idx)
        result &= ";#"

        If idx < ints.Length - 1 Then
          result &= ";#"
        End If
      Next

      Return New SharePointCAMLField(result, True)
    Else
      Return New SharePointCAMLField(String.Empty, True)
    End If
  End Function

  Public Overrides Function GetConversionType() As System.Type
    Return GetType(Int32())
  End Function

  Public Overrides Sub SetDSInfo(ByVal table As System.Data.DataTable)
    Dim row As DataRow

    ' One identical schema row is appended for each listed column name. Each row is marked
    ' primary, calculated and read-only, with Object as its type.
    For Each name As String In {"ID", "Title"}
      row = table.NewRow
      row("COL_NAME") = name
      row("TYPE_NAME") = SharePointDbType.Object
      row("COL_SIZE") = 0
      row("COL_CAPTION") = name
      row("COL_PRECISION") = Nothing
      row("COL_TYPE") = StringLookup.ve(-1842986603)
      row("COL_ISSPARSE") = False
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
    Return SharePointDbType.Object
  End Function
End Class
