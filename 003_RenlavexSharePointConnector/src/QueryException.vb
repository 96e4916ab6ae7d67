''' <summary>
''' An error in a query the engine evaluates in memory: a field it cannot find, a function it does
''' not know or called with the wrong arguments, tables that cannot be merged.
''' </summary>
<Serializable()> _
Friend NotInheritable Class QueryException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
