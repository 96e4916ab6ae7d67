''' <summary>
''' A small keyed cache of built objects (parsed connection strings, compiled predicates). It holds
''' at most maxCount entries; adding past that drops the oldest entry. Callers lock it themselves.
''' </summary>
Friend NotInheritable Class CompiledPredicateCache(Of TKey, TValue)

    Private ReadOnly _maxCount As Integer
    Private ReadOnly _items As Dictionary(Of TKey, TValue)
    Private ReadOnly _order As New Queue(Of TKey)

    Public Sub New(ByVal initialCapacity As Integer, ByVal maxCount As Integer)
        _items = New Dictionary(Of TKey, TValue)(initialCapacity)
        _maxCount = maxCount
    End Sub

    ''' <summary>
    ''' Returns the cached value, or the type's default (Nothing) when the key is not held.
    ''' </summary>
    Public Function GetItem(ByVal key As TKey) As TValue
        Dim value As TValue = Nothing
        _items.TryGetValue(key, value)
        Return value
    End Function

    Public Sub SetItem(ByVal key As TKey, ByVal value As TValue)
        If Not _items.ContainsKey(key) Then
            If _items.Count >= _maxCount AndAlso _order.Count > 0 Then _items.Remove(_order.Dequeue())
            _order.Enqueue(key)
        End If
        _items(key) = value
    End Sub

End Class
