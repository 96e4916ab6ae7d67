''' <summary>
''' Wraps a key and a sequence of object arrays as an IGrouping, so hand-built groups can stand in
''' for LINQ groupings. The sequence is stored as given, not copied. Each enumeration, typed or
''' untyped, runs over it again, so a lazy query is re-evaluated every pass.
''' </summary>
Friend NotInheritable Class RowGrouping(Of TKey)
    Implements IGrouping(Of TKey, Object())

    Private ReadOnly groupKey As TKey
    Private ReadOnly groupRows As IEnumerable(Of Object())

    Public Sub New(ByVal keyValue As TKey, ByVal items As IEnumerable(Of Object()))
        groupKey = keyValue
        groupRows = items
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of Object()) Implements IEnumerable(Of Object()).GetEnumerator
        Return groupRows.GetEnumerator()
    End Function

    Private Function GetUntypedEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Public ReadOnly Property Key As TKey Implements IGrouping(Of TKey, Object()).Key
        Get
            Return groupKey
        End Get
    End Property
End Class
