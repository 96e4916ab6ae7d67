''' <summary>
''' Shared cache of list lookups, keyed by a hash of the server, site and list. An entry holds the
''' field table, the content type name the view name matched and the list id; it is stale once it
''' has not been touched for the timeout, in minutes.
''' </summary>
Friend NotInheritable Class ListCache

    Private Shared ReadOnly Entries As New Dictionary(Of Integer, ListCache)

    Private _table As DataTable
    Private _contentTypeName As String
    Private _listId As String
    Private _listGuid As Guid
    Private _touched As Date

    ''' <summary>
    ''' Finds a fresh entry for the key. A timeout of zero or less finds none.
    ''' </summary>
    Public Shared Function Resolve(ByVal key As Integer, ByRef entry As ListCache, ByVal timeout As Integer) As Boolean
        SyncLock Entries
            Dim found As ListCache = Nothing
            If Entries.TryGetValue(key, found) AndAlso Now.Subtract(found._touched).TotalMinutes < timeout Then
                entry = found
                Return True
            End If
        End SyncLock
        Return False
    End Function

    ''' <summary>
    ''' Stores an entry under the key, replacing any earlier one.
    ''' </summary>
    Public Shared Sub Store(ByVal key As Integer, ByVal table As DataTable, ByVal contentTypeName As String, ByVal listId As String, ByVal listGuid As Guid)
        Dim entry As New ListCache()
        entry._table = table
        entry._contentTypeName = contentTypeName
        entry._listId = listId
        entry._listGuid = listGuid
        entry._touched = Now
        SyncLock Entries
            Entries(key) = entry
        End SyncLock
    End Sub

    ''' <summary>
    ''' Drops every entry of the list, so its fields are read again.
    ''' </summary>
    Public Shared Sub Invalidate(ByVal listGuid As Guid)
        SyncLock Entries
            For Each key As Integer In Entries.Where(Function(pair) pair.Value._listGuid = listGuid).Select(Function(pair) pair.Key).ToList()
                Entries.Remove(key)
            Next
        End SyncLock
    End Sub

    Public Sub Touch()
        _touched = Now
    End Sub

    Public Function Table() As DataTable
        Return _table
    End Function

    Public Function ContentTypeName() As String
        Return _contentTypeName
    End Function

    Public Function ListId() As String
        Return _listId
    End Function
End Class
