' Holds the reply of RequestRenewalOption as four required data members. These are read from and
' written to the message under the contract name and namespace set on the class. Elements the
' class does not declare are kept in ExtensionData, so they survive being sent back. Each setter
' stores its value and raises PropertyChanged only when it sees a change. String setters decide
' change by object identity, while Integer and Boolean setters compare values.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Services
<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/Renlavex.SharePointConnector.LicenseGen" & _
        "eration", Name:="RenewalOption"), _
 System.SerializableAttribute()> _
Friend Class RenewalOption
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' NonSerialized keeps this bag out of SerializableAttribute-style serialization. The
    ''' data-contract serializer fills and writes it through IExtensibleDataObject instead.
    ''' </summary>
    <System.NonSerializedAttribute()> _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

    Private DaysField As Integer

    Private LicenseTypeField As String

    Private RenewableField As Boolean

    Private TextField As String

    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
            Me.extensionDataField = value
        End Set
    End Property

    ''' <summary>
    ''' IsRequired makes deserialization throw when the Days element is absent, instead of leaving
    ''' it at 0.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)> _
    Friend Property Days() As Integer
        Get
            Return Me.DaysField
        End Get
        Set(ByVal value As Integer)
            ' Value comparison: setting Days from 5 to 5 raises nothing, while 5 to 6 stores the
            ' value and raises "Days".
            If (Me.DaysField.Equals(value) <> True) Then
                Me.DaysField = value
                Me.RaisePropertyChanged("Days")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)> _
    Friend Property LicenseType() As String
        Get
            Return Me.LicenseTypeField
        End Get
        Set(ByVal value As String)
            ' ReferenceEquals skips the event only for the same string instance or Nothing to
            ' Nothing. A different instance with equal text, such as a freshly built "Trial"
            ' replacing another "Trial", still raises LicenseType.
            If (Object.ReferenceEquals(Me.LicenseTypeField, value) <> True) Then
                Me.LicenseTypeField = value
                Me.RaisePropertyChanged("LicenseType")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)> _
    Friend Property Renewable() As Boolean
        Get
            Return Me.RenewableField
        End Get
        Set(ByVal value As Boolean)
            ' Boolean value comparison, so only a real flip of Renewable raises the event.
            If (Me.RenewableField.Equals(value) <> True) Then
                Me.RenewableField = value
                Me.RaisePropertyChanged("Renewable")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)> _
    Friend Property Text() As String
        Get
            Return Me.TextField
        End Get
        Set(ByVal value As String)
            ' Same identity rule as LicenseType: equal text in a new string instance still counts
            ' as a change.
            If (Object.ReferenceEquals(Me.TextField, value) <> True) Then
                Me.TextField = value
                Me.RaisePropertyChanged("Text")
            End If
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Protected, so derived classes can raise the event too. The name passed must match the
    ''' property name exactly, or listeners keyed on that name will miss the change.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
End Namespace
