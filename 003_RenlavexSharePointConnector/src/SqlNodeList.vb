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

    ''' <summary>
    ''' The WHERE node; its condition is in Left.
    ''' </summary>
    Public ReadOnly Property WhereClause As CommandRequest
        Get
            Return PrimaryExpression
        End Get
    End Property

    ''' <summary>
    ''' The expression rows are grouped by.
    ''' </summary>
    Public ReadOnly Property GroupByClause As CommandRequest
        Get
            Return SecondaryExpression
        End Get
    End Property

    ''' <summary>
    ''' The HAVING node; its condition is in Left.
    ''' </summary>
    Public ReadOnly Property HavingClause As CommandRequest
        Get
            Return TertiaryExpression
        End Get
    End Property

    ''' <summary>
    ''' The ORDER BY node; its items are in Left.
    ''' </summary>
    Public ReadOnly Property OrderByClause As CommandRequest
        Get
            Return QuaternaryExpression
        End Get
    End Property

    ''' <summary>
    ''' The LIMIT node; its count, or offset and count, is in Left.
    ''' </summary>
    Public ReadOnly Property LimitClause As CommandRequest
        Get
            Return QuinaryExpression
        End Get
    End Property

    Public ReadOnly Property NoLimit As Boolean
        Get
            Return IsFlagged
        End Get
    End Property

End Class
