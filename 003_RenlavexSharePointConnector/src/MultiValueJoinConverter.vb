Imports Renlavex.SharePointConnector.Data.TypeConversion

''' <summary>
''' Read-only converter. Only SplitMultiValue is implemented.
''' </summary>
Friend NotInheritable Class MultiValueJoinConverter
    Inherits LookupFieldConverter

    ''' <summary>
    ''' Returns False for every source type, which matches the write-side members below that all
    ''' throw NotSupportedException.
    ''' </summary>
    Public Overrides Function CanConvertFromSystemType(ByVal sourceType As System.Type) As Boolean
        Return False
    End Function

    Public Overrides Function ConvertFromSystemType(ByVal value As Object) As Object
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' Reading a single value is not supported, so this converter only yields data through
    ''' SplitMultiValue.
    ''' </summary>
    Public Overrides Function ConvertFromSharePoint(ByVal value As String) As Object
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' Null or empty input gives DBNull.Value instead of an array. Otherwise the result is a String
    ''' array in which each element keeps its "id;#text" pair intact rather than being split into
    ''' separate id and text parts.
    ''' </summary>
    Friend Overrides Function SplitMultiValue(ByVal value As String, ByVal connection As SharePointConnection2) As Object
        If Not String.IsNullOrEmpty(value) Then
            Dim split As String() = System.Text.RegularExpressions.Regex.Split(value, ";#")
            Dim output As New List(Of String)()
            ' Rejoins each pair, so "1;#Alpha;#2;#Beta" becomes {"1;#Alpha", "2;#Beta"}. An odd
            ' part count makes String.Join throw ArgumentOutOfRangeException.
            For i As Integer = 0 To split.Length - 1 Step 2
                output.Add(String.Join(";#", split, i, 2))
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

    ''' <summary>
    ''' Reports a String array, the type that SplitMultiValue returns for non-empty input.
    ''' </summary>
    Public Overrides Function GetConversionType() As System.Type
        Return GetType(String())
    End Function
End Class
