''' <summary>
''' Stand-in for the connector's hidden-string table. The strings are not part of this source and
''' are not decoded here: every lookup fails with an error that names the id, so a path that needs a
''' hidden string stops at that point.
''' </summary>
Friend NotInheritable Class StringLookup

    Private Sub New()
    End Sub

    Public Shared Function ve(ByVal id As Integer) As String
        Throw New NotSupportedException(String.Format("Hidden string {0} is not available.", id))
    End Function

    Public Shared Function GetString(ByVal id As Integer) As String
        Return ve(id)
    End Function

    Public Shared Function GetText(ByVal id As Integer) As String
        Return ve(id)
    End Function

End Class
