Imports System.IO
Imports QPL_v1711
''' <summary>
''' Main window of a tool that lists the images inside a PDF, lets the user mark each one to be
''' cleared or replaced, previews a selected image, and writes a new PDF with those changes. Load
''' sets the shared AppUtilities folders, checks the license state and puts it in the title. Opening
''' a PDF, by browsing or by dropping it on txtSPDF, goes through LoadPdfImages. That fills
''' lstVImage with one row per image, in the library's 1-based image order, and keeps the full
''' source path in txtSPDF.Tag. cmdClear and cmdReplace only write queue text into a row, and
''' cmdStart later matches that text to edit and save the document. RenderPreview, cmdStart and
''' LoadPdfImages each create their own library instance and load the file from txtSPDF.Tag or the
''' given path, using the shared pdfPassword, so the row index is the only link between the list and
''' the document.
''' </summary>
Public Class MainForm
    ''' <summary>
    ''' Common program files folder, set in Load; in a release run it is the base for the PDF
    ''' library DLL path and the image converter path.
    ''' </summary>
    Dim commonFilesFolder As String
    ''' <summary>
    ''' Password accepted for the PDF currently listed. It is reset to empty whenever a new file is
    ''' chosen, filled by LoadPdfImages' prompt, and reused by RenderPreview and cmdStart when they
    ''' reload the source.
    ''' </summary>
    Dim pdfPassword As String
    ''' <summary>
    ''' True when a debugger was attached at load. It then switches folders to the project's Files
    ''' directory, selects a fixed library DLL path and skips the config copy.
    ''' </summary>
    Dim isDebugging As Boolean
    ''' <summary>
    ''' Becomes True only at the very end of a Load that did not throw; FormClosing asks for
    ''' confirmation only when this is set.
    ''' </summary>
    Dim isLoaded As Boolean
    ''' <summary>
    ''' Asks for exit confirmation only for closes the user starts. Answering Yes runs AskForReview
    ''' before the close goes ahead; answering No cancels the close.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If Me.isLoaded = True Then
                ' Application.Exit calls, Windows shutdown and Task Manager closes pass straight
                ' through without a prompt, so the process is never held open by a modal question
                ' it cannot answer.
                If e.CloseReason <> CloseReason.ApplicationExitCall AndAlso e.CloseReason <> CloseReason.WindowsShutDown AndAlso e.CloseReason <> CloseReason.TaskManagerClosing Then
                    If MessageBox.Show("Confirm exit?", "Confirm Exit", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then 'if No
                        e.Cancel = True 'stay open
                    Else
                        Me.AskForReview() 'ask for a review on exit
                    End If
                End If
            End If
        Catch ex As Exception
            ' Every handler logs in this same form: version -> class name -> method name -> (name
            ' of the calling method, taken from stack frame 1), followed by the exception.
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Startup order matters here. The AppUtilities values must be set before anything reads files.
    ''' The folders must be chosen before the config copy. The license state must be known before
    ''' the title and menus are set.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Kept False until startup finishes, so a close triggered while loading is not met
            ' with a confirmation prompt.
            isLoaded = False
            '
            AppUtilities.SecretKey = "<SECRET_KEY>"
            ' BackupFolder receives a date-time format pattern here rather than a folder path.
            AppUtilities.BackupFolder = "yyyyMMddHHmmss"
            AppUtilities.DebugMode = My.Settings.DebugMode
            commonFilesFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles)
            ' Folder of the running executable. Help.pdf, Config-Cur.xdta and PWM.dll are all
            ' looked up relative to it.
            AppUtilities.ProgramFolder = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
            '
            Dim args() As String = Environment.GetCommandLineArgs()
            ' Array.Find returns the first argument that IsUninstallArg accepts, or Nothing. VB's
            ' = operator treats Nothing as equal to String.Empty, so the later empty-string check
            ' still holds when no such argument exists.
            Dim uninstallArg As String = Array.Find(args, AddressOf IsUninstallArg)
            args = Nothing
            ' Under a debugger, all three folders point three levels above the build output into a
            ' Files folder. Only ProgramFolder is normalized by GetFullPath; DataFolder and
            ' LogFolder keep the relative segments.
            If Debugger.IsAttached = True Then
                isDebugging = True
                AppUtilities.DataFolder = AppUtilities.ProgramFolder & "\..\..\..\Files"
                AppUtilities.LogFolder = AppUtilities.ProgramFolder & "\..\..\..\Files"
                AppUtilities.ProgramFolder &= "\..\..\..\Files"
                AppUtilities.ProgramFolder = Path.GetFullPath(AppUtilities.ProgramFolder)
            Else
                isDebugging = False
                ' In a release run, DataFolder sits under the all-users application data folder
                ' and LogFolder under the current user's roaming application data folder. Both end
                ' in CompanyName\Title, with surrounding spaces trimmed from the title.
                AppUtilities.DataFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.CompanyName & "\" & My.Application.Info.Title.Trim
                AppUtilities.LogFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & My.Application.Info.CompanyName & "\" & My.Application.Info.Title.Trim
            End If
            If isDebugging = False Then
                'file copy -----------------------------
                If Directory.Exists(AppUtilities.LogFolder) = False Then
                    ' The directory must exist before File.Copy below, which would throw on a
                    ' missing target folder.
                    Directory.CreateDirectory(AppUtilities.LogFolder)
                End If
                ' Config-Cur.xdta is copied from the program folder only on the first release run;
                ' an existing per-user copy is never overwritten.
                If File.Exists(AppUtilities.LogFolder & "\Config-Cur.xdta") = False Then
                    File.Copy(AppUtilities.ProgramFolder & "\Config-Cur.xdta", AppUtilities.LogFolder & "\Config-Cur.xdta")
                End If
            End If
            '
            Dim licenseState As String
            ' The third argument to ValidateLicense is True only in a release run started without
            ' the uninstall argument; debug runs and uninstall runs pass False.
            If isDebugging = True Then
                licenseState = LicenseChecker.ValidateLicense("o5lu", "hYBR", False)
            Else
                If uninstallArg = String.Empty Then
                    licenseState = LicenseChecker.ValidateLicense("o5lu", "hYBR", True)
                Else
                    licenseState = LicenseChecker.ValidateLicense("o5lu", "hYBR", False)
                End If
            End If
            'end check activation
            If uninstallArg = "-ui" Then
                ' With the uninstall argument, the program opens a web page carrying the version
                ' as Major.two-digit Minor (version 3.5 gives "3.05"), then Environment.Exit ends
                ' the process.
                Process.Start("https://www.contoso-software.example/uninstall.php?id=04&v=" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00"))
                Environment.Exit(1)
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If
            ' When the returned state equals the literal passed as the second argument above, the
            ' title is marked DEMO. Otherwise it is marked Registered and the register and buy
            ' menus are disabled. AskForReview later detects the registered state by searching the
            ' title for " (Registered".
            If licenseState = "hYBR" Then
                ' Minor is padded to two digits, so version 2.3 shows as "V2.03".
                Me.Text = My.Application.Info.Title & " V" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00") & " (DEMO Version)"
            Else
                Me.Text = My.Application.Info.Title & " V" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00") & " (Registered Version)"
                RegisterMenuItem.Enabled = False
                BuyMenuItem.Enabled = False
            End If
            ' Centers the form on the primary screen. The Double result of / is converted to
            ' Integer with banker's rounding, so a 1920-wide screen and an 801-wide form give
            ' 559.5, which becomes 560.
            Me.Left = (Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2
            Me.Top = (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2
            'controls
            SetEditingState(False)
            '
            isLoaded = True
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Enables or disables every control inside a GroupBox, recursing into nested GroupBoxes, which
    ''' always get their own Enabled set as well. A control whose Tag reads "1" is left as it is;
    ''' one with no Tag or any other Tag follows the enabled value. applyToGroup = False changes
    ''' only the children and leaves the outer box itself alone.
    ''' </summary>
    Private Sub SetGroupEnabled(ByRef groupBox As GroupBox, ByVal enabled As Boolean, Optional ByVal applyToGroup As Boolean = True)
        Try
            If applyToGroup = True Then
                groupBox.Enabled = enabled
            End If
            Dim ctrl As Control
            For Each ctrl In groupBox.Controls
                If TypeOf (ctrl) Is GroupBox Then
                    Me.SetGroupEnabled(CType(ctrl, GroupBox), enabled, True)
                Else
                    If Not ctrl.Tag Is Nothing Then
                        If ctrl.Tag.ToString <> "1" Then
                            ctrl.Enabled = enabled
                        End If
                    Else
                        ctrl.Enabled = enabled
                    End If
                End If
            Next
            ctrl = Nothing
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fits a path into a TextBox by putting an ellipsis inside the path where it is too wide.
    ''' MeasureText with ModifyString writes the shortened text back into the string it was given.
    ''' String.Copy therefore gives it a separate string, so the caller's fullPath is not altered.
    ''' With storeInTag True the uncut path is also kept in Tag; the other branch only updates Text.
    ''' </summary>
    Private Sub ShowCompactPath(ByVal fullPath As String, ByRef textBox As TextBox, Optional ByVal storeInTag As Boolean = True)
        If storeInTag = True Then
            Try
                Dim compactText As String = String.Copy(fullPath)
                Dim boxWidth As Integer = textBox.Width
                Dim boxFont As Font = textBox.Font
                Dim flags As TextFormatFlags

                flags = TextFormatFlags.PathEllipsis
                ' The height of 0 leaves only the box width as the limit; the shortened result
                ' lands in compactText.
                TextRenderer.MeasureText(compactText, boxFont, New Size(boxWidth, 0), flags Or TextFormatFlags.ModifyString)
                textBox.Text = compactText
                ' txtSPDF.Tag is where RenderPreview and cmdStart read the real source path from,
                ' so the shortened Text is display only.
                textBox.Tag = fullPath

            Catch ex As Exception
                AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
            End Try
        Else
            Try
                Dim compactText As String = String.Copy(fullPath)
                Dim boxWidth As Integer = textBox.Width
                Dim boxFont As Font = textBox.Font
                Dim flags As TextFormatFlags

                flags = TextFormatFlags.PathEllipsis
                TextRenderer.MeasureText(compactText, boxFont, New Size(boxWidth, 0), flags Or TextFormatFlags.ModifyString)
                textBox.Text = compactText

            Catch ex As Exception
                AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Shows an image scaled down, never up, to fit inside a PictureBox while keeping its aspect
    ''' ratio. The file is read fully into a MemoryStream first, so the image does not keep the file
    ''' locked, and RenderPreview can delete its temporary bitmap right after this call.
    ''' </summary>
    Private Sub ShowImageFitted(ByRef pictureBox As PictureBox, ByVal imagePath As String, ByVal resizeBox As Boolean, Optional ByVal clearFirst As Boolean = True)
        Try
            Dim sourceImage As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(imagePath)))
            Dim sourceWidth, sourceHeight As Integer
            sourceWidth = sourceImage.Size.Width
            sourceHeight = sourceImage.Size.Height

            'determines and sets the actual size
            Dim targetWidth As Integer
            Dim targetHeight As Integer
            ' The width is fitted first and the height scaled by the same ratio. An 800x600 image
            ' in a 400x400 box becomes 400 wide and 600*0.5 = 300 high. Since 300 fits, the result
            ' is 400x300.
            If sourceWidth > pictureBox.Width Then
                targetWidth = pictureBox.Width
                sourceHeight = System.Convert.ToInt32(sourceHeight * (targetWidth / sourceWidth))
            Else
                targetWidth = sourceWidth
            End If

            'determines and sets the actual height(if it is taller than picture box)
            If sourceHeight > pictureBox.Height Then
                targetHeight = pictureBox.Height
                ' The height check uses the already-scaled sourceHeight. A 300x900 image in a
                ' 400x400 box keeps width 300, then gets height 400 and width 300*400/900 = 133.
                targetWidth = System.Convert.ToInt32(targetWidth * (targetHeight / sourceHeight))
            Else
                targetHeight = sourceHeight
            End If

            'draws the image
            Dim fittedBitmap As New Bitmap(targetWidth, targetHeight)
            ' A new bitmap of exactly the target size receives the scaled drawing, so the
            ' PictureBox holds a small copy rather than the full source image.
            Dim canvas As Graphics = Graphics.FromImage(fittedBitmap)
            canvas.DrawImage(sourceImage, 0, 0, targetWidth, targetHeight)

            'sets the size of the picturebox to the actual size
            If resizeBox = True Then
                ' With resizeBox the control shrinks to the image; otherwise the box keeps its
                ' size and the image is centered in it.
                pictureBox.Size = New System.Drawing.Size(targetWidth, targetHeight)
                pictureBox.SizeMode = PictureBoxSizeMode.Normal
            Else
                pictureBox.SizeMode = PictureBoxSizeMode.CenterImage
            End If
            'clear area
            If clearFirst = True Then
                ' Paints the box background right away through CreateGraphics, so the old picture
                ' disappears before the new one is assigned.
                Using canvasOnScreen As Graphics = pictureBox.CreateGraphics : canvasOnScreen.Clear(pictureBox.BackColor) : End Using
            End If
            '
            Dim previousImage As Image = pictureBox.Image
            ' The previous image is disposed only after the box points at the new bitmap, so the
            ' control never references a disposed image.
            pictureBox.Image = fittedBitmap
            If previousImage IsNot Nothing Then previousImage.Dispose()
            'disposal (very important)
            canvas.Dispose()
            ' The graphics object and the source image are released here. fittedBitmap is not
            ' disposed, because the PictureBox now displays it and is disposed on the next call.
            canvas = Nothing
            sourceImage.Dispose()
            sourceImage = Nothing
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a share request on exit, for registered copies only, at most once every 7 days, until
    ''' the user ends it. Two values under System in DataFolder\Config-All.xdta hold the state.
    ''' pData1 keeps the time of the last prompt and pData2 keeps "1" while prompting is allowed or
    ''' "0" once it is stopped. Values go through ProcessText with mode 1 before writing and with
    ''' mode 2 after reading.
    ''' </summary>
    Private Sub AskForReview()
        Try
            ' Any title without " (Registered", as set in Load, skips the whole routine.
            If Me.Text.IndexOf(" (Registered") = -1 Then
                Exit Sub
            End If
            '
            Dim lastAsked As String
            Dim greeting As String
            Dim reviewState As Integer
            '
            lastAsked = AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "pData1", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", "")
            ' On the first exit no prompt is shown. The current time and flag "1" are stored, so
            ' the first prompt can come at least 7 days later.
            If lastAsked = "" Then
                AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "pData1", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText(DateTime.Now.ToString, 1), False, False, "", "")
                AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "pData2", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText("1", 1), False, False, "", "")
                Exit Sub
            End If
            lastAsked = AppUtilities.ProcessText(lastAsked, 2)
            ' Days counts whole days only, so 6 days and 23 hours gives 6 and still skips. CDate
            ' parses with the current culture, the same one DateTime.Now.ToString used when the
            ' value was written.
            If DateTime.Now.Subtract(CDate(lastAsked)).Days < 7 Then
                Exit Sub
            End If
            ' A stored flag of 0 means the user ended prompting, and the routine returns before
            ' showing anything.
            reviewState = CInt(AppUtilities.ProcessText(AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "pData2", AppUtilities.DataFolder & "\Config-All.xdta", "", False, False, "", ""), 2))
            If reviewState = 0 Then
                Exit Sub
            End If
            '
            greeting = "Greetings From Contoso Software." & Environment.NewLine & _
                       "Thanks a lot as you are using registered version. It's been quite some time passed since you registered and we hope you are satisfied with our software?" & Environment.NewLine

            Dim signature As String = "Thanks in advance from" & Environment.NewLine & _
                                    "All Departments" & Environment.NewLine & _
                                    "CONTOSO SOFTWARE"

            Dim request As String = "So, we request you to share a positive review about our website/service on your Facebook profile. Your few seconds co-operation will help us a lot in return and we will be very pleased." & Environment.NewLine & Environment.NewLine
            ' The dialog offers three buttons; only the DialogResult it returns is used below.
            Dim reviewForm As New CustomFormMSG
            With reviewForm
                .ShowMessage(greeting & request & signature, "Please share and help others!", FacebookIcon, _
                          New String() {"Share", _
                                        "Later", _
                                        "Never"}, _
                           "", 1, MessageBoxIcon.None)

            End With
            ' Shown modally; the result is read before the form is closed and disposed.
            Dim answer As DialogResult = reviewForm.ShowDialog
            reviewForm.Close()
            reviewForm.Dispose()

            '
            Select Case answer
                ' Cancel stamps the time and sets the flag to 0, which stops all future prompts.
                Case DialogResult.Cancel
                    AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "pData1", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText(DateTime.Now.ToString, 1), False, False, "", "")
                    AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "pData2", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText("0", 1), False, False, "", "")
                ' Yes opens the share page in the default browser, then stores the same values as
                ' Cancel, so prompting stops after one share.
                Case DialogResult.Yes
                    Process.Start("https://www.contoso-software.example/share.php?type=fb")
                    AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "pData1", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText(DateTime.Now.ToString, 1), False, False, "", "")
                    AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "pData2", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText("0", 1), False, False, "", "")
                ' No updates only the timestamp. The flag stays 1, so the request returns after
                ' another 7 days.
                Case DialogResult.No
                    AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "pData1", AppUtilities.DataFolder & "\Config-All.xdta", AppUtilities.ProcessText(DateTime.Now.ToString, 1), False, False, "", "")
            End Select
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    '
    Private Sub AboutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutMenuItem.Click
        ' AboutForm is the My.Forms default instance. After Dispose, the next access to
        ' My.Forms.AboutForm creates a fresh one, so reopening works.
        Try
            With My.Forms.AboutForm
                .ShowDialog()
                .Close()
                .Dispose()
            End With
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Passing a web address to Process.Start opens it in the default browser.
    ''' </summary>
    Private Sub BuyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuyMenuItem.Click
        Try
            Process.Start("https://www.contoso-software.example/sign-up.php")
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Close goes through MainForm_FormClosing, so this menu item gets the same exit confirmation
    ''' as the window's close box.
    ''' </summary>
    Private Sub ExitMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitMenuItem.Click
        Try
            Me.Close()
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens Help.pdf from ProgramFolder with its associated viewer. In a debug run that folder is
    ''' the project Files directory.
    ''' </summary>
    Private Sub HelpMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMenuItem.Click
        Try
            Process.Start(AppUtilities.ProgramFolder & "\Help.pdf")
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' A new RegForm is created for each use and disposed after the modal dialog returns.
    ''' </summary>
    Private Sub RegisterMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterMenuItem.Click
        Try
            With New RegForm
                .ShowDialog()
                .Close()
                .Dispose()
            End With
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the page name from the application title. Spaces become hyphens, plus signs are
    ''' removed and the result is lowercased, so a title such as "Image Tool+" gives "image-tool".
    ''' </summary>
    Private Sub TutorialMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TutorialMenuItem.Click
        Try
            Dim pageName As String = My.Application.Info.Title
            pageName = pageName.Replace(" ", "-")
            pageName = pageName.Replace("+", "")
            pageName = pageName.ToLower
            Process.Start("https://www.contoso-software.example/" & pageName & ".php?type=video")
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same page-name rule as TutorialMenuItem_Click, with a different query value.
    ''' </summary>
    Private Sub UpdateMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateMenuItem.Click
        Try
            Dim pageName As String = My.Application.Info.Title
            pageName = pageName.Replace(" ", "-")
            pageName = pageName.Replace("+", "")
            pageName = pageName.ToLower
            Process.Start("https://www.contoso-software.example/" & pageName & ".php?type=updates")
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Marks the first selected image for removal by changing its status column. cmdStart compares
    ''' against this exact text, so the two strings must stay identical.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Try
            ' Only the first selected row is used, whatever the selection size.
            If lstVImage.SelectedItems.Count = 0 Then
                MessageBox.Show("Please select an item first!", "No Image Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            With lstVImage.SelectedItems(0)
                .SubItems(1).Text = "Queue - Clear"
            End With
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Queues a replacement for the first selected image. The row text becomes the new file's name,
    ''' the status column takes the queue text that cmdStart looks for, and the row Tag keeps the
    ''' full path that cmdStart adds to the PDF. Cancelling the picker leaves the row unchanged.
    ''' </summary>
    Private Sub cmdReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplace.Click
        Try
            If lstVImage.SelectedItems.Count = 0 Then
                MessageBox.Show("Please select an item first!", "No Image Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            With lstVImage.SelectedItems(0)
                FileOpenDialog.Title = "Please select the image file you want to replace with:"
                FileOpenDialog.DefaultExt = ".jpg"
                FileOpenDialog.Filter = "All Supported Image Formats (*.bmp, *.jpg, *.gif, *.png)|*.bmp;*.jpg;*.gif;*.png"
                FileOpenDialog.FilterIndex = 0
                FileOpenDialog.FileName = ""
                ' On Cancel the row keeps its previous text, status and Tag.
                If FileOpenDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    FileOpenDialog.Dispose()
                    Exit Sub
                End If
                ' Overwrites the image ID shown in the row. cmdStart does not need it, because it
                ' finds images by row position.
                .Text = Path.GetFileName(FileOpenDialog.FileName)
                .SubItems(1).Text = "Queue - Replace With"
                .Tag = FileOpenDialog.FileName
            End With
            FileOpenDialog.Dispose()
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Loads a new source PDF after the user picks one. The list and preview are cleared and
    ''' pdfPassword reset first, so nothing from the previous file remains when LoadPdfImages
    ''' starts.
    ''' </summary>
    Private Sub BrowseSourceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseSourceButton.Click
        Try
            FileOpenDialog.Title = "Please select the source PDF file:"
            FileOpenDialog.DefaultExt = ".pdf"
            FileOpenDialog.Filter = "Portable Document Format (*.pdf)|*.pdf"
            FileOpenDialog.FilterIndex = 0
            FileOpenDialog.FileName = ""
            If FileOpenDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                FileOpenDialog.Dispose()
                Exit Sub
            End If
            ' Clearing the rows before loading keeps row positions aligned with the new file's
            ' image numbers.
            lstVImage.Items.Clear()
            Using canvasOnScreen As Graphics = picPDF.CreateGraphics : canvasOnScreen.Clear(picPDF.BackColor) : End Using
            pdfPassword = ""
            LoadPdfImages(FileOpenDialog.FileName)
            FileOpenDialog.Dispose()
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the queued changes to a new PDF. It checks the source still exists and the required
    ''' file's hash matches, asks for an output name, reloads and decrypts the source, and calls
    ''' FindImages so image numbers line up with rows. It then clears or replaces each queued image,
    ''' finalizes the document and saves it. Editing controls stay disabled during the work and are
    ''' restored at the end or in Catch.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Try
            ' The default output name is the source name plus " - Replaced", offered in the source
            ' folder, so "report.pdf" is proposed as "report - Replaced".
            Dim outputPath As String = Path.GetFileNameWithoutExtension(txtSPDF.Tag.ToString)
            outputPath &= " - Replaced"
            If File.Exists(txtSPDF.Tag.ToString) = False Then
                MessageBox.Show("Sorry, your selected source PDF file does not exist anymore! Please chose another.", "Source File Not Found!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                BrowseSourceButton.Focus()
                Exit Sub
            End If
            '
            If LicenseChecker.HashFile(AppUtilities.ProgramFolder & "\PWM.dll") <> "71FD73C25344DA6B008A97E05E5CF2F8" Then
                ' Runs when LicenseChecker.HashFile of PWM.dll differs from the fixed value;
                ' processing stops before any output is written.
                MessageBox.Show("Sorry, You have changed/removed the following required file, Please re-install this software to fix this issue!" & Environment.NewLine & AppUtilities.ProgramFolder & "\PWM.dll", "Required File Has Been Modified!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            '
            FileSaveDialog.Title = "Please type the output PDF file name:"
            ' The extension is appended by the dialog when the user types a name without one.
            FileSaveDialog.DefaultExt = ".pdf"
            FileSaveDialog.Filter = "Portable Document Format (*.pdf)|*.pdf"
            FileSaveDialog.FilterIndex = 0
            FileSaveDialog.FileName = outputPath
            FileSaveDialog.InitialDirectory = Path.GetDirectoryName(txtSPDF.Tag.ToString)
            If FileSaveDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                FileSaveDialog.Dispose()
                Exit Sub
            End If
            Dim pdfLib As QPL_v1711.Library
            outputPath = FileSaveDialog.FileName
            ' Writing over the source is refused. The comparison is an exact string match against
            ' the stored source path.
            If outputPath = txtSPDF.Tag.ToString Then
                MessageBox.Show("Source PDF and Output PDF Can't be same!", "Source and Target Are Same", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                pdfLib = Nothing
                Exit Sub
            End If
            '
            cmdStart.Enabled = False
            ' Disabling the image group during processing stops the queue from being edited while
            ' rows are read by index.
            grpImages.Enabled = False
            ' The PDF library DLL comes from a fixed install path in a debug run, or from the
            ' common program files folder otherwise. The same choice appears wherever a library
            ' instance is created.
            pdfLib = New QPL_v1711.Library(If(isDebugging = True, "c:\Program Files\Foxit Quick PDF Library 17.11\DLL\" & "DebenuPDFLibraryDLL1711.dll", commonFilesFolder & "\Contoso Software\Support\SP.dll"))
            pdfLib.UnlockKey("<PDF_LIBRARY_LICENSE_KEY>")
            Dim result As Integer
            '
            cmdStart.Text = "Loading source PDF..."
            ' The source is reloaded with the password stored when it was opened; for an
            ' unprotected file it is empty.
            result = pdfLib.LoadFromFile(txtSPDF.Tag.ToString, pdfPassword)
            ' For an encrypted document, Decrypt must succeed before editing. A result of 0 aborts
            ' with the editing controls disabled.
            If pdfLib.EncryptionStatus <> 0 Then
                result = pdfLib.Decrypt
                If result = 0 Then
                    MessageBox.Show("Password Error!", "Password Error!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    pdfLib = Nothing
                    SetEditingState(False)
                    cmdStart.Text = "&Save Updated PDF File"
                    Exit Sub
                End If
            End If
            '
            pdfLib.FindImages()
            '
            Dim demoState As String
            ' A second license check with its own literals. A result equal to its second literal
            ' turns on the demo restrictions below: grayscale replacement images and a watermark
            ' on every page.
            demoState = LicenseChecker.ValidateLicense("t03E", "xRsg", False)
            '
            Dim index As Integer
            ' Rows are walked from last to first. Row n always maps to image number n+1 in the
            ' library's FindImages order.
            For index = lstVImage.Items.Count - 1 To 0 Step -1
                ' DoEvents lets the status text on cmdStart repaint between images.
                My.Application.DoEvents()
                If lstVImage.Items(index).SubItems(1).Text = "Queue - Clear" Then
                    cmdStart.Text = "Clearing Image..."
                    Dim imageId As Integer
                    ' Row 0 corresponds to image number 1, hence index + 1.
                    imageId = pdfLib.GetImageID(index + 1)
                    pdfLib.ClearImage(imageId)
                End If
                If lstVImage.Items(index).SubItems(1).Text = "Queue - Replace With" Then
                    cmdStart.Text = "Replacing Image..."
                    Dim imagePath As String
                    Dim newImageId As Integer
                    ' Demo mode converts the chosen image before adding it; licensed mode adds the
                    ' user's file as it is.
                    If demoState = "xRsg" Then
                        imagePath = lstVImage.Items(index).Tag.ToString
                        Dim isTempCopy As Boolean
                        ' A path containing wide characters is first copied to LogFolder as
                        ' "Unicode" plus the original extension, overwriting any earlier copy.
                        ' That copy is passed to the converter and deleted afterwards.
                        If AppUtilities.ContainsWideChar(imagePath) = True Then 'if path contains unicode chars
                            isTempCopy = True
                            File.Copy(imagePath, AppUtilities.LogFolder & "\Unicode" & Path.GetExtension(imagePath), True)
                            imagePath = AppUtilities.LogFolder & "\Unicode" & Path.GetExtension(imagePath)
                        Else
                            isTempCopy = False
                        End If
                        'convert to grayscale
                        Dim converter As New Process
                        ' Runs the external converter hidden, with the input file, an ini folder
                        ' in LogFolder, the /gray and JPEG quality 95 options and Temp.jpg in
                        ' LogFolder as output. WaitForExit makes sure Temp.jpg is complete before
                        ' the library reads it.
                        converter.StartInfo.FileName = commonFilesFolder & "\Contoso Software\System\SI.dll"
                        converter.StartInfo.Arguments = ControlChars.Quote & imagePath & ControlChars.Quote & " /ini=" & ControlChars.Quote & AppUtilities.LogFolder & "\" & ControlChars.Quote & " /gray /jpgq=95 /silent /convert=" & ControlChars.Quote & AppUtilities.LogFolder & "\Temp.jpg" & ControlChars.Quote
                        converter.StartInfo.ErrorDialog = False
                        converter.StartInfo.UseShellExecute = False
                        converter.StartInfo.CreateNoWindow = True
                        converter.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                        converter.Start()
                        My.Application.DoEvents()
                        converter.WaitForExit()
                        converter.Dispose()
                        '
                        newImageId = pdfLib.AddImageFromFile(AppUtilities.LogFolder & "\Temp.jpg", 0)
                        ' Temp.jpg is deleted once the library has added it, so the next
                        ' replacement writes a fresh file.
                        File.Delete(AppUtilities.LogFolder & "\Temp.jpg")
                        If isTempCopy = True Then
                            File.Delete(imagePath)
                        End If
                    Else
                        ' The Tag set by cmdReplace holds the full path of the replacement image.
                        newImageId = pdfLib.AddImageFromFile(lstVImage.Items(index).Tag.ToString, 0)
                    End If
                    Dim oldImageId As Integer
                    ' The ID of the image currently at this row's position is what gets swapped
                    ' for the newly added image on every page.
                    oldImageId = pdfLib.GetImageID(index + 1)
                    ReplaceImageOnAllPages(pdfLib, oldImageId, newImageId)
                End If
            Next
            ' The watermark is added only in demo mode. Both branches still write the document
            ' information fields.
            If demoState = "xRsg" Then
                FinalizeDocument(pdfLib, True)
            Else
                FinalizeDocument(pdfLib, False)
            End If
            ' The output is written only after every queued row has been processed; a failure
            ' earlier in the Try block leaves no output file.
            cmdStart.Text = "Saving output PDF..."
            pdfLib.SaveToFile(outputPath)
            pdfLib = Nothing
            cmdStart.Enabled = True
            grpImages.Enabled = True
            cmdStart.Text = "&Save Updated PDF File"
            If demoState = "xRsg" Then
                MessageBox.Show("In DEMO version saved PDF has DEMO watermark on all pages and also all images that you asked to replace has been grayed (color to Grayscale)! Please purchase and register to remove this restriction.", "Demo Restriction Applied", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            ' Yes opens the saved PDF with its associated application.
            If MessageBox.Show("Process completed successfully! Do you want to check the output file now?", "Process Completed", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                Process.Start(outputPath)
            End If
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
            ' On any failure the controls are restored, so the user can adjust the queue and try
            ' again.
            cmdStart.Enabled = True
            grpImages.Enabled = True
            cmdStart.Text = "&Save Updated PDF File"
        End Try
    End Sub
    ''' <summary>
    ''' Previews the clicked image by its 1-based position. RenderPreview reloads the PDF from
    ''' txtSPDF.Tag each time.
    ''' </summary>
    Private Sub lstVImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstVImage.Click
        Try
            ' A click on empty space leaves the selection empty, and nothing is rendered.
            If lstVImage.SelectedItems.Count > 0 Then
                My.Application.DoEvents()
                With lstVImage.SelectedItems(0)
                    ' Index is 0-based, and library image numbers start at 1.
                    RenderPreview(.Index + 1)
                End With
            End If
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts a PDF dropped onto the path box. Only the first dropped file is considered, and its
    ''' extension is compared in lowercase. It resets the same state as BrowseSourceButton_Click
    ''' before calling LoadPdfImages.
    ''' </summary>
    Private Sub txtSPDF_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtSPDF.DragDrop
        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
                Dim droppedFiles() As String
                droppedFiles = e.Data.GetData(DataFormats.FileDrop)
                ' Only the extension is checked, so "Report.PDF" is accepted and the file contents
                ' are left to the library.
                Dim extension As String = Path.GetExtension(droppedFiles(0)).ToLower
                If extension = ".pdf" Then
                    lstVImage.Items.Clear()
                    pdfPassword = String.Empty
                    Using canvasOnScreen As Graphics = picPDF.CreateGraphics : canvasOnScreen.Clear(picPDF.BackColor) : End Using
                    LoadPdfImages(droppedFiles(0))
                Else
                    MessageBox.Show("Only PDF file can be dropped here.", "Wrong File Format!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                droppedFiles = Nothing
            End If
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a drop cursor for any file drag; the PDF-only check happens in txtSPDF_DragDrop.
    ''' </summary>
    Private Sub txtSPDF_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtSPDF.DragEnter
        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
                e.Effect = DragDropEffects.All
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens a PDF, asks for a password while loading fails, and lists its images. Each row gets
    ''' the image ID as text and "OK" as status. The full path goes into txtSPDF.Tag only when
    ''' images are found. With no images, the box and Tag are reset and editing stays off.
    ''' BrowseSourceButton is disabled while it runs and restored on every exit path, including
    ''' Catch.
    ''' </summary>
    Sub LoadPdfImages(ByVal pdfPath As String)
        Try
            ' imageCount comes from FindImages, and index runs over 1..imageCount.
            Dim imageCount, index, loadResult As Integer
            BrowseSourceButton.Enabled = False
            BrowseSourceButton.Text = "Please Wait..."
            Dim pdfLib As New QPL_v1711.Library(If(isDebugging = True, "c:\Program Files\Foxit Quick PDF Library 17.11\DLL\" & "DebenuPDFLibraryDLL1711.dll", commonFilesFolder & "\Contoso Software\Support\SP.dll"))
            pdfLib.UnlockKey("<PDF_LIBRARY_LICENSE_KEY>")
            ' The first attempt uses an empty password. Any 0 result is treated as needing a
            ' password, so the prompt loop below starts.
            loadResult = pdfLib.LoadFromFile(pdfPath, "")
            ' The loop ends on a successful load, on Cancel in the password dialog, or when the
            ' user declines to retry after a wrong password.
            If loadResult = 0 Then
                Do
                    Dim passwordForm As New CustomFormInput
                    passwordForm.ShowInput("Selected PDF file is password protected! Please enter the password:", "Need Password to Open", "", "", "", False)
                    Dim answer As DialogResult = passwordForm.ShowDialog
                    ' The typed text is stored in the shared pdfPassword before the answer is
                    ' checked; later reloads in RenderPreview and cmdStart use it.
                    pdfPassword = passwordForm.txtInput.Text
                    passwordForm.Close()
                    passwordForm.Dispose()
                    If answer = DialogResult.Cancel Then
                        SetEditingState(False)
                        pdfLib = Nothing
                        BrowseSourceButton.Enabled = True
                        BrowseSourceButton.Text = "&Open"
                        Exit Sub
                    End If
                    ' Retries the same file with the password just entered.
                    loadResult = pdfLib.LoadFromFile(pdfPath, pdfPassword)
                    If loadResult = 0 Then
                        If MessageBox.Show("Wrong password! would you like to try again?", "Wrong Password", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                            SetEditingState(False)
                            pdfLib = Nothing
                            BrowseSourceButton.Enabled = True
                            BrowseSourceButton.Text = "&Open"
                            Exit Sub
                        End If
                    End If
                Loop Until loadResult <> 0
            End If
            '
            cmdStart.Text = "Please wait, looking for images..."
            ' DoEvents lets the "looking for images" text appear before the FindImages call, which
            ' can take a while.
            My.Application.DoEvents()
            ' FindImages sets the 1-based numbering that GetImageID uses here and in the other
            ' library instances.
            imageCount = pdfLib.FindImages
            '
            If imageCount > 0 Then
                Dim item As ListViewItem
                ' For a PDF with 3 images, the status shows "Loading images 1/3 ...", then 2/3 and
                ' 3/3, and three rows are added.
                For index = 1 To imageCount
                    cmdStart.Text = "Loading images " & index & "/" & imageCount & " ..."
                    My.Application.DoEvents()
                    ' Rows are added in image-number order, which keeps row position n mapped to
                    ' image n+1.
                    item = lstVImage.Items.Add(pdfLib.GetImageID(index).ToString)
                    item.SubItems.Add("OK")
                    item = Nothing
                Next
                ' The full path is stored in txtSPDF.Tag through ShowCompactPath; the text box
                ' shows a shortened form.
                ShowCompactPath(pdfPath, txtSPDF, True)
                cmdStart.Text = "&Save Updated PDF File"
                My.Application.DoEvents()
                SetEditingState(True)
            Else
                ' With no images, Tag is cleared, so no stale path remains for RenderPreview or
                ' cmdStart.
                txtSPDF.Text = "Select Source PDF"
                txtSPDF.Tag = ""
                cmdStart.Text = "&Save Updated PDF File"
                My.Application.DoEvents()
                SetEditingState(False)
                MessageBox.Show("Selected PDF file does not have any images!", "No Images Found!", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            BrowseSourceButton.Enabled = True
            BrowseSourceButton.Text = "&Open"
            pdfLib = Nothing
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
            BrowseSourceButton.Enabled = True
            BrowseSourceButton.Text = "&Open"
            cmdStart.Text = "&Save Updated PDF File"
        End Try
    End Sub
    Sub SetEditingState(ByVal enabled As Boolean)
        Try
            ' Clears the preview and switches the image group, list and the clear, replace and
            ' save buttons together. It is called with False at startup and after failures, and
            ' with True once a PDF's images are listed.
            Using canvasOnScreen As Graphics = picPDF.CreateGraphics : canvasOnScreen.Clear(picPDF.BackColor) : End Using
            grpImages.Enabled = enabled
            lstVImage.Enabled = enabled
            cmdReplace.Enabled = enabled
            cmdClear.Enabled = enabled
            cmdStart.Enabled = enabled
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    Sub FinalizeDocument(ByVal pdfLib As QPL_v1711.Library, ByVal addWatermark As Boolean)
        Try
            ' With addWatermark, the document gets an image and a link on every page. Without it,
            ' only the two information fields below are written.
            If addWatermark = True Then
                ' PWM.dll is copied to wm.png in LogFolder, added to the document as an image, and
                ' the copy is deleted right away.
                File.Copy(AppUtilities.ProgramFolder & "\PWM.dll", AppUtilities.LogFolder & "\wm.png", True)
                Dim pageCount As Integer = pdfLib.PageCount
                pdfLib.AddImageFromFile(AppUtilities.LogFolder & "\wm.png", 6)
                File.Delete(AppUtilities.LogFolder & "\wm.png")
                '
                For page As Integer = 1 To pageCount
                    ' Each page in 1..pageCount is selected before the image is placed and the
                    ' link is added; pageCount is read before the image is added.
                    pdfLib.SelectPage(page)
                    pdfLib.SetOrigin(1)
                    ' The image is fitted 5 units in from every edge, so a page 612 wide gets an
                    ' image area 602 wide starting at 5. The link covers the full page.
                    pdfLib.FitImage(5, 5, pdfLib.PageWidth - 10, pdfLib.PageHeight - 10, 1, 1, 0)
                    pdfLib.AddLinkToWeb(0, 0, pdfLib.PageWidth, pdfLib.PageHeight, "https://www.contoso-software.example", 0)
                Next
            End If
            '
            pdfLib.SetInformation(5, My.Application.Info.Title)
            ' Information fields 5 and 6 are set to the application title and a web address, in
            ' both demo and licensed mode.
            pdfLib.SetInformation(6, "www.contoso-software.example")
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a preview of image number imageIndex (1-based). It loads the source again in a new
    ''' library instance, decrypts it if needed, extracts the image to Render.bmp in LogFolder,
    ''' shows it centered in picPDF without resizing the box, and deletes the file. cmdStart is
    ''' disabled during the render and re-enabled afterwards, also in Catch.
    ''' </summary>
    Sub RenderPreview(ByVal imageIndex As Integer)
        Try
            Dim imageId, result As Integer
            cmdStart.Enabled = False
            cmdStart.Text = "Please Wait..."
            Dim pdfLib As New QPL_v1711.Library(If(isDebugging = True, "c:\Program Files\Foxit Quick PDF Library 17.11\DLL\" & "DebenuPDFLibraryDLL1711.dll", commonFilesFolder & "\Contoso Software\Support\SP.dll"))
            pdfLib.UnlockKey("<PDF_LIBRARY_LICENSE_KEY>")
            ' Uses the stored full path and password, so a preview always reflects the file on
            ' disk, not any queued changes.
            result = pdfLib.LoadFromFile(txtSPDF.Tag.ToString, pdfPassword)

            ' When decryption fails, the list and preview are cleared and editing is switched off,
            ' because the stored password no longer opens the file.
            If pdfLib.EncryptionStatus <> 0 Then
                result = pdfLib.Decrypt
                If result = 0 Then
                    MessageBox.Show("Password Error!", "Password Error!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    pdfLib = Nothing
                    lstVImage.Items.Clear()
                    Using canvasOnScreen As Graphics = picPDF.CreateGraphics : canvasOnScreen.Clear(picPDF.BackColor) : End Using
                    SetEditingState(False)
                    cmdStart.Enabled = True
                    cmdStart.Text = "&Save Updated PDF File"
                    Exit Sub
                End If
            End If

            ' FindImages has to run on this fresh instance before GetImageID, so the numbering
            ' matches the rows.
            pdfLib.FindImages()
            imageId = pdfLib.GetImageID(imageIndex)
            pdfLib.SelectImage(imageId)
            ' The image is saved to a fixed file name, so each preview overwrites the last.
            pdfLib.SaveImageToFile(AppUtilities.LogFolder & "\Render.bmp")
            pdfLib = Nothing
            ' ShowImageFitted reads the bitmap into memory, which is why the file can be deleted
            ' right after.
            ShowImageFitted(picPDF, AppUtilities.LogFolder & "\Render.bmp", False, True)
            File.Delete(AppUtilities.LogFolder & "\Render.bmp")
            cmdStart.Enabled = True
            cmdStart.Text = "&Save Updated PDF File"
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
            cmdStart.Enabled = True
            cmdStart.Text = "&Save Updated PDF File"
        End Try
    End Sub
    ''' <summary>
    ''' Swaps one image ID for another on every page, updating the status text per page. A document
    ''' with zero pages leaves the loop body unrun.
    ''' </summary>
    Sub ReplaceImageOnAllPages(ByVal pdfLib As QPL_v1711.Library, ByVal oldImageId As Integer, ByVal newImageId As Integer)
        Try
            Dim pageCount, page As Integer
            pageCount = pdfLib.PageCount
            For page = 1 To pageCount
                My.Application.DoEvents()
                cmdStart.Text = "working on page " & page & " ..."
                pdfLib.SelectPage(page)
                ' ReplaceImage works on the page selected just before it, so SelectPage must come
                ' first.
                pdfLib.ReplaceImage(oldImageId, newImageId)
            Next
        Catch ex As Exception
            AppUtilities.LogError(My.Application.Info.Version.ToString & " -> " & Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & " -> " & Reflection.MethodBase.GetCurrentMethod().Name & " -> " & "(" & New StackFrame(1, True).GetMethod().Name & ")", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Predicate for Array.Find in Load: a case-sensitive exact match against "-ui", so "-UI" or
    ''' "/ui" is not recognized.
    ''' </summary>
    Private Shared Function IsUninstallArg(ByVal arg As String) As Boolean
        Return arg = "-ui"
    End Function
End Class
