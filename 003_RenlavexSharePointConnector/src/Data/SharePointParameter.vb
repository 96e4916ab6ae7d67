' Holds one named value for a SharePoint command and keeps two descriptions of its type in step:
' the standard DbType and the connector's SharePointDbType. Setting either type runs the matching
' InferTypeFromDbType overload, which writes both fields and marks the type as set. Until a type
' is set, assigning Value infers it from the value's runtime type through InferTypeFromValue.
' Because that inference goes through the SharePointDbType setter, the first inferred type locks,
' and later values keep it until ResetDbType clears the flag. When no explicit size was given,
' Size falls back to the length of a string or byte array value.
Namespace Data
Public NotInheritable Class SharePointParameter
    Inherits System.Data.Common.DbParameter


    ''' <summary>
    ''' Leaves the type unset, so the first Value assignment decides it.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The type is set before any value, so later Value assignments never infer and the given type
    ''' stays.
    ''' </summary>
    Public Sub New(parameterName As String, sharePointDbType As SharePointDbType)
        Me.ParameterName = parameterName
        Me.SharePointDbType = sharePointDbType
    End Sub

    ''' <summary>
    ''' Assigning Value here infers the type; for example, a value of 42 (Int32) gives
    ''' SharePointDbType.Integer_Int32 and DbType.Int32.
    ''' </summary>
    Public Sub New(parameterName As String, value As Object)
        Me.ParameterName = parameterName
        Me.Value = value
    End Sub

