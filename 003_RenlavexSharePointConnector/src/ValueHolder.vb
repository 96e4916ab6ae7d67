''' <summary>
''' Pairs text with a list of values; ToString returns only the text, which may be Nothing.
''' </summary>
Friend NotInheritable Class ValueHolder

    Public Text As String

    Public Values As List(Of Object)

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
