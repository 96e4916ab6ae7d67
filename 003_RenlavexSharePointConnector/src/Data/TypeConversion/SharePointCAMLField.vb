' Holds one value for a CAML field together with its type name, a lookup-by-id flag and an option
' string. By default the constructors XML-escape the value with SecurityElement.Escape, so text
' such as "a<b" is stored as "a&lt;b"; passing XmlEscape as False stores the value as given.
Namespace Data.TypeConversion
Public NotInheritable Class SharePointCAMLField

    Public Sub New(value As String, Optional XmlEscape As Boolean = True)
        ' The one-argument form uses a fixed default type, an empty option string and a LookupId
        ' of False.
        Me.Type = StringLookup.ve(-1842995981)
        Me.ValueOptions = String.Empty
        If XmlEscape Then
            Me.Value = System.Security.SecurityElement.Escape(value)
        Else
            Me.Value = value
        End If
    End Sub

    ''' <summary>
    ''' A value of the given CAML type; lookupId marks a reference by id.
    ''' </summary>
    Public Sub New(value As String, type As String, lookupId As Boolean, XmlEscape As Boolean)
        MyClass.New(value, type, lookupId, String.Empty, XmlEscape)
    End Sub

    ''' <summary>
    ''' Escaping happens only here, since the Value setter stores later assignments as given.
    ''' </summary>
    Public Sub New(value As String, type As String, lookupId As Boolean, valueOptions As String, XmlEscape As Boolean)
        Me.Type = type
        Me.LookupId = lookupId
        Me.ValueOptions = valueOptions
        Me.Value = If(XmlEscape, System.Security.SecurityElement.Escape(value), value)
    End Sub

    Private _value As String

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property

    Private _lookupId As Boolean

    Public Property LookupId() As Boolean
        Get
            Return _lookupId
        End Get
        Set(value As Boolean)
            _lookupId = value
        End Set
    End Property

    Private _type As String

    Public Property [Type]() As String
        Get
            Return _type
        End Get
        Set(value As String)
            _type = value
        End Set
    End Property

    Private _valueOptions As String

    Public Property ValueOptions() As String
        Get
            Return _valueOptions
        End Get
        Set(value As String)
            _valueOptions = value
        End Set
    End Property

End Class
End Namespace
