' Forwards every ILicenseRegistration call to the channel that ClientBase builds for that
' contract. Each method passes its arguments unchanged and returns the service's reply as is. The
' class declares no fields and no constructor, so it only gets the implicit parameterless one.
' That constructor makes ClientBase take the default endpoint for the contract from configuration.
' There is no error handling here, so faults and communication errors reach the caller directly.
Option Explicit On

Imports System.ServiceModel

Namespace Services
''' <summary>
''' DebuggerStepThrough makes the debugger step over these one-line forwarders instead of stopping
''' inside them.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
Friend Class LicenseRegistrationClient
    Inherits System.ServiceModel.ClientBase(Of ILicenseRegistration)
    Implements ILicenseRegistration

    Public Function RegisterTrialUser(ByVal name As String, ByVal company As String, ByVal email As String, ByVal country As String, ByVal website As String, ByVal password As String, ByVal mac As String) As String Implements ILicenseRegistration.RegisterTrialUser
        ' ClientBase creates the channel on first use of Channel. Once the client is closed,
        ' aborted or faulted, calls through it throw instead of reaching the service.
        Return MyBase.Channel.RegisterTrialUser(name, company, email, country, website, password, mac)
    End Function

    Public Function RequestTrialLicense(ByVal email As String, ByVal password As String, ByVal mac As String) As String Implements ILicenseRegistration.RequestTrialLicense
        Return MyBase.Channel.RequestTrialLicense(email, password, mac)
    End Function

    Public Function RequestDevelopmentLicense(ByVal email As String, ByVal password As String, ByVal mac As String) As String Implements ILicenseRegistration.RequestDevelopmentLicense
        Return MyBase.Channel.RequestDevelopmentLicense(email, password, mac)
    End Function

    Public Function RenewLicense(ByVal serialNumber As String, ByVal mac As String) As String Implements ILicenseRegistration.RenewLicense
        ' RenewLicense and ConvertTrialLicense take the same two arguments but go out under
        ' different actions, so swapping the calls changes what the service does.
        Return MyBase.Channel.RenewLicense(serialNumber, mac)
    End Function

    Public Function ConvertTrialLicense(ByVal serialNumber As String, ByVal mac As String) As String Implements ILicenseRegistration.ConvertTrialLicense
        Return MyBase.Channel.ConvertTrialLicense(serialNumber, mac)
    End Function

    Public Function ActivateLicense(ByVal serialKey As String, ByVal mac As String) As String Implements ILicenseRegistration.ActivateLicense
        Return MyBase.Channel.ActivateLicense(serialKey, mac)
    End Function

    Public Function ActivateLicenseV2(ByVal serialKey As String, ByVal mac As String, ByVal fqdn As String, ByVal domain As String) As String Implements ILicenseRegistration.ActivateLicenseV2
        Return MyBase.Channel.ActivateLicenseV2(serialKey, mac, fqdn, domain)
    End Function

    Public Function RequestRenewalOption(ByVal serialNumber As String, ByVal mac As String) As RenewalOption Implements ILicenseRegistration.RequestRenewalOption
        ' The reply is deserialized into RenewalOption here. If any of its required members are
        ' missing, the call throws rather than returning a partial object.
        Return MyBase.Channel.RequestRenewalOption(serialNumber, mac)
    End Function

    Public Function GetServerTime() As String Implements ILicenseRegistration.GetServerTime
        Return MyBase.Channel.GetServerTime()
    End Function
End Class
End Namespace
