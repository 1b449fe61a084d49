Imports ValneRio.MileLio

Public Class ConfigFunctionsTests

    <Fact>
    Public Sub SettingIsSavedAndReadBackInAFileMadeWhenMissing()
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, "mileLio Server.xml")

        Assert.Null(Functions.GetConfigFileSetting(file, "ServerPortNumber"))
        Assert.True(IO.File.Exists(file))

        Functions.SaveConfigFileSetting(file, "ServerPortNumber", "8123")
        Functions.SaveConfigFileSetting(file, "ServerPortNumber", "8124")
        Assert.Equal("8124", Functions.GetConfigFileSetting(file, "ServerPortNumber"))
        Assert.Null(Functions.GetConfigFileSetting(file, "Absent"))
        Directory.Delete(folder, True)
    End Sub

End Class
