Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Xml
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Project Setup class, used to install and configure the connector provider when installing the connector.
''' </summary>
<RunInstaller(true)> _
Public NotInheritable Class CustomInstaller
    Inherits Installer

    ''' <summary>
    ''' Throws when the InstallRoot registry value is missing, before any machine.config is
    ''' touched.
    ''' </summary>
    Private Shared Sub RegisterProvider(ByVal net As String)
        Dim regValue = Registry.GetValue(
            "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\.NETFramework", "InstallRoot", Nothing)

        If (regValue Is Nothing) Then

            Throw New Exception(
               String.Format("InstallRoot for the {0} was not found", net))

        End If

        Dim fwDir As String = regValue.ToString()
        RegisterProvider(fwDir, net)

        ' Drops the root's trailing separator and appends "64", so a root of "...\Framework\" also
        ' registers the 64-bit "...\Framework64\" folder where it exists.
        fwDir = fwDir.Substring(0, fwDir.Length - 1)
        fwDir = String.Format("{0}64{1}", fwDir, Path.DirectorySeparatorChar)
        If Directory.Exists(fwDir) Then
            RegisterProvider(fwDir, net)
        End If
    End Sub

    Private Shared Sub RegisterProvider(ByVal installRoot As String, ByVal net As String)
        ' For example, root "C:\Windows\Microsoft.NET\Framework\" and "v4.0.30319" give
        ' "C:\Windows\Microsoft.NET\Framework\v4.0.30319\Config\machine.config"; reading throws if
        ' that file is absent.
        Dim path As String = String.Format("{0}{1}\Config\machine.config", installRoot, net)
        Dim SR As New StreamReader(path)
        Dim xmlString As String = SR.ReadToEnd()
        SR.Close()

        Dim XD As New XmlDocument()
        XD.LoadXml(xmlString)

        Dim providerFac As XmlElement = CType(XD.CreateNode(XmlNodeType.Element, "add", String.Empty),  _
                                              XmlElement)

        ' Install matches existing entries by this name, while uninstall matches by this
        ' invariant, so changing either value breaks the other path.
        providerFac.SetAttribute("invariant", "Renlavex.SharePointConnector")
        providerFac.SetAttribute("name", "SharePoint Database Connector (SharePoint)")

        Dim asyQualified As String = System.Reflection.Assembly.GetExecutingAssembly().FullName
        providerFac.SetAttribute("type", "Renlavex.SharePointConnector.Data.SharePointFactory, " & asyQualified)

        providerFac.SetAttribute("description", asyQualified)
        ' Only the first DbProviderFactories element is used; if there is none, the index
        ' yields Nothing and the loop below throws.
        Dim providerNodes = XD.GetElementsByTagName("DbProviderFactories")

        For Each node As XmlNode In providerNodes(0).ChildNodes 'remove incase it already exists, then replace (this ok for upgrade scenarios... as they are uninstalled and then installed)
            If (Not node.Attributes Is Nothing) Then
                Dim attrib As XmlAttribute
                For Each attrib In node.Attributes
                    If (attrib.Name = "name" AndAlso attrib.Value = "SharePoint Database Connector (SharePoint)") Then
                        providerNodes(0).RemoveChild(node)
                        Exit For
                    End If
                Next
            End If
        Next
        providerNodes(0).AppendChild(providerFac)

        ' Overwrites machine.config in place, reformatted with indentation.
        Dim stmWriter As New XmlTextWriter(path, Nothing)
        stmWriter.Formatting = Formatting.Indented
        XD.Save(stmWriter)
        stmWriter.Flush()
        stmWriter.Close()
    End Sub

    Public Overrides Sub Install(ByVal stateSaver As IDictionary)

        ' The base step runs first, so if it throws, machine.config is left untouched.
        MyBase.Install(stateSaver)

        ' The running runtime's major version picks the runtime folder: 2 uses "v2.0.50727" and 4
        ' uses "v4.0.30319". Any other version registers nothing.
        If Environment.Version.Major = 2 Then
            RegisterProvider("v2.0.50727")
        End If

        If Environment.Version.Major = 4 Then
            RegisterProvider("v4.0.30319")
        End If
    End Sub

    Private Shared Sub UnRegisterProvider(ByVal net As String)
        Dim regValue = Registry.GetValue(
            "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\.NETFramework", "InstallRoot", Nothing)

        If (regValue Is Nothing) Then

            Throw New Exception(
               String.Format("InstallRoot for the {0} was not found", net))

        End If

        Dim fwDir As String = regValue.ToString()
        UnRegisterProvider(fwDir, net)

        fwDir = fwDir.Substring(0, fwDir.Length - 1)
        fwDir = String.Format("{0}64{1}", fwDir, Path.DirectorySeparatorChar)
        If Directory.Exists(fwDir) Then
            UnRegisterProvider(fwDir, net)
        End If
    End Sub

    Private Shared Sub UnRegisterProvider(ByVal installRoot As String, ByVal net As String)
        Dim path As String = String.Format("{0}{1}\Config\machine.config", installRoot, net)
        Dim SR As New StreamReader(path)
        Dim xmlString As String = SR.ReadToEnd()
        SR.Close()

        Dim XD As New XmlDocument()
        XD.LoadXml(xmlString)

        Dim providerNodes = XD.GetElementsByTagName("DbProviderFactories")

        For Each node As XmlNode In providerNodes(0).ChildNodes 'remove incase it already exists, then replace (this ok for upgrade scenarios... as they are uninstalled and then installed)

            If (Not node.Attributes Is Nothing) Then

                ' Removes the first entry whose invariant equals the one set during install. A
                ' child without one, such as a clear element, is passed over.
                If (node.Attributes("invariant") IsNot Nothing AndAlso node.Attributes("invariant").Value = "Renlavex.SharePointConnector") Then
                    providerNodes(0).RemoveChild(node)
                    Exit For
                End If
            End If
        Next

        Dim stmWriter As New XmlTextWriter(path, Nothing)
        stmWriter.Formatting = Formatting.Indented
        XD.Save(stmWriter)
        stmWriter.Flush()
        stmWriter.Close()
    End Sub

    Public Overrides Sub Uninstall(ByVal savedState As IDictionary)

        ' Base uninstall runs before the provider entry is removed.
        MyBase.Uninstall(savedState)

        If Environment.Version.Major = 2 Then
            UnRegisterProvider("v2.0.50727")
        End If

        If Environment.Version.Major = 4 Then
            UnRegisterProvider("v4.0.30319")
        End If
    End Sub
End Class
