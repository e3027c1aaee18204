Imports System.Diagnostics
Imports Newtonsoft.Json.Linq

Public Class LicenceTests
    ''' <summary>
    ''' Placed first in every activation record StoreActivation writes; the passing offline test
    ''' depends on that record matching what ValidateLicense expects.
    ''' </summary>
    Private Const Title As String = "S-Ultra PDF Image Replacer V1.00"

    <Fact>
    Public Sub NoStoredActivationFails()
        Dim ui As New Ui()
        ui.Run(Sub()
                   UseShippedSettings(ui)
                   ' With only the shipped settings and the third argument False, ValidateLicense
                   ' returns its failure value, and the empty-messages assertion below shows it
                   ' does so silently.
                   Assert.Equal("fail", LicenseChecker.ValidateLicense("ok", "fail", False))
               End Sub)
        Assert.Empty(ui.Messages)
    End Sub

    <Fact>
    Public Sub StoredActivationThatMatchesPassesOffline()
        Dim ui As New Ui()
        ui.Run(Sub()
                   UseShippedSettings(ui)
                   ' The record is bound to this machine's current hardware description, so only a
                   ' changed email or hardware can break the match.
                   StoreActivation("bob@example.test", "secret123", LicenseChecker.GetHardwareInfo())
                   Assert.Equal("ok", LicenseChecker.ValidateLicense("ok", "fail", False))
               End Sub)
        Assert.Empty(ui.Messages)
    End Sub

    <Fact>
    Public Sub ChangedEmailOrHardwareFails()
        Dim ui As New Ui()
        ui.Run(Sub()
                   UseShippedSettings(ui)
                   StoreActivation("bob@example.test", "secret123", LicenseChecker.GetHardwareInfo())
                   ' Only the stored email changes; the encrypted record in aData3 still names
                   ' bob, so the comparison fails.
                   Setting("aData1", "eve@example.test")
                   Assert.Equal("fail", LicenseChecker.ValidateLicense("ok", "fail", False))

                   ' Same account as before, but the record now carries a different MacAdress, so
                   ' only the hardware differs.
                   Dim otherMachine As JObject = JObject.Parse(LicenseChecker.GetHardwareInfo())
                   otherMachine("MacAdress") = "001122334455"
                   StoreActivation("bob@example.test", "secret123", otherMachine.ToString(Newtonsoft.Json.Formatting.None))
                   Assert.Equal("fail", LicenseChecker.ValidateLicense("ok", "fail", False))
               End Sub)
        ' Each of the two mismatches shows the same fatal message once.
        Assert.Equal(2, ui.Messages.Count)
        Assert.All(ui.Messages, Sub(message) Assert.Equal("Fatal Error: Sorry, Server and client data not matched! Please contact us.", message))
    End Sub

    <Fact>
    Public Sub OnlineCheckIsRefusedByTheServer()
        Dim ui As New Ui()
        ui.Run(Sub()
                   UseShippedSettings(ui)
                   StoreActivation("bob@example.test", "secret123", LicenseChecker.GetHardwareInfo())
                   Using New LicenceServer()
                       Assert.Equal("fail", LicenseChecker.ValidateLicense("ok", "fail", True))
                   End Using
               End Sub)
        Assert.Equal({"Fatal Error: " & Refusal}, ui.Messages)
    End Sub

    <Fact>
    Public Sub RegistrationShowsStoredAccountAndRefusesBadFieldsBeforeSending()
        Dim ui As New Ui()
        ui.Run(Sub()
                   UseShippedSettings(ui)
                   Setting("aData1", "bob@example.test")
                   ' The password is stored in ProcessText mode-1 form, and the assertion below
                   ' expects the form to show it as plain text.
                   Setting("aData2", AppUtilities.ProcessText("secret123", 1))
                   Dim form As New RegForm()
                   form.Show()
                   Application.DoEvents()
                   Assert.Equal({"bob@example.test", "secret123"}, {form.txtEmail.Text, form.txtPass.Text})
                   ' Five bad pairs, each expected to be rejected before anything is sent: empty
                   ' email, no @, no domain suffix, empty password, and a 3-character password
                   ' below the 6-24 range; the messages are asserted in this order.
                   For Each fields As String() In {({"", "secret123"}), ({"bob", "secret123"}), ({"bob@example", "secret123"}), ({"bob@example.test", ""}), ({"bob@example.test", "abc"})}
                       form.txtEmail.Text = fields(0)
                       form.txtPass.Text = fields(1)
                       Ui.Raise(form, "cmdActivate_Click")
                   Next
               End Sub)
        Dim invalidEmail As String = "Invalid E-mail Address!: Please provide a valid email address!" & Environment.NewLine & Environment.NewLine & "Example:" & Environment.NewLine & "support@vendor.example"
        Dim badLength As String = "Password Missing!: Sorry, Please enter valid password! Password length is 6-24 characters."
        Assert.Equal({"Required Information Missing!: Sorry, Please fill the Account Email Address field first!", invalidEmail, invalidEmail, "Password Missing!: Sorry, Please enter the Account Password first!", badLength}, ui.Messages)
    End Sub

    <Fact>
    Public Sub ActivateShowsTheServersRefusalAndStoresNothing()
        Dim ui As New Ui()
        ui.Run(Sub()
                   UseShippedSettings(ui)
                   Dim form As New RegForm()
                   form.Show()
                   Application.DoEvents()
                   form.txtEmail.Text = "bob@example.test"
                   form.txtPass.Text = "secret123"
                   Using New LicenceServer()
                       Ui.Raise(form, "cmdActivate_Click")
                   End Using
                   ' After the server's refusal, the button must be usable again with its original
                   ' caption.
                   Assert.True(form.cmdActivate.Enabled)
                   Assert.Equal("&Activate", form.cmdActivate.Text)
                   ' A refused activation leaves the stored email and activation record empty.
                   Assert.Equal("", Setting("aData1"))
                   Assert.Equal("", Setting("aData3"))
               End Sub)
        Assert.Equal({"Server Return An Error!: " & Refusal}, ui.Messages)
    End Sub

    Private Const Refusal As String = "Sorry, no active subscription was found for this account, so it can not be activated."

    ''' <summary>The test's data folder holds the shipped Config-All.xdta; the program's start values, DebugMode on.</summary>
    Private Shared Sub UseShippedSettings(ByVal ui As Ui)
        ui.UseFolders()
        ' File.Copy without overwrite throws if the file already exists, so each test needs the
        ' fresh folder that UseFolders prepares.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config-All.xdta"), ConfigAll)
        AppUtilities.BackupFolder = "yyyyMMddHHmmss"
        AppUtilities.DebugMode = True
    End Sub

    ''' <summary>Stores an activation of this account on the given hardware, as RegForm does after a successful one.</summary>
    Private Shared Sub StoreActivation(ByVal email As String, ByVal password As String, ByVal hardware As String)
        ' The data key is read back from sData3 through ProcessText mode 2, as LicenseServer does
        ' for sData4, and then used by CryptString to encrypt the record.
        Dim dataKey As String = AppUtilities.ProcessText(Setting("sData3"), 2)
        Dim data As String = Title & "<SP>" & hardware & "<SP>" & email & "<SP>" & password
        Setting("aData1", email)
        Setting("aData2", AppUtilities.ProcessText(password, 1))
        Setting("aData3", AppUtilities.ProcessText(LicenseChecker.CryptString(data, True, dataKey), 1))
        ' The activation time is set an hour in the past in UTC, so it is already behind the
        ' moment of the check.
        Setting("aData5", AppUtilities.ProcessText(DateTime.UtcNow.AddHours(-1).ToString("yyyyMMddHHmmss"), 1))
    End Sub

    Private Shared ReadOnly Property ConfigAll As String
        Get
            Return Path.Combine(AppUtilities.DataFolder, "Config-All.xdta")
        End Get
    End Property

    ''' <summary>
    ''' Omitting the value means read; any other value, including "", means write.
    ''' </summary>
    Private Shared Function Setting(ByVal key As String, Optional ByVal value As String = Nothing) As String
        Return AppUtilities.ReadWriteXmlSetting(If(value Is Nothing, AppUtilities.ConfigMode.Read, AppUtilities.ConfigMode.Write), "System", key, ConfigAll, value)
    End Function

    ''' <summary>The licence-server stand-in, listening while this object lives.</summary>
    Private NotInheritable Class LicenceServer
        Implements IDisposable

        Private ReadOnly server As Process

        Public Sub New()
            Dim program As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenseServer.exe")
            ' The server is given this test's own Config-All.xdta, so it encrypts its refusal with
            ' that file's response key.
            server = Process.Start(New ProcessStartInfo("mono", """" & program & """ """ & ConfigAll & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' Blocks until the first output line, which the server prints only after
            ' listener.Start, so requests made afterwards find it listening.
            Assert.StartsWith("Licence server stand-in listening", server.StandardOutput.ReadLine())
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            server.Kill()
            ' Waiting for the exit ensures the listener is gone before the next test starts
            ' another one on the same port.
            server.WaitForExit()
        End Sub
    End Class
End Class
