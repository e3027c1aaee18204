Imports System.Collections.ObjectModel
Imports Microsoft.VisualBasic.ApplicationServices

Public Class StartTests
    ''' <summary>
    ''' At start the title shows the DEMO version and every image control is disabled until a PDF
    ''' loads, while Register stays enabled. Load also writes Config-Cur.xdta into two nested
    ''' folders under the test folder set as XDG_CONFIG_HOME.
    ''' </summary>
    <Fact>
    Public Sub StartShowsTheDemoVersionWithImageControlsDisabled()
        Dim ui As New Ui()
        ui.Run(Sub()
                   Dim form As MainForm = ui.StartMainForm()
                   Assert.Equal("S-Ultra PDF Image Replacer V1.00 (DEMO Version)", form.Text)
                   Assert.False(form.lstVImage.Enabled OrElse form.cmdReplace.Enabled OrElse form.cmdClear.Enabled OrElse form.cmdStart.Enabled)
                   Assert.True(form.RegisterMenuItem.Enabled)
                   Assert.True(File.Exists(Path.Combine(ui.Folder, "Contoso Software", "S-Ultra PDF Image Replacer", "Config-Cur.xdta")))
                   Assert.Empty(ui.Messages)
                   ' The form is disposed on the thread that created it, before Run's thread ends.
                   form.Dispose()
               End Sub)
    End Sub

    <Fact>
    Public Sub SecondStartSaysAlreadyRunning()
        Dim ui As New Ui()
        ui.Run(Sub()
                   ' The handler runs on a new MyApplication, with an empty command line and
                   ' bringToForeground True, as a second launch would deliver it.
                   Ui.Raise(New App.Activation.My.MyApplication(), "MyApplication_StartupNextInstance", New StartupNextInstanceEventArgs(New ReadOnlyCollection(Of String)({}), True))
               End Sub)
        Assert.Equal({"Already Running: Sorry,S-Ultra PDF Image Replacer is already running!"}, ui.Messages)
    End Sub

    <Fact>
    Public Sub AboutShowsTitleAndVersionAndCloses()
        Dim ui As New Ui()
        ui.Run(Sub()
                   Dim about As New AboutForm()
                   about.Show()
                   ' DoEvents lets Load fill the labels before they are read.
                   Application.DoEvents()
                   Assert.Equal("S-Ultra PDF Image Replacer", about.lnkTitle.Text)
                   Assert.Equal("Version: 1.00", about.lblVersion.Text)
                   ' Clicking the close picture must leave the form disposed, not just hidden.
                   Ui.Raise(about, "picClose_Click")
                   Assert.True(about.IsDisposed)
               End Sub)
    End Sub

    <Fact>
    Public Sub ExitAsksFirstAndNoKeepsTheWindow()
        Dim ui As New Ui()
        ui.Run(Sub()
                   Dim form As MainForm = ui.StartMainForm()
                   ui.Replies.Enqueue(DialogResult.No)
                   ' Answering No keeps the window open. Yes then closes and disposes it, so the
                   ' confirmation appears twice.
                   Ui.Raise(form, "ExitMenuItem_Click")
                   Assert.True(form.Visible)
                   ui.Replies.Enqueue(DialogResult.Yes)
                   Ui.Raise(form, "ExitMenuItem_Click")
                   Assert.True(form.IsDisposed)
               End Sub)
        Assert.Equal({"Confirm Exit: Confirm exit?", "Confirm Exit: Confirm exit?"}, ui.Messages)
    End Sub
End Class
