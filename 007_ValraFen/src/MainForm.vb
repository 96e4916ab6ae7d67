''' <summary>
''' Shows the license keys stored through NetworkInfo and lets the user import, activate, renew or
''' convert them. RefreshLicenseList rebuilds the list with the newest "Current" key first.
''' Selecting a NetworkInfo item runs ListLicenseKey, which fills the detail labels and, through
''' SetupButtonState, sets RegisterButton's Tag, text and enabled state. RegisterButton_Click then
''' acts on that Tag, so the Tag written during display decides which service call a click makes.
''' Every path that changes stored keys (file import, online activation, renewal, conversion) ends
''' with RefreshLicenseList so the list and labels show the new data, and at first show "-sl" or
''' "-demo" on the command line prompts for a key when none is current.
''' </summary>
Public Class MainForm

    ''' <summary>
    ''' Guards MainForm_Shown so the command-line license check runs only the first time the form is
    ''' shown.
    ''' </summary>
    Private bShownOnce As Boolean = False

    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Fills the list before the form appears; the selection made there also fills the detail
        ' labels and sets the button state.
        Call RefreshLicenseList()
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        If Not bShownOnce Then
            bShownOnce = True

            ' TopMost is raised for the length of the prompt so the form and its dialogs come to
            ' the front, then lowered at the end of this block whether or not a prompt appeared.
            If Not Environment.CommandLine Is Nothing Then
                If Environment.CommandLine.Contains("-sl") Or Environment.CommandLine.Contains("-demo") Then
                    TopMost = True
                    End If

                ' A current license ends the check; otherwise "-sl" opens RegisterForm modally and
                ' "-demo" offers to import a key file, with "-sl" taking precedence when both are
                ' present.
                If Not NetworkInfo.GetCurrentLicense() Is Nothing Then
                    ' if license key exists then don't do anything.
                Else
                    If Environment.CommandLine.Contains("-sl") Then
                        My.Forms.RegisterForm.ShowDialog(Me)
                    ElseIf Environment.CommandLine.Contains("-demo") Then
                        Dim response As MsgBoxResult = MsgBox("No license key found. Would you like to load the trial license?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "No License Found")

                        If response = MsgBoxResult.Yes Then
                            Call OpenImportKeyDialog()
                            End If
                        End If
                    End If

                If Environment.CommandLine.Contains("-sl") Or Environment.CommandLine.Contains("-demo") Then
                    TopMost = False
                    End If
                End If
            End If
    End Sub

    Friend Sub RefreshLicenseList()
        Dim licenseKeys As Generic.List(Of NetworkInfo)

        ' Two passes over the same list follow: the first adds only the newest "Current" key,
        ' because Exit For stops after one, and the second adds every non-current key, newest
        ' first. With two Current keys and one other key, the list shows the later Current key and
        ' then the other key; the older Current key is left out.
        licenseKeys = NetworkInfo.GetLicenses()

        ' clear existing list
        LicenseKeyList.Items.Clear()

        ' add the current license.
        For Each licenseKey As NetworkInfo In (From licKey As NetworkInfo In licenseKeys Where (licKey.Status = "Current") Order By licKey.ActivationDate Descending)
            LicenseKeyList.Items.Add(licenseKey)
            Exit For
        Next

        ' add all other keys
        For Each licenseKey As NetworkInfo In (From licKey As NetworkInfo In licenseKeys Where Not (licKey.Status = "Current") Order By licKey.ActivationDate Descending)
            LicenseKeyList.Items.Add(licenseKey)
        Next

        ' The placeholder is a String, so selecting it shows no details. Tag "DEFAULT" makes the
        ' register button open RegisterForm.
        If licenseKeys.Count = 0 Then
            StatusLabel.Text = "No License Found"
            StatusLabel.ForeColor = Drawing.Color.Red

            LicenseKeyList.Items.Add("No license key!")
            LicenseKeyList.SelectedIndex = 0
            LicenseKeyList.Enabled = False

            RegisterButton.Enabled = True
            RegisterButton.Tag = "DEFAULT"
        Else
            LicenseKeyList.Enabled = True
            ' Items.Clear left nothing selected, so setting index 0 raises SelectedIndexChanged
            ' and shows the first entry: the newest current key, or the newest other key if none
            ' is current.
            LicenseKeyList.SelectedIndex = 0
            End If
    End Sub

    Private Sub LicenseKeyList_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles LicenseKeyList.SelectedIndexChanged
        ' The type check skips the "No license key!" placeholder string, which is not a
        ' NetworkInfo.
        If TypeOf (LicenseKeyList.SelectedItem) Is NetworkInfo Then
            Call ListLicenseKey(LicenseKeyList.SelectedItem)
            End If
    End Sub

    Private Sub ListLicenseKey(ByVal licenseKey As NetworkInfo)
        ' SetupButtonState runs first so RegisterButton's Tag matches the shown key before any
        ' click.
        Call SetupButtonState(licenseKey)

        IssuedToLabel.Text = licenseKey.UserName()
        CompanyLabel.Text = licenseKey.CompanyName()
        ApplicationNameLabel.Text = licenseKey.ApplicationName()

        ' An ActivationDate equal to DateTime.MinValue marks a trial; any other value is shown as
        ' the expiry in month/day/year form and is coloured further down.
        ExpiresLabel.Text = If((licenseKey.ActivationDate = DateTime.MinValue), "Trial", Format(licenseKey.ActivationDate, "MM/dd/yyyy"))

        If Not String.IsNullOrEmpty(licenseKey.OrgName()) Then
            LicenseTypeLabel.Text = licenseKey.OrgName()
        Else
            LicenseTypeLabel.Text = "(no name)"
            End If

        ' The hardware shown falls back in order: computer name, with the adapter name from
        ' NetworkInfo.MACAddress when that returns one, then BIOS number, then volume serial
        ' number, then "(no hardware)".
        If Not String.IsNullOrEmpty(licenseKey.ComputerName()) Then
            ComputerNameLabel.Text = licenseKey.ComputerName()

            Dim adapterName As String = NetworkInfo.MACAddress(licenseKey.ComputerName())

            If adapterName IsNot Nothing Then
                ' Caps the adapter name at 25 characters plus "...": a 30-character value shows as 28.
                If adapterName.Length > 25 Then
                    adapterName = adapterName.Substring(0, 25) & "..."
                    End If

                ComputerNameLabel.Text = ComputerNameLabel.Text & " (" & adapterName & ")"
                End If
        ElseIf Not String.IsNullOrEmpty(licenseKey.BiosNumber()) Then
            ComputerNameLabel.Text = licenseKey.BiosNumber()
        ElseIf Not String.IsNullOrEmpty(licenseKey.VolumeSerialNumber()) Then
            ComputerNameLabel.Text = licenseKey.VolumeSerialNumber()
        Else
            ComputerNameLabel.Text = "(no hardware)"
            End If

        ' MinValue is excluded so trials stay green; a date equal to today is still green, and
        ' only dates before today turn red.
        If licenseKey.ActivationDate > DateTime.MinValue AndAlso licenseKey.ActivationDate < Today Then
            ExpiresLabel.ForeColor = Drawing.Color.Red
        Else
            ExpiresLabel.ForeColor = Drawing.Color.DarkGreen
            End If

        ' Status comes from the key's Enabled flag alone, independent of the date colouring above.
        If licenseKey.Enabled = True Then
            StatusLabel.Text = "Enabled"
            StatusLabel.ForeColor = Drawing.Color.DarkGreen
        Else
            StatusLabel.Text = "Disabled/Expired"
            StatusLabel.ForeColor = Drawing.Color.Red
            End If
    End Sub

    Private Sub OpenImportKeyDialog()
        Dim openFileDialog As New OpenFileDialog()

        ' The dialog starts on the desktop and lists only .key files.
        openFileDialog.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
        openFileDialog.Filter = "Activation key (*.key)|*.key"

        If openFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                ' check for current license
                Dim licenseKey As NetworkInfo = NetworkInfo.GetCurrentLicense

                ' Cancelling the warning leaves the stored keys untouched; with no current license
                ' the import goes ahead without asking.
                If Not licenseKey Is Nothing Then
                    Dim response As Integer = 0

                    ' if current license exists then prompt to remove.
                    response = MsgBox("Importing an activation key moves any existing active license to the log and removes it from activation." & vbNewLine & vbNewLine & _
                                      "You will no longer be able to renew the license for the product." & vbNewLine & vbNewLine & _
                                      "Would you like to continue importing the activation key?", _
                                      MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, "Current Activation Key Found")

                    If response = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                End If

                ' set the specified key to be current.
                NetworkInfo.ImportLicenseKey(openFileDialog.FileName)

                ' The list is rebuilt only after a successful import; any exception from reading
                ' or importing the file skips this and shows the exception message instead.
                Call RefreshLicenseList()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    Private Sub ImportButton_Click(sender As Object, e As System.EventArgs) Handles ImportButton.Click
        Call OpenImportKeyDialog()
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As System.EventArgs) Handles CloseButton.Click
        Close()
    End Sub

    Protected Overrides Sub WndProc(ByRef WndMsg As System.Windows.Forms.Message)
        'disable double-clicking the title bar.
        Const WM_NCLBUTTONDBLCLK As Integer = &HA3

        ' Returning without calling MyBase.WndProc drops the message, so the default title-bar
        ' double-click action (maximize or restore) never runs.
        If WndMsg.Msg = WM_NCLBUTTONDBLCLK Then Exit Sub

        MyBase.WndProc(WndMsg)
    End Sub

    Private Sub RegisterButton_Click(sender As Object, e As System.EventArgs) Handles RegisterButton.Click
        ' The Tag is set by RefreshLicenseList ("DEFAULT") or SetupButtonState ("EXPIRES",
        ' "TRIAL"); with any other Tag value a click does nothing.
        If RegisterButton.Tag = "DEFAULT" Then
            My.Forms.RegisterForm.ShowDialog(Me)
        ElseIf RegisterButton.Tag = "EXPIRES" Then
            Dim response As Integer = MsgBox("This operation will renew the current license and revoke the current license key." _
            & vbNewLine & vbNewLine & "Are you sure you want to renew the current activation key?", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, "Renew Activation Key")

            If response = MsgBoxResult.Ok Then
                ' The wait cursor is reset after the Using block; every exception inside the Try
                ' is caught, so control always reaches that reset.
                Cursor = Cursors.WaitCursor

                Using licService As New ValraFen.Services.LicenseRegistrationClient()
                    ' get the current license. Renew and revoke it.
                    Dim lastLicenseKey As NetworkInfo = NetworkInfo.GetCurrentLicense()

                    ' Catch order matters: FaultException and EndpointNotFoundException both
                    ' derive from CommunicationException, so they must come before it to get their
                    ' own handling. The EndpointNotFoundException handler shows no message.
                    Try
                        Dim licenseKey As String = Nothing

                        ' The service receives the current key's activation key and computer name.
                        ' A non-Nothing reply is imported as new key data; a Nothing reply leaves
                        ' everything as it is and shows nothing.
                        licenseKey = licService.RenewLicense(lastLicenseKey.ActivationKey, lastLicenseKey.ComputerName)

                        If Not licenseKey Is Nothing Then
                            NetworkInfo.ImportLicenseKeyData(licenseKey)

                            Call RefreshLicenseList()

                            MsgBox("Renewal successful. Your license is good for an additional year of updates and bug fixes.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Renewal Successful")
                            End If
                    Catch ex As ServiceModel.FaultException
                        MsgBox("The activation is invalid. Please contact customer service for additional information.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                    Catch ex As System.ServiceModel.EndpointNotFoundException
                    Catch ex As System.ServiceModel.CommunicationException
                        MsgBox("The service is currently unavailable. Please try again later.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                    Catch ex As TimeoutException
                        MsgBox("The operation timed out. Please try again later.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                    End Try
                    End Using

                Cursor = Cursors.Default
                End If
        ElseIf RegisterButton.Tag = "TRIAL" Then
            Dim response As Integer = MsgBox("This operation will convert from a trial license to a Shareware license." _
                & vbNewLine & vbNewLine & "Are you sure you want to create a Shareware license key?", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, "Renew Activation Key")

            If response = MsgBoxResult.Ok Then
                Cursor = Cursors.WaitCursor

                Using licService As New ValraFen.Services.LicenseRegistrationClient()
                    ' get the current trial license and convert it to a Shareware license.
                    Dim lastLicenseKey As NetworkInfo = NetworkInfo.GetCurrentLicense()

                    Try
                        Dim licenseKey As String = Nothing

                        ' Same flow as renewal, but ConvertTrialLicense is called; a non-Nothing
                        ' reply replaces the current key data and the list is rebuilt.
                        licenseKey = licService.ConvertTrialLicense(lastLicenseKey.ActivationKey, lastLicenseKey.ComputerName)

                        If Not licenseKey Is Nothing Then
                            NetworkInfo.ImportLicenseKeyData(licenseKey)

                            Call RefreshLicenseList()

                            MsgBox("Renewal successful. Your license is good for an additional year of updates and bug fixes.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Renewal Successful")
                            End If
                    Catch ex As ServiceModel.FaultException
                        MsgBox("The activation is invalid. Please contact customer service for additional information.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                    Catch ex As System.ServiceModel.EndpointNotFoundException
                    Catch ex As System.ServiceModel.CommunicationException
                        MsgBox("The service is currently unavailable. Please try again later.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                    Catch ex As TimeoutException
                        MsgBox("The operation timed out. Please try again later.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                    End Try
                    End Using

                Cursor = Cursors.Default
                End If
            End If
    End Sub

    Private Sub SetupButtonState(ByVal licenseKey As NetworkInfo)
        ' Only a key whose Status is "Current" can enable the button. OrgName then chooses the
        ' action, and any kind other than "Full" or "Shareware" leaves the button disabled.
        If licenseKey.Status = "Current" Then
            Dim licenseKind As String = licenseKey.OrgName

            Select Case licenseKind
                Case "Full"
                    RegisterButton.Tag = "TRIAL"
                    RegisterButton.Enabled = True
                    RegisterButton.Text = "Convert to Shareware Edition"
                Case "Shareware"
                    RegisterButton.Tag = "EXPIRES"

                    ' dateNow drops the time of day, so day counts come out whole when
                    ' ActivationDate is also at midnight.
                    Dim dateNow As DateTime = DateTime.Now.Date

                    ' The button is enabled while ActivationDate is no later than today plus
                    ' KeyDuration days. With KeyDuration 30, an ActivationDate 10 days ahead gives
                    ' "Renew now (10 days remaining)" and one 5 days ago gives "Renew now". One 40
                    ' days ahead disables the button.
                    If licenseKey.ActivationDate <= dateNow.AddDays(licenseKey.KeyDuration) Then
                        RegisterButton.Enabled = True

                        If licenseKey.ActivationDate >= dateNow Then
                            ' The {0:0} format rounds TotalDays to a whole number.
                            RegisterButton.Text = String.Format("Renew now ({0:0} days remaining)", licenseKey.ActivationDate.Subtract(dateNow).TotalDays)
                        Else
                            RegisterButton.Text = "Renew now"
                            End If
                    Else
                        ' spanFromToday is ActivationDate minus (today plus KeyDuration), which is
                        ' positive in this branch; with the numbers above, 40 − 30 gives 10 days.
                        Dim spanFromToday As TimeSpan = licenseKey.ActivationDate.Subtract(dateNow.AddDays(licenseKey.KeyDuration))

                        RegisterButton.Enabled = False
                        RegisterButton.Text = String.Format("Renew now ({0:0} days past expiration)", spanFromToday.TotalDays)
                        End If
                Case Else
                    RegisterButton.Enabled = False
                End Select
        Else
            RegisterButton.Enabled = False
            End If
    End Sub

    Private Sub ActivateButton_Click(sender As Object, e As System.EventArgs) Handles ActivateButton.Click
        ' InputBox returns an empty string when cancelled, so the IsNullOrEmpty check below also
        ' covers Cancel.
        Dim licKey As String = InputBox("Please enter the key(s) as they are listed on the license key file." & vbNewLine & vbNewLine & _
                                        "Enter the key now:", "Enter Activation Key")

        If Not String.IsNullOrEmpty(licKey) Then
            Cursor = Cursors.WaitCursor

            Using licService As New ValraFen.Services.LicenseRegistrationClient()
                Try
                    Dim licenseKey As String = Nothing

                    ' The entered key is sent with this machine's MAC address, hardware volume and
                    ' BIOS number from NetworkInfo; a non-Nothing reply is imported and the list
                    ' rebuilt.
                    licenseKey = licService.ActivateLicenseV2(licKey, NetworkInfo.GetMACAddress, NetworkInfo.GetHardwareVolume, NetworkInfo.GetBIOSNumber)

                    If Not licenseKey Is Nothing Then
                        NetworkInfo.ImportLicenseKeyData(licenseKey)

                        Call RefreshLicenseList()

                        MsgBox("Activation successful. Your license is good for an additional year of updates and bug fixes.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Activation Successful")
                        End If
                Catch ex As ServiceModel.FaultException
                    ' get the exception message.
                    Select Case ex.Code.Name
                        ' Only the "DUPLICATECOMPUTERNAME" fault code shows the service's own
                        ' message; every other fault code gets the generic invalid-activation
                        ' text.
                        Case "DUPLICATECOMPUTERNAME"
                            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                        Case Else
                            MsgBox("The activation is invalid. Please contact customer service for additional information.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                    End Select
                Catch ex As System.ServiceModel.EndpointNotFoundException
                    MsgBox("The service is currently unavailable. Please try again later.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                Catch ex As System.ServiceModel.Security.MessageSecurityException
                    MsgBox("The service is currently unavailable. Please try again later.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                Catch ex As TimeoutException
                    MsgBox("The operation timed out. Please try again later.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                Catch ex As Exception
                    ' Any other failure, including communication errors not caught above, shows
                    ' this read-failure message.
                    MsgBox("Unable to read the license key. Please try again.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Activation Failed")
                End Try
                End Using

            ' Runs after the Using block for both success and caught failures, since every
            ' exception inside the Try is handled.
            Cursor = Cursors.Default
            End If
    End Sub
End Class
