' Provides quote escaping for SQL literals and XML text, plus one-shot query helpers. Each helper
' opens its own SharePointConnection, starts its session with the calling assembly's full name,
' runs one SharePointCommand and disposes everything before returning. ExecuteDataTable fills a
' new DataTable through a SharePointDataAdapter, optionally copying parameters in first, while
' ExecuteScalar and ExecuteNonQuery return the command's own result.
Imports System.Data
Imports System.Text.RegularExpressions

Namespace Data
    Public NotInheritable Class Helper

        ''' <summary>
        ''' Escape all single quotes: ' with ''
        ''' </summary>
        Public Shared Function SqlEscape(ByVal value As String) As String

            ' Nothing and empty strings come back unchanged, so a Nothing input yields Nothing
            ' rather than an empty string.
            If String.IsNullOrEmpty(value) Then

                Return value

            End If

            ' Each single quote is doubled, so "O'Brien" becomes "O''Brien".
            Return Regex.Replace(value, "(['])", "''")

        End Function

        Friend Shared Function EscapeApostrophes(ByVal value As String) As String

            If String.IsNullOrEmpty(value) Then

                Return value

            End If

            ' Each single quote becomes the XML entity, so "It's" becomes "It&apos;s".
            Return Regex.Replace(value, "(['])", "&apos;")

        End Function

        Public Shared Function ExecuteDataTable(ByVal query As String, ByVal connectionString As String) As DataTable

            Using connection As New SharePointConnection(connectionString)

                ' GetCallingAssembly here names the assembly whose code called this helper, not
                ' the helper's own assembly.
                connection.InitializeSession(Reflection.Assembly.GetCallingAssembly.FullName)

                Using command As New SharePointCommand(query, connection)

                    Using da As New SharePointDataAdapter(command)

                        Dim dt As New DataTable

                        ' Returning from inside the Using blocks still disposes the adapter,
                        ' command and connection before the filled table reaches the caller.
                        da.Fill(dt)
                        Return dt

                    End Using
                End Using
            End Using
        End Function

        Public Shared Function ExecuteDataTable(ByVal query As String, ByVal connectionString As String,
            ByVal parameters As SharePointParameterCollection) As DataTable

            Using connection As New SharePointConnection(connectionString)

                connection.InitializeSession(Reflection.Assembly.GetCallingAssembly.FullName)

                Using command As New SharePointCommand(query, connection)

                    ' A Nothing collection makes this loop throw before the query runs.
                    For Each item In parameters

                        command.Parameters.Add(item)
                    Next


                    Using da As New SharePointDataAdapter(command)

                        Dim dt As New DataTable

                        da.Fill(dt)
                        Return dt

                    End Using
                End Using
            End Using
        End Function

        Public Shared Function ExecuteScalar(ByVal query As String, ByVal connectionString As String) As Object

            Using connection As New SharePointConnection(connectionString)

                connection.InitializeSession(Reflection.Assembly.GetCallingAssembly.FullName)

                Using command As New SharePointCommand(query, connection)

                    ' The result is read before the command and connection are disposed on the way
                    ' out.
                    Return command.ExecuteScalar

                End Using
            End Using
        End Function

        Public Shared Function ExecuteNonQuery(ByVal query As String, ByVal connectionString As String) As Integer

            Using connection As New SharePointConnection(connectionString)

                connection.InitializeSession(Reflection.Assembly.GetCallingAssembly.FullName)

                Using command As New SharePointCommand(query, connection)

                    Return command.ExecuteNonQuery

                End Using
            End Using
        End Function

    End Class
End Namespace
