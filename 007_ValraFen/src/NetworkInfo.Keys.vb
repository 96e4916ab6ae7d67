Imports System.IO
Imports Renlavex.SharePointConnector.Licensing

''' <summary>
''' The licence-key side of NetworkInfo: each instance is one of the connector's licence keys, read
''' through LicenseKey. The keys are kept under the user's application-data folder: the current key
''' in Current.key, and every key it replaced in the Log folder.
''' </summary>
Partial Friend NotInheritable Class NetworkInfo

    Private _key As LicenseKey

    Private Sub New(ByVal key As LicenseKey, ByVal status As String)
        Me.New()
        _key = key
        _status = status
    End Sub

    Private Shared ReadOnly Property StoreFolder() As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Renlavex", "ValraFen")
        End Get
    End Property

    Private Shared ReadOnly Property CurrentKeyFile() As String
        Get
            Return Path.Combine(StoreFolder, "Current.key")
        End Get
    End Property

    Private Shared ReadOnly Property LogFolder() As String
        Get
            Return Path.Combine(StoreFolder, "Log")
        End Get
    End Property

#Region "Store"

    ''' <summary>
    ''' The current key with Status "Current", then the logged keys with Status "Log". Files that
    ''' LicenseKey can not read are left out.
    ''' </summary>
    Friend Shared Function GetLicenses() As List(Of NetworkInfo)
        Dim licenses As New List(Of NetworkInfo) From {GetCurrentLicense()}
        If Directory.Exists(LogFolder) Then licenses.AddRange(Directory.GetFiles(LogFolder, "*.key").Select(Function(keyFile) ReadKey(keyFile, "Log")))
        licenses.RemoveAll(Function(k) k Is Nothing)
        Return licenses
    End Function

    Friend Shared Function GetCurrentLicense() As NetworkInfo
        Return If(File.Exists(CurrentKeyFile), ReadKey(CurrentKeyFile, "Current"), Nothing)
    End Function

    ''' <summary>
    ''' The key in that file, or Nothing when LicenseKey can not read it.
    ''' </summary>
    Private Shared Function ReadKey(ByVal keyFile As String, ByVal status As String) As NetworkInfo
        Dim key As LicenseKey = LicenseKey.LoadFromXml(File.ReadAllText(keyFile))
        Return If(key Is Nothing, Nothing, New NetworkInfo(key, status))
    End Function

    Friend Shared Sub ImportLicenseKey(ByVal fileName As String)
        ImportLicenseKeyData(File.ReadAllText(fileName))
    End Sub

    ''' <summary>
    ''' Makes the key document the current key; the key it replaces moves to the log.
    ''' </summary>
    Friend Shared Sub ImportLicenseKeyData(ByVal data As String)
        Dim key As LicenseKey = LicenseKey.LoadFromXml(data)
        If key Is Nothing Then Throw New InvalidDataException("The data is not a license key.")

        Directory.CreateDirectory(LogFolder)
        If File.Exists(CurrentKeyFile) Then File.Move(CurrentKeyFile, Path.Combine(LogFolder, Date.Now.Ticks & ".key"))
        File.WriteAllText(CurrentKeyFile, data)
    End Sub

    ''' <summary>
    ''' Installs the key document that the licence service returned.
    ''' </summary>
    Friend Shared Sub GetLicense(ByVal data As String)
        ImportLicenseKeyData(data)
    End Sub

#End Region

#Region "This computer"

    ''' <summary>
    ''' The description of the network adapter with that MAC address, or Nothing.
    ''' </summary>
    Friend Shared Function MACAddress(ByVal mac As String) As String
        Return LicenseKey.GetDeviceName(mac)
    End Function

    Friend Shared Function GetMACAddress() As String
        Return LicenseKey.GetFirstMacAddress()
    End Function

    Friend Shared Function GetHardwareId() As String
        Return GetMACAddress()
    End Function

    ''' <summary>
    ''' The fully qualified computer name, sent where the service takes the fqdn.
    ''' </summary>
    Friend Shared Function GetHardwareVolume() As String
        Return LicenseKey.GetFqdn()
    End Function

    ''' <summary>
    ''' The domain name, sent where the service takes the domain.
    ''' </summary>
    Friend Shared Function GetBIOSNumber() As String
        Return LicenseKey.GetDomain()
    End Function

#End Region

#Region "Key fields"

    Friend ReadOnly Property Status() As String
        Get
            Return _status
        End Get
    End Property

    ''' <summary>
    ''' The key's expiry date; Date.MinValue when the key has none.
    ''' </summary>
    Friend ReadOnly Property ActivationDate() As Date
        Get
            Return _key.Expires
        End Get
    End Property

    ''' <summary>
    ''' How many days before its expiry a Shareware key may be renewed.
    ''' </summary>
    Friend ReadOnly Property KeyDuration() As Integer
        Get
            Return 30
        End Get
    End Property

    Friend ReadOnly Property Enabled() As Boolean
        Get
            Return _key.IsValid
        End Get
    End Property

    Friend ReadOnly Property ActivationKey() As String
        Get
            Return _key.SerialNumber
        End Get
    End Property

    Friend Function UserName() As String
        Return _key.Name
    End Function

    Friend Function CompanyName() As String
        Return _key.Company
    End Function

    Friend Function ApplicationName() As String
        Return _key.Application
    End Function

    Friend Function OrgName() As String
        Return _key.LicenseType
    End Function

    Friend Function ComputerName() As String
        Return _key.MacAddress
    End Function

    Friend Function BiosNumber() As String
        Return _key.Domain
    End Function

    Friend Function VolumeSerialNumber() As String
        Return _key.Fqdn
    End Function

    Private Function GetDisplayName() As String
        Return ApplicationName()
    End Function

    Private Function GetTimestamp() As Date
        Return ActivationDate
    End Function

#End Region

End Class
