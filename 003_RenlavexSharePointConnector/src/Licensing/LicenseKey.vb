Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml

Namespace Licensing

    ''' <summary>
    ''' Only LoadKey creates instances, and all properties are read-only. A key therefore reflects
    ''' the document as it was when loaded.
    ''' </summary>
    Public Class LicenseKey

        Private m_Name As String
        Private m_Company As String
        Private m_SerialNumber As String
        Private m_LicenseType As String
        Private m_Version As Version
        Private m_Assembly As AssemblyName
        Private m_Application As String

        Private m_ApplicationFile As String

        Private m_MacAddress As String
        Private m_Fqdn As String
        Private m_Domain As String
        Private m_Expires As Date
        ''' <summary>
        ''' Set once from LicenseChecker at load time and never rechecked.
        ''' </summary>
        Private m_IsValid As Boolean = False

        Private Sub New()
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property Company() As String
            Get
                Return m_Company
            End Get
        End Property

        Public ReadOnly Property SerialNumber() As String
            Get
                Return m_SerialNumber
            End Get
        End Property

        Public ReadOnly Property LicenseType() As String
            Get
                Return m_LicenseType
            End Get
        End Property

        Public ReadOnly Property Version() As Version
            Get
                Return m_Version
            End Get
        End Property

        Public ReadOnly Property Assembly() As AssemblyName
            Get
                Return m_Assembly
            End Get
        End Property

        Public ReadOnly Property Application() As String
            Get
                Return m_Application
            End Get
        End Property

        Public ReadOnly Property ApplicationFile() As String
            Get
                Return m_ApplicationFile
            End Get
        End Property

        Public ReadOnly Property MacAddress() As String
            Get
                Return m_MacAddress
            End Get
        End Property

        Public ReadOnly Property Fqdn() As String
            Get
                Return m_Fqdn
            End Get
        End Property

        Public ReadOnly Property Domain() As String
            Get
                Return m_Domain
            End Get
        End Property

        Public ReadOnly Property Expires() As Date
            Get
                Return m_Expires
            End Get
        End Property

        Public ReadOnly Property IsValid() As Boolean
            Get
                Return m_IsValid
            End Get
        End Property

        ''' <summary>
        ''' Loads a license key from a license XML document
        ''' </summary>
        ''' <param name="document">License XML document, organized as the licensing tool writes it</param>
        ''' <returns>The license key read from the document</returns>
        Private Shared Function LoadKey(ByVal document As XmlDocument) As LicenseKey

            ' userName, company, serialNumber and expirationDate are mandatory. If one is missing,
            ' item (0) is Nothing and InnerText throws, which LoadFromXml turns into Nothing. Each
            ' tag reads only its first match, wherever it is nested.
            Dim key As New LicenseKey()

            ''Base data
            key.m_Name = document.GetElementsByTagName("userName")(0).InnerText
            key.m_Company = document.GetElementsByTagName("company")(0).InnerText
            key.m_SerialNumber = document.GetElementsByTagName("serialNumber")(0).InnerText
            If document.GetElementsByTagName("licenseType").Count > 0 Then
                key.m_LicenseType = document.GetElementsByTagName("licenseType")(0).InnerText
            End If

            '' May be null
            If document.GetElementsByTagName("version").Count > 0 Then
                Dim v As String = document.GetElementsByTagName("version")(0).InnerText
                Select Case v.Split("."c).Count
                    Case 1 : v &= ".0.0"
                    Case 2 : v &= ".0"
                    Case 3 : v &= ".0"
                End Select
                key.m_Version = New Version(v)
            End If

            If document.GetElementsByTagName("assembly").Count > 0 Then
                key.m_Assembly = New AssemblyName(document.GetElementsByTagName("assembly")(0).InnerText)
            End If

            If document.GetElementsByTagName("productName").Count > 0 Then
                key.m_Application = document.GetElementsByTagName("productName")(0).InnerText
            Else
                ' Default product name when the document has none.
                key.m_Application = "SharePointConnector"
            End If

            If document.GetElementsByTagName("applicationFile").Count > 0 Then
                key.m_ApplicationFile = document.GetElementsByTagName("applicationFile")(0).InnerText
            Else
                ' Default file name, also used by InstallLicense for the written file.
                key.m_ApplicationFile = "SharePointConnector.lsc"
            End If

            If document.GetElementsByTagName("macAddress").Count > 0 Then
                ' Upper-cased with the current culture.
                key.m_MacAddress = document.GetElementsByTagName("macAddress")(0).InnerText.ToUpper()
            End If

            If document.GetElementsByTagName("fqdn").Count > 0 Then
                key.m_Fqdn = document.GetElementsByTagName("fqdn")(0).InnerText
            End If

            If document.GetElementsByTagName("domain").Count > 0 Then
                key.m_Domain = document.GetElementsByTagName("domain")(0).InnerText
            End If


            ' The result of TryParseExact is ignored. A date not in yyyy-MM-dd leaves Expires at
            ' Date.MinValue, which ToString reports as "Non-Expiring".
            Date.TryParseExact(document.GetElementsByTagName("expirationDate")(0).InnerText, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, key.m_Expires)
            ' Validity is judged on the whole document, not on the fields read above.
            key.m_IsValid = LicenseChecker.IsLicenseValid(document)

            Return key

        End Function


        ''' <summary>
        ''' Loads a document from XML to a license key
        ''' </summary>
        ''' <param name="xml">License XML document, organized as the licensing tool writes it</param>
        ''' <returns>The license key, or Nothing if the XML can not be read</returns>
        ''' <example>
        ''' Dim key As LicenseKey = LicenseKey.LoadFromXml(myXmlAsString)
        ''' </example>
        Public Shared Function LoadFromXml(ByVal xml As String) As LicenseKey
            Try
                Dim document As New XmlDocument()
                ' No resolver, so external DTDs and entities are not fetched while loading.
                document.XmlResolver = Nothing
                document.LoadXml(xml)

                Dim key As LicenseKey = LoadKey(document)

                Return key
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Loads a document from XML to a license key
        ''' </summary>
        ''' <param name="fileName">License filename, will be suited to scope if requested</param>
        ''' <returns></returns>
        ''' <remarks>This method tests for license validity and loads info from the document if possible. This method does not raise any XML
        ''' load error, so a valid document must have all mandatory LicenseKey fields. Returning a key won't guarantee you are covered,
        ''' check <see cref="IsValid"/>.
        ''' </remarks>
        ''' <example>
        ''' Dim key As LicenseKey = LicenseKey.LoadFromFile("D:\MyFolder\myLicense.lsc", FileScope.File)
        ''' </example>
        Public Overloads Shared Function LoadFromFile(ByVal fileName As String, ByVal scope As FileScope) As LicenseKey
            ' LicenseChecker maps the name to a path according to scope.
            Dim filePath As String = LicenseChecker.ResolveLicensePath(fileName, scope)

            ' File.Exists is also False for a null path or one the process cannot read.
            If File.Exists(filePath) Then

                Return LoadFromXml(File.ReadAllText(filePath, Encoding.UTF8))
            End If
            Return Nothing 'Nothing is part of the contract (file not found)
        End Function

        ''' <summary>
        ''' Loads a document from XML to a license key using the default license file
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>This method tests for license validity and loads info from the document if possible. This method does not raise any XML
        ''' load error, so a valid document must have all mandatory LicenseKey fields. Returning a key won't guarantee you are covered,
        ''' check <see cref="IsValid"/>.</remarks>
        ''' <example>
        ''' Dim key As LicenseKey = LicenseKey.LoadDefault()
        ''' </example>
        Public Overloads Shared Function LoadDefault() As LicenseKey

            Dim fileName As String = LicenseChecker.GetLicenseFilePath()

            If File.Exists(fileName) Then
                Return LoadFromXml(File.ReadAllText(fileName, Encoding.UTF8))
            End If
            Return Nothing 'Nothing is part of the contract (file not found)
        End Function

        ''' <summary>
        ''' Returns the default license folder
        ''' </summary>
        ''' <returns></returns>
        ''' <example>
        ''' Dim key As LicenseKey = LicenseKey.LoadFromFile(LicenseKey.DefaultLicenseFolder, FileScope.File )
        ''' </example>
        Public Shared ReadOnly Property DefaultLicenseFolder() As String
            Get
                Return LicenseChecker.GetCommonDataDirectory()
            End Get
        End Property
        ''' <summary>
        ''' Returns the default name for a license file (no path associated)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <example>
        ''' Dim key As LicenseKey = LicenseKey.LoadFromFile(LicenseKey.DefaultLicenseFilename, FileScope.File)
        ''' </example>
        Public Shared ReadOnly Property DefaultLicenseFilename() As String
            Get
                Return LicenseChecker.GetLicenseFileName()
            End Get
        End Property

        ''' <summary>
        ''' Installs a validated license into a folder for an application
        ''' </summary>
        ''' <param name="xml">XML document containing the License XML document, organized as the licensing tool writes it</param>
        ''' <param name="folder">Folder where the license file will be created</param>
        ''' <remarks></remarks>
        ''' <example>This example checks a license document is valid and installs it. If not an exception will be thrown
        ''' LicenseKey.InstallLicense(myXmlAsString, LicenseKey.DefaultLicenseFolder)
        ''' </example>
        Public Shared Sub InstallLicense(ByVal xml As String, ByVal folder As String)
            ' The document is parsed and checked before anything is written, so an invalid license
            ' never reaches disk.
            Dim key As LicenseKey = LoadFromXml(xml)

            If key Is Nothing OrElse Not key.IsValid Then
                Throw New ArgumentException("No license file found or invalid license", "licenseFileName")
            End If

            If Not Directory.Exists(folder) Then
                Throw New ArgumentException("Folder for installing not found", "folder")
            End If

            ' Trailing backslashes are trimmed so "C:\Lic\" and "C:\Lic" give the same path. The
            ' caller's XML is written unchanged, with a UTF-8 byte order mark, over any existing
            ' file.
            File.WriteAllText(folder.TrimEnd(New Char() {"\"c}) & "\" & key.ApplicationFile, xml, Encoding.UTF8)
        End Sub


        ''' <summary>
        ''' Return the current fqdn
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetFqdn() As String
            Return LicenseChecker.GetFullComputerName()
        End Function

        ''' <summary>
        ''' Return the Domain
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetDomain() As String
            Return LicenseChecker.GetDomainName()
        End Function

        ''' <summary>
        ''' Returns the mac of the primary network card
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetFirstMacAddress() As String
            Return LicenseChecker.GetPrimaryMacAddress()
        End Function

        ''' <summary>
        ''' Returns the name of a device given its mac address
        ''' </summary>
        ''' <param name="mac"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetDeviceName(ByVal mac As String) As String
            Return LicenseChecker.GetInterfaceDescription(mac)
        End Function


        ''' <summary>
        ''' Returns a human-readable, short description of the key
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function ToString() As String
            ' Date's default, 0001-01-01, stands for no expiration date.
            Return String.Format("Application: {0}, Valid until: {1}", Me.Application, If(Expires <> Nothing, Expires.ToString("yyyy-MM-dd"), "Non-Expiring"))
        End Function

    End Class
End Namespace
