Public Class UtilityTests
    <Fact>
    Public Sub XmlSettingIsWrittenReadAndOverwritten()
        Dim ui As New Ui()
        ui.UseFolders()
        Dim file As String = Path.Combine(AppUtilities.DataFolder, "Settings.xdta")
        Assert.Equal("Write Mode!", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "Colour", file, "red"))
        AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "Size", file, "10")
        AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "Colour", file, "blue")
        Assert.Equal("blue", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "Colour", file))
        Assert.Equal("10", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "Size", file))
    End Sub

    <Fact>
    Public Sub MissingSectionOrKeyReadsEmptyOrReportsWhichIsMissing()
        Dim ui As New Ui()
        ui.UseFolders()
        Dim file As String = Path.Combine(AppUtilities.DataFolder, "Settings.xdta")
        AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Write, "System", "Colour", file, "red")
        Assert.Equal("", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "Other", "Colour", file))
        Assert.Equal("", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "Size", file))
        Assert.Equal("ERROR Secname", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "Other", "Colour", file, "", True))
        Assert.Equal("ERROR Keyname", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "Size", file, "", True))
        Assert.Equal("", AppUtilities.ReadWriteXmlSetting(AppUtilities.ConfigMode.Read, "System", "Colour", Path.Combine(AppUtilities.DataFolder, "absent.xdta")))
    End Sub

    <Fact>
    Public Sub ProcessTextEncodesToLettersAndBack()
        Dim text As String = "bob@example.test <SP> Secret-123"
        Dim encoded As String = AppUtilities.ProcessText(text, 1)
        Assert.Matches("^[ABULHOSsEN]+$", encoded)
        Assert.Equal(text, AppUtilities.ProcessText(encoded, 2))
    End Sub
End Class
