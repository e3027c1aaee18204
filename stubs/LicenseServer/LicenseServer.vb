' Stand-in for the vendor's licence server. Listens on 127.0.0.1:8080, where the program sends
' its licence requests in DebugMode, takes every POST (form fields appID and Data) and always
' refuses, in the protocol the program reads: {"Response": "<ProcessText mode 1 of the
' AES-encrypted refusal>"}, encrypted with the response key of the Config-All.xdta it is given.
Imports System.Net

Module LicenseServer
    Function Main(ByVal args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: LicenseServer <Config-All.xdta>")
            Return 1
        End If
        Dim responseKey As String = AppUtilities.ProcessText(AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "sData4", args(0), "", False, False, "", ""), 2)

        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:8080/")
        listener.Start()
        Console.WriteLine("Licence server stand-in listening on 127.0.0.1:8080; every request is refused.")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim form As String = New StreamReader(context.Request.InputStream).ReadToEnd()
            Console.WriteLine("{0} {1} ({2} bytes of form data): refused", context.Request.HttpMethod, context.Request.Url.AbsolutePath, form.Length)

            Dim refusal As New Chilkat.JsonObject
            refusal.AppendString("Status", "Error")
            refusal.AppendObject("ErrorData").AppendString("FriendlyMSG", "Sorry, no active subscription was found for this account, so it can not be activated.")
            Dim answer As New Chilkat.JsonObject
            answer.AppendString("Response", AppUtilities.ProcessText(LicenseChecker.CryptString(refusal.Emit(), True, responseKey), 1))

            Dim body As Byte() = Text.Encoding.UTF8.GetBytes(answer.Emit())
            context.Response.ContentType = "application/json"
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Function
End Module
