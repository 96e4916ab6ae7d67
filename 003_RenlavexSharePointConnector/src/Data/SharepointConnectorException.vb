Namespace Data
''' <summary>
''' The connector's error. Callers throw what these Shared factories return; each factory takes the
''' message its callers give, or builds one from the names they pass.
''' </summary>
<Serializable()> _
Public NotInheritable Class SharepointConnectorException
    Inherits System.Data.Common.DbException

    ''' <summary>
    ''' Public constructor; the inner exception defaults to Nothing. Because the base type is
    ''' DbException, callers can catch these errors as DbException.
    ''' </summary>
    Public Sub New(ByVal message As String, Optional ByVal innerException As System.Exception = Nothing)
        MyBase.New(message, innerException)
    End Sub

    ''' <summary>
    ''' Serialization constructor, used when a serialized instance is rebuilt. It is private because
    ''' the class is NotInheritable, and it only hands info and context to the base because the
    ''' class adds no fields of its own.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Shared by every factory except CreateInvalidOperationException. Returning System.Exception
    ''' lets callers write Throw on the result without a cast.
    ''' </summary>
    Private Shared Function Make(ByVal message As String, Optional ByVal innerException As System.Exception = Nothing) As System.Exception
        Return New SharepointConnectorException(message, innerException)
    End Function

    Public Shared Function ReaderOpen() As System.Exception
        Return Make("There is already an open data reader for this command; close it first.")
    End Function

    ''' <summary>
    ''' The token kind is formatted by String.Format, so a defined member appears by its name. For
    ''' example, ExecutionError(SqlTokenKind.SHOW_TABLES) gives "A statement of kind SHOW_TABLES
    ''' cannot be executed."
    ''' </summary>
    Friend Shared Function ExecutionError(ByVal statement As SqlTokenKind) As System.Exception
        Return Make(String.Format("A statement of kind {0} cannot be executed.", statement))
    End Function

    ''' <summary>
    ''' Only an expected value of Nothing selects the short message. InvalidToken(SqlTokenKind.FROM,
    ''' "a table") gives "Unexpected FROM in the statement; expected a table."
    ''' </summary>
    Friend Shared Function InvalidToken(ByVal token As SqlTokenKind, Optional ByVal expected As String = Nothing) As System.Exception
        If expected Is Nothing Then Return Make(String.Format("Unexpected {0} in the statement.", token))
        Return Make(String.Format("Unexpected {0} in the statement; expected {1}.", token, expected))
    End Function

    ''' <summary>
    ''' This overload and the public one below differ only in the type of the first parameter. A
    ''' token kind selects this Friend version, and a String selects the field-name version.
    ''' </summary>
    Friend Shared Function InvalidCondition(ByVal token As SqlTokenKind, ByVal detail As String) As System.Exception
        Return Make(String.Format("The {0} condition is not valid: {1}", token, detail))
    End Function

    Public Shared Function InvalidCondition(ByVal fieldName As String, ByVal detail As String) As System.Exception
        Return Make(String.Format("The condition on {0} is not valid: {1}", fieldName, detail))
    End Function

    Public Shared Function FieldNotFound(ByVal fieldName As String, ByVal listName As String) As System.Exception
        Return Make(String.Format("The field {0} was not found in {1}.", fieldName, listName))
    End Function

    ''' <summary>
    ''' This produces exactly the same message as FieldNotFound, with the same argument order.
    ''' </summary>
    Public Shared Function CreateInvalidFieldNameError(ByVal fieldName As String, ByVal listName As String) As System.Exception
        Return FieldNotFound(fieldName, listName)
    End Function

    Public Shared Function CannotFindSharePointField(ByVal fieldName As String, ByVal detail As String) As System.Exception
        Return Make(String.Format("The SharePoint field {0} cannot be found: {1}", fieldName, detail))
    End Function

    Public Shared Function ColumnNameUndefined(ByVal name As String) As System.Exception
        Return Make(String.Format("The column {0} is not defined.", name))
    End Function

    ''' <summary>
    ''' For example, InvalidDataFormat("Due", "date", "DueDate") gives "The value for the field
    ''' [Due] is not in the date format required by the column [DueDate]."
    ''' </summary>
    Public Shared Function InvalidDataFormat(ByVal fieldName As String, ByVal formatName As String, ByVal columnName As String) As System.Exception
        Return Make(String.Format("The value for the field [{0}] is not in the {1} format required by the column [{2}].", fieldName, formatName, columnName))
    End Function

    ''' <summary>
    ''' New is bracketed because it is a keyword. The format puts typeName first in the text
    ''' although fieldName is the first parameter, so ("Status", "Text", "State") gives "The Text
    ''' value for the field [Status] is not one of the choices of the column [State]."
    ''' </summary>
    Public Shared Function [New](ByVal fieldName As String, ByVal typeName As String, ByVal columnName As String) As System.Exception
        Return Make(String.Format("The {1} value for the field [{0}] is not one of the choices of the column [{2}].", fieldName, typeName, columnName))
    End Function

    ''' <summary>
    ''' This returns a plain InvalidOperationException, not a SharepointConnectorException, so a
    ''' handler that catches only DbException or this class will not catch it.
    ''' </summary>
    Public Shared Function CreateInvalidOperationException(ByVal message As String) As System.Exception
        Return New InvalidOperationException(message)
    End Function

#Region " Factories that take the message "

    ''' <summary>
    ''' Every factory in this region passes the caller's message through unchanged. They differ only
    ''' in name and in whether an inner exception is taken.
    ''' </summary>
    Public Shared Function CreateException(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function InvalidCommandText(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    ''' <summary>
    ''' The inner exception is required here and becomes InnerException of the result.
    ''' </summary>
    Public Shared Function CouldNotConnect(ByVal message As String, ByVal innerException As System.Exception) As System.Exception
        Return Make(message, innerException)
    End Function

    ''' <summary>
    ''' This String overload sits beside the Friend ExecutionError that takes a token kind. The
    ''' argument type decides which one runs.
    ''' </summary>
    Public Shared Function ExecutionError(ByVal message As String, Optional ByVal innerException As System.Exception = Nothing) As System.Exception
        Return Make(message, innerException)
    End Function

    Public Shared Function CreateError(ByVal message As String, Optional ByVal innerException As System.Exception = Nothing) As System.Exception
        Return Make(message, innerException)
    End Function

    Public Shared Function FromException(ByVal message As String, ByVal innerException As System.Exception) As System.Exception
        Return Make(message, innerException)
    End Function

    Public Shared Function GeneralError(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function ServiceError(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function NotFound(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function InvalidInput(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function InvalidStatement(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function UnresolvedSharepointCommand(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function CreateFieldAccessError(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function ConversionFailed(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function ConversionException(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function CreateConversionException(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function Create(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    ''' <summary>
    ''' Inside this class the bare name Exception refers to this function, so the exception type has
    ''' to be written as System.Exception throughout.
    ''' </summary>
    Public Shared Function Exception(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function InvalidValue(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function InvalidArgument(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

    Public Shared Function InvalidParameter(ByVal message As String) As System.Exception
        Return Make(message)
    End Function

#End Region

End Class
End Namespace
