Imports Renlavex.SharePointConnector.Data

''' <summary>
''' The connector's example: opens a connection from the connection string given on the command
''' line, runs one statement and prints its rows, or the error.
''' Usage: ConnectorExample.exe "&lt;connection string&gt;" "&lt;statement&gt;"
''' </summary>
Module Program

    Function Main(args As String()) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("Usage: ConnectorExample.exe ""<connection string>"" ""<statement>""")
            Return 2
        End If
        Try
            Using connection As New SharePointConnection(args(0))
                connection.Open()
                Using command As New SharePointCommand(args(1), connection)
                    Using reader As SharePointDataReader = command.ExecuteReader()
                        Dim names(reader.FieldCount - 1) As String
                        For i As Integer = 0 To reader.FieldCount - 1
                            names(i) = reader.GetName(i)
                        Next
                        Console.WriteLine(String.Join(vbTab, names))
                        While reader.Read()
                            Dim values(reader.FieldCount - 1) As Object
                            reader.GetValues(values)
                            Console.WriteLine(String.Join(vbTab, values))
                        End While
                    End Using
                End Using
            End Using
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.GetType().Name & ": " & ex.Message)
            Return 1
        End Try
    End Function

End Module
