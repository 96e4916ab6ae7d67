''' <summary>
''' A clause list that also carries up to five command requests and a flag.
''' </summary>
Friend NotInheritable Class SqlNodeList
    Inherits List(Of SqlClause)

    Public PrimaryExpression As CommandRequest
    Public SecondaryExpression As CommandRequest
    Public TertiaryExpression As CommandRequest
    Public QuaternaryExpression As CommandRequest
    Public QuinaryExpression As CommandRequest
    Public IsFlagged As Boolean

End Class
