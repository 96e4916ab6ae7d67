Imports Renlavex.SharePointConnector.Data.TypeConversion
Imports System.Text.RegularExpressions

''' <summary>
''' Only reads SharePoint values through the connection-aware method. It reports no convertible
''' system types, and its other conversion members throw NotSupportedException.
''' </summary>
Friend Class StringTypeConverter
    Inherits UserIdConverter

    Public Overrides Function CanConvertFromSystemType(fromSystemType As System.Type) As Boolean
        Return False
    End Function

    Public Overrides Function ConvertFromSystemType(input As Object) As Object
        Throw New NotSupportedException
    End Function

    Public Overrides Function ConvertFromSharePoint(input As String) As Object
        Throw New NotSupportedException
    End Function

    Friend Overrides Function ConvertFromSharePointInContext(input As String, connection As SharePointConnection2) As Object
        If Not [String].IsNullOrEmpty(input) Then
            ' The value is split on each single space, and exactly two parts return the second
            ' one. For example, "12 abc" gives "abc", while "a  b" splits into three parts and
            ' goes to the UserIdConverter base conversion instead. Null or empty input yields
            ' DBNull.Value.
            Dim results As String() = Regex.Split(input, " ")
            If results.Length = 2 Then
                Return results(1)
            Else
                Return CStr(MyBase.ConvertFromSharePoint(input))
            End If
        Else
            Return DBNull.Value
        End If

    End Function

    Public Overrides Function ConvertToSharePoint(row As System.Data.DataRow, input As Object, fieldName As String, strictMode As Boolean _
       ) As SharePointCAMLField
        Throw New NotSupportedException()
    End Function

    Public Overrides Function GetConversionType() As Type
        Return GetType(String)
    End Function

End Class
