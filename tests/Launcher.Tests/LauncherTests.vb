Imports System.Diagnostics

Public Class LauncherTests

    ''' <summary>
    ''' Player.EXE, started as its users start it, moves its Upgrade folder's files and subfolders
    ''' into its own folder and starts the PlayerKernel.EXE beside it with its first argument.
    ''' </summary>
    <Fact>
    Public Sub UpgradeLandsInProgramFolderAndKernelStarts()
        Dim root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim prog = Path.Combine(root, "prog")
        Dim home = Path.Combine(root, "home")
        ' The child's XDG_CONFIG_HOME is set below to home/.config, so this is the Upgrade folder
        ' Player.EXE looks in.
        Dim upgrade = Path.Combine(home, ".config", "ValneRio", "mileLio Enterprise Edition", "mileLio Player", "Upgrade")
        Directory.CreateDirectory(prog)
        Directory.CreateDirectory(Path.Combine(upgrade, "sub"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Player.EXE"), Path.Combine(prog, "Player.EXE"))
        File.WriteAllText(Path.Combine(upgrade, "new.txt"), "new")
        File.WriteAllText(Path.Combine(upgrade, "sub", "x.txt"), "x")
        Dim kernel = Path.Combine(prog, "PlayerKernel.EXE")
        File.WriteAllText(kernel, "#!/bin/sh" & vbLf & "echo ""started $*"" > """ & Path.Combine(prog, "kernel.out") & """" & vbLf)
        ' chmod makes the script executable; without it the launcher could not start it as a
        ' program.
        Process.Start("chmod", "+x """ & kernel & """").WaitForExit()

        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(prog, "Player.EXE") & """ /screensaver")
        psi.UseShellExecute = False
        ' HOME and XDG_CONFIG_HOME point the child's per-user folders at the temporary home, so it
        ' reads the Upgrade folder made above.
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(home, ".config")
        ' MONO_IOMAP=all has Mono map Windows-style paths (backslashes, other letter case) onto
        ' the file system.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            Assert.True(p.WaitForExit(30000))
        End Using

        Assert.Equal("new", File.ReadAllText(Path.Combine(prog, "new.txt")))
        Assert.Equal("x", File.ReadAllText(Path.Combine(prog, "sub", "x.txt")))
        Assert.False(File.Exists(Path.Combine(upgrade, "new.txt")))
        Dim outFile = Path.Combine(prog, "kernel.out")
        Dim waited = 0
        ' kernel.out may appear only after Player.EXE has exited, so this polls every 100 ms for
        ' at most 10 seconds (100 tries) before reading it.
        While Not File.Exists(outFile) AndAlso waited < 10000
            Threading.Thread.Sleep(100)
            waited += 100
        End While
        ' Trim drops the newline that echo adds.
        Assert.Equal("started /screensaver", File.ReadAllText(outFile).Trim())
        Directory.Delete(root, True)
    End Sub

    ''' <summary>
    ''' With no PlayerKernel.EXE beside it, Player.EXE logs that it could not start the kernel (and tells
    ''' the user) instead of ending silently.
    ''' </summary>
    <Fact>
    Public Sub MissingKernelIsLoggedNotSilent()
        Dim root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim prog = Path.Combine(root, "prog")
        Dim logs = Path.Combine(root, "eventlog")
        Directory.CreateDirectory(prog)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Player.EXE"), Path.Combine(prog, "Player.EXE"))

        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(prog, "Player.EXE") & """")
        psi.UseShellExecute = False
        psi.EnvironmentVariables("HOME") = Path.Combine(root, "home")
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(root, "home", ".config")
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        ' With "local:" and a folder, Mono's EventLog writes its entries as files under that
        ' folder, which the loop below searches.
        psi.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & logs
        Dim logged = False
        Using p = Process.Start(psi)
            Dim until = Now.AddSeconds(30)
            ' The loop polls every 200 ms until a log file holds the message, 30 seconds pass, or
            ' the process ends.
            While Not logged AndAlso Now < until AndAlso Not p.HasExited
                Threading.Thread.Sleep(200)
                logged = Directory.Exists(logs) AndAlso Directory.GetFiles(logs, "*", SearchOption.AllDirectories).Any(Function(f) File.ReadAllText(f).Contains("Could not locate and start file"))
            End While
            ' Player.EXE may still be running, for instance while it tells the user, so it is
            ' killed before the folder is deleted.
            If Not p.HasExited Then p.Kill()
        End Using
        Assert.True(logged)
        Directory.Delete(root, True)
    End Sub

End Class
