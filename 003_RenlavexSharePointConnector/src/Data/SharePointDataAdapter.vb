Imports System.Data.Common

Namespace Data
''' <summary>
''' Fills DataSets and DataTables through a SharePointCommand.
''' </summary>
Public NotInheritable Class SharePointDataAdapter
    Inherits DbDataAdapter

    ''' <summary>
    ''' Leaves SelectCommand unset; CreateDataAdapter uses this form, and the caller assigns a
    ''' command before Fill.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Fill executes the given command to load its rows.
    ''' </summary>
    Public Sub New(ByVal selectCommand As SharePointCommand)
        MyBase.New()
        Me.SelectCommand = selectCommand
    End Sub

End Class

''' <summary>
''' The provider factory that CustomInstaller registers in machine.config.
''' </summary>
Public NotInheritable Class SharePointFactory
    Inherits DbProviderFactory

    ''' <summary>
    ''' DbProviderFactories finds a registered provider through this public shared Instance field,
    ''' so its name must stay.
    ''' </summary>
    Public Shared ReadOnly Instance As New SharePointFactory()

    ''' <summary>
    ''' Private, so Instance stays the only factory.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns a new connection, not yet opened.
    ''' </summary>
    Public Overrides Function CreateConnection() As DbConnection
        Return New SharePointConnection()
    End Function

    Public Overrides Function CreateCommand() As DbCommand
        Return New SharePointCommand()
    End Function

    Public Overrides Function CreateParameter() As DbParameter
        Return New SharePointParameter()
    End Function

    Public Overrides Function CreateDataAdapter() As DbDataAdapter
        Return New SharePointDataAdapter()
    End Function

End Class
End Namespace
