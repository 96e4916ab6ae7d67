' Declares the service contract that LicenseRegistrationClient implements and calls through. It
' has nine request-reply operations, and each is sent with the fixed action and reply-action
' strings on its attribute. All operations except RequestRenewalOption return a plain String whose
' format the contract does not fix. RequestRenewalOption returns the RenewalOption data contract
' instead. Option Strict On rejects implicit narrowing conversions and late binding in this file.
Option Strict On
Option Explicit On


Imports System.ServiceModel

Namespace Services
''' <summary>
''' ConfigurationName is the contract name an endpoint in the application configuration must give.
''' Changing this string breaks the endpoint lookup even when the interface keeps its name.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Services.ILicenseRegistration")>  _
Friend Interface ILicenseRegistration
    
    ''' <summary>
    ''' The service matches each message by its Action string, so these strings must match the
    ''' service exactly. The parameter names become element names in the message, so renaming a
    ''' parameter changes what is sent on the wire.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicenseRegistration/RegisterTrialUser", ReplyAction:="http://tempuri.org/ILicenseRegistration/RegisterTrialUserResponse")>  _
    Function RegisterTrialUser(ByVal name As String, ByVal company As String, ByVal email As String, ByVal country As String, ByVal website As String, ByVal password As String, ByVal mac As String) As String
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicenseRegistration/RequestTrialLicense", ReplyAction:="http://tempuri.org/ILicenseRegistration/RequestTrialLicenseResponse")>  _
    Function RequestTrialLicense(ByVal email As String, ByVal password As String, ByVal mac As String) As String
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicenseRegistration/RequestDevelopmentLicense", ReplyAction:="http://tempuri.org/ILicenseRegistration/RequestDevelopmentLicenseResponse")>  _
    Function RequestDevelopmentLicense(ByVal email As String, ByVal password As String, ByVal mac As String) As String
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicenseRegistration/RenewLicense", ReplyAction:="http://tempuri.org/ILicenseRegistration/RenewLicenseResponse")>  _
    Function RenewLicense(ByVal serialNumber As String, ByVal mac As String) As String
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicenseRegistration/ConvertTrialLicense", ReplyAction:="http://tempuri.org/ILicenseRegistration/ConvertTrialLicenseResponse")>  _
    Function ConvertTrialLicense(ByVal serialNumber As String, ByVal mac As String) As String
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicenseRegistration/ActivateLicense", ReplyAction:="http://tempuri.org/ILicenseRegistration/ActivateLicenseResponse")>  _
    Function ActivateLicense(ByVal serialKey As String, ByVal mac As String) As String
    
    ''' <summary>
    ''' Takes the same arguments as ActivateLicense plus fqdn and domain, and goes out under its own
    ''' action string.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicenseRegistration/ActivateLicenseV2", ReplyAction:="http://tempuri.org/ILicenseRegistration/ActivateLicenseV2Response")>  _
    Function ActivateLicenseV2(ByVal serialKey As String, ByVal mac As String, ByVal fqdn As String, ByVal domain As String) As String
    
    ''' <summary>
    ''' This is the only operation whose reply is deserialized into a typed object instead of a
    ''' String.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicenseRegistration/RequestRenewalOption", ReplyAction:="http://tempuri.org/ILicenseRegistration/RequestRenewalOptionResponse")>  _
    Function RequestRenewalOption(ByVal serialNumber As String, ByVal mac As String) As RenewalOption
    
    ''' <summary>
    ''' Takes no arguments; the time comes back as text and callers must parse it themselves.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ILicenseRegistration/GetServerTime", ReplyAction:="http://tempuri.org/ILicenseRegistration/GetServerTimeResponse")>  _
    Function GetServerTime() As String
End Interface
End Namespace
