''' <summary>
''' Shared single instance that marks a null value; ToString returns Nothing instead of the type
''' name.
''' </summary>
Friend NotInheritable Class NullSentinel

    Public Shared ReadOnly Instance As New NullSentinel()

    Public Overrides Function ToString() As String
        Return Nothing
    End Function
End Class