#Region "IDbDataParameter Properties"

    Public Overrides Property DbType() As DbType
        Get
            ' Before any type is known the reported DbType is String, even though
            ' _sharePointDbType still holds its default or an older value.
            Return If( _isTypeSet,  _dbType, DbType.String)
        End Get
        Set(dbType As DbType)
            ' The given DbType is stored itself, not mapped back, so setting DbType.Currency reads
            ' back as Currency while SharePointDbType becomes Number_Decimal.
            If Not _isTypeSet OrElse _dbType <> dbType Then
                InferTypeFromDbType(dbType)
                _isTypeSet = True
            End If
        End Set
    End Property

    Public Property SharePointDbType() As SharePointDbType
        Get
            Return _sharePointDbType
        End Get
        Set(sharePointDbType As SharePointDbType )
            ' Both fields are updated when the type is not yet set or changes, and either case
            ' marks the type as set.
            If Not _isTypeSet OrElse _sharePointDbType <> sharePointDbType Then
                ' Resolves to the SharePointDbType overload, which picks one DbType per SharePoint
                ' type; when it runs with Text, DbType becomes String, replacing an earlier
                ' AnsiString or Xml setting.
                InferTypeFromDbType(sharePointDbType)
                _isTypeSet = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to Input.
    ''' </summary>
    Private _direction As ParameterDirection = ParameterDirection.Input

    Public Overrides Property Direction() As ParameterDirection
        Get
            Return _direction
        End Get
        Set(direction As ParameterDirection)
            _direction = direction
        End Set
    End Property


    Private _isNullable As Boolean

    Public Overrides Property IsNullable() As Boolean
        Get
            Return _isNullable
        End Get
        Set(isNullable As Boolean)
            _isNullable = isNullable
        End Set
    End Property


    Private _parameterName As String

    Public Overrides Property ParameterName() As String
        Get
            Return _parameterName
        End Get
        Set(parameterName As String)
            _parameterName = parameterName
        End Set
    End Property

    Public Overrides Sub ResetDbType()
        ' Only the flag is cleared: the DbType getter reports String again and the next Value
        ' assignment re-infers, but SharePointDbType keeps returning the previous type until then.
        _isTypeSet = False
    End Sub

    Private _size As Integer

    Public Overrides Property Size() As Integer
        Get
            ' A zero size means no explicit size, so the size follows the current value: "abc"
            ' gives 3, a 10-byte array gives 10, and other values give 0.
            Return If( _size <> 0,  _size, GetValueSize(Value))
        End Get
        Set(size As Integer)
            _size = size
        End Set
    End Property

    Private _sourceColumn As String

    Public Overrides Property SourceColumn() As String
        Get
            Return _sourceColumn
        End Get
        Set(sourceColumn As String)
            _sourceColumn = sourceColumn
        End Set
    End Property

    Private _sourceColumnNullMapping As Boolean

    Public Overrides Property SourceColumnNullMapping() As Boolean
        Get
            Return _sourceColumnNullMapping
        End Get
        Set(sourceColumnNullMapping As Boolean)
            _sourceColumnNullMapping = sourceColumnNullMapping
        End Set
    End Property


    ''' <summary>
    ''' Defaults to the current row version.
    ''' </summary>
    Private _sourceVersion As DataRowVersion = DataRowVersion.Current

    Public Overrides Property SourceVersion() As DataRowVersion
        Get
            Return _sourceVersion
        End Get
        Set(sourceVersion As DataRowVersion)
            _sourceVersion = sourceVersion
        End Set
    End Property

    Private _parameterValue As Object

    Public Overrides Property Value() As Object
        Get
            Return _parameterValue
        End Get
        Set(value As Object)
            ' The value is stored before inference because InferTypeFromValue reads it back
            ' through Me.Value.
            _parameterValue = value

            ' Inference runs only while no type is set, and it sets one, so after Value = 5 and
            ' then Value = "x" the parameter stays Integer_Int32.
            If Not _isTypeSet Then
                InferTypeFromValue()
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Records whether a type was chosen, either explicitly or by inference; both the DbType getter
    ''' and the Value setter branch on it.
    ''' </summary>
    Private _isTypeSet As Boolean = False
    ''' <summary>
    ''' _dbType and _sharePointDbType are written together by the InferTypeFromDbType overloads, so
    ''' both describe the same type.
    ''' </summary>
    Private _dbType As System.Data.DbType
    Private _sharePointDbType As SharePointDbType

    ''' <summary>
    ''' Maps each DbType to the nearest SharePointDbType, with several sharing one target: all
    ''' string kinds and Xml go to Text, all date and time kinds go to DateTime, Currency and
    ''' Decimal go to Number_Decimal, and anything unlisted becomes Object.
    ''' </summary>
    Private Sub InferTypeFromDbType(dbType As System.Data.DbType)
        Select Case dbType
            Case DbType.Guid
                _sharePointDbType = SharePointDbType.Guid
                Exit Select
            Case DbType.AnsiString, DbType.[String], DbType.AnsiStringFixedLength, DbType.StringFixedLength, DbType.Xml
                _sharePointDbType = SharePointDbType.Text
                Exit Select
            Case DbType.[Boolean]
                _sharePointDbType = SharePointDbType.[Boolean]
                Exit Select
            Case DbType.Date, DbType.DateTime, DbType.Time, DbType.DateTime2, DbType.DateTimeOffset
                _sharePointDbType = SharePointDbType.DateTime
                Exit Select
            Case DbType.SByte
                _sharePointDbType = SharePointDbType.Integer_SByte
                Exit Select
            Case DbType.Int16
                _sharePointDbType = SharePointDbType.Integer_Int16
                Exit Select
            Case DbType.Int32
                _sharePointDbType = SharePointDbType.Integer_Int32
                Exit Select
            Case DbType.Int64
                _sharePointDbType = SharePointDbType.Integer_Int64
                Exit Select
            Case DbType.[Byte]
                _sharePointDbType = SharePointDbType.Integer_UByte
                Exit Select
            Case DbType.UInt16
                _sharePointDbType = SharePointDbType.Integer_UInt16
                Exit Select
            Case DbType.UInt32
                _sharePointDbType = SharePointDbType.Integer_UInt32
                Exit Select
            Case DbType.UInt64
                _sharePointDbType = SharePointDbType.Integer_UInt64
                Exit Select
            Case DbType.[Single]
                _sharePointDbType = SharePointDbType.Number_Single
                Exit Select
            Case DbType.[Double]
                _sharePointDbType = SharePointDbType.Number_Double
                Exit Select
            Case DbType.Currency, DbType.Decimal
                _sharePointDbType = SharePointDbType.Number_Decimal
                Exit Select
            Case DbType.Binary
                _sharePointDbType = SharePointDbType.Binary
                Exit Select
            Case Else
                _sharePointDbType = SharePointDbType.[Object]
                Exit Select
        End Select

        ' The caller's DbType is kept as given rather than rebuilt from the SharePoint type.
        _dbType = dbType
    End Sub

    ''' <summary>
    ''' Works in reverse, with each SharePointDbType choosing a single DbType (Text becomes String,
    ''' DateTime becomes DbType.DateTime) and unlisted values becoming DbType.Object.
    ''' </summary>
    Private Sub InferTypeFromDbType(sharePointDbType As SharePointDbType)
        Select Case sharePointDbType
            Case SharePointDbType.Guid
                _dbType = DbType.Guid
                Exit Select
            Case SharePointDbType.Text
                _dbType = DbType.[String]
                Exit Select
            Case SharePointDbType.[Boolean]
                _dbType = DbType.[Boolean]
                Exit Select
            Case SharePointDbType.DateTime
                _dbType = DbType.DateTime
                Exit Select
            Case SharePointDbType.Integer_SByte
                _dbType = DbType.SByte
                Exit Select
            Case SharePointDbType.Integer_Int16
                _dbType = DbType.Int16
                Exit Select
            Case SharePointDbType.Integer_Int32
                _dbType = DbType.Int32
                Exit Select
            Case SharePointDbType.Integer_Int64
                _dbType = DbType.Int64
                Exit Select
            Case SharePointDbType.Integer_UByte
                _dbType = DbType.[Byte]
                Exit Select
            Case SharePointDbType.Integer_UInt16
                _dbType = DbType.UInt16
                Exit Select
            Case SharePointDbType.Integer_UInt32
                _dbType = DbType.UInt32
                Exit Select
            Case SharePointDbType.Integer_UInt64
                _dbType = DbType.UInt64
                Exit Select
            Case SharePointDbType.Number_Single
                _dbType = DbType.[Single]
                Exit Select
            Case SharePointDbType.Number_Double
                _dbType = DbType.[Double]
                Exit Select
            Case SharePointDbType.Number_Decimal
                _dbType = DbType.[Decimal]
                Exit Select
            Case SharePointDbType.Binary
                _dbType = DbType.Binary
                Exit Select
            Case Else
                _dbType = DbType.[Object]
                Exit Select
        End Select

        _sharePointDbType = sharePointDbType
    End Sub


    Private Function GetValueSize(value As Object) As Integer
        ' Nothing and DBNull give size 0, as does any value that is neither a byte array nor a
        ' string.
        If value IsNot Nothing AndAlso Not IsDBNull(value) Then
            If TypeOf value Is Byte() Then
                Return (DirectCast(value, Byte())).Length
            Else
                Dim text As String = TryCast(value, String)
                If text IsNot Nothing Then
                    Return text.Length
                End If
            End If
        End If
        Return 0
    End Function

    Private Sub InferTypeFromValue()
        ' A missing value still sets the type to Object, so a later non-null value is not inferred
        ' until ResetDbType.
        If Me.Value Is Nothing OrElse IsDBNull(Me.Value) Then
            SharePointDbType = SharePointDbType.[Object]
            Return
        End If

        ' Guid and byte arrays are tested first because Type.GetTypeCode reports Object for both,
        ' and the Select below would send them to Object.
        If TypeOf Me.Value Is Guid Then
            Me.SharePointDbType = SharePointDbType.Guid
        ElseIf TypeOf Me.Value Is Byte() Then
            Me.SharePointDbType = SharePointDbType.Binary
        Else
            ' Types are classified by TypeCode, with Char counted as Text; types whose TypeCode is
            ' Object, such as DateTimeOffset, end in Object, unlike DbType.DateTimeOffset, which
            ' maps to DateTime.
            Select Case Type.GetTypeCode(Me.Value.[GetType]())
                Case TypeCode.Char, TypeCode.[String]
                    Me.SharePointDbType = SharePointDbType.Text
                    Exit Select
                Case TypeCode.[Boolean]
                    Me.SharePointDbType = SharePointDbType.[Boolean]
                    Exit Select
                Case TypeCode.SByte
                    Me.SharePointDbType = SharePointDbType.Integer_SByte
                    Exit Select
                Case TypeCode.Int16
                    Me.SharePointDbType = SharePointDbType.Integer_Int16
                    Exit Select
                Case TypeCode.Int32
                    Me.SharePointDbType = SharePointDbType.Integer_Int32
                    Exit Select
                Case TypeCode.Int64
                    Me.SharePointDbType = SharePointDbType.Integer_Int64
                    Exit Select
                Case TypeCode.[Byte]
                    Me.SharePointDbType = SharePointDbType.Integer_UByte
                    Exit Select
                Case TypeCode.UInt16
                    Me.SharePointDbType = SharePointDbType.Integer_UInt16
                    Exit Select
                Case TypeCode.UInt32
                    Me.SharePointDbType = SharePointDbType.Integer_UInt32
                    Exit Select
                Case TypeCode.UInt64
                    Me.SharePointDbType = SharePointDbType.Integer_UInt64
                    Exit Select
                Case TypeCode.[Single]
                    Me.SharePointDbType = SharePointDbType.Number_Single
                    Exit Select
                Case TypeCode.[Double]
                    Me.SharePointDbType = SharePointDbType.Number_Double
                    Exit Select
                Case TypeCode.[Decimal]
                    Me.SharePointDbType = SharePointDbType.Number_Decimal
                    Exit Select
                Case TypeCode.DateTime
                    Me.SharePointDbType = SharePointDbType.DateTime
                    Exit Select
                Case Else
                    Me.SharePointDbType = SharePointDbType.Object
                    Exit Select
            End Select
        End If
    End Sub


#Region "System.Object Overrides"

    Public Overrides Function ToString() As String
        ' Returns only the name, which is Nothing when no name was set.
        Return _parameterName
    End Function

#End Region

End Class
End Namespace
