''' <summary>
''' The steps of a plan, and the clauses the engine applies in memory after them.
''' </summary>
Friend NotInheritable Class SqlNodeList
    Inherits List(Of SqlClause)

    ''' <summary>
    ''' The WHERE node; its condition is in Left.
    ''' </summary>
    Public WhereClause As CommandRequest
    ''' <summary>
    ''' The expression rows are grouped by.
    ''' </summary>
    Public GroupByClause As CommandRequest
    ''' <summary>
    ''' The HAVING node; its condition is in Left.
    ''' </summary>
    Public HavingClause As CommandRequest
    ''' <summary>
    ''' The ORDER BY node; its items are in Left.
    ''' </summary>
    Public OrderByClause As CommandRequest
    ''' <summary>
    ''' The LIMIT node; its count, or offset and count, is in Left.
    ''' </summary>
    Public LimitClause As CommandRequest
    Public NoLimit As Boolean

End Class
