''' <summary>
''' Lookup fields read "&lt;id&gt;;#&lt;value&gt;" like user fields. A value read in a connection's
''' context goes through SplitMultiValue, which multi-value lookups override; a single lookup gives
''' its id.
''' </summary>
Friend Class LookupFieldConverter
    Inherits UserIdConverter

    Friend Overrides Function ConvertFromSharePointInContext(ByVal value As String, ByVal connection As SharePointConnection2) As Object
        Return SplitMultiValue(value, connection)
    End Function

    Friend Overridable Function SplitMultiValue(ByVal value As String, ByVal connection As SharePointConnection2) As Object
        Return ConvertFromSharePoint(value)
    End Function

End Class
