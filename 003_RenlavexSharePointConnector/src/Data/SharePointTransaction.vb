' Represents a transaction on a SharePointConnection that does no work of its own. Commit only
' checks that the connection exists and is open and otherwise returns without action, while
' Rollback always throws NotSupportedException.
Imports System.Data.Common


Namespace Data
Public NotInheritable Class SharePointTransaction
    Inherits DbTransaction

#Region "Private Members"

    Private ReadOnly _connection As SharePointConnection
    Private ReadOnly _isolation As IsolationLevel

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Declared Friend, so only code in this assembly can create one; the connection and isolation
    ''' level stay fixed for its lifetime.
    ''' </summary>
    Friend Sub New(conn As SharePointConnection, isolation As IsolationLevel)
        _connection = conn
        _isolation = isolation
    End Sub
#End Region

#Region "System.Data.DbTransaction Overrides"

    Public Overrides Sub Commit()
        If _connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
            Throw New InvalidOperationException(My.Resources.cant_commit_without_open_connection)
        End If
    End Sub


    Public Shadows ReadOnly Property Connection() As SharePointConnection
        Get
            Return _connection
        End Get
    End Property

    Protected Overrides ReadOnly Property DbConnection() As DbConnection
        Get
            Return _connection
        End Get
    End Property


    Public Overrides ReadOnly Property IsolationLevel() As IsolationLevel
        Get
            Return _isolation
        End Get
    End Property

    Public Overrides Sub Rollback()
        Throw New NotSupportedException(My.Resources.cant_rollback_transaction)
    End Sub

#End Region

End Class
End Namespace
