Imports System.IO
Imports System.Xml
Imports Microsoft.Win32
Imports Renlavex.SharePointConnector
Imports Xunit

''' <summary>
''' Runs the installer against a copy of this runtime's machine.config, found through the
''' InstallRoot value that Mono's registry emulation keeps in its own store.
''' </summary>
Public Class CustomInstallerTests

    Private Const FrameworkKey As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\.NETFramework"

    Private Shared Function ProviderEntries(ByVal machineConfig As String) As XmlNodeList
        Dim document As New XmlDocument()
        document.Load(machineConfig)
        Return document.SelectNodes("//DbProviderFactories/add[@invariant='Renlavex.SharePointConnector' and @type='Renlavex.SharePointConnector.Data.SharePointFactory, " & GetType(CustomInstaller).Assembly.FullName & "']")
    End Function

    ''' <summary>
    ''' InstallRoot names the 32-bit framework folder, as on Windows; the runtime's version folder
    ''' under it and under its 64-bit sibling each hold a machine.config.
    ''' </summary>
    <Fact>
    Public Sub InstallAddsTheProviderAndUninstallRemovesIt()
        Dim frameworks As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim root As String = Path.Combine(frameworks, "Framework") & Path.DirectorySeparatorChar
        Dim machineConfig As String = Path.Combine(root, "v4.0.30319", "Config", "machine.config")
        Dim machineConfig64 As String = Path.Combine(frameworks, "Framework64", "v4.0.30319", "Config", "machine.config")
        For Each config As String In {machineConfig, machineConfig64}
            Directory.CreateDirectory(Path.GetDirectoryName(config))
            File.Copy(System.Runtime.InteropServices.RuntimeEnvironment.SystemConfigurationFile, config)
        Next
        Dim previousRoot As Object = Registry.GetValue(FrameworkKey, "InstallRoot", Nothing)
        Registry.SetValue(FrameworkKey, "InstallRoot", root)
        Try
            Dim installer As New CustomInstaller()

            installer.Install(New Hashtable())
            Assert.Equal(1, ProviderEntries(machineConfig64).Count)
            Dim entry As XmlElement = ProviderEntries(machineConfig).Cast(Of XmlElement)().Single()
            ' The entry loads the factory as a config's DbProviderFactories row does.
            Dim row As System.Data.DataRow = System.Data.Common.DbProviderFactories.GetFactoryClasses().NewRow()
            row("InvariantName") = entry.GetAttribute("invariant")
            row("AssemblyQualifiedName") = entry.GetAttribute("type")
            Assert.IsType(Of Data.SharePointConnection)(System.Data.Common.DbProviderFactories.GetFactory(row).CreateConnection())

            installer.Uninstall(Nothing)
            Assert.Equal(0, ProviderEntries(machineConfig).Count)
            Assert.Equal(0, ProviderEntries(machineConfig64).Count)
        Finally
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\.NETFramework", True)
                If previousRoot Is Nothing Then key.DeleteValue("InstallRoot") Else key.SetValue("InstallRoot", previousRoot)
            End Using
            Directory.Delete(frameworks, True)
        End Try
    End Sub

End Class
