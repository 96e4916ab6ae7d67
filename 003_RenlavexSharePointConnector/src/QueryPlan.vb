Imports System.Globalization

''' <summary>
''' A SELECT split by CommandRequest.BuildPlan: one fetch step per list, and the clauses the engine
''' then applies in memory.
''' </summary>
Friend NotInheritable Class QueryPlan

    Public Steps As SqlNodeList

    ''' <summary>
    ''' Selects the fields one step looks up by key.
    ''' </summary>
    Public NotInheritable Class PlanFilterContext
        Public Plan As QueryPlan
        Public StepIndex As Integer

        Public Function IsStepField(ByVal field As ItemIdentity) As Boolean
            Dim keys As List(Of String) = Plan.Steps(StepIndex).KeyFields
            Return keys IsNot Nothing AndAlso keys.Contains(field.ResolveName())
        End Function
    End Class
End Class

''' <summary>
''' One step of a plan: the list it fetches, the columns it reads (each selected under its
''' ResolveName), and the join that merges its rows into the rows of the steps before it.
''' </summary>
Friend NotInheritable Class SqlClause

    ''' <summary>
    ''' The alias of the list, or else its lowercased name; fields name their list by it.
    ''' </summary>
    Public TableName As String
    ''' <summary>
    ''' The list (and view) as the statement wrote it.
    ''' </summary>
    Public Source As String
    Public JoinCondition As CommandRequest
    ''' <summary>
    ''' Key columns of the rows before this step whose ids could restrict the fetch. The ids are
    ''' not written into a step's SQL, so no step has any: JoinTables matches the rows.
    ''' </summary>
    Public KeyFields As List(Of String)
    Public Fields As New List(Of ItemIdentity)
    Public RowLimit As Integer

    ''' <summary>
    ''' The step's own statement. A step that reads no named column reads the list's visible ones.
    ''' </summary>
    Public Function BuildQuery() As String
        Dim columns As String = "*"
        If Fields.Count > 0 Then
            columns = String.Join(", ", Fields.Select(Function(field) New CommandRequest(SqlTokenKind.EXPRESSION_FIELD, field.Name).ToString() & " AS " & field.ResolveName()))
        End If
        Dim query As String = "SELECT " & columns & " FROM " & Source
        If RowLimit > 0 Then query &= " LIMIT " & RowLimit.ToString(CultureInfo.InvariantCulture)
        Return query
    End Function

    Public Function BuildQuery(ByVal fields As List(Of ItemIdentity), ByVal lookups As List(Of LabelledValues)) As String
        Return BuildQuery()
    End Function
End Class

''' <summary>
''' One field of a planned query: a list column a step fetches (Kind EXPRESSION_FIELD), or a
''' function the engine computes from other fields. Its values sit in the column named
''' ResolveName until the output columns are renamed to OutputName.
''' </summary>
Friend NotInheritable Class ItemIdentity

    Public Kind As SqlTokenKind
    ''' <summary>
    ''' The list of a column, as its step's TableName.
    ''' </summary>
    Public Table As String
    Public Name As String
    Public DisplayName As String
    ''' <summary>
    ''' The text of a function, which names its column and finds it again.
    ''' </summary>
    Public SourceText As String
    Public Source As CommandRequest
    ''' <summary>
    ''' A client function over an aggregate: it is computed with the groups, so only HAVING can
    ''' read it.
    ''' </summary>
    Public UsesAggregate As Boolean
    Public OutputName As String
    Public IsOutput As Boolean
    Public Column As String

    Public Function ResolveName() As String
        Return Column
    End Function

    ''' <summary>
    ''' A bare name matches a column by its internal or display name, and any field by its output
    ''' name, ignoring case.
    ''' </summary>
    Public Function MatchesName(ByVal fieldName As String) As Boolean
        If Kind = SqlTokenKind.EXPRESSION_FIELD AndAlso (SameText(fieldName, Name) OrElse SameText(fieldName, DisplayName)) Then Return True
        Return SameText(fieldName, OutputName)
    End Function

    Public Function MatchesIdentity(ByVal tableName As String, ByVal fieldName As String) As Boolean
        Return Kind = SqlTokenKind.EXPRESSION_FIELD AndAlso SameText(tableName, Table) AndAlso (SameText(fieldName, Name) OrElse SameText(fieldName, DisplayName))
    End Function

    Public Function HashWithSeedValue(ByVal seed As Integer) As Integer
        Return String.Join("|", CInt(Kind), Table, Name, SourceText, Column, OutputName).ToLowerInvariant().GetHashCode() Xor (seed * 397)
    End Function

    Friend Shared Function SameText(ByVal a As String, ByVal b As String) As Boolean
        Return a IsNot Nothing AndAlso b IsNot Nothing AndAlso String.Compare(a, b, True, CultureInfo.InvariantCulture) = 0
    End Function
End Class

''' <summary>
''' A list a statement reads: its name, the view (or content type) named after it, and its alias.
''' ContentTypeName receives the content type name the list lookup matched.
''' </summary>
Friend NotInheritable Class DocumentInfo
    Public Title As String
    Public ViewName As String
    Public AliasName As String
    Public ContentTypeName As String

    Public Sub New(ByVal title As String, ByVal viewName As String, ByVal aliasName As String)
        Me.Title = title
        Me.ViewName = viewName
        Me.AliasName = aliasName
    End Sub
End Class

''' <summary>
''' A field of a list a statement reads; AliasName is the list's alias when it has one.
''' </summary>
Friend NotInheritable Class EntityRef
    Public AliasName As String
    Public Table As String
    Public DisplayName As String
    Public InternalName As String
    Public Visible As Boolean

    Public Sub New(ByVal table As String, ByVal displayName As String, ByVal internalName As String, ByVal visible As Boolean)
        Me.New(Nothing, table, displayName, internalName, visible)
    End Sub

    Public Sub New(ByVal aliasName As String, ByVal table As String, ByVal displayName As String, ByVal internalName As String, ByVal visible As Boolean)
        Me.AliasName = aliasName
        Me.Table = table
        Me.DisplayName = displayName
        Me.InternalName = internalName
        Me.Visible = visible
    End Sub

    ''' <summary>
    ''' The name the plan's steps know the list by.
    ''' </summary>
    Public Function Qualifier() As String
        Return If(AliasName, Table)
    End Function
End Class

''' <summary>
''' Ids gathered from a key column.
''' </summary>
Friend NotInheritable Class LabelledValues
    Public Label As String
    Public Values As Integer()
End Class

''' <summary>
''' A compiled expression argument that reads the row's value at this index.
''' </summary>
Friend NotInheritable Class IntBox
    Public Value As Integer
End Class
