''' <summary>
''' Collects trial-registration details, obtains a trial license from a web service and hands it to
''' NetworkInfo.GetLicense. Load fills the country list, and the Register button runs Trial under a
''' wait cursor. Trial either validates new-user fields and calls RegisterTrialUser, or, for
''' existing users, calls RequestTrialLicense with email and password only. On success it refreshes
''' MainForm's license list and closes the form; service errors become message boxes.
''' </summary>
Public Class RegisterForm

#Region "Form Events"

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub Description_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles Description.LinkClicked
        System.Diagnostics.Process.Start(e.LinkText)
    End Sub

    Private Sub RegisterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterButton.Click

        ' Trial catches every Exception itself, so control always comes back here and the cursor
        ' is reset even when registration fails.
        Me.Cursor = Cursors.WaitCursor

        Trial()

        Me.Cursor = Cursors.Default

    End Sub

    Protected Overrides Sub WndProc(ByRef WndMsg As System.Windows.Forms.Message)

        ' &HA3 is the Win32 message for a double-click in the non-client area. Dropping it stops a
        ' title-bar double-click from maximizing or restoring the window.
        If WndMsg.Msg = &HA3 Then Return
        MyBase.WndProc(WndMsg)

    End Sub

    Private Sub CheckBoxRegisteredUser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRegisteredUser.CheckedChanged
        ' Existing users send only email and password (see Trial), so these fields are disabled
        ' while the box is checked.
        UserName.Enabled = Not CheckBoxRegisteredUser.Checked
        UserCompany.Enabled = Not CheckBoxRegisteredUser.Checked
        UserWebsite.Enabled = Not CheckBoxRegisteredUser.Checked
    End Sub

    Private Sub LinkLabelAgreement_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelAgreement.LinkClicked
        System.Diagnostics.Process.Start(Application.StartupPath + "/License.txt")
    End Sub

#End Region

#Region "Trial"

    ''' <summary>
    ''' bTrial becomes True only after a service call and GetLicense return without throwing, so the
    ''' refresh, message and close run only on success.
    ''' </summary>
    Private Sub Trial()

        Dim bTrial As Boolean

        Try

            bTrial = False

            If CheckBoxAcceptLicense.Checked = False Then
                MsgBox("Before you can register the product you must read and accept the license agreement.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Register a Trial License")
            Else

                If CheckBoxRegisteredUser.Checked = False Then

                    ' The trimmed name needs at least two characters, so " a " becomes "a" and is
                    ' rejected. The checks run name, email, password, and the first failure stops
                    ' before any call.
                    If String.IsNullOrEmpty(UserName.Text.Trim) OrElse UserName.Text.Trim.Length < 2 Then

                        MsgBox("Invalid User Name", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Register a Trial License")

                    ElseIf (Not System.Text.RegularExpressions.Regex.IsMatch(UserEmail.Text, "^[a-zA-Z][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$")) Then

                        MsgBox("Invalid Email", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Register a Trial License")

                    ElseIf UserPassword.Text.Trim.Length < 5 Then

                        MsgBox("Invalid Password", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Register a Trial License")

                    Else

                        Using service As New Services.LicenseRegistrationClient

                            Dim result As String = service.RegisterTrialUser(UserName.Text.Trim, UserCompany.Text.Trim, UserEmail.Text.Trim, DirectCast(UserCountry.SelectedItem, String), UserWebsite.Text.Trim, UserPassword.Text.Trim, NetworkInfo.GetHardwareId())

                            ' If GetLicense throws, bTrial stays False and the exception reaches
                            ' the handlers below.
                            NetworkInfo.GetLicense(result)

                        End Using

                        bTrial = True

                    End If

                Else

                    ' This path skips all field validation.
                    Using service As New Services.LicenseRegistrationClient

                        Dim result As String = service.RequestTrialLicense(UserEmail.Text.Trim, UserPassword.Text.Trim, NetworkInfo.GetHardwareId())

                        NetworkInfo.GetLicense(result)

                    End Using

                    bTrial = True

                End If

            End If

            If bTrial Then
                My.Forms.MainForm.RefreshLicenseList()
                MsgBox("Congratulations! You have been successfully registered." + vbCrLf + "Thank you for evaluating Renlavex Literary Agent.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Registration complete!")
                Me.Close()
            End If

        Catch fe As System.ServiceModel.FaultException

            ' Only this fault code shows the server's own message. Any other fault shows a generic
            ' text.
            Select Case fe.Code.Name

                Case "USER_LICENSER_NOT_FOUND"
                    MsgBox(fe.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Register a Trial License")
                Case Else
                    MsgBox("Error trying to register on the server. Please try again, if problems continue, check your internet connection. Otherwise try later.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Register a Trial License")
            End Select

        Catch ee As System.ServiceModel.EndpointNotFoundException

        Catch ce As System.ServiceModel.CommunicationException

            ' FaultException and EndpointNotFoundException both derive from
            ' CommunicationException, so they must be caught first. An unreachable endpoint lands
            ' in the empty handler above and shows nothing.
            MsgBox("Unable to connect to the license server. Please check your internet connection or try again later.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Register a Trial License")

        Catch te As TimeoutException

            ' TimeoutException is not a CommunicationException, so it needs its own handler.
            MsgBox("The connection to the license server has timed out. Please check your internet connection or try again later.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Register a Trial License")

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Register a Trial License")


        End Try

    End Sub

#End Region

#Region "Initialize the form"

    Private Sub RegisterForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            Dim countries As New List(Of String)

            ' Several cultures share one region, for example en-US and es-US, so names are
            ' deduplicated before sorting.
            For Each ci As System.Globalization.CultureInfo In System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.SpecificCultures)
                Dim ri As New System.Globalization.RegionInfo(ci.Name)
                If Not countries.Contains(ri.EnglishName) Then
                    countries.Add(ri.EnglishName)
                End If
            Next

            ' The placeholder is added before the sorted names, so it stays first.
            UserCountry.Items.Add("<Select a country>")

            For Each country As String In countries.OrderBy(Function(x) x)
                UserCountry.Items.Add(country)
            Next

            ' If the current culture has no region, RegionInfo throws. The empty Catch then keeps
            ' the list already filled but selects nothing.
            Dim currentRegion As New System.Globalization.RegionInfo(System.Globalization.CultureInfo.CurrentCulture.Name)
            Dim cur As String = currentRegion.EnglishName

            If UserCountry.Items.Contains(cur) Then
                UserCountry.SelectedItem = cur
            Else
                UserCountry.SelectedItem = "<Select a country>"
            End If

        Catch

        End Try

    End Sub

#End Region

End Class
