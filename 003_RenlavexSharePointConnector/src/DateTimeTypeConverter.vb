' Converts SharePoint date-time text, DateTime objects, date strings and the TODAY() and NOW()
' functions into CAML fields. ConvertFromDbFunction turns a function name into a DateFunction
' member. ConvertToSharePoint later recognises that member by its type and emits the current-time
' token instead of a literal date. Strings from callers and from SharePoint go through the same
' exact-format parse in ConvertFromSystemType. SetDSInfo registers the DateTime schema under three
' type names.
Imports Renlavex.SharePointConnector.Data
Imports Renlavex.SharePointConnector.Data.TypeConversion
Imports System.Globalization

Friend NotInheritable Class DateTimeTypeConverter
    Inherits SharePointTypeConverter

    ''' <summary>
    ''' Marker values for the two supported functions; ConvertToSharePoint branches on them before
    ''' it treats its value as a DateTime.
    ''' </summary>
    Friend Enum DateFunction
        Today
        Now
    End Enum

#Region "Public interface"

    ''' <summary>
    ''' The match ignores case but not spacing: "now()" is accepted, while "NOW ()" is not.
    ''' </summary>
    Public Overrides Function CanConvertFromDbFunction(ByVal value As String) As Boolean
        Dim functionClass As String = value.ToUpper()

        If functionClass = "TODAY()" OrElse functionClass = "NOW()" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Any name other than the two recognised ones is handed to the base implementation.
    ''' </summary>
    Public Overrides Function ConvertFromDbFunction(ByVal value As String) As Object
        Dim functionClass As String = value.ToUpper()
        If functionClass = "TODAY()" Then
            Return DateFunction.Today
        End If
        If functionClass = "NOW()" Then
            Return DateFunction.Now
        End If
        Return MyBase.ConvertFromDbFunction(value)
    End Function

    ''' <summary>
    ''' DBNull, DateTime and String are accepted, the three inputs ConvertFromSystemType handles
    ''' without reaching its final throw.
    ''' </summary>
    Public Overrides Function CanConvertFromSystemType(ByVal sourceType As System.Type) As Boolean
        Select Case Type.GetTypeCode(sourceType)
            Case TypeCode.DBNull
                Return True
        End Select

        Select Case Type.GetTypeCode(sourceType)
            Case TypeCode.DateTime
                Return True
            Case TypeCode.String
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' DBNull and DateTime pass through, and an empty string becomes DBNull. Any other string must
    ''' match one of the six formats exactly under the invariant culture: two day-first date forms
    ''' with "." or "/" separators, and ISO-style timestamps with zero to three fraction digits and
    ''' a trailing Z. Any other shape throws rather than falling back to a culture-dependent parse.
    ''' </summary>
    Public Overrides Function ConvertFromSystemType(ByVal value As Object) As Object

        Dim formats As String()
        If IsDBNull(value) Then Return value
        If TypeOf value Is DateTime Then Return value
        If TypeOf value Is String Then
            If Not String.IsNullOrEmpty(DirectCast(value, String)) Then
                Dim stringValue As String = DirectCast(value, String)
                formats = New String(5) {}
                formats(0) = "dd.MM.yyyy"
                formats(1) = "dd/MM/yyyy"
                formats(2) = "yyyy-MM-ddTHH:mm:ssZ"
                formats(3) = "yyyy-MM-ddTHH:mm:ss.FZ"
                formats(4) = "yyyy-MM-ddTHH:mm:ss.FFZ"
                formats(5) = "yyyy-MM-ddTHH:mm:ss.FFFZ"
                Dim dt As DateTime
                If Not DateTime.TryParseExact(stringValue, formats, CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then Throw SharepointConnectorException.Create("Unrecognized DateTime string format.")
                ' The trailing Z of the four timestamp formats marks UTC.
                If stringValue.EndsWith("Z") Then dt = DateTime.SpecifyKind(dt, DateTimeKind.Utc)
                Return dt
            Else
                Return DBNull.Value
            End If
        End If
        Throw SharepointConnectorException.Create(String.Format("Unrecognized DateTime type ('{0}').", value.[GetType]().Name))
    End Function

    ''' <summary>
    ''' SharePoint text takes the same path as caller strings, so it must use one of the six
    ''' formats; empty text becomes DBNull.
    ''' </summary>
    Public Overrides Function ConvertFromSharePoint(ByVal value As String) As Object
        Return ConvertFromSystemType(value)
    End Function

    Public Overrides Function ConvertToSharePoint(ByVal sourceRow As DataRow, ByVal value As Object, ByVal spTargetField As String, ByVal strictMode As Boolean) As SharePointCAMLField
        ' Both function markers emit the same current-time token and differ only in the overload
        ' used: Now uses the five-argument overload and Today the four-argument one.
        If TypeOf value Is DateFunction Then
            Select Case DirectCast(value, DateFunction)

                Case DateFunction.Now
                    Return New SharePointCAMLField("(BuiltIn.Forms.CurrentTime)", "datetime", False, "datetime", False)

                Case DateFunction.Today
                    Return New SharePointCAMLField("(BuiltIn.Forms.CurrentTime)", "datetime", False, False)

            End Select
        End If

        ' Only "due_date" uses the five-argument overload. Both branches drop the time of day. The
        ' invariant culture keeps "/" as the separator, the form ConvertFromSystemType reads, and
        ' DirectCast throws for DBNull.
        If spTargetField = "due_date" Then
            Return New SharePointCAMLField(DirectCast(value, DateTime).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), "datetime", False, "datetime", True)
        Else
            Return New SharePointCAMLField(DirectCast(value, DateTime).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), True)
        End If
    End Function

    Public Overrides Function GetConversionType() As System.Type
        Return GetType(DateTime)
    End Function

    Public Overrides Sub SetDSInfo(ByVal info As System.Data.DataTable)
        ' Adds one row per alias, three in all, each with the DateTime schema. Unlike the Boolean
        ' rows, these rows are marked not nullable.
        For Each column As String In {"datetime", "date", "time"}
            Dim row As DataRow = info.NewRow()
            row(DataColumns.ColumnName) = column
            row(DataColumns.DataType) = SharePointDbType.DateTime
            row(DataColumns.ColumnOrder) = 0
            row(DataColumns.SharePointColumnName) = column
            row(DataColumns.SharePointOutputColumnName) = Nothing
            row(DataColumns.SharePointDataType) = "System.DateTime"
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
        Next
    End Sub

    Public Overrides Function GetSharePointDbType() As SharePointDbType
        Return SharePointDbType.DateTime
    End Function

#End Region
End Class
