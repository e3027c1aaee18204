''' <summary>
''' Gathers shared helpers for a WinForms program: a reversible text scrambler, plain file reading
''' and writing, error and daily logging, XML-backed settings, and small UI and formatting aids.
''' ProcessText drives the scrambler by running five private steps in one order for mode 1 and
''' undoing them in the opposite order for mode 2. Almost every public routine catches its own
''' exceptions and sends them to LogError, which writes to a file under the shared LogFolder and
''' then shows a message box. LogFolder therefore has to be set before any helper here can fail or
''' log.
''' </summary>
Module AppUtilities

    ''' <summary>
    ''' Of these fields, only LogFolder is read in this module, by LogError and WriteDailyLog; the
    ''' others are shared state for the rest of the program.
    ''' </summary>
    Public DataFolder, LogFolder, ProgramFolder, SecretKey, BackupFolder As String
    Public DebugMode As Boolean

    ''' <summary>
    ''' Passed to ReadWriteXmlSetting to pick between reading and writing a key; ProcessText takes a
    ''' plain 1 or 2 instead.
    ''' </summary>
    Public Enum ConfigMode As Integer
        Read = 1
        Write = 2
    End Enum

    ''' <summary>
    ''' Mirrors each character through MirrorChar and keeps the order. Because the mirror maps every
    ''' character back to itself when applied twice, the same call both scrambles and restores text.
    ''' </summary>
    Public Function MirrorText(ByVal text As String) As String
        Try
            Dim result As String
            Dim index As Integer
            result = String.Empty
            ' An empty input is returned as is, without entering the loop.
            If text = String.Empty Then Return text
            index = 1
            Do While index <= text.Length
                result += MirrorChar(Convert.ToChar(text.Substring(index - 1, 1)))
                index += 1
            Loop
            Return result
        Catch ex As Exception
            ' Builds the log source as version, module name, this method, and the caller's name
            ' from the stack frame one level up; the same pattern is repeated in every catch block
            ' in this module.
            LogError(My.Application.Info.Version.ToString() & " -> " & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Flips ASCII digits and letters end for end within their own range: '0' to '9', 'A' to 'Z',
    ''' 'a' to 'z'. For example, '3' (51) gives 58 - (51 - 47) = 54, which is '6'. Any other
    ''' character passes through unchanged.
    ''' </summary>
    Private Function MirrorChar(ByVal character As Char) As String
        Try
            Dim result As String
            result = String.Empty
            Select Case Convert.ToInt32(character)
                Case 48 To 57
                    result = Convert.ToChar(58 - (Convert.ToInt32(character) - 47))
                Case 65 To 90
                    result = Convert.ToChar(91 - (Convert.ToInt32(character) - 64))
                Case 97 To 122
                    result = Convert.ToChar(123 - (Convert.ToInt32(character) - 96))
                Case Else
                    result = character
            End Select
            Return result
        Catch ex As Exception
            LogError(My.Application.Info.Version.ToString() & " -> " & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Walks offset from 0 to Length - 1 and takes characters from the end, so "abc" becomes "cba".
    ''' If an exception occurs, the characters built so far are kept and a "?" is appended.
    ''' </summary>
    Private Function ReverseText(ByVal text As String) As String
        Dim result As String = String.Empty
        Try
            Dim offset As Integer = -1
            For i As Integer = 1 To text.Length
                offset += 1
                result += text.Substring(text.Length - offset - 1, 1)
            Next
        Catch
            result += "?"
        End Try
        Return result
    End Function    'Reverses the chars

    ''' <summary>
    ''' Writes each character's code as a zero-padded three-digit number, so 'A' becomes "065". This
    ''' gives three digits per character only for codes below 1000, and CodesToChars and
    ''' ReverseTriplets depend on that.
    ''' </summary>
    Private Function CharsToCodes(ByVal text As String) As String
        Dim result As String = String.Empty
        Try
            For i As Integer = 1 To text.Length
                result += Convert.ToInt32(Convert.ToChar(text.Substring(i - 1, 1))).ToString("000")
            Next
        Catch
            result += "?"
        End Try
        Return result
    End Function    'Converts Chars to Integer equivalents

    ''' <summary>
    ''' Reads the input three digits at a time and turns each group back into a character; this is
    ''' the inverse of CharsToCodes. A trailing partial group or a non-digit group throws, and the
    ''' method ends with "?" after the characters already decoded.
    ''' </summary>
    Private Function CodesToChars(ByVal codes As String) As String
        Dim result As String = String.Empty
        Try
            For i As Integer = 1 To codes.Length Step 3
                result += Convert.ToChar(Convert.ToInt32(codes.Substring(i - 1, 3)))
            Next
        Catch
            result += "?"
        End Try
        Return result
    End Function    ' Converts ASCII numbers to Chars

    ''' <summary>
    ''' Swaps the first and third digit of each three-character group, so "065" becomes "560".
    ''' Applying it twice restores the input. The length must be a multiple of three; otherwise the
    ''' last Substring throws and "?" is appended.
    ''' </summary>
    Private Function ReverseTriplets(ByVal text As String) As String
        Dim result As String = String.Empty
        Try
            For i As Integer = 1 To text.Length Step 3
                Dim OneChar As String = text.Substring(i - 1, 3)
                Dim ReversedChar As String = OneChar.Substring(OneChar.Length - 1, 1) & OneChar.Substring(1, 1) & OneChar.Substring(0, 1)
                result += ReversedChar
            Next
        Catch
            result += "?"
        End Try
        Return result
    End Function    ' Grouped by 3 and reversed

    ''' <summary>
    ''' Direction 1 replaces each digit with a fixed letter, and direction 2 applies the same table
    ''' in reverse. Characters that are not in the table are silently dropped, and any other
    ''' direction value returns an empty string.
    ''' </summary>
    Private Function SubstituteDigits(ByVal text As String, ByVal direction As Integer) As String
        Dim result As String = String.Empty
        Try
            Select Case direction
                Case 1
                    For i As Integer = 1 To text.Length
                        Select Case text.Substring(i - 1, 1)
                            Case "0"
                                result += "A"
                            Case "1"
                                result += "B"
                            Case "2"
                                result += "U"
                            Case "3"
                                result += "L"
                            Case "4"
                                result += "H"
                            Case "5"
                                result += "O"
                            Case "6"
                                result += "S"
                            Case "7"
                                result += "s"
                            Case "8"
                                result += "E"
                            Case "9"
                                result += "N"
                        End Select
                    Next
                Case 2
                    For i As Integer = 1 To text.Length
                        Select Case text.Substring(i - 1, 1)
                            Case "A"
                                result += "0"
                            Case "B"
                                result += "1"
                            Case "U"
                                result += "2"
                            Case "L"
                                result += "3"
                            Case "H"
                                result += "4"
                            Case "O"
                                result += "5"
                            Case "S"
                                result += "6"
                            Case "s"
                                result += "7"
                            Case "E"
                                result += "8"
                            Case "N"
                                result += "9"
                        End Select
                    Next
            End Select
        Catch
            result += "?"
        End Try
        Return result
    End Function    ' Maps digits to letters and back

    ''' <summary>
    ''' Mode 1 runs mirror, reverse, codes, triplet swap and digit-to-letter substitution. Mode 2
    ''' runs the inverses in the opposite order, so it restores text whose character codes are all 0
    ''' to 999. Example for mode 1 with "Ab": mirror gives "Zy", reverse gives "yZ", codes give
    ''' "121090", the triplet swap leaves it as "121090", and then each digit is replaced by its
    ''' letter. Any other mode returns an empty string.
    ''' </summary>
    Public Function ProcessText(ByVal text As String, ByVal mode As Integer) As String
        Try
            Dim result As String = String.Empty
            Select Case mode
                Case 1
                    result = MirrorText(text)
                    result = ReverseText(result)
                    result = CharsToCodes(result)
                    result = ReverseTriplets(result)
                    result = SubstituteDigits(result, 1)
                Case 2
                    result = SubstituteDigits(text, 2)
                    result = ReverseTriplets(result)
                    result = CodesToChars(result)
                    result = ReverseText(result)
                    result = MirrorText(result)
            End Select
            Return result
        Catch ex As Exception
            LogError(My.Application.Info.Version.ToString() & " -> " & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' With clearOnly, opening with append False truncates the file to empty and content is
    ''' ignored. Otherwise append chooses between extending the file and overwriting it. Failures
    ''' are logged, not rethrown.
    ''' </summary>
    Public Sub WriteFile(ByVal filePath As String, ByVal content As String, Optional ByVal clearOnly As Boolean = False, Optional ByVal append As Boolean = False)
        Try
            If clearOnly Then
                Dim sw = New System.IO.StreamWriter(filePath, False)
                sw.Close()
                sw.Dispose()
                Return
            End If

            Dim writer = New System.IO.StreamWriter(filePath, append)
            writer.Write(content)
            writer.Close()
            writer.Dispose()
        Catch ex As Exception
            LogError(My.Application.Info.Version.ToString() & " -> " & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens with FileShare.ReadWrite so that files another process is still writing, such as logs,
    ''' can be read. On failure it returns an empty string, which callers cannot tell apart from an
    ''' empty file.
    ''' </summary>
    Public Function ReadFile(ByVal filePath As String) As String
        Try
            Dim filestream As New System.IO.FileStream(filePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite) 'File
            Dim streamreader As New System.IO.StreamReader(filestream) 'Stream

            Dim result As String = streamreader.ReadToEnd()

            streamreader.Close()
            streamreader.Dispose()
            filestream.Close()
            filestream.Dispose()

            Return result
        Catch ex As Exception
            LogError(My.Application.Info.Version.ToString() & " -> " & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Appends a timestamped block to Error.log in LogFolder with the source, message and stack
    ''' trace, then shows a modal error box. Because every catch block here calls it, a failure
    ''' inside a loop can show one box per iteration.
    ''' </summary>
    Public Sub LogError(ByVal source As String, ByVal ex As Exception)
        Dim writer As New System.IO.StreamWriter(LogFolder & "\Error.log", True) 'Error.log
        writer.WriteLine()
        writer.WriteLine("------Error Logger-----")
        writer.WriteLine("--Error Time: " & DateTime.Now.ToString("dd-MM-yyyy") & "_" & DateTime.Now.ToLongTimeString)
        writer.WriteLine("--Error Source: " & source & "--")
        writer.WriteLine("--Error Description: " & ex.Message & "--")
        writer.WriteLine("--Error Stack: " & ex.StackTrace & "--")
        writer.WriteLine("-----------------------")
        writer.WriteLine()
        writer.Close()
        writer.Dispose()
        Dim message As String = "Sorry, Facing critical error! If this error continues, please contact with us." & Environment.NewLine & Environment.NewLine & "Error: " & ex.Message
        MessageBox.Show(message, "Critical Error!!", MessageBoxButtons.OK, MessageBoxIcon.Hand)
    End Sub

    ''' <summary>
    ''' Treats filePath "[DATA]" as a marker meaning work on the xmlData string instead of a file;
    ''' in write mode the updated XML is handed back through xmlData. A missing file or empty data
    ''' starts a fresh document with the root tag "Config". Reads return the key's content, or "" or
    ''' an "ERROR ..." text when the section or key is absent. Writes return "Write Mode!". Any
    ''' exception returns "", which is the same as a missing key without reportErrors.
    ''' </summary>
    Public Function ReadWriteXmlSetting(ByRef mode As ConfigMode, ByVal sectionName As String, ByVal keyName As String, ByVal filePath As String, Optional ByVal newValue As String = "", Optional ByVal reportErrors As Boolean = False, Optional ByVal compressed As Boolean = False, Optional ByVal password As String = "", Optional ByRef xmlData As String = "") As String
        Try
            Dim xml As New Chilkat.Xml
            If filePath <> "[DATA]" AndAlso System.IO.File.Exists(filePath) Then
                ' A load failure throws only in write mode, so an unreadable file is not replaced
                ' by a new document. In read mode the lookups below simply find nothing.
                If Not xml.LoadXmlFile(filePath) AndAlso mode = ConfigMode.Write Then Throw New System.IO.InvalidDataException("Can't read " & filePath)
            ElseIf filePath = "[DATA]" Then
                If xmlData = "" Then
                    xml.Tag = "Config"
                Else
                    If Not xml.LoadXml(xmlData) AndAlso mode = ConfigMode.Write Then Throw New System.IO.InvalidDataException("Can't read the settings data")
                End If
            Else
                xml.Tag = "Config"
            End If
            Dim result As String
            Dim childWithTag As Chilkat.Xml
            If mode = ConfigMode.Read Then
                If xml.GetChildWithTag(sectionName) Is Nothing Then
                    If reportErrors Then
                        result = "ERROR Secname"
                    Else
                        result = ""
                    End If
                ElseIf xml.GetChildWithTag(sectionName).GetChildWithTag(keyName) Is Nothing Then
                    If reportErrors Then
                        result = "ERROR Keyname"
                    Else
                        result = ""
                    End If
                ElseIf compressed = False Then
                    If password = "" Then
                        result = xml.GetChildWithTag(sectionName).GetChildWithTag(keyName).Content
                    Else
                        ' DecryptContent changes the node in memory only; nothing is saved in read
                        ' mode, so the stored value stays encrypted.
                        childWithTag = xml.GetChildWithTag(sectionName).GetChildWithTag(keyName)
                        childWithTag.DecryptContent(password)
                        result = childWithTag.Content
                        childWithTag.Dispose()
                        childWithTag = Nothing
                    End If
                Else
                    childWithTag = xml.GetChildWithTag(sectionName).GetChildWithTag(keyName)
                    childWithTag.UnzipContent()
                    result = childWithTag.Content
                    childWithTag.Dispose()
                    childWithTag = Nothing
                End If
            Else
                ' Creates the section when it is missing. After one NewChild2 the lookup succeeds,
                ' so the loop runs at most once.
                Do While xml.GetChildWithTag(sectionName) Is Nothing
                    xml.NewChild2(sectionName, "")
                Loop
                ' A missing key is created with newValue already in it, and an existing key has
                ' its content replaced. Both paths then encrypt or zip the content, using the same
                ' flags a later read must pass.
                If xml.GetChildWithTag(sectionName).GetChildWithTag(keyName) Is Nothing Then
                    If compressed = False Then
                        If password = "" Then
                            xml.GetChildWithTag(sectionName).NewChild2(keyName, newValue)
                        Else
                            childWithTag = xml.GetChildWithTag(sectionName).NewChild(keyName, newValue)
                            childWithTag.EncryptContent(password)
                            childWithTag.Dispose()
                            childWithTag = Nothing
                        End If
                    Else
                        childWithTag = xml.GetChildWithTag(sectionName).NewChild(keyName, newValue)
                        childWithTag.ZipContent()
                        childWithTag.Dispose()
                        childWithTag = Nothing
                    End If
                ElseIf compressed = False Then
                    If password = "" Then
                        xml.GetChildWithTag(sectionName).GetChildWithTag(keyName).Content = newValue
                    Else
                        childWithTag = xml.GetChildWithTag(sectionName).GetChildWithTag(keyName)
                        childWithTag.Content = newValue
                        childWithTag.EncryptContent(password)
                        childWithTag.Dispose()
                        childWithTag = Nothing
                    End If
                Else
                    childWithTag = xml.GetChildWithTag(sectionName).GetChildWithTag(keyName)
                    childWithTag.Content = newValue
                    childWithTag.ZipContent()
                    childWithTag.Dispose()
                    childWithTag = Nothing
                End If
                ' Saves only in write mode, after all changes to the section and key have been
                ' made on the in-memory document.
                If filePath <> "[DATA]" Then
                    xml.SaveXml(filePath)
                Else
                    xmlData = xml.GetXml()
                End If
                result = "Write Mode!"
            End If
            xml.Dispose()
            xml = Nothing
            Return result
        Catch ex As Exception
            LogError(My.Application.Info.Version.ToString() & " -> " & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns True as soon as any character's code is above 255, meaning the text does not fit in
    ''' a single-byte Latin range. An empty string returns False.
    ''' </summary>
    Public Function ContainsWideChar(ByVal text As String) As Boolean
        Try
            Dim UnicodeLevel As Integer = 255
            For Each character As Char In text
                If Convert.ToInt32(character) > UnicodeLevel Then Return True
            Next

            Return False
        Catch ex As Exception
            LogError(My.Application.Info.Version.ToString() & " -> " & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stores each entry under LogFolder\Log Files\yyyy\MM\dd\category and creates the folder on
    ''' first use. The file name is name-HHmmss.log. Entries with the same name in the same second
    ''' append to one file, because WriteFile is called with append True.
    ''' </summary>
    Public Sub WriteDailyLog(ByVal category As String, ByVal name As String, ByVal content As String)
        Dim stamp As Date = Date.Now
        Dim timeText As String = stamp.ToString("HHmmss")
        Dim folder As String = LogFolder & String.Format("\Log Files\{0}\{1}\{2}\{3}", stamp.ToString("yyyy"), stamp.ToString("MM"), stamp.ToString("dd"), category)
        If Not System.IO.Directory.Exists(folder) Then
            System.IO.Directory.CreateDirectory(folder)
        End If
        Dim fileName As String = String.Format("\{0}-{1}.log", name, timeText)
        WriteFile(folder & "\" & fileName, content, False, True)
    End Sub

    ''' <summary>
    ''' Recurses into nested GroupBoxes and always switches those boxes themselves. Any control
    ''' whose Tag is "1" is skipped, so it keeps its own Enabled state. With includeSelf False only
    ''' the children change; children of other container types are toggled as a whole but not
    ''' visited.
    ''' </summary>
    Public Sub SetGroupEnabled(ByRef group As GroupBox, ByVal enabled As Boolean, Optional ByVal includeSelf As Boolean = True)
        Try
            If includeSelf Then group.Enabled = enabled
            For Each ctrl As Control In group.Controls
                If TypeOf ctrl Is GroupBox Then
                    SetGroupEnabled(DirectCast(ctrl, GroupBox), enabled, True)
                Else
                    If Not ctrl.Tag Is Nothing Then
                        If ctrl.Tag.ToString <> "1" Then ctrl.Enabled = enabled
                    Else
                        ctrl.Enabled = enabled
                    End If
                End If
            Next
        Catch ex As Exception
            LogError(My.Application.Info.Version.ToString() & " -> " & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the unit from floor(log base 1024 of |size|) and rounds to one decimal. For example,
    ''' 1536 gives exponent 1 and 1536 / 1024 = 1.5, so the result is "1.5 KB"; -2048 gives "-2 KB".
    ''' Zero is handled first because the log of 0 is not finite. Failures return "ERoR!".
    ''' </summary>
    Public Function FormatByteSize(ByVal size As Int64) As String
        Try
            Dim result As String
            Dim units As String() = New String() {" B", " KB", " MB", " GB", " TB", " PB", " EB"}
            If size = 0 Then
                Return "0" & units(0)
            End If
            Dim absSize As Int64 = Math.Abs(size)
            Dim exponent As Integer = Convert.ToInt32(Math.Floor(Math.Log(absSize, 1024)))
            Dim rounded As Double = Math.Round(absSize / Math.Pow(1024, exponent), 1)
            Dim signedSize As Double = Math.Sign(size) * rounded
            result = signedSize.ToString & units(exponent)

            Return result
        Catch ex As Exception
            LogError(My.Application.Info.Version.ToString() & " -> " & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
            Return "ERoR!"
        End Try
    End Function

    Public Sub SetEllipsisText(ByVal text As String, ByRef box As TextBox, Optional ByVal storeFullText As Boolean = True)
        Try
            'Shorten text (With ...) depending on textbox width (so: textbox doesn't resize)
            Dim shortText As String = String.Copy(text)
            Dim boxWidth As Integer = box.Width
            Dim textFont As Font = box.Font
            ' PathEllipsis keeps the start and end of a path and replaces the middle with "...",
            ' so file names stay visible.
            Dim flags As TextFormatFlags = TextFormatFlags.PathEllipsis
            TextRenderer.MeasureText(shortText, textFont, New Size(boxWidth, 0), flags Or TextFormatFlags.ModifyString)

            box.Text = shortText

            ' Keeps the full text in Tag, because the box now shows only the shortened form.
            If storeFullText Then box.Tag = text
        Catch ex As Exception
            LogError(My.Application.Info.Version.ToString() & " -> " & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & System.Reflection.MethodBase.GetCurrentMethod().Name & " -> (" & New System.Diagnostics.StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Encodes the text as UTF-8 before Base64, so non-ASCII characters survive a round trip
    ''' through DecodeBase64.
    ''' </summary>
    Public Function EncodeBase64(ByVal text As String) As String
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(text))
    End Function
    ''' <summary>
    ''' Unlike most helpers here, it has no catch block, so invalid Base64 input throws to the
    ''' caller instead of being logged.
    ''' </summary>
    Public Function DecodeBase64(ByVal encoded As String) As String
        Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(encoded))
    End Function

End Module
