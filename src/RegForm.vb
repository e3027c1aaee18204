''' <summary>
''' Collects an account email and password, checks them locally, and exchanges them with a licensing
''' server to activate the application on this machine. The click handler reads key material and a
''' server address from the Config-All.xdta settings store. It packs the credentials with the app
''' version and hardware info into a "&lt;SP&gt;"-separated payload, encrypts and sends it, then
''' decrypts the JSON reply and compares the returned activation data with a string rebuilt locally.
''' Only on an exact match are the aData values written back to that store and the app closed. The
''' load handler prefills both fields from aData1 and aData2.
''' </summary>
Public Class RegForm


    Private Sub cmdActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActivate.Click
        Try
            txtEmail.Text = txtEmail.Text.Trim
            txtEmail.Text = txtEmail.Text.Replace(" ", "")
            If txtEmail.Text = "" Then
                MessageBox.Show("Sorry, Please fill the Account Email Address field first!", "Required Information Missing!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtEmail.Focus()
                Exit Sub
            ElseIf Not txtEmail.Text.IndexOf("@") >= 0 Then
                Dim message As String = "Please provide a valid email address!"
                message = message & Environment.NewLine & Environment.NewLine
                message = message & "Example:" & Environment.NewLine & "support@vendor.example"
                MessageBox.Show(message, "Invalid E-mail Address!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtEmail.Focus()
                Exit Sub
            ElseIf Not txtEmail.Text.IndexOf(".") >= 0 Then
                Dim message As String = "Please provide a valid email address!"
                message = message & Environment.NewLine & Environment.NewLine
                message = message & "Example:" & Environment.NewLine & "support@vendor.example"
                MessageBox.Show(message, "Invalid E-mail Address!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtEmail.Focus()
                Exit Sub
            End If

            ' The password is trimmed but its inner spaces are kept, unlike the email, and the
            ' length rule applies to the trimmed text.
            txtPass.Text = txtPass.Text.Trim
            If txtPass.Text = "" Then
                MessageBox.Show("Sorry, Please enter the Account Password first!", "Password Missing!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtPass.Focus()
                Exit Sub
            ElseIf txtPass.Text.Length < 6 Or txtPass.Text.Length > 24 Then
                MessageBox.Show("Sorry, Please enter valid password! Password length is 6-24 characters.", "Password Missing!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtPass.Focus()
                Exit Sub
            End If

            ' The server call below runs on the UI thread and blocks, so the caption and disabled
            ' state are repainted now to be visible while it waits.
            cmdActivate.Text = "Please wait..."
            cmdActivate.Enabled = False
            cmdActivate.Refresh()

            ' The minor number is padded to two digits, so version 3.5 gives "Title V3.05". The
            ' same string goes into the payload and the verification string, so both must use this
            ' format.
            Dim AppVersion As String = My.Application.Info.Title & " V" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00")

            Dim ServerCode As String
            ' sData1 is used as stored, while sData2 to sData4 pass through ProcessText mode 2
            ' first.
            Dim EncryptionKeyX As String = AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "sData1", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", "")
            Dim RSAStringX2 As String = AppUtilities.ProcessText(AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "sData2", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", ""), 2)
            Dim DecodeHash As String = AppUtilities.ProcessText(AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "sData3", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", ""), 2)
            Dim ConnectionURL2 As String = AppUtilities.ProcessText(AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "sData4", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", ""), 2)

            ' The field order here is email, password, version, hardware. The verification string
            ' further down uses a different order.
            Dim DataX As String = txtEmail.Text.Trim & "<SP>" & txtPass.Text.Trim & "<SP>" & AppVersion & "<SP>" & LicenseChecker.GetHardwareInfo()
            ' The first two characters of EncryptionKeyX wrap the ciphertext. A key shorter than
            ' two characters throws here, and the Catch then leaves the button disabled with
            ' "Please wait...".
            DataX = EncryptionKeyX.Substring(0, 1) & LicenseChecker.CryptString(DataX, True, RSAStringX2) & EncryptionKeyX.Substring(1, 1)
            DataX = AppUtilities.ProcessText(DataX, 1)
            ServerCode = LicenseChecker.SendServerRequest(EncryptionKeyX, DataX, "Activate", EncryptionKeyX, ConnectionURL2)

            ' A reply of "1" is treated as having no internet connection.
            If ServerCode = "1" Then
                MessageBox.Show("Sorry, you are not connected to the internet, so that we can not complete your activation process!!" & Environment.NewLine & Environment.NewLine & "If you think this is not your end issue then please contact us!", "Activation Failed!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                ' Any reply that is not Nothing, non-empty, starting with "{" and ending with "}"
                ' skips all of this and falls through to the generic error message and log below.
                If Not ServerCode Is Nothing Then
                    If ServerCode.Length <> 0 Then
                        If ServerCode.Substring(0, 1) = "{" Then
                            If ServerCode.Substring(ServerCode.Length - 1, 1) = "}" Then
                                Dim jsonResponse As New Chilkat.JsonObject()
                                jsonResponse.Load(ServerCode)
                                ' The outer JSON only carries the encrypted inner reply in its
                                ' "Response" member.
                                Dim strTmp As String = jsonResponse.StringOf("Response")
                                jsonResponse.Dispose()
                                jsonResponse = Nothing


                                strTmp = AppUtilities.ProcessText(strTmp, 2)
                                ' The inner reply is decrypted with ConnectionURL2, the same value
                                ' that was passed as the request address.
                                strTmp = LicenseChecker.CryptString(strTmp, False, ConnectionURL2)
                                Dim jsonResponse2 As New Chilkat.JsonObject()
                                jsonResponse2.Load(strTmp)

                                ' A server error shows the server's FriendlyMSG and jumps to
                                ' SkipX. That skips the generic error and restores the button.
                                If jsonResponse2.StringOf("Status") = "Error" Then
                                    MessageBox.Show(jsonResponse2.ObjectOf("ErrorData").StringOf("FriendlyMSG"), "Server Return An Error!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    jsonResponse2.Dispose()
                                    jsonResponse2 = Nothing
                                    GoTo SkipX
                                End If

                                'All right, now check activation data from both side
                                Dim strTmp2 As String
                                strTmp2 = jsonResponse2.StringOf("ActivationData")

                                strTmp2 = AppUtilities.ProcessText(strTmp2, 2)
                                ' ActivationData is decrypted with DecodeHash and must reproduce
                                ' the local verification string.
                                strTmp2 = LicenseChecker.CryptString(strTmp2, False, DecodeHash)

                                ' The order is version, hardware, email, password, and the match
                                ' is exact. Any difference, such as a changed hardware string,
                                ' lands in the mismatch branch.
                                Dim VerifyStrX As String = AppVersion & "<SP>" & LicenseChecker.GetHardwareInfo() & "<SP>" & txtEmail.Text.Trim & "<SP>" & txtPass.Text.Trim

                                If VerifyStrX = strTmp2 Then
                                    'Activate him
                                    AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "aData1", AppUtilities.DataFolder & "\Config-All.xdta", txtEmail.Text.Trim, False, False, "", "")
                                    AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "aData2", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText(txtPass.Text.Trim, 1), False, False, "", "")
                                    ' The ActivationData value is stored as received, still
                                    ' encrypted, not the decrypted strTmp2.
                                    AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "aData3", AppUtilities.DataFolder & "\Config-All.xdta", jsonResponse2.StringOf("ActivationData"), False, False, "", "")
                                    ' aData4 and aData5 both get the current UTC time, formatted
                                    ' with AppUtilities.BackupFolder as the format string. They
                                    ' come from two separate UtcNow reads.
                                    AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "aData4", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText(Date.UtcNow.ToString(AppUtilities.BackupFolder), 1), False, False, "", "")
                                    AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "aData5", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText(Date.UtcNow.ToString(AppUtilities.BackupFolder), 1), False, False, "", "")
                                    AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "aData6", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText(jsonResponse2.StringOf("PaymentDate"), 1), False, False, "", "")
                                    jsonResponse2.Dispose()
                                    jsonResponse2 = Nothing

                                    MessageBox.Show("Thanks For You Kindness As You Try Our Software! Please restart our software!!", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ' The app exits right after saving, and the new settings are
                                    ' only read on the next start.
                                    Application.Exit()
                                    Exit Sub
                                Else
                                    jsonResponse2.Dispose()
                                    jsonResponse2 = Nothing
                                    MessageBox.Show("Sorry, Server and client data not matched! Please contact us.", "Something Looks Wary!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    ' On a mismatch the app also exits, and no activation values
                                    ' are written.
                                    Application.Exit()
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
                MessageBox.Show("Sorry, Fatal error occurred while trying to process registration. Please contact us to get support as soon as possible.", "Unexpected Error Occurred", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' The raw server reply is logged as-is, which may be Nothing or empty when that is
                ' what came back.
                AppUtilities.WriteDailyLog("System", "Activation", ServerCode)

            End If
' This is reached by the server-error jump and by every path that does not exit the application.
' It restores the caption with its "&" access key.
SkipX:
            cmdActivate.Text = "&Activate"
            cmdActivate.Enabled = True
            cmdActivate.Refresh()

        Catch ex As Exception
            ' StackFrame(1) adds the name of the method that called this handler to the log
            ' context.
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & _
                System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & " -> " & _
                System.Reflection.MethodInfo.GetCurrentMethod.Name & " -> (" & _
                New System.Diagnostics.StackFrame(1, True).GetMethod.Name & ")", ex)
        End Try
    End Sub

    Private Sub lnkSignup_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSignup.LinkClicked
        ' Opens the sign-up page through the shell, in the default browser.
        Process.Start("https://www.vendor.example/sign-up.php")
    End Sub

    Private Sub RegForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Prefills the fields from the values a successful activation stored. The password was
        ' saved with ProcessText mode 1 and is read back here through mode 2.
        txtEmail.Text = AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "aData1", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", "")
        txtPass.Text = AppUtilities.ProcessText(AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "aData2", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", ""), 2)
    End Sub
End Class
