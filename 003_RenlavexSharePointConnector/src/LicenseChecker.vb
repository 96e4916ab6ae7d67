' Decides whether the component may run by loading a signed XML license, checking its RSA
' signature against a key embedded in the assembly, and then applying expiry, version and
' machine-binding rules. ValidateAssembly drives this. It picks the license source set through
' SetLicenseFilePath or SetLicenseXml, falls back to a default file in the shared application data
' folder, and caches a success for two hours. Loading a license also records its edition and
' licensed assembly name in module fields, which ValidateAssembly and CheckProduct read
' afterwards. Machine binding compares MAC addresses or DNS names built by the helpers in this
' module.
Imports System.IO
Imports System.Management
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Text
Imports System.Xml
Imports Renlavex.SharePointConnector.Licensing

Friend Module LicenseChecker

#Region " Variables "

    ''' <summary>
    ''' Time of the last successful validation; it stays at Date.MinValue until the first success,
    ''' which ValidateAssembly treats as never validated.
    ''' </summary>
    Private m_DateValidated As Date

    ''' <summary>
    ''' Set by Load from the first edition element, or Nothing when there is none; Nothing makes
    ''' CheckProduct allow every component.
    ''' </summary>
    Private m_Edition As String = Nothing
    Private m_LicensePath As String = Nothing
    Private m_LicenseXml As String = Nothing
    ''' <summary>
    ''' Set by Load from the AssemblyName element and compared in ValidateAssembly; Nothing skips
    ''' that comparison.
    ''' </summary>
    Private m_LicensedAssembly As AssemblyName = Nothing

    ''' <summary>
    ''' Components that a license with the "limited" edition refuses in CheckProduct.
    ''' </summary>
    Private m_Components As ConnectionMode() = {
        ConnectionMode.V5Connector _
        , ConnectionMode.V6Connector _
        , ConnectionMode.V7Connector _
        , ConnectionMode.dtSearch _
        , ConnectionMode.XLPackage _
        , ConnectionMode.HtmlAgilityPack _
        }

#End Region

#Region " Path Routines "

    Friend Function GetCommonDataDirectory() As String
        ' Ends with a backslash so callers can append a bare file name.
        Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Renlavex\"
    End Function

    Friend Function GetLicenseFileName() As String
        Return "SPConnectorLicense.xml"
    End Function

    Friend Function GetLicenseFilePath() As String
        Return ResolveLicensePath(GetLicenseFileName(), FileScope.Any)
    End Function

    ''' <summary>
    ''' Chooses between the given path and the same file name in the shared data folder. With
    ''' FileScope.Any, an existing "C:\lic\a.xml" is returned as is, while a missing one becomes the
    ''' shared folder plus "a.xml". FileScope.WorkingDirectory returns the given path even when it
    ''' is absent, and FileScope.GlobalFolder always uses the shared folder.
    ''' </summary>
    Friend Function ResolveLicensePath(ByVal filePath As String, ByVal scope As FileScope) As String

        If scope <> FileScope.GlobalFolder AndAlso File.Exists(filePath) Then Return filePath

        If scope = FileScope.WorkingDirectory Then Return filePath

        Return GetCommonDataDirectory() & Path.GetFileName(filePath)

    End Function

    ''' <summary>
    ''' Reads an embedded resource as UTF-8 text, which VerifySignature passes to RSA.FromXmlString
    ''' as the verification key. A missing resource makes the StreamReader constructor throw, and
    ''' VerifySignature turns that into False.
    ''' </summary>
    Private Function LoadEmbeddedLicenseFileContent() As String
        Using licFileStream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream("Renlavex.SharePointConnector.SPConnectorLicense.xml")
            Using reader As New StreamReader(licFileStream, Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

#End Region

#Region " Is License Valid "

    ''' <summary>
    ''' Rules run in a fixed order: signature, expiration, version, and then the first binding
    ''' element present among pclid, siteurl and computername, which alone decides the result. With
    ''' none of those, the license passes only if it has a version or AssemblyName element. Each
    ''' GoTo LicenseValid skips every later check.
    ''' </summary>
    Friend Function IsLicenseValid(ByVal document As XmlDocument) As Boolean

        If Not VerifySignature(document) Then Return False

        ' A missing expiration element makes this line throw; LoadFile and LoadXml catch that and
        ' report False.
        Dim expiration As String = document.GetElementsByTagName("expiration")(0).InnerText

        If expiration.ToUpper() <> "UNLIMITED" Then
            Dim dt As Date

            ' Only "MM/dd/yyyy" is accepted, so "12/31/2030" parses while "2030-12-31" fails.
            ' "UNLIMITED" in any letter case skips the date check.
            If Not Date.TryParseExact(expiration, "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dt) Then Return False

            ' A license expiring today is still valid, since only dates before Today fail.
            If dt < Today Then Return False
        End If

        If document.GetElementsByTagName("version").Count > 0 Then

            Dim assemblyVersion As String = document.GetElementsByTagName("version")(0).InnerText

            Select Case assemblyVersion.Split("."c).Count

                Case 1
                    assemblyVersion &= ".0.0.0"

                Case 2
                    assemblyVersion &= ".0.0"

                Case 3
                    assemblyVersion &= ".0"

            End Select

            Dim fromLicense As New Version(assemblyVersion)
            Dim compiledFor As Version = Assembly.GetExecutingAssembly().GetName().Version

            ' Only major numbers are compared: a license for 6.2 allows assemblies with major
            ' version 6 or lower and refuses 7.0.
            If fromLicense.Major < compiledFor.Major Then Return False

        End If

        If document.GetElementsByTagName("pclid").Count > 0 Then

            ' The pclid holds a MAC address in the dashed form of GetAddressString, matched
            ' case-insensitively by uppercasing both sides.
            Dim licensedSystem As String = document.GetElementsByTagName("pclid")(0).InnerText.ToUpper()

            ' Loopback and tunnel adapters are skipped; one matching adapter among the rest is
            ' enough.
            For Each nic As NetworkInterface In NetworkInterface _
                                                    .GetAllNetworkInterfaces() _
                                                    .Where(Function(n) n.NetworkInterfaceType <> NetworkInterfaceType.Loopback _
                                                                And n.NetworkInterfaceType <> NetworkInterfaceType.Tunnel)

                If licensedSystem = GetAddressString(nic.GetPhysicalAddress().GetAddressBytes()).ToUpper() Then

                    GoTo LicenseValid

                End If

            Next

            Return False

        End If

        If document.GetElementsByTagName("siteurl").Count > 0 Then

            Dim siteUrl As String = document.GetElementsByTagName("siteurl")(0).InnerText

            ' The siteurl value is compared, ignoring case, with the qualified host name from
            ' GetFullComputerName, such as "srv01.corp.example". A failed lookup returns Nothing,
            ' which never matches.
            If Not String.IsNullOrEmpty(siteUrl) _
               AndAlso String.Compare(siteUrl, GetFullComputerName(), StringComparison.InvariantCultureIgnoreCase) = 0 Then

                GoTo LicenseValid

            End If

            Return False

        End If

        If document.GetElementsByTagName("computername").Count > 0 Then

            Dim machineName As String = document.GetElementsByTagName("computername")(0).InnerText

            ' The computername value is compared, ignoring case, with the domain name returned by
            ' GetDomainName.
            If Not String.IsNullOrEmpty(machineName) _
                AndAlso String.Compare(machineName, GetDomainName(), StringComparison.InvariantCultureIgnoreCase) = 0 Then

                GoTo LicenseValid

            End If

            Return False

        End If

        ' Reached only when the license has no binding element.
        If document.GetElementsByTagName("version").Count > 0 _
                Or document.GetElementsByTagName("AssemblyName").Count > 0 Then

            GoTo LicenseValid

        Else

            Return False

        End If

LicenseValid:
        Return True

    End Function

    ''' <summary>
    ''' Checks the first XML-DSig Signature element with the embedded RSA key. Any exception, such
    ''' as a missing Signature element or an unreadable key, yields False instead of propagating.
    ''' </summary>
    Private Function VerifySignature(document As XmlDocument) As Boolean
        Try

            Dim rsaKey As RSA = RSA.Create()
            rsaKey.FromXmlString(LoadEmbeddedLicenseFileContent())

            Dim signedXml1 As New SignedXml(document)
            signedXml1.LoadXml(CType(document.GetElementsByTagName("Signature", "http://www.w3.org/2000/09/xmldsig#")(0), XmlElement))

            Return signedXml1.CheckSignature(rsaKey)

        Catch
            Return False
        End Try
    End Function

#End Region

#Region " Compare Address String "

    ''' <summary>
    ''' Formats a 6-byte hardware address as lowercase dashed hex, e.g. bytes 0,26,43,60,77,94 give
    ''' "00-1a-2b-3c-4d-5e", which callers uppercase. Any other length, or Nothing, gives an empty
    ''' string.
    ''' </summary>
    Private Function GetAddressString(bytes() As Byte) As String
        If Not bytes Is Nothing AndAlso bytes.Length = 6 Then
            Return _
            bytes(0).ToString("x2", Globalization.CultureInfo.InvariantCulture) & "-" _
            & bytes(1).ToString("x2", Globalization.CultureInfo.InvariantCulture) & "-" _
            & bytes(2).ToString("x2", Globalization.CultureInfo.InvariantCulture) & "-" _
            & bytes(3).ToString("x2", Globalization.CultureInfo.InvariantCulture) & "-" _
            & bytes(4).ToString("x2", Globalization.CultureInfo.InvariantCulture) & "-" _
            & bytes(5).ToString("x2", Globalization.CultureInfo.InvariantCulture)
        End If
        Return String.Empty
    End Function

#End Region

#Region " Get Machine Domain/Machine Name "

    ''' <summary>
    ''' Qualifies the host name with the machine's domain: host "srv01" with domain "corp.example"
    ''' gives "srv01.corp.example", and a host already ending in the domain is returned unchanged.
    ''' Without a domain it appends a ".local" suffix from GetDnsSuffix. It returns Nothing when
    ''' there is no suffix or any lookup throws.
    ''' </summary>
    Friend Function GetFullComputerName() As String
        Try

            Dim domainName As String = IPGlobalProperties.GetIPGlobalProperties().DomainName.Trim()
            Dim hostName As String = Dns.GetHostName().Trim()

            If Not String.IsNullOrEmpty(domainName) Then

                If Not hostName.EndsWith(domainName, StringComparison.InvariantCultureIgnoreCase) Then

                    Return hostName & "." & domainName

                Else

                    Return hostName

                End If

            Else

                Dim dnsSuffix As String = GetDnsSuffix()

                If Not String.IsNullOrEmpty(dnsSuffix) Then

                    Return hostName & "." & dnsSuffix

                Else

                    Return Nothing

                End If

            End If

        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the DNS suffix of the first adapter whose suffix ends in ".local" in any case, or an
    ''' empty string when none matches or enumeration throws.
    ''' </summary>
    Private Function GetDnsSuffix() As String
        Try

            Dim networkInterfaces As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()
            Dim nic As NetworkInterface = networkInterfaces.FirstOrDefault(Function(n) n.GetIPProperties().DnsSuffix.ToLower().EndsWith(".local"))

            If nic Is Nothing Then Return String.Empty

            Dim dnsSuffix As String = nic.GetIPProperties().DnsSuffix

            Return dnsSuffix

        Catch
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the trimmed IP domain name, or Nothing when it is empty or the lookup throws.
    ''' </summary>
    Friend Function GetDomainName() As String
        Dim domainName As String, machineName As String
        Try

            domainName = IPGlobalProperties.GetIPGlobalProperties().DomainName.Trim()

            If Not String.IsNullOrEmpty(domainName) Then Return domainName

            machineName = Nothing

            Return machineName

        Catch
            Return Nothing
        End Try
    End Function

#End Region

#Region " Get PCLID "

    ''' <summary>
    ''' Picks one adapter's MAC address to identify this machine, in the uppercase dashed form that
    ''' IsLicenseValid matches pclid against. The WMI pass ranks adapters whose description contains
    ''' "PCI", keyed by SettingID, which is later matched against NetworkInterface.Id.
    ''' </summary>
    Friend Function GetPrimaryMacAddress() As String

        Dim dict As New Dictionary(Of String, Integer)

        Try
            Using networkConfigs As New ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration")
                For Each och In networkConfigs.Get()
                    Dim mo As ManagementBaseObject = CType(och, ManagementBaseObject)

                    Dim ethernet As String = mo.Item("SettingID").ToString()

                    Dim description As String = mo.Item("Description").ToString()

                    ' 10000 is the rank for an adapter without a service name. Integer.TryParse
                    ' sets order to 0 when the name is not a number, so 10000 survives only for a
                    ' null or DBNull value.
                    Dim order As Integer = 10000

                    If Not mo.Item("ServiceName") Is Nothing AndAlso Not IsDBNull(mo.Item("ServiceName")) Then

                        Integer.TryParse(mo.Item("ServiceName").ToString(), order)

                    End If

                    ' A duplicate SettingID makes Add throw. The empty Catch then ends the WMI
                    ' pass, keeping the entries added so far, and ranking continues with them.
                    If description.Contains("PCI") Then dict.Add(ethernet, order)

                Next
            End Using
        Catch

        End Try

        ' Only types from GetBoundTypes count, ordered by IPv4 interface index. These queries are
        ' lazy, so each FirstOrDefault below enumerates the adapters again.
        Dim nicOrderingByIndexQuery = NetworkInterface _
                                        .GetAllNetworkInterfaces() _
                                        .Where(Function(n) GetBoundTypes().Contains(n.NetworkInterfaceType)) _
                                        .OrderBy(Function(n) GetInterfaceIndexNumber(n))

        ' Keeps only adapters found in the WMI pass, ordered by their rank; OrderBy is stable, so
        ' equal ranks keep index order.
        Dim nicOrderingByDescriptionQuery = nicOrderingByIndexQuery.Where(Function(ni) (dict.ContainsKey(ni.Id))).OrderBy(Function(ni) (GetInterfaceServiceOrder(ni.Id, dict)))

        Dim rankedWiredAdapter As NetworkInterface = nicOrderingByDescriptionQuery _
                                                        .Where(Function(n) n.NetworkInterfaceType <> NetworkInterfaceType.Wireless80211) _
                                                        .FirstOrDefault()

        Dim rankedWirelessAdapter As NetworkInterface = nicOrderingByDescriptionQuery _
                                                        .Where(Function(n) n.NetworkInterfaceType = NetworkInterfaceType.Wireless80211) _
                                                        .FirstOrDefault()

        Dim wiredAdapter As NetworkInterface = nicOrderingByIndexQuery _
                                                .Where(Function(n) n.NetworkInterfaceType <> NetworkInterfaceType.Wireless80211) _
                                                .FirstOrDefault()

        Dim enabledWirelessAdapter As NetworkInterface = nicOrderingByIndexQuery _
                                                        .Where(Function(n)
                                                                   Return (n.NetworkInterfaceType = NetworkInterfaceType.Wireless80211 _
                                                                        And n.OperationalStatus = OperationalStatus.Up)
                                                               End Function) _
                                                        .FirstOrDefault()

        ' Preference order: ranked wired adapter, ranked wireless adapter, the first wireless
        ' adapter that is up, then the first wired adapter by index. "Wired" here means any bound
        ' type other than Wireless80211. Nothing is returned when no bound adapter exists.
        If rankedWiredAdapter IsNot Nothing Then Return GetAddressString(rankedWiredAdapter.GetPhysicalAddress().GetAddressBytes()).ToUpper()

        If rankedWirelessAdapter IsNot Nothing Then Return GetAddressString(rankedWirelessAdapter.GetPhysicalAddress().GetAddressBytes()).ToUpper()

        If enabledWirelessAdapter IsNot Nothing Then Return GetAddressString(enabledWirelessAdapter.GetPhysicalAddress().GetAddressBytes()).ToUpper()

        If wiredAdapter IsNot Nothing Then Return GetAddressString(wiredAdapter.GetPhysicalAddress().GetAddressBytes()).ToUpper()

        Return Nothing

    End Function

    ''' <summary>
    ''' Finds the adapter whose formatted MAC matches the given pclid, ignoring case, and returns
    ''' its description, or Nothing when none matches.
    ''' </summary>
    Friend Function GetInterfaceDescription(ByVal pclid As String) As String

        Dim hexPclid As String = pclid

        Dim nic As NetworkInterface = NetworkInterface _
                                        .GetAllNetworkInterfaces() _
                                        .Where(Function(n) _
                                                    GetAddressString( _
                                                        n.GetPhysicalAddress().GetAddressBytes() _
                                                    ).ToUpper() = hexPclid.ToUpper()) _
                                        .FirstOrDefault()

        If nic IsNot Nothing Then Return nic.Description

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns 10000 when the adapter's IPv4 properties cannot be read, placing it after adapters
    ''' with smaller indexes.
    ''' </summary>
    Private Function GetInterfaceIndexNumber(ByVal ni As NetworkInterface) As Integer

        Try
            Dim index As Integer = ni.GetIPProperties().GetIPv4Properties().Index

            Return index

        Catch

            Return 10000

        End Try

    End Function

    ''' <summary>
    ''' Adapters missing from the WMI ranking get 10000, the same default rank used there.
    ''' </summary>
    Private Function GetInterfaceServiceOrder(ByVal id As String, ByVal dict As Dictionary(Of String, Integer)) As Integer
        If dict.ContainsKey(id) Then

            Return dict(id)

        Else

            Return 10000

        End If
    End Function

    'Note: Do not exclude any other network interface types other than those found in this method
    'or add any other network interface types to this method.
    '
    'These are the only types allowed to ensure license keys issued previously remain valid.
    Private Function GetBoundTypes() As NetworkInterfaceType()
        Return {
            NetworkInterfaceType.Ethernet _
            , NetworkInterfaceType.Ethernet3Megabit _
            , NetworkInterfaceType.FastEthernetFx _
            , NetworkInterfaceType.FastEthernetT _
            , NetworkInterfaceType.GigabitEthernet _
            , NetworkInterfaceType.Wireless80211 _
            }
    End Function

#End Region

#Region " Load Functions "

    ''' <summary>
    ''' Records the edition and licensed assembly name before validation, so these fields change
    ''' even when the license then fails. A malformed AssemblyName value throws, and the callers
    ''' turn that into False.
    ''' </summary>
    Private Function Load(ByVal document As XmlDocument) As Boolean

        If document.GetElementsByTagName("edition").Count > 0 Then
            m_Edition = document.GetElementsByTagName("edition")(0).InnerText
        Else
            m_Edition = Nothing
        End If

        If document.GetElementsByTagName("AssemblyName").Count > 0 Then
            m_LicensedAssembly = New AssemblyName(document.GetElementsByTagName("AssemblyName")(0).InnerText)
        Else
            m_LicensedAssembly = Nothing
        End If

        Return IsLicenseValid(document)

    End Function

    Private Function LoadFile(ByVal path As String) As Boolean
        Try

            Dim document As New XmlDocument
            ' Clearing the resolver stops the parser from fetching external DTDs or entities.
            document.XmlResolver = Nothing
            document.LoadXml(File.ReadAllText(path, Encoding.UTF8))

            Return Load(document)

        Catch
            Return False
        End Try
    End Function

    Private Function LoadXml(ByVal licenseXml As String) As Boolean
        Try

            Dim document As New XmlDocument
            document.XmlResolver = Nothing
            document.LoadXml(licenseXml)

            Return Load(document)

        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A configured path takes precedence, and m_LicenseXml is then ignored. If that path fails,
    ''' the default file is tried rather than the XML string.
    ''' </summary>
    Private Function ValidateLicense() As Boolean
        If Not String.IsNullOrEmpty(m_LicensePath) Then
            Dim licenseFilePath As String = ResolveLicensePath(m_LicensePath, FileScope.Any)

            If File.Exists(licenseFilePath) AndAlso LoadFile(licenseFilePath) Then
                Return True
            End If
        ElseIf Not String.IsNullOrEmpty(m_LicenseXml) AndAlso LoadXml(m_LicenseXml) Then
            Return True
        End If

        'Validate License File with default path placed in the AllUsers:Application Data folder
        Return LoadFile(GetLicenseFilePath())
    End Function

#End Region

#Region " Designer Assignments "

    Friend Sub SetLicenseFilePath(ByVal licensePath As String)
        m_LicensePath = licensePath
    End Sub

    Friend Sub SetLicenseXml(ByVal licenseXml As String)
        m_LicenseXml = licenseXml
    End Sub

#End Region

#Region " Exposed Properties "

    Friend Sub ValidateAssembly(ByVal licensedAssemblyName As String)
        ' Revalidates on first use and whenever more than 120 minutes have passed since the last
        ' success. Within that window, a changed path or XML string has no effect.
        If m_DateValidated.Equals(Date.MinValue) OrElse Now.Subtract(m_DateValidated).TotalMinutes > 120 Then
            If ValidateLicense() Then
                m_DateValidated = Now
            Else
                ' Every failure, whatever its cause, is reported with this expiry message.
                Throw New LicenseException("Your license has expired.")
            End If
        End If

        ' When the license names an assembly, the caller's assembly name must equal it ignoring
        ' case, and KeyTokenComparer.ds must return True for the two public key tokens.
        If m_LicensedAssembly IsNot Nothing Then
            Dim assembly As New AssemblyName(licensedAssemblyName)

            If String.Compare(m_LicensedAssembly.Name, assembly.Name, StringComparison.InvariantCultureIgnoreCase) <> 0 _
                OrElse Not KeyTokenComparer.ds(m_LicensedAssembly.GetPublicKeyToken(), assembly.GetPublicKeyToken()) Then
                Throw New LicenseException(String.Format("License not valid for the {0} component.", assembly.Name))
            End If
        End If
    End Sub

    ''' <summary>
    ''' An absent edition allows every component. "free" in any case refuses every component,
    ''' "limited" refuses only those in m_Components, and any other edition allows all.
    ''' </summary>
    Friend Sub CheckProduct(ByVal component As ConnectionMode)

        If m_Edition Is Nothing Then Exit Sub

        Dim edition As String = m_Edition.ToLower()

        Select Case edition

            Case "free"
                Throw New LicenseException(String.Format("Your license does not permit use of the {0} " & _
                                                "component. Please contact Fabrikam Software Ltd. to purchase a license.",
                                                GetComponentName(component)))

            Case "limited"
                If m_Components.Contains(component) Then
                    Throw New LicenseException(String.Format("Your license does not permit use of this {0} " & _
                                                    "component. Please contact Fabrikam Software Ltd. to purchase a license.",
                                                    GetComponentName(component)))
                End If

        End Select

    End Sub

    'Does not localize
    Private Function GetComponentName(ByVal component As ConnectionMode) As String

        ' Maps a component to the fixed name shown in license exception messages; components not
        ' listed here get "Unknown Name".
        Select Case component

            Case ConnectionMode.CrystalDecisions_CrystalReports_engine
                Return "CrystalDecisions.CrystalReports.engine"

            Case ConnectionMode.V5Connector
                Return "Renlavex.SharePointConnector.V5Connector"

            Case ConnectionMode.V6Connector
                Return "Renlavex.SharePointConnector.V6Connector"

            Case ConnectionMode.WebServices
                Return "Renlavex.SharePointConnector.WebServicesConnector"

            Case ConnectionMode.ClientObjectModel
                Return "Renlavex.SharePointConnector.ClientObjectModelConnector"

            Case ConnectionMode.V7Connector
                Return "Renlavex.SharePointConnector.V7Connector"

            Case ConnectionMode.dtSearch
                Return "Renlavex.SharePointConnector.dtSearchLoader"

            Case ConnectionMode.XLPackage
                Return "OfficeOpenXML.Core.ExcelPackage"

            Case ConnectionMode.HtmlAgilityPack
                Return "HtmlAgilityPack.HtmlNode"

            Case Else
                Return "Unknown Name"
        End Select

    End Function

#End Region

End Module
