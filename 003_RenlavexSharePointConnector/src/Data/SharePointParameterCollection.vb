' Keeps the parameters of a SharePoint command in one list and enforces what may enter it. Add,
' Insert and, through Insert, SetParameter accept only SharePointParameter objects whose name is
' non-empty, starts with "@" or "?" and is not already in the list; each failure raises
' SharepointConnectorException.InvalidParameter. Name lookups go through IndexOf(String), a linear
' scan, so GetParameter, Contains, RemoveAt and the indexers all share its matching rule.
Imports System.Data.Common


Namespace Data
Public NotInheritable Class SharePointParameterCollection
    Inherits DbParameterCollection

#Region "Private Members"
    ''' <summary>
    ''' Typed as DbParameter, but Add and Insert let in only SharePointParameter, which the casts in
    ''' IndexOf(String) and SetParameter rely on.
    ''' </summary>
    Private ReadOnly _parameterList As New List(Of DbParameter)()
#End Region

#Region "System.Data.DbParameterCollection Overrides"

    Public Overrides Function Add(value As Object) As Integer
        ' Nothing also fails this test, so a null value raises the same error.
        If Not TypeOf value Is SharePointParameter Then
            Throw SharepointConnectorException.InvalidParameter(My.Resources.arg_can_add_only_sharepoint_parameters)
        End If
        Return Add(DirectCast(value, SharePointParameter))
    End Function

    Public Overloads Function Add(parameter As SharePointParameter) As Integer
        If String.IsNullOrEmpty(parameter.ParameterName) Then
            Throw SharepointConnectorException.InvalidParameter(My.Resources.arg_parameter_must_have_a_name)
        End If

        ' Only the first character is checked: "@id" and "?id" pass, while "id" fails.
        Select Case parameter.ParameterName(0)
            Case "@"c, "?"c

            Case Else
                Throw SharepointConnectorException.InvalidParameter(My.Resources.arg_parameter_has_invalid_name)
        End Select

        ' Duplicates are found by name, so two different objects both named "@id" cannot both be
        ' added.
        If IndexOf(parameter.ParameterName) >= 0 Then
            Throw SharepointConnectorException.InvalidParameter(My.Resources.arg_parameter_has_duplicate_name)
        End If

        _parameterList.Add(parameter)

        ' Gives the position of the new entry, normally the last index; for example, 2 when two
        ' parameters were already present.
        Return _parameterList.IndexOf(parameter)
    End Function

    Public Overloads Function Add(parameterName As String, value As Object) As Integer
        Return Add(New SharePointParameter(parameterName, value))
    End Function

    Public Overrides Sub AddRange(values As Array)
        ' Each element goes through the checked Add, so if one fails, the elements before it stay
        ' in the collection.
        For Each value As Object In values
            Add(value)
        Next
    End Sub


    Public Overrides Sub Clear()
       _parameterList.Clear()
    End Sub

    Public Overrides Function Contains(value As Object) As Boolean
        ' Unlike Add, the object-based lookups throw ArgumentException for anything that is not a
        ' SharePointParameter, including Nothing.
        Dim param As DbParameter = TryCast(value, SharePointParameter)
        If param Is Nothing Then
            Throw New ArgumentException(My.Resources.arg_can_accept_only_sharepoint_parameters, "value")
        End If

        Return _parameterList.Contains(param)
    End Function

    Public Overrides Function Contains(parameterName As String) As Boolean
        Return (IndexOf(parameterName) <> -1)
    End Function

    Public Overrides Sub CopyTo(array As Array, index As Integer)
        ' Copies through a snapshot array, so the target receives the parameter objects the list
        ' held at the time of the call.
        Dim parameters() As DbParameter = _parameterList.ToArray
        parameters.CopyTo(array, index)
    End Sub


    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return _parameterList.Count
        End Get
    End Property


    Public Overrides Function GetEnumerator() As System.Collections.IEnumerator
        Return _parameterList.GetEnumerator
    End Function


    Protected Overrides Function GetParameter(index As Integer) As DbParameter
        Return _parameterList(index)
    End Function

    Protected Overrides Function GetParameter(parameterName As String) As DbParameter
        Dim index As Integer = IndexOf(parameterName)
        If index >= 0 Then
            Return _parameterList(index)
        End If
        ' A missing name is an error here rather than a null result, and the message is built
        ' around that name.
        Throw New ArgumentException(My.Resources.arg_given_parameter_name_is_not_a & parameterName & My.Resources.arg_in_sharepoint_parameter_collection)
    End Function


    Public Overrides Function IndexOf(value As Object) As Integer
        Dim param As DbParameter = TryCast(value, SharePointParameter)
        If param Is Nothing Then
            Throw New ArgumentException(My.Resources.arg_can_accept_only_sharepoint_parameters, "value")
        End If

        Return _parameterList.IndexOf(param)
    End Function

    Public Overrides Function IndexOf(parameterName As String) As Integer
        Dim indx As Integer = 0
        ' Compares names with VB string equality and returns the first match, or -1 when none
        ' matches.
        For Each param As SharePointParameter In _parameterList
            If param.ParameterName = parameterName Then
                Return indx
            End If
            indx += 1
        Next
        Return -1
    End Function


    Public Overrides Sub Insert(index As Integer, value As Object)
        ' Repeats Add's checks so that Insert cannot bypass the naming rules; an out-of-range
        ' index still fails in List.Insert once they pass.
        Dim param As DbParameter = TryCast(value, SharePointParameter)
        If param Is Nothing Then
            Throw SharepointConnectorException.InvalidParameter(My.Resources.arg_can_add_only_sharepoint_parameters)
        End If

        If String.IsNullOrEmpty(param.ParameterName) Then
            Throw SharepointConnectorException.InvalidParameter(My.Resources.arg_parameter_must_have_a_name)
        End If

        Select Case param.ParameterName(0)
            Case "@"c, "?"c

            Case Else
                Throw SharepointConnectorException.InvalidParameter(My.Resources.arg_parameter_has_invalid_name)
        End Select

        If IndexOf(param.ParameterName) >= 0 Then
            Throw SharepointConnectorException.InvalidParameter(My.Resources.arg_parameter_has_duplicate_name)
        End If

        _parameterList.Insert(index, param)
    End Sub


    Public Overrides ReadOnly Property IsFixedSize() As Boolean
        Get
            ' List(Of T) reports False here, as it also does for IsReadOnly and IsSynchronized.
            Return DirectCast(_parameterList, IList).IsFixedSize
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return DirectCast(_parameterList, IList).IsReadOnly
        End Get
    End Property

    Public Overrides ReadOnly Property IsSynchronized() As Boolean
        Get
            Return DirectCast(_parameterList, ICollection).IsSynchronized
        End Get
    End Property


    Public Overrides Sub Remove(value As Object)
        Dim param As DbParameter = TryCast(value, SharePointParameter)
        If param Is Nothing Then
            Throw New ArgumentException(My.Resources.arg_can_accept_only_sharepoint_parameters, "value")
        End If

        ' Removing a parameter that is not present does nothing.
        _parameterList.Remove(param)
    End Sub

    Public Overrides Sub RemoveAt(index As Integer)
        _parameterList.RemoveAt(index)
    End Sub

    Public Overrides Sub RemoveAt(parameterName As String)
        ' Throws through GetParameter when the name is not present.
        Dim param As DbParameter = GetParameter(parameterName)
        Me.Remove(param)
    End Sub


    Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
        ' Saved so it can be put back at the same index if the replacement is refused.
        Dim oldParameter As SharePointParameter = DirectCast(_parameterList(index), SharePointParameter)

        ' The new parameter goes in through Insert's rules; if it breaks one, the old one is put back.
        _parameterList.RemoveAt(index)
        ' The old entry is removed before Insert so that a replacement carrying the same name
        ' passes the duplicate-name check.
        Try
            Insert(index, value)
        Catch
            _parameterList.Insert(index, oldParameter)
            Throw
        End Try
    End Sub

    Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
        Dim index As Integer = Me.IndexOf(parameterName)
        ' An unknown name cannot be used to add a new entry; it throws instead.
        If index < 0 Then
            Throw New ArgumentException(My.Resources.arg_given_parameter_name_is_not_a & parameterName & My.Resources.arg_in_sharepoint_parameter_collection)
        End If

        Me.SetParameter(index, value)
    End Sub


    Public Overrides ReadOnly Property SyncRoot() As Object
        Get
            Return DirectCast(_parameterList, ICollection).SyncRoot
        End Get
    End Property

    ' Return parameter with given name from parameter list
    Default Public Shadows Property Item(name As String) As SharePointParameter
        Get
            ' Throws ArgumentException for an unknown name instead of returning Nothing.
            Return DirectCast(GetParameter(name), SharePointParameter)
        End Get
        Set(value As SharePointParameter)
            ' Replacement follows the SetParameter rules, so the new parameter needs a valid name
            ' that no other entry uses.
            Me.SetParameter(name, value)
        End Set
    End Property

    ' Return parameter with given index from parameter list
    Default Public Shadows Property Item(index As Integer) As SharePointParameter
        Get
            Return DirectCast(GetParameter(index), SharePointParameter)
        End Get
        Set(value As SharePointParameter)
            Me.SetParameter(index, value)
        End Set
    End Property

#End Region

End Class
End Namespace
