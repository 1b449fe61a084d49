Imports ValneRio.MileLio

Public Class ConfigFunctionsTests

    <Fact>
    Public Sub SettingIsSavedAndReadBackInAFileMadeWhenMissing()
        ' Each test works in its own GUID-named folder under the temp path, so the settings file
        ' always starts out absent and runs share nothing.
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, "mileLio Server.xml")

        ' Reading from a file that does not exist yet gives Nothing and leaves an empty settings
        ' file behind, as the next assert checks.
        Assert.Null(Functions.GetConfigFileSetting(file, "ServerPortNumber"))
        Assert.True(IO.File.Exists(file))

        Functions.SaveConfigFileSetting(file, "ServerPortNumber", "8123")
        ' Saving the same key twice keeps only the last value, so the read-back expects "8124" and
        ' not "8123".
        Functions.SaveConfigFileSetting(file, "ServerPortNumber", "8124")
        Assert.Equal("8124", Functions.GetConfigFileSetting(file, "ServerPortNumber"))
        Assert.Null(Functions.GetConfigFileSetting(file, "Absent"))
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub AFileThatIsNotXmlRaisesItsLoadErrorOnReadAndSave()
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, "mileLio Server.xml")
        IO.File.WriteAllText(file, "ServerPortNumber=8123")

        ' Text that is not XML makes both read and save throw a plain Exception whose
        ' InnerException is the XmlException from loading.
        Dim readError = Assert.Throws(Of Exception)(Function() Functions.GetConfigFileSetting(file, "ServerPortNumber"))
        Assert.IsAssignableFrom(Of Xml.XmlException)(readError.InnerException)
        Dim saveError = Assert.Throws(Of Exception)(Sub() Functions.SaveConfigFileSetting(file, "ServerPortNumber", "8124"))
        Assert.IsAssignableFrom(Of Xml.XmlException)(saveError.InnerException)
        ' The failed save leaves the file's text as it was.
        Assert.Equal("ServerPortNumber=8123", IO.File.ReadAllText(file))
        Directory.Delete(folder, True)
    End Sub

End Class
