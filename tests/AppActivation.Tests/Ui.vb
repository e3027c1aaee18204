Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test's UI work on an STA thread of its own, as the program's UI thread, and answers
''' each modal window it opens. Message boxes are recorded in Messages as "caption: text" and
''' answered from Replies (OK once it is empty); CustomFormInput takes the next text of Inputs
''' (Nothing, or none left, cancels); a file dialog takes the next path of Files (none left
''' cancels). XDG_CONFIG_HOME, where MainForm_Load makes its log folder, is a new temporary folder,
''' and so are the data and log folders once MainForm has started; before that, MainForm_Load
''' reads Config-All.xdta from the machine's CommonApplicationData folder.
''' </summary>
Friend NotInheritable Class Ui
    Private Const Instance As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Replies As New Queue(Of DialogResult)
    Public ReadOnly Inputs As New Queue(Of String)
    Public ReadOnly Files As New Queue(Of String)
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "app-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
    End Sub

    ''' <summary>Runs work on a new UI thread and rethrows what it throws.</summary>
    Public Sub Run(ByVal work As Action)
        Dim failure As Exception = Nothing
        Dim thread As New Thread(Sub()
                                     Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
                                     AddHandler timer.Tick, AddressOf Answer
                                     timer.Start()
                                     Try
                                         work()
                                     Catch ex As Exception
                                         failure = ex
                                     End Try
                                     timer.Dispose()
                                 End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then Throw New Exception("UI work failed", failure)
    End Sub

    ''' <summary>Starts MainForm as the program does (its Load runs), then gives it this test's folders.</summary>
    Public Function StartMainForm() As MainForm
        Dim form As MainForm = App.Activation.My.MyProject.Forms.MainForm
        form.Show()
        Application.DoEvents()
        UseFolders()
        Return form
    End Function

    Public Sub UseFolders()
        AppUtilities.DataFolder = Directory.CreateDirectory(Path.Combine(Folder, "data")).FullName
        AppUtilities.LogFolder = Directory.CreateDirectory(Path.Combine(Folder, "log")).FullName
    End Sub

    ''' <summary>Calls one of a form's event handlers, as its control would.</summary>
    Public Shared Sub Raise(ByVal target As Object, ByVal handler As String, Optional ByVal e As EventArgs = Nothing)
        target.GetType().GetMethod(handler, Instance).Invoke(target, {Nothing, If(e, EventArgs.Empty)})
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not form.Modal OrElse form.Tag Is Me Then Continue For
            form.Tag = Me
            If TypeOf form Is CustomFormInput Then
                Dim text As String = If(Inputs.Count > 0, Inputs.Dequeue(), Nothing)
                CType(form, CustomFormInput).txtInput.Text = text
                form.DialogResult = If(text Is Nothing, DialogResult.Cancel, DialogResult.OK)
            ElseIf form.GetType().Name = "DialogForm" AndAlso Files.Count = 0 Then
                form.DialogResult = DialogResult.Cancel
            ElseIf form.GetType().Name = "DialogForm" Then
                Dim dialog As Object = form.GetType().GetField("owner", Instance).GetValue(form)
                CType(GetType(FileDialog).GetField("fileNameComboBox", Instance).GetValue(dialog), ComboBox).Text = Files.Dequeue()
                CType(GetType(FileDialog).GetField("openSaveButton", Instance).GetValue(dialog), Button).PerformClick()
            Else
                Messages.Add(form.Text & ": " & CStr(form.GetType().GetField("msgbox_text", Instance)?.GetValue(form)))
                form.DialogResult = If(Replies.Count > 0, Replies.Dequeue(), DialogResult.OK)
            End If
        Next
    End Sub
End Class
