' Checks whether this installation is licensed, by comparing a fingerprint of the current machine
' and user with an encrypted copy stored in the XML config file, and optionally confirming the
' subscription with a remote server over HTTP. ValidateLicense drives the process. It builds the
' current fingerprint from GetHardwareInfo, which joins WMI and MAC data. It decrypts the stored
' copy with CryptString and uses CompareHardware to tolerate partial hardware changes. In online
' mode it sends an encrypted request through SendServerRequest and decrypts the reply. HashString
' and HashFile are separate MD5 helpers built on the same Chilkat unlock.
Imports Chilkat

Module LicenseChecker

    ''' <summary>
    ''' Returns successResult or failResult, whichever string the caller supplied, so the caller
    ''' decides what the outcome values mean. Every failure path, including unexpected exceptions,
    ''' ends in failResult. With checkOnline False, a locally matching fingerprint is enough for
    ''' success. With True, the server must also answer without an error status.
    ''' </summary>
    Function ValidateLicense(ByVal successResult As String, ByVal failResult As String, Optional ByVal checkOnline As Boolean = False) As String
        Try
            ' Stays True unless the online request is actually started. The final block reads it
            ' to decide whether to show the two-second loading form on paths that never contacted
            ' the server.
            Dim _msgBox As Boolean = True

            ' Settings aData2, aData3 and the keys below pass through ProcessText mode 2 before
            ' use, while values written back go through mode 1. The two modes act as a matching
            ' pair.
            Dim email As String = AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "aData1", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", "")
            Dim password As String = AppUtilities.ProcessText(AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "aData2", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", ""), 2)
            Dim storedData As String = AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "aData3", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", "")

            Dim result As String = ""
            ' A missing stored fingerprint means the machine was never registered, so nothing else
            ' is checked and the method falls through to the final block with failResult.
            If storedData = "" Then
                result = failResult
            Else
                Dim appId = AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "sData1", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", "")
                Dim requestKey = AppUtilities.ProcessText(AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "sData2", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", ""), 2)

                Dim dataKey = AppUtilities.ProcessText(AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "sData3", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", ""), 2)
                Dim responseKey = AppUtilities.ProcessText(AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "sData4", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", ""), 2)
                ' The version part uses the major number and a two-digit minor number, so version
                ' 3.5 gives the title plus " V3.05". The stored fingerprint must contain the same
                ' text for an exact match.
                Dim appTitle As String = My.Application.Info.Title & " V" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00")
                ' The order matters: the stored value is first decoded by ProcessText, then
                ' AES-decrypted with dataKey. Only then can it be compared with the plain
                ' fingerprint.
                storedData = AppUtilities.ProcessText(storedData, 2)
                storedData = LicenseChecker.CryptString(storedData, False, dataKey)

                ' The four fields, in order, are title, hardware JSON, email and password, joined
                ' by the literal "<SP>". The split below depends on this exact order and
                ' separator.
                Dim currentData As String = appTitle & "<SP>" & GetHardwareInfo() & "<SP>" & email & "<SP>" & password

                Dim dataMismatch As Boolean = False
                If currentData <> storedData Then
                    Dim currentParts As New List(Of String)
                    Dim storedParts As New List(Of String)
                    Dim keyNames As New List(Of String)

                    ' Splitting both strings on "<SP>" gives parallel lists whose positions match
                    ' keyNames. Position 1 of each list is the hardware JSON.
                    currentParts.AddRange(currentData.Split({"<SP>"}, StringSplitOptions.RemoveEmptyEntries))
                    storedParts.AddRange(storedData.Split({"<SP>"}, StringSplitOptions.RemoveEmptyEntries))
                    keyNames.AddRange({"Application", "DeviceInfo", "Email", "Password"})

                    ' Only Email (2) and Password (3) are compared here, case-insensitively and
                    ' trimmed. The application title at position 0 is not compared. For example,
                    ' if the emails match but the passwords differ, index moves from 2 to 3 and
                    ' stops, so the failing key is "Password". If both match, index reaches 4 and
                    ' the key stays empty.
                    Dim mathcingFailedKey As String = "", index As Integer = 2
                    While currentParts(index).Trim.ToLower = storedParts(index).Trim.ToLower
                        index += 1
                        If index > 3 Then
                            Exit While
                        End If
                    End While
                    If index <= 3 Then mathcingFailedKey = keyNames(index)

                    ' An empty key means email and password agree, so the hardware JSON of both
                    ' sides decides. CompareHardware returns "" when the difference is within
                    ' tolerance.
                    If String.IsNullOrWhiteSpace(mathcingFailedKey) Then
                        Dim serverConfigInfo As New Chilkat.JsonObject
                        Dim pcConfigInfo As New Chilkat.JsonObject

                        serverConfigInfo.Load(currentParts(1))
                        pcConfigInfo.Load(storedParts(1))
                        mathcingFailedKey = LicenseChecker.CompareHardware(serverConfigInfo, pcConfigInfo)
                    End If

                    ' The log records both fingerprints and the failing key, each passed through
                    ' ProcessText mode 1 first rather than written as plain text.
                    If Not String.IsNullOrWhiteSpace(mathcingFailedKey) Then
                        MessageBox.Show("Sorry, Server and client data not matched! Please contact us.", "Fatal Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Dim pcData As String = AppUtilities.ProcessText(currentData, 1)
                        Dim serverData As String = AppUtilities.ProcessText(storedData, 1)

                        Dim issueData As String = AppUtilities.ProcessText(mathcingFailedKey, 1)
                        Dim logText As String = String.Format("{1}{0}PC:{2}{0}Server:{3}{0}Issue:{4}", Environment.NewLine, "Server Client Data Matching Issue", pcData, serverData, issueData)
                        AppUtilities.WriteDailyLog("System", "ServiceCheck", logText)
                        result = failResult
                        dataMismatch = True
                    End If

                End If

                If Not dataMismatch Then
                    If checkOnline Then
                        ' The last online-check time is stored as UTC and parsed with
                        ' AppUtilities.BackupFolder as the exact format string, the same format
                        ' used when it is written below.
                        Dim datLastChecking As DateTime = DateTime.ParseExact(AppUtilities.ProcessText(AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "aData5", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", ""), 2), AppUtilities.BackupFolder, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None)
                        Dim rTimeOffset As TimeSpan = DateTime.UtcNow.Subtract(datLastChecking)
                        ' A negative gap means the clock now reads earlier than the last recorded
                        ' check. That fails validation, and the method falls through to the final
                        ' block, which returns result.
                        If rTimeOffset.TotalDays < 0 Then
                            MessageBox.Show("Sorry, Your computer time does not seems to be correct!", "Something Looks Wary!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            result = failResult
                        Else
                            ' The new check time is saved before the request is sent, so it is
                            ' updated even if the server call later fails.
                            AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "aData5", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText(DateTime.UtcNow.ToString(AppUtilities.BackupFolder), 1), False, False, "", "")

                            ' Clearing the flag stops the final block from showing a second
                            ' loading form, since this path shows its own while the request runs.
                            _msgBox = False
                            Dim aboutForm As New AboutForm
                            aboutForm.picClose.Visible = False
                            aboutForm.Show()
                            aboutForm.lblVersion.Text = "Loading, Please wait..."
                            ' DoEvents lets the form paint its loading text before the synchronous
                            ' HTTP call blocks the UI thread.
                            System.Windows.Forms.Application.DoEvents()

                            ' The encrypted fingerprint is wrapped between the first and second
                            ' characters of appId, so appId needs at least two characters. For
                            ' appId "12", the payload is "1" + ciphertext + "2".
                            currentData = appId.Substring(0, 1) & LicenseChecker.CryptString(currentData, True, requestKey) & appId.Substring(1, 1)
                            currentData = AppUtilities.ProcessText(currentData, 1)

                            ' responseKey is passed as SendServerRequest's key, so the outer
                            ' request envelope is encrypted with responseKey. The fingerprint
                            ' inside it was encrypted with requestKey.
                            Dim response As String = LicenseChecker.SendServerRequest(appId, currentData, "Check", appId, responseKey)

                            aboutForm.Close() : aboutForm.Dispose() : aboutForm = Nothing

                            ' "1" is SendServerRequest's marker for no response or an exception,
                            ' so it is reported as a connection failure rather than a server
                            ' answer.
                            If response = "1" Then
                                MessageBox.Show(String.Format("Sorry, Software failed connect to the internet/server, so that we can not validate your subscription!!{0}{0}If you think this is not your end issue then please contact us!", Environment.NewLine), "Subscription Validation Failed!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return failResult
                            End If

                            If Not response Is Nothing Then
                                If response.Length > 0 Then
                                    ' Only a body shaped like a JSON object is parsed. Any other
                                    ' non-empty body, or an empty one, reaches the generic "Server
                                    ' Response Issue" path below.
                                    If response.Substring(0, 1) = "{" AndAlso response.Substring(response.Length - 1, 1) = "}" Then
                                        Dim jsonResponseData As New JsonObject
                                        jsonResponseData.Load(response)

                                        Dim serverResponse = jsonResponseData.StringOf("Response")
                                        jsonResponseData.Dispose() : jsonResponseData = Nothing
                                        ' The Response field mirrors the request encoding: first
                                        ' ProcessText mode 2, then AES decryption with
                                        ' responseKey, which yields another JSON document.
                                        serverResponse = AppUtilities.ProcessText(serverResponse, 2)
                                        serverResponse = LicenseChecker.CryptString(serverResponse, False, responseKey)

                                        Dim jsonObjectOfResponse As New JsonObject
                                        jsonObjectOfResponse.Load(serverResponse)

                                        ' A Status of "Error" shows the server's own
                                        ' ErrorData.FriendlyMSG to the user. Any other status
                                        ' counts as success.
                                        If jsonObjectOfResponse.StringOf("Status") = "Error" Then
                                            MessageBox.Show(jsonObjectOfResponse.ObjectOf("ErrorData").StringOf("FriendlyMSG"), "Fatal Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            jsonObjectOfResponse.Dispose() : jsonObjectOfResponse = Nothing
                                            Return failResult
                                        End If

                                        ' The renewal date from the server is saved to aData6
                                        ' through ProcessText mode 1 before success is returned.
                                        AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "aData6", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText(jsonObjectOfResponse.StringOf("RenewDate"), 1), False, False, "", "")
                                        jsonObjectOfResponse.Dispose() : jsonObjectOfResponse = Nothing
                                        Return successResult
                                    End If
                                End If
                            End If

                            ' The raw response is written to the Activation daily log so the
                            ' unexpected reply can be inspected later.
                            MessageBox.Show("Server Response Issue", "Fatal Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            AppUtilities.WriteDailyLog("System", "Activation", response)
                            Return failResult
                        End If
                    Else
                        ' Offline mode ends here once the local fingerprint has matched.
                        Return successResult
                    End If
                End If
            End If

            ' This block is reached when there is no stored data, the data mismatches, or the
            ' clock is wrong. In online mode it shows the same loading form for two seconds before
            ' returning the failure.
            If checkOnline Then
                If _msgBox Then
                    Dim aboutForm As New AboutForm
                    aboutForm.picClose.Visible = False
                    aboutForm.Show()
                    aboutForm.lblVersion.Text = "Loading, Please wait..."
                    System.Windows.Forms.Application.DoEvents()
                    Threading.Thread.Sleep(2000)
                    aboutForm.Close() : aboutForm.Dispose() : aboutForm = Nothing
                End If
            End If

            Return result
        Catch ex As Exception
            ' The log entry includes the app version, module and method names, and the caller's
            ' name taken from StackFrame(1).
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " -> (" & New StackFrame(1, True).GetMethod().Name & ")", ex)
            Return failResult
        End Try
    End Function

    ''' <summary>
    ''' Returns a JSON object string with Bios, MainBoard, Processor, HardDisk and MacAdress
    ''' entries. Each entry is an underscore-joined value string that CompareHardware later compares
    ''' field by field.
    ''' </summary>
    Function GetHardwareInfo() As String

        Dim mainConfiJson As New Chilkat.JsonObject
        With mainConfiJson
            .AppendString("Bios", GetWmiInfo("Win32_BIOS", {"Version", "SerialNumber", "Manufacturer"}))
            .AppendString("MainBoard", GetWmiInfo("Win32_BaseBoard", {"Manufacturer", "Model", "Name", "SerialNumber", "SKU"}))
            .AppendString("Processor", GetWmiInfo("Win32_Processor", {"Manufacturer", "Name", "UniqueId"}))
            ' In DebugMode the disk entry is fixed text, so a fingerprint made in debug mode
            ' differs on HardDisk from one made on a normal run.
            If Not AppUtilities.DebugMode Then
                .AppendString("HardDisk", GetWmiInfo("Win32_DiskDrive", {"Manufacturer", "Model", "SerialNumber", "MediaType"}, "MediaType", "Fixed hard disk"))
            Else
                .AppendString("HardDisk", "Skipped Due To VM_XP Error!")
            End If

            ' The key is spelled "MacAdress". CompareHardware reads the same spelling, so both
            ' must change together.
            .AppendString("MacAdress", GetMacAddresses(False))
        End With
        Return mainConfiJson.Emit()
    End Function

    ''' <summary>
    ''' Returns the requested properties of the first WMI object that passes the optional filter,
    ''' joined with "_". It returns "NothingMatched" when no object qualifies or the query fails.
    ''' </summary>
    Private Function GetWmiInfo(ByVal wmiClass As String, ByVal propertyNames() As String, Optional ByVal filterProperty As String = "", Optional ByVal filterValue As String = "") As String
        Dim values As New List(Of String)
        Try
            Dim query As String = String.Format("Select {0} from {1}", String.Join(", ", propertyNames), wmiClass)
            Dim mos As New Management.ManagementObjectSearcher(query)
            For Each managementObject As Management.ManagementObject In mos.Get()

                If Not String.IsNullOrWhiteSpace(filterProperty) Then
                    Try
                        ' The filter is a case-insensitive substring test. If reading the filter
                        ' property throws, for example because it is null, the exception is
                        ' swallowed and the object is kept.
                        If managementObject(filterProperty).ToString.ToLower.IndexOf(filterValue.ToLower) = -1 Then Continue For
                    Catch
                    End Try
                End If

                For Each propertyName In propertyNames
                    Try
                        ' A property that cannot be read is replaced by its own name. For example,
                        ' a BIOS with no serial gives "Version_SerialNumber_Manufacturer" with
                        ' real values in the other slots, so the field count stays stable.
                        values.Add(managementObject(propertyName).ToString)
                    Catch ex As Exception
                        values.Add(propertyName)
                    End Try
                Next
                ' Only the first qualifying object is used, so on machines with several disks or
                ' processors the result depends on WMI enumeration order.
                Exit For
            Next
            mos.Dispose()
        Catch
        End Try
        If values.Count = 0 Then values.Add("NothingMatched")
        Return String.Join("_", values.ToArray)
    End Function

    ''' <summary>
    ''' Collects the non-empty physical addresses of Ethernet, modem and Wi-Fi interfaces, joined
    ''' with "_". PhysicalAddress.ToString has no separators, so "_" never clashes with the address
    ''' text.
    ''' </summary>
    Private Function GetMacAddresses(ByVal firstOnly As Boolean) As String
        Dim addresses As New List(Of String)
        Try
            Dim networkInterfaces = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            For Each networkInterface As Net.NetworkInformation.NetworkInterface In networkInterfaces
                Select Case networkInterface.NetworkInterfaceType
                    Case Net.NetworkInformation.NetworkInterfaceType.Ethernet, Net.NetworkInformation.NetworkInterfaceType.FastEthernetFx, Net.NetworkInformation.NetworkInterfaceType.FastEthernetT, Net.NetworkInformation.NetworkInterfaceType.GenericModem, Net.NetworkInformation.NetworkInterfaceType.GigabitEthernet, Net.NetworkInformation.NetworkInterfaceType.Wireless80211
                        If Not String.IsNullOrWhiteSpace(networkInterface.GetPhysicalAddress.ToString) Then
                            addresses.Add(networkInterface.GetPhysicalAddress.ToString.Trim)
                            ' With firstOnly set, the loop stops after the first address.
                            ' ValidateLicense's path passes False, so all matching adapters are
                            ' included.
                            If firstOnly Then Exit For
                        End If
                End Select
            Next
        Catch
        End Try
        ' The "NothingMatched" fallback keeps the field non-empty when no adapter qualifies or
        ' enumeration throws.
        If addresses.Count = 0 Then addresses.Add("NothingMatched")
        Return String.Join("_", addresses.ToArray)
    End Function

    ''' <summary>
    ''' Returns "" when the two fingerprints are close enough. It returns "mac" when no MAC address
    ''' is shared. Otherwise it returns the comma-joined list of mismatched hardware keys.
    ''' </summary>
    Private Function CompareHardware(ByRef firstInfo As Chilkat.JsonObject, ByVal secondInfo As Chilkat.JsonObject) As String
        Dim firstMacs As New List(Of String), secondMacs As New List(Of String)
        firstMacs.AddRange(firstInfo.StringOf("MacAdress").Split({"_"}, StringSplitOptions.RemoveEmptyEntries))
        secondMacs.AddRange(secondInfo.StringOf("MacAdress").Split({"_"}, StringSplitOptions.RemoveEmptyEntries))
        Dim macMatched = False
        ' A single shared address is enough. The comparison is exact and case-sensitive, unlike
        ' the trimmed, lower-cased comparison of the other keys.
        For Each mac In firstMacs
            If secondMacs.IndexOf(mac) <> -1 Then
                macMatched = True : Exit For
            End If
        Next
        If Not macMatched Then Return "mac"
        Dim matchCount As Integer = 0
        Dim mismatchedKeys As New List(Of String)
        For Each key As String In {"Bios", "MainBoard", "Processor", "HardDisk"}
            If firstInfo.StringOf(key).Trim.ToLower = secondInfo.StringOf(key).Trim.ToLower Then
                matchCount += 1
            Else
                mismatchedKeys.Add(key)
            End If
        Next
        ' Up to two of the four keys may differ. For example, if only Bios and HardDisk changed,
        ' "" is returned. If Bios, MainBoard and HardDisk all changed, "Bios,MainBoard,HardDisk"
        ' is returned.
        If mismatchedKeys.Count <= 2 Then
            Return ""
        Else
            Return String.Join(",", mismatchedKeys.ToArray)
        End If
    End Function

    ''' <summary>
    ''' AES-256 in CBC mode, with the key derived from the password text and ciphertext carried as
    ''' base64. The same password therefore encrypts and decrypts. Any exception is logged and
    ''' returns String.Empty.
    ''' </summary>
    Public Function CryptString(ByVal text As String, ByVal encrypt As Boolean, ByVal password As String) As String
        Try
            Dim crypt As New Chilkat.Crypt2
            crypt.UnlockComponent(AppUtilities.SecretKey)
            crypt.CryptAlgorithm = "aes"
            crypt.CipherMode = "cbc"
            crypt.KeyLength = 256
            ' The key is generated from the password as hex and loaded back in hex, so equal
            ' password strings always give equal keys.
            Dim encodedKey As String = crypt.GenEncodedSecretKey(password, "hex")
            crypt.SetEncodedKey(encodedKey, "hex")
            crypt.EncodingMode = "base64"
            Dim txt As String = If(encrypt, crypt.EncryptStringENC(text), crypt.DecryptStringENC(text))
            crypt = Nothing
            Return txt
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " -> (" & New StackFrame(1, True).GetMethod().Name & ")", ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the MD5 hash of the text as hex, or String.Empty after logging an error.
    ''' </summary>
    Public Function HashString(ByVal text As String) As String
        Try
            Dim crypt As New Chilkat.Crypt2
            crypt.UnlockComponent(AppUtilities.SecretKey)
            crypt.HashAlgorithm = "md5"
            crypt.EncodingMode = "hex"
            Dim txt As String = crypt.HashStringENC(text)
            crypt = Nothing
            Return txt
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " -> (" & New StackFrame(1, True).GetMethod().Name & ")", ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the MD5 hash of the file's contents as hex, or String.Empty after logging an error,
    ''' for example when the file cannot be read.
    ''' </summary>
    Public Function HashFile(ByVal filePath As String) As String
        Try
            Dim crypt As New Chilkat.Crypt2
            crypt.UnlockComponent(AppUtilities.SecretKey)
            crypt.HashAlgorithm = "md5"
            crypt.EncodingMode = "hex"
            Dim txt As String = crypt.HashFileENC(filePath)
            crypt = Nothing
            Return txt
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " -> (" & New StackFrame(1, True).GetMethod().Name & ")", ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a JSON request under "SC_Request_Data", encrypts it with requestKey and passes it
    ''' through ProcessText mode 1. It then POSTs it as form field Data and returns the trimmed
    ''' response body. It returns "1" when there is no response or an exception occurs.
    ''' </summary>
    Public Function SendServerRequest(ByVal appId As String, ByVal sysCode As String, ByVal mode As String, ByVal unlockCode As String, ByVal requestKey As String) As String
        Try
            Dim jsonRequest As New JsonObject
            With jsonRequest.AppendObject("SC_Request_Data")
                .AppendString("AppID", appId)
                .AppendString("SysCode", sysCode)
                .AppendString("Mode", mode)
                ' The UTC timestamp uses the same AppUtilities.BackupFolder format string as the
                ' stored last-check time.
                .AppendString("DateTime", DateTime.UtcNow.ToString(AppUtilities.BackupFolder))
            End With
            Dim JsonReqestString As String = jsonRequest.Emit
            jsonRequest.Dispose() : jsonRequest = Nothing

            JsonReqestString = LicenseChecker.CryptString(JsonReqestString, True, requestKey)
            JsonReqestString = AppUtilities.ProcessText(JsonReqestString, 1)

            Dim httpInstance As New Chilkat.Http
            httpInstance.UnlockComponent(AppUtilities.SecretKey)

            ' HeartbeatMs is in milliseconds. The two timeouts are Chilkat's second-based values,
            ' limiting the connect and read waits.
            httpInstance.HeartbeatMs = 10
            httpInstance.ConnectTimeout = 15
            httpInstance.ReadTimeout = 15

            Dim httpRequest As New Chilkat.HttpRequest
            httpRequest.UsePost()
            ' DebugMode switches both the path and, below, the host, port and TLS. Debug runs go
            ' to a local server on port 8080 without TLS, and normal runs use port 443 with TLS.
            httpRequest.Path = If(AppUtilities.DebugMode, "/DW/VendorSite-New/wwEnc.php", "/wwEnc.php")

            ' CInt normalizes the id, so "007" is sent as "7". A non-numeric appId throws and is
            ' reported as "1".
            httpRequest.AddParam("appID", AppUtilities.ProcessText(CInt(appId).ToString, 1))

            httpRequest.AddParam("Data", JsonReqestString)

            Dim rData As Chilkat.HttpResponse = httpInstance.SynchronousRequest(If(AppUtilities.DebugMode, "127.0.0.1", "www.toolvendor.example"), If(AppUtilities.DebugMode, 8080, 443), If(AppUtilities.DebugMode, False, True), httpRequest)

            Dim retResult As String = ""
            ' A null response object counts as a transport failure, and the caller treats the "1"
            ' marker as a connection failure.
            If rData Is Nothing Then
                retResult = "1"
            Else
                retResult = rData.BodyStr.Trim
                rData.Dispose() : rData = Nothing
            End If

            httpRequest.Dispose() : httpRequest = Nothing
            httpInstance.Dispose() : httpInstance = Nothing

            Return retResult
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name & " -> " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " -> (" & New StackFrame(1, True).GetMethod().Name & ")", ex)
            Return "1"
        End Try
    End Function
End Module
