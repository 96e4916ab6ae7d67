Imports System.IO
Imports System.ServiceModel
Imports ValraFen
Imports Xunit

''' <summary>
''' ValraFen's jobs through its own forms and key store. The store sits under the user's application
''' data, which Mono takes from XDG_CONFIG_HOME: each test points it at a fresh folder. The forms
''' need an X display (xvfb-run).
''' </summary>
Public Class ValraFenTests
    Implements IDisposable

    ''' <summary>
    ''' A new folder name for each test instance, so no key store is shared between tests.
    ''' </summary>
    Private ReadOnly home As String = Path.Combine(Path.GetTempPath(), "valrafen-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Dispose deletes the folder but not the variable; the next instance's constructor
        ' overwrites it.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The folder only exists if the test stored something.
        If Directory.Exists(home) Then Directory.Delete(home, True)
    End Sub

    ''' <summary>
    ''' An unsigned key document: LicenseKey reads it, and its licence check fails.
    ''' </summary>
    Private Shared Function KeyXml(ByVal serial As String, ByVal kind As String, ByVal expires As Date) As String
        ' The expiry is written as yyyy-MM-dd, and there is no signature element.
        Return String.Format("<license><userName>Ann</userName><company>Example</company><serialNumber>{0}</serialNumber>" &
                             "<licenseType>{1}</licenseType><expirationDate>{2:yyyy-MM-dd}</expirationDate></license>", serial, kind, expires)
    End Function

    Private Shared Function ShowList() As MainForm
        ' The form is never shown; RefreshLicenseList alone fills the list and sets the register
        ' button.
        Dim form As New MainForm()
        form.RefreshLicenseList()
        Return form
    End Function

    <Fact>
    Public Sub ListsTheCurrentKeyFirstThenTheLogNewestFirst()
        Dim form As MainForm = ShowList()
        ' An empty store gives a single text item, and the button's Tag is "DEFAULT".
        Assert.Equal({"No license key!"}, form.LicenseKeyList.Items.Cast(Of Object).Select(Function(i) i.ToString()))
        Assert.Equal("DEFAULT", form.RegisterButton.Tag)

        NetworkInfo.ImportLicenseKeyData(KeyXml("A", "Full", Today.AddDays(100)))
        NetworkInfo.ImportLicenseKeyData(KeyXml("B", "Full", Today.AddDays(300)))
        NetworkInfo.ImportLicenseKeyData(KeyXml("C", "Full", Today.AddDays(200)))
        form = ShowList()

        Dim listed = form.LicenseKeyList.Items.Cast(Of NetworkInfo)().ToList()
        ' C was imported last, so it is current even though B expires later. The log entries
        ' follow it newest first: B, then A.
        Assert.Equal({"C", "B", "A"}, listed.Select(Function(k) k.ActivationKey))
        Assert.Equal({"Current", "Log", "Log"}, listed.Select(Function(k) k.Status))
        ' ToString shows the application and the current key's expiry date.
        Assert.Equal("Application: SharePointConnector, Valid until: " & Today.AddDays(200).ToString("yyyy-MM-dd"), listed(0).ToString())
    End Sub

    <Theory>
    <InlineData("Full", 400, "TRIAL", True, "Convert to Shareware Edition")>
    <InlineData("Shareware", 10, "EXPIRES", True, "Renew now (10 days remaining)")>
    <InlineData("Shareware", -5, "EXPIRES", True, "Renew now")>
    <InlineData("Shareware", 45, "EXPIRES", False, "Renew now (15 days past expiration)")>
    <InlineData("Other", 10, Nothing, False, "Generate Activation Key")>
    Public Sub RegisterButtonFollowsTheCurrentKeyKind(ByVal kind As String, ByVal daysLeft As Integer, ByVal tag As String, ByVal enabled As Boolean, ByVal text As String)
        ' The imported key becomes current, and its kind and days left set the button's Tag,
        ' Enabled and Text as each row lists.
        NetworkInfo.ImportLicenseKeyData(KeyXml("K", kind, Today.AddDays(daysLeft)))

        Dim form As MainForm = ShowList()

        Assert.Equal(tag, form.RegisterButton.Tag)
        Assert.Equal(enabled, form.RegisterButton.Enabled)
        Assert.Equal(text, form.RegisterButton.Text)
    End Sub

    <Fact>
    Public Sub ImportMovesTheCurrentKeyToTheLog()
        Dim first As String = Path.Combine(home, "first.key"), second As String = Path.Combine(home, "second.key"), bad As String = Path.Combine(home, "bad.key")
        Directory.CreateDirectory(home)
        File.WriteAllText(first, KeyXml("FIRST", "Shareware", Today.AddDays(10)))
        File.WriteAllText(second, KeyXml("SECOND", "Full", Today.AddDays(5)))
        File.WriteAllText(bad, "not a key")

        NetworkInfo.ImportLicenseKey(first)
        NetworkInfo.ImportLicenseKey(second)
        ' A file that is not a key document raises InvalidDataException and adds nothing, so two
        ' keys remain.
        Assert.Throws(Of InvalidDataException)(Sub() NetworkInfo.ImportLicenseKey(bad))

        Dim keys = NetworkInfo.GetLicenses()
        Assert.Equal("SECOND", NetworkInfo.GetCurrentLicense().ActivationKey)
        Assert.Equal("Log", keys.Single(Function(k) k.ActivationKey = "FIRST").Status)
        Assert.Equal(2, keys.Count)
        ' No key made here passes the connector's licence check.
        Assert.All(keys, Sub(k) Assert.False(k.Enabled))

        Dim form As MainForm = ShowList()
        ' The current key is unsigned, so the status reads Disabled/Expired.
        Assert.Equal("Disabled/Expired", form.StatusLabel.Text)
        ' Each value sits on its caption's row.
        Assert.Equal({form.CompanyCaption.Top, form.IssuedToCaption.Top, form.ComputerNameCaption.Top, form.ExpiresCaption.Top}, {form.CompanyLabel.Top, form.IssuedToLabel.Top, form.ComputerNameLabel.Top, form.ExpiresLabel.Top})
        ' Selecting the log entry at index 1 leaves the register button disabled.
        form.LicenseKeyList.SelectedIndex = 1
        Assert.False(form.RegisterButton.Enabled)
    End Sub

    <Fact>
    Public Sub ActivationIsRefusedByTheLicenceServer()
        ' The stand-in listens where this test project's app.config points the client.
        Dim server As Net.HttpListener = LicenseService.Program.StartListener(8734)
        ' StartListener opened port 8734 just above. This client's address comes from app.config.
        Using client As New Services.LicenseRegistrationClient()
            Dim fault = Assert.Throws(Of FaultException)(Function() client.ActivateLicenseV2("KEY", NetworkInfo.GetMACAddress(), NetworkInfo.GetHardwareVolume(), NetworkInfo.GetBIOSNumber()))
            ' The server answers with a SOAP fault whose code name is LICENSE_REFUSED.
            Assert.Equal("LICENSE_REFUSED", fault.Code.Name)
        End Using
        server.Close()

        Using client As New Services.LicenseRegistrationClient()
            ' With the listener closed, the same call cannot reach the endpoint.
            Assert.Throws(Of EndpointNotFoundException)(Function() client.ActivateLicenseV2("KEY", NetworkInfo.GetMACAddress(), NetworkInfo.GetHardwareVolume(), NetworkInfo.GetBIOSNumber()))
        End Using
        ' Neither failed activation stored a licence.
        Assert.Null(NetworkInfo.GetCurrentLicense())
    End Sub

End Class
