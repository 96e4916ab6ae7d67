''' <summary>
''' Carries an integer error code with the exception message; the code is set at construction and
''' returned by GetErrorCode.
''' </summary>
<Serializable()> _
Friend NotInheritable Class ErrorCodeException
	Inherits Exception

	Private errorCodeValue As Integer

	Public Sub New(ByVal errorCode As Integer, ByVal message As String)
		MyBase.New(message)

		errorCodeValue = errorCode
	End Sub

	Public Function GetErrorCode() As Integer
		Return errorCodeValue
	End Function
End Class
