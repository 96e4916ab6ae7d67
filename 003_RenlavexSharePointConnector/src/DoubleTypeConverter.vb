Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion
Imports System.Globalization

''' <summary>
''' Maps list number fields to Double in both directions, with fixed-culture text so values do not
''' depend on the machine's regional settings.
''' </summary>
Friend NotInheritable Class DoubleTypeConverter
    Inherits SharePointTypeConverter

    ''' <summary>
    ''' Keep this list in step with ConvertFromSystemType. Types such as Decimal and Boolean return
    ''' False here and would also throw there.
    ''' </summary>
    Public Overrides Function CanConvertFromSystemType(type As Type) As Boolean
        Select Case System.Type.GetTypeCode(type)
            Case TypeCode.DBNull, _
                 TypeCode.SByte, _
                 TypeCode.Byte, _
                 TypeCode.Int16, _
                 TypeCode.UInt16, _
                 TypeCode.Int32, _
                 TypeCode.UInt32, _
                 TypeCode.Int64, _
                 TypeCode.UInt64, _
                 TypeCode.Single, _
                 TypeCode.Double, _
                 TypeCode.String
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Overrides Function ConvertFromSystemType(source As Object) As Object
        If TypeOf source Is Double Then
            Return source
        Else
            If TypeOf source Is String Then
                If Not String.IsNullOrEmpty(DirectCast(source, String)) Then
                    Dim num As Double
                    ' NumberStyles.Float takes a sign, a decimal point and an exponent but no
                    ' thousands separator, so "1e3" parses to 1000 while grouped digits fail.
                    If Double.TryParse(DirectCast(source, String), NumberStyles.Float, CultureInfo.GetCultureInfo(StringLookup.ve(-1842983793)).NumberFormat, num) Then
                        Return num
                    End If

                    'Throw an exception that the string is not convertable to a double
                    Throw SharepointConnectorException.ConversionFailed(StringLookup.ve(-1842983805))
                Else
                    ' An empty string is treated as no value, not as zero.
                    Return System.DBNull.Value
                End If
            Else
                If IsDBNull(source) Then
                    Return source
                End If

                Select Case System.Type.GetTypeCode(source.GetType())
                    Case TypeCode.SByte, _
                         TypeCode.Byte, _
                         TypeCode.Int16, _
                         TypeCode.UInt16, _
                         TypeCode.Int32, _
                         TypeCode.UInt32, _
                         TypeCode.Int64, _
                         TypeCode.UInt64, _
                         TypeCode.Single
                        ' Int64 and UInt64 values above 2^53 may round to the nearest
                        ' representable double.
                        Return Convert.ChangeType(source, TypeCode.Double)
                    Case Else
                        'Throw an exception that source cant be converted to a double.
                        Throw SharepointConnectorException.ConversionFailed(String.Format(StringLookup.ve(-1842983608), source.GetType().Name))
                End Select
            End If
        End If
    End Function

    Public Overrides Function ConvertFromSharePoint(source As String) As Object
        ' Empty server text therefore comes back as DBNull.
        Return ConvertFromSystemType(source)
    End Function

    ''' <summary>
    ''' Converts a double value for SharePoint. When requested, the value is validated against the min, max, precision and percentage settings of the given row.
    ''' </summary>
    ''' <param name="row">The data row to take the min, max, precision and percentage settings for validation from.</param>
    ''' <param name="value">The value to convert. Must be a Double.</param>
    ''' <param name="columnName">The name of the column the data is coming from (for error reporting).</param>
    ''' <param name="validateValue">True to validate the value before converting it.</param>
    ''' <returns>A SharePointCAMLField containing the formatted double.</returns>
    Public Overrides Function ConvertToSharePoint(row As DataRow, value As Object, columnName As String, validateValue As Boolean) As SharePointCAMLField
        Dim numval As Double
        Dim max As Double
        Dim min As Double
        If validateValue Then
            ' The value must be a boxed Double; a boxed Integer would fail this cast.
            numval = DirectCast(value, Double) 'we have a property value here which is already convertable
            'min max validation
            If Not IsDBNull(row(StringLookup.ve(-1842990837))) Then
                'use min validation
                min = CDbl(row(StringLookup.ve(-1842990837)))
            End If
            If Not IsDBNull(row(StringLookup.ve(-1842990595))) Then
                'use max validation
                max = CDbl(row(StringLookup.ve(-1842990595)))
            End If

            'Also consider Percentage, in that case, min and max has to be multipied by 100
            If Not IsDBNull(row(StringLookup.ve(-1842990601))) Then
                If CBool(row(StringLookup.ve(-1842990601))) Then
                    'it is a percentage field. Multiply numval, min and max by 100
                    numval = numval * 100
                    min = min * 100
                    max = max * 100
                End If
            End If

            If Not IsDBNull(row(StringLookup.ve(-1842990837))) Then
                ' Bounds are inclusive, so a value equal to min or max passes.
                If numval < min Then
                    Throw SharepointConnectorException.InvalidValue(String.Format(StringLookup.ve(-1842983665), CStr(row(StringLookup.ve(-1842992217))), columnName, min))
                End If
            End If
            If Not IsDBNull(row(StringLookup.ve(-1842990595))) Then
                If numval > max Then
                    Throw SharepointConnectorException.InvalidValue(String.Format(StringLookup.ve(-1842983473), CStr(row(StringLookup.ve(-1842992217))), columnName, max))
                End If
            End If
            'precision validation
            If Not IsDBNull(row(StringLookup.ve(-1842991014))) Then
                ' Checked on the scaled value. With 2 decimal places, 12.34 passes and 12.345 is
                ' rejected because its rounded text differs. Math.Round accepts only 0 to 15
                ' places.
                If Math.Round(numval, CInt(row(StringLookup.ve(-1842991014)))).ToString() <> numval.ToString() Then
                    Throw SharepointConnectorException.InvalidValue(String.Format(StringLookup.ve(-1842983537), CStr(row(StringLookup.ve(-1842992217))), columnName, CInt(row(StringLookup.ve(-1842991014)))))
                End If
            End If
        End If

        ' The text is built from the unscaled value, so percentage scaling affects validation
        ' only. It uses the same culture as parsing, so it reads back through
        ' ConvertFromSharePoint.
        Return New SharePointCAMLField(DirectCast(value, Double).ToString(CultureInfo.GetCultureInfo(StringLookup.ve(-1842983793)).NumberFormat), True)
    End Function

    Public Overrides Function GetConversionType() As Type
        Return GetType(Double)
    End Function

    Public Overrides Sub SetDSInfo(dtFields As DataTable)
        ' Adds one schema row per name with identical settings; only the name columns differ.
        Dim fieldnames As String() = {StringLookup.ve(-1842996044), StringLookup.ve(-1842986441)}

        For x As Integer = 0 To fieldnames.Length - 1

            Dim rFields As DataRow = dtFields.NewRow()

            rFields(StringLookup.ve(-1842995505)) = fieldnames(x)
            rFields(StringLookup.ve(-1842995524)) = SharePointDbType.Number_Double
            rFields(StringLookup.ve(-1842995541)) = 0
            rFields(StringLookup.ve(-1842995558)) = fieldnames(x)
            rFields(StringLookup.ve(-1842995577)) = Nothing
            rFields(StringLookup.ve(-1842995348)) = StringLookup.ve(-1842986460)
            rFields(StringLookup.ve(-1842995363)) = False
            rFields(StringLookup.ve(-1842995385)) = True
            rFields(StringLookup.ve(-1842995407)) = False
            rFields(StringLookup.ve(-1842995425)) = True
            rFields(StringLookup.ve(-1842995445)) = True
            rFields(StringLookup.ve(-1842995217)) = False
            rFields(StringLookup.ve(-1842995230)) = True
            rFields(StringLookup.ve(-1842995251)) = True
            rFields(StringLookup.ve(-1842995266)) = False
            rFields(StringLookup.ve(-1842995293)) = False
            rFields(StringLookup.ve(-1842995310)) = 0
            rFields(StringLookup.ve(-1842996097)) = 0
            rFields(StringLookup.ve(-1842996120)) = DBNull.Value
            rFields(StringLookup.ve(-1842996144)) = False
            rFields(StringLookup.ve(-1842996165)) = Nothing
            rFields(StringLookup.ve(-1842996185)) = Nothing
            rFields(StringLookup.ve(-1842996205)) = Nothing

            dtFields.Rows.Add(rFields)

        Next
    End Sub

    Public Overrides Function GetSharePointDbType() As SharePointDbType
        Return SharePointDbType.Number_Double
    End Function
End Class
