''' <summary>
''' The licence check's refusal, carrying only its message.
''' </summary>
<Serializable()> _
Public NotInheritable Class LicenseException
    Inherits System.ComponentModel.LicenseException

    Public Sub New(ByVal message As String)
        MyBase.New(Nothing, Nothing, message)
    End Sub

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class

''' <summary>
''' Compares public key tokens. A missing token and an empty one are the same.
''' </summary>
Friend NotInheritable Class KeyTokenComparer

    Private Sub New()
    End Sub

    Public Shared Function ds(ByVal first As Byte(), ByVal second As Byte()) As Boolean
        Return If(first, New Byte() {}).SequenceEqual(If(second, New Byte() {}))
    End Function

End Class
