''' <summary>
''' A value given for one list field: Value is already converted by the field's converter, and
''' RowIndex is the field's row in the builder's field table, where ToCamlField reads it back.
''' </summary>
Friend NotInheritable Class FieldEntry

    Private ReadOnly _value As Object
    Private ReadOnly _rowIndex As Integer
    Private ReadOnly _fieldName As String

    Public Sub New(ByVal value As Object, ByVal rowIndex As Integer, ByVal fieldName As String)
        _value = value
        _rowIndex = rowIndex
        _fieldName = fieldName
    End Sub

    Public Function Value() As Object
        Return _value
    End Function

    ''' <summary>
    ''' The value, under the name the item-id reader uses.
    ''' </summary>
    Public Function DataValue() As Object
        Return _value
    End Function

    Public Function RowIndex() As Integer
        Return _rowIndex
    End Function

    Public Function FieldName() As String
        Return _fieldName
    End Function
End Class

''' <summary>
''' A column of a direct list query: the list's internal column name, the alias it was selected
''' under (or Nothing), and its SharePoint type name.
''' </summary>
Friend NotInheritable Class AttachmentEntry

    Private ReadOnly _column As String
    Private ReadOnly _alias As String
    Private ReadOnly _typeName As String

    Public Sub New(ByVal column As String, ByVal [alias] As String, ByVal typeName As String)
        _column = column
        _alias = [alias]
        _typeName = typeName
    End Sub

    Public Function FieldName() As String
        Return _column
    End Function

    Public Function InternalName() As String
        Return _column
    End Function

    Public Function AliasName() As String
        Return _alias
    End Function

    ''' <summary>
    ''' The name the column is read under: its alias, or else its internal name.
    ''' </summary>
    Public Function AttributeName() As String
        If String.IsNullOrEmpty(_alias) Then Return _column
        Return _alias
    End Function

    Public Function TypeName() As String
        Return _typeName
    End Function
End Class

''' <summary>
''' What a builder's result holds. The statements write one set of names and the row reader tests
''' another, so names for one kind of result share a value: SHOW statements and CALL fill the
''' field table, a planned SELECT and LAST_INSERT_ID fill the select result, and a direct SELECT
''' reads the items service's rows.
''' </summary>
Friend Enum AttachmentAction
    [Select]
    Insert
    Create = Insert
    Update
    Delete
    UseDatabase
    Lists
    ShowTables = Lists
    Webs
    ShowDatabases = Webs
    Folders
    ShowFields = Folders
    Versions
    ShowViews = Versions
    Attachments
    ShowContentTypes = Attachments
    Expression
    ExecutingSP = Expression
    SelectQuery
    [Function] = SelectQuery
    VersionedItems
End Enum
