' Reads SharePoint multi-value text into a String array and refuses every other conversion.
' CanConvertFromSystemType returns False and the plain conversion methods throw
' NotSupportedException, which leaves ConvertFromSharePointInContext as the only working path.
Imports Renlavex.SharePointConnector.Data.TypeConversion

Friend NotInheritable Class MultiValueFirstConverter
    Inherits StringTypeConverter

    Public Overrides Function CanConvertFromSystemType(ByVal sourceType As System.Type) As Boolean
        Return False
    End Function

    Public Overrides Function ConvertFromSystemType(ByVal value As Object) As Object
        Throw New NotSupportedException()
    End Function

    Public Overrides Function ConvertFromSharePoint(ByVal value As String) As Object
        Throw New NotSupportedException()
    End Function

    Friend Overrides Function ConvertFromSharePointInContext(ByVal value As String, ByVal connection As SharePointConnection2) As Object
        ' Null or empty text returns DBNull without splitting.
        If Not String.IsNullOrEmpty(value) Then
            Dim split As String() = System.Text.RegularExpressions.Regex.Split(value, ";#")
            Dim output As New List(Of String)()
            ' Keeps only the pieces at odd positions: "1;#Alpha;#2;#Beta" splits into four pieces
            ' and yields {"Alpha", "Beta"}.
            For i As Integer = 0 To split.Length - 1 Step 2
                output.Add(split(i + 1))
            Next
            If output.Count > 0 Then
                Return output.ToArray()
            Else
                Return DBNull.Value
            End If
        End If

        Return DBNull.Value
    End Function

    Public Overrides Function ConvertToSharePoint(ByVal sourceRow As DataRow, ByVal value As Object, ByVal spTargetField As String, ByVal strictMode As Boolean) As SharePointCAMLField
        Throw New NotSupportedException()
    End Function

    Public Overrides Function GetConversionType() As System.Type
        ' Reports String() as the result type, matching the array that
        ' ConvertFromSharePointInContext returns.
        Return GetType(String())
    End Function
End Class
