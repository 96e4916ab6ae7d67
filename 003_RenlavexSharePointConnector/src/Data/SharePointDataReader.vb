Imports System.Data.Common
Imports System.Globalization

Namespace Data
''' <summary>
''' Reads, forward only, the rows of the CamlBuilder that executed a command. RecordsAffected and
''' LastInsertedId are taken when the reader is made, so they can still be read after Close.
''' </summary>
Public NotInheritable Class SharePointDataReader
    Inherits DbDataReader

    ''' <summary>
    ''' The owning command; Close tells it to drop this reader and takes the connection to close
    ''' from it.
    ''' </summary>
    Private ReadOnly _command As SharePointCommand
    ''' <summary>
    ''' Kept so Close and GetEnumerator can check for CommandBehavior.CloseConnection.
    ''' </summary>
    Private ReadOnly _behavior As CommandBehavior
    Private ReadOnly _recordsAffected As Integer
    Private ReadOnly _lastInsertedId As Integer
    ''' <summary>
    ''' Set to Nothing once released; every member that reads through Source then throws, while the
    ''' captured counts stay readable.
    ''' </summary>
    Private _source As CamlBuilder

    ''' <summary>
    ''' For example, a builder that reports 4 visible rows gives RecordsAffected 4, and one that
    ''' reports -1 gives 0; both counts are read once, here.
    ''' </summary>
    Friend Sub New(ByVal command As SharePointCommand, ByVal source As CamlBuilder, ByVal behavior As CommandBehavior)
        _command = command
        _source = source
        _behavior = behavior
        ' The builder reports -1 when it counted nothing.
        _recordsAffected = Math.Max(0, source.VisibleRowCount())
        ' Taken now so it survives CloseSource, which drops the builder.
        _lastInsertedId = source.LastInsertedId()
    End Sub

    Private ReadOnly Property Source() As CamlBuilder
        Get
            ' Guards every row and column member after Close or CloseSource, giving
            ' InvalidOperationException instead of a null reference.
            If _source Is Nothing Then Throw New InvalidOperationException("The reader is closed.")
            Return _source
        End Get
    End Property

    Public ReadOnly Property LastInsertedId() As Integer
        Get
            Return _lastInsertedId
        End Get
    End Property

    Public Overrides ReadOnly Property RecordsAffected() As Integer
        Get
            Return _recordsAffected
        End Get
    End Property

    Public Overrides ReadOnly Property IsClosed() As Boolean
        Get
            Return _source Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' Releases the builder without detaching from the command; the command calls this when it
    ''' lets the reader go.
    ''' </summary>
    Friend Sub CloseSource()
        ' Repeat calls do nothing once the builder is released.
        If _source IsNot Nothing Then
            _source.Dispose()
            _source = Nothing
        End If
    End Sub

    Public Overrides Sub Close()
        ' Returns at once on a second Close, so the command and connection are each touched only
        ' once.
        If _source Is Nothing Then Return
        CloseSource()
        ' The builder is disposed first, then the command is told it no longer has an active
        ' reader.
        _command.ClearActiveReader()
        ' With CommandBehavior.CloseConnection the connection closes along with the reader; a
        ' command with no connection is skipped.
        If (_behavior And CommandBehavior.CloseConnection) <> 0 AndAlso _command.Connection IsNot Nothing Then
            _command.Connection.Close()
        End If
    End Sub

    Public Overrides ReadOnly Property Depth() As Integer
        Get
            ' Rows are flat, so nesting depth is always zero.
            Return 0
        End Get
    End Property

    Public Overrides ReadOnly Property FieldCount() As Integer
        Get
            ' Taken from the builder each time, so it throws once the reader is closed.
            Return Source.ColumnCount()
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows() As Boolean
        Get
            ' Uses the builder's row count, so the answer does not depend on how far Read has
            ' moved.
            Return Source.RowCount() > 0
        End Get
    End Property

    Public Overrides Function Read() As Boolean
        ' The builder holds the cursor; Read only moves it on and passes back its result.
        Return Source.MoveNext()
    End Function

    Public Overrides Function NextResult() As Boolean
        ' A command yields a single result set, so there is never a next one.
        Return False
    End Function

    Public Overrides Function GetName(ByVal ordinal As Integer) As String
        Return Source.ColumnName(ordinal, False)
    End Function

    Public Overrides Function GetOrdinal(ByVal name As String) As Integer
        Return Source.ColumnIndex(name)
    End Function

    Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
        Return Source.ColumnType(ordinal)
    End Function

    Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
        ' Gives the CLR type's short name, such as String or Int32, not a SharePoint field type.
        Return GetFieldType(ordinal).Name
    End Function

    Public Overrides Function GetSchemaTable() As DataTable
        Return Source.GetFieldSchema()
    End Function

    ''' <summary>
    ''' A missing value reads as DBNull. A cell that holds a delegate (such as CALL DOWNLOAD's
    ''' content) is run by the builder when it is read.
    ''' </summary>
    Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
        Dim value As Object = Source.CellValue(ordinal)
        ' A cell the builder returns as Nothing becomes DBNull, so IsDBNull and DataTable loading
        ' see a database null.
        If value Is Nothing Then Return DBNull.Value
        Return value
    End Function

    Public Overrides Function GetValues(ByVal values() As Object) As Integer
        ' Fills no more than the array holds: a 3-slot array over 5 columns gets columns 0 to 2
        ' and the call returns 3.
        Dim count As Integer = Math.Min(values.Length, FieldCount)
        For index As Integer = 0 To count - 1
            values(index) = GetValue(index)
        Next
        Return count
    End Function

    Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
        Get
            Return GetValue(ordinal)
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
        Get
            ' Resolves the name through the builder's ColumnIndex, then reads like the ordinal
            ' form.
            Return GetValue(GetOrdinal(name))
        End Get
    End Property

    Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
        ' True exactly when the builder returned Nothing for the cell, since GetValue turns that
        ' into DBNull.
        Return Convert.IsDBNull(GetValue(ordinal))
    End Function

    ''' <summary>
    ''' This and the other numeric, Boolean, Char and Date getters convert with the invariant
    ''' culture; a DBNull cell makes Convert throw InvalidCastException, so check IsDBNull first.
    ''' </summary>
    Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
        Return Convert.ToBoolean(GetValue(ordinal), CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
        Return Convert.ToByte(GetValue(ordinal), CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
        Return Convert.ToChar(GetValue(ordinal), CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
        Return Convert.ToDateTime(GetValue(ordinal), CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
        Return Convert.ToDecimal(GetValue(ordinal), CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
        Return Convert.ToDouble(GetValue(ordinal), CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
        Return Convert.ToSingle(GetValue(ordinal), CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
        Dim value As Object = GetValue(ordinal)
        ' A Guid cell is returned as is; anything else is turned into text and parsed, which
        ' throws FormatException when the text is not a Guid.
        If TypeOf value Is Guid Then Return DirectCast(value, Guid)
        Return New Guid(Convert.ToString(value, CultureInfo.InvariantCulture))
    End Function

    Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
        Return Convert.ToInt16(GetValue(ordinal), CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
        Return Convert.ToInt32(GetValue(ordinal), CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
        Return Convert.ToInt64(GetValue(ordinal), CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetString(ByVal ordinal As Integer) As String
        Return Convert.ToString(GetValue(ordinal), CultureInfo.InvariantCulture)
    End Function

    Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
        ' The cell must hold a Byte array; any other value fails the cast.
        Return CopyRange(DirectCast(GetValue(ordinal), Byte()), dataOffset, buffer, bufferOffset, length)
    End Function

    Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
        ' A non-string cell is first turned into text with the invariant culture, then copied as
        ' chars.
        Return CopyRange(GetString(ordinal).ToCharArray(), dataOffset, buffer, bufferOffset, length)
    End Function

    ''' <summary>
    ''' With no buffer, returns the whole length, as the data reader contract asks.
    ''' </summary>
    Private Shared Function CopyRange(Of T)(ByVal data() As T, ByVal dataOffset As Long, ByVal buffer() As T, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
        If buffer Is Nothing Then Return data.Length
        ' Copies the smaller of length and what remains after dataOffset, never below zero: 10
        ' items read from offset 7 with length 5 copy 3, and from offset 12 copy 0.
        Dim count As Integer = CInt(Math.Max(0, Math.Min(length, data.Length - dataOffset)))
        Array.Copy(data, dataOffset, buffer, bufferOffset, count)
        Return count
    End Function

    Public Overrides Function GetEnumerator() As IEnumerator
        ' Under CommandBehavior.CloseConnection the DbEnumerator closes this reader when
        ' enumeration ends, and Close then closes the connection as well.
        Return New DbEnumerator(Me, (_behavior And CommandBehavior.CloseConnection) <> 0)
    End Function

End Class
End Namespace
