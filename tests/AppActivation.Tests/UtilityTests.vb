''' <summary>
''' These tests exercise the XML setting store and the text encoding. Write returns "Write Mode!",
''' and a later write to the same key replaces its value while leaving other keys intact. A file
''' that won't parse is reported and left as it was. A missing section, key or file reads as "",
''' unless the sixth argument is True, which returns an error naming the missing part instead.
''' ProcessText mode 1 encodes to a fixed set of letters, and mode 2 restores the original.
''' </summary>
Public Class UtilityTests
    <Fact>
    Public Sub XmlSettingIsWrittenReadAndOverwritten()
        Dim ui As New Ui()
        ' Only the data and log folders are needed here; no form is started.
        ui.UseFolders()
        Dim file As String = Path.Combine(AppUtilities.DataFolder, "Settings.xdta")
        Assert.Equal("Write Mode!", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "Colour", file, "red"))
        AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "Size", file, "10")
        ' Overwriting Colour must keep Size, as the two reads below check.
        AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "Colour", file, "blue")
        Assert.Equal("blue", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "Colour", file))
        Assert.Equal("10", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "Size", file))

        ' A file that can't be read is reported and left as it is, not replaced by the new key alone.
        Dim broken As String = Path.Combine(AppUtilities.DataFolder, "Broken.xdta")
        System.IO.File.WriteAllText(broken, "<Config><System><Colour>red</Colour>")
        ' This runs inside Run because the failure opens a message box that only Ui's answering
        ' timer can close. The call returns "".
        ui.Run(Sub() Assert.Equal("", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "Size", broken, "10")))
        Assert.Equal("<Config><System><Colour>red</Colour>", System.IO.File.ReadAllText(broken))
        Assert.Equal("Critical Error!!", ui.Messages.Single().Split(":"c)(0))
    End Sub

    <Fact>
    Public Sub MissingSectionOrKeyReadsEmptyOrReportsWhichIsMissing()
        Dim ui As New Ui()
        ui.UseFolders()
        Dim file As String = Path.Combine(AppUtilities.DataFolder, "Settings.xdta")
        AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "Colour", file, "red")
        Assert.Equal("", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "Other", "Colour", file))
        Assert.Equal("", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "Size", file))
        ' With the sixth argument True, a missing section returns "ERROR Secname" and a missing
        ' key returns "ERROR Keyname".
        Assert.Equal("ERROR Secname", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "Other", "Colour", file, "", True))
        Assert.Equal("ERROR Keyname", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "Size", file, "", True))
        ' A file that does not exist also reads as "".
        Assert.Equal("", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "Colour", Path.Combine(AppUtilities.DataFolder, "absent.xdta")))
    End Sub

    <Fact>
    Public Sub ProcessTextEncodesToLettersAndBack()
        Dim text As String = "bob@example.test <SP> Secret-123"
        Dim encoded As String = AppUtilities.ProcessText(text, 1)
        ' Only the characters of the pattern may appear in the encoded text.
        Assert.Matches("^[ABULHOSsEN]+$", encoded)
        ' Decoding with mode 2 must return the input exactly, spaces and symbols included.
        Assert.Equal(text, AppUtilities.ProcessText(encoded, 2))
    End Sub
End Class
