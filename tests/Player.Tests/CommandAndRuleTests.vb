Imports System.Data
Imports System.Drawing
Imports System.Linq
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports ValneRio.mileLio
Imports ValneRio.MileLio.IServer

Public Class CommandTests

    ''' <summary>
    ''' Commands the kernel carries out itself: the scheduler's start and stop of the viewer and a
    ''' file put into the Upgrade folder the launcher reads. The server's clock, sent at connect,
    ''' goes to kernel32's SetSystemTime, which Mono lacks: the attempt is logged.
    ''' </summary>
    <Fact>
    Public Sub ViewerStartsAndStopsAndFilesArrive()
        Configure(True)
        Dim name As String = Environment.MachineName
        Try
            myServer.Start()
            Assert.True(WaitFor(Function() myServer.Connected), "not connected")
            Instance.StartViewer(SchedulerSession(), name)
            Assert.True(WaitFor(Function() Showing() <> Color.Empty, 30), "viewer not started")
            Instance.PutFile(SchedulerSession(), name, "new.txt", {1, 2, 3})
            Dim upgrade As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ValneRio", "mileLio Enterprise Edition", "mileLio Player", "Upgrade", "new.txt")
            Assert.True(WaitFor(Function() File.Exists(upgrade) AndAlso File.ReadAllBytes(upgrade).Length = 3), "file not put")
            Instance.StopViewer(SchedulerSession(), name)
            Assert.True(WaitFor(Function() myViewer Is Nothing), "viewer not stopped")
            Assert.True(WaitFor(Function() ReadLog().Contains("Failed to set new system time")), "clock not handed on")
        Finally
            myServer.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' A viewer started before the server connects (from the tray menu) waits for the connection,
    ''' which loads its schedule, answering meanwhile, and a stop ends it without one.
    ''' </summary>
    <Fact>
    Public Sub ViewerStartedBeforeTheConnectionAnswersWhileItWaits()
        Configure(True)
        Dim viewer As New Thread(AddressOf modVars.StartViewer)
        viewer.SetApartmentState(ApartmentState.STA)
        viewer.Start()
        Assert.True(WaitFor(Function() myViewer IsNot Nothing AndAlso myViewer.Running), "viewer not started")
        Thread.Sleep(4000)  ' past the splash, into the wait for the server
        Assert.True(myViewer.BeginInvoke(New MethodInvoker(AddressOf myViewer.Refresh)).AsyncWaitHandle.WaitOne(5000), "viewer not answering")
        myViewer.Stop()  ' as the tray menu's Stop does
        Assert.True(WaitFor(Function() myViewer Is Nothing), "viewer not stopped")
        Assert.False(myServer.Connected)
    End Sub

    Private Function ReadLog() As String
        Try
            Using r As New StreamReader(New FileStream(myLogging.LogFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                Return r.ReadToEnd
            End Using
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reboot and restart, sent by the scheduler, end a kernel run as its own process: reboot hands
    ''' "Shutdown /r" to the system (a stand-in first on the PATH records it) and restart starts the
    ''' launcher beside the kernel (a stand-in, too); then the kernel closes itself.
    ''' </summary>
    <Fact>
    Public Sub RebootAndRestartHandTheSystemItsCommand()
        Dim folder As String = Path.Combine(Path.GetTempPath, "player-kernel-" & Guid.NewGuid.ToString("N"))
        Dim bin As String = Path.Combine(folder, "bin")
        Directory.CreateDirectory(Path.Combine(folder, "config", "ValneRio"))
        Directory.CreateDirectory(bin)
        For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(f, Path.Combine(bin, Path.GetFileName(f)))
        Next
        Dim calls As String = Path.Combine(folder, "calls.txt")
        For Each stub As String In {Path.Combine(folder, "Shutdown"), Path.Combine(bin, "Player.EXE")}
            File.WriteAllText(stub, "#!/bin/sh" & vbLf & "echo ""$(basename $0) $*"" >> '" & calls & "'" & vbLf)
            Process.Start("chmod", "+x """ & stub & """").WaitForExit()
        Next
        File.WriteAllText(Path.Combine(folder, "config", "ValneRio", "mileLio Player.xml"), "<configuration><appSettings><add key=""ServerComputerName"" value=""127.0.0.1"" /><add key=""ServerPortNumber"" value=""" & Port & """ /><add key=""StartWarningGiven"" value=""1"" /></appSettings></configuration>")
        Dim name As String = Environment.MachineName

        For Each command As Action In {Sub() Instance.RebootPlayer(SchedulerSession(), name), Sub()
                                                                                   Instance.StartViewer(SchedulerSession(), name)
                                                                                   Thread.Sleep(2000)
                                                                                   Instance.RestartPlayer(SchedulerSession(), name)
                                                                               End Sub}
            Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(bin, "PlayerKernel.EXE") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            psi.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(folder, "config")
            psi.EnvironmentVariables("HOME") = folder
            psi.EnvironmentVariables("MONO_IOMAP") = "all"
            psi.EnvironmentVariables("PATH") = folder & ":" & Environment.GetEnvironmentVariable("PATH")
            Using kernel As Process = Process.Start(psi)
                kernel.BeginOutputReadLine()
                kernel.BeginErrorReadLine()
                Dim sent As Boolean = False
                Try
                    Assert.True(WaitFor(Function()
                                            Try
                                                If Not sent Then command()
                                                sent = True
                                            Catch ex As Exception
                                            End Try
                                            Return sent
                                        End Function, 40), "kernel not connected")
                    Assert.True(kernel.WaitForExit(20000), "kernel did not close")
                Finally
                    If Not kernel.HasExited Then kernel.Kill()
                End Try
            End Using
        Next
        Assert.Equal({"Shutdown /r /t 10 /c mileLio Player remote reboot", "Player.EXE"}, File.ReadAllLines(calls).Select(Function(l) l.Trim))
        Directory.Delete(folder, True)
    End Sub

End Class

Public Class TrayTests

    ''' <summary>The open settings dialogs; one of another thread may change the list meanwhile, then it is read again.</summary>
    Private Shared Function SettingsDialogs() As Form()
        Do
            Try
                Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Name = "frmSettings").ToArray
            Catch ex As InvalidOperationException
            End Try
        Loop
    End Function

    ''' <summary>
    ''' The tray program: its menu starts and stops the viewer; the settings file is watched, and
    ''' ScreenSaverActive set there starts the viewer as a screen saver, which ends, and says so in
    ''' the file, when the mouse is moved. ServerSettings set there opens the settings dialog once,
    ''' on the tray's own thread: its OK saves the connection and connects again.
    ''' </summary>
    <Fact>
    Public Sub TrayMenuAndWatchedSettingsRunTheViewer()
        Configure(True)  ' the test site first: it sets the config folder
        Dim config As String = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(Microsoft.VisualBasic.FileIO.SpecialDirectories.CurrentUserApplicationData)), "mileLio Player.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(config))
        File.WriteAllText(config, "<configuration><appSettings><add key=""ServerComputerName"" value=""127.0.0.1"" /><add key=""ServerPortNumber"" value=""" & Port & """ /><add key=""StartWarningGiven"" value=""1"" /></appSettings></configuration>")
        ' the tray runs on a thread of its own, as the program's main form does
        Dim main As frmMain = Nothing
        Dim tray As New Thread(Sub()
                                   main = New frmMain
                                   Application.Run(main)
                               End Sub)
        tray.SetApartmentState(ApartmentState.STA)
        tray.Start()
        Dim onTray = Sub(a As MethodInvoker) main.Invoke(a)
        Try
            Assert.True(WaitFor(Function() main IsNot Nothing AndAlso main.IsHandleCreated AndAlso myServer.Connected), "not connected")
            Assert.Equal(config, _configfile)
            onTray(Sub() main.ContextMenuStrip1.Show(0, 0))
            Assert.False(main.StopToolStripMenuItem.Enabled)
            onTray(AddressOf main.StartToolStripMenuItem.PerformClick)
            Assert.True(WaitFor(Function() myViewer IsNot Nothing AndAlso myViewer.VideoLayer IsNot Nothing, 20), "viewer not started")
            onTray(Sub() main.ContextMenuStrip1.Show(0, 0))
            Assert.False(main.StartToolStripMenuItem.Enabled)
            onTray(AddressOf main.StopToolStripMenuItem.PerformClick)
            Assert.True(WaitFor(Function() myViewer Is Nothing), "viewer not stopped")

            myLogging.SaveConfigFileSetting(_configfile, "ScreenSaverActive", "1")
            Assert.True(WaitFor(Function() myViewer IsNot Nothing AndAlso myViewer.VideoLayer IsNot Nothing AndAlso myPlayer.ScreenSaverMode, 20), "screen saver not started")
            Thread.Sleep(500)
            Cursor.Position = New Point(myViewer.Left + 5, myViewer.Top + 5)
            Assert.True(WaitFor(Function() myViewer Is Nothing), "screen saver not ended")
            Assert.Equal("0", myLogging.GetConfigFileSetting(_configfile, "ScreenSaverActive"))

            myLogging.SaveConfigFileSetting(_configfile, "ServerSettings", "1")
            Assert.True(WaitFor(Function() SettingsDialogs.Length = 1), "settings not opened")
            Assert.Same(tray, SettingsDialogs(0).Invoke(New Func(Of Thread)(Function() Thread.CurrentThread)))
            Dim ok As Button = SettingsDialogs(0).Controls.Find("btnOK", True)(0)
            ok.Invoke(New MethodInvoker(AddressOf ok.PerformClick))
            Assert.True(WaitFor(Function() SettingsDialogs.Length = 0), "settings not closed")
            Thread.Sleep(2000)
            Assert.Empty(SettingsDialogs)
            Assert.True(WaitFor(Function() myServer.Connected), "not connected again")
            Assert.Equal("0", myLogging.GetConfigFileSetting(_configfile, "ServerSettings"))
            Assert.Equal(CStr(Port), myLogging.GetConfigFileSetting(_configfile, "ServerPortNumber"))
        Finally
            If main IsNot Nothing AndAlso main.IsHandleCreated Then onTray(AddressOf main.Close)
            tray.Join(10000)
            myServer.Stop()  ' as the program's exit (CloseAll) does, so the next test connects anew
        End Try
    End Sub

End Class

Public Class RuleTests

    Private Shared Function Days(ByVal a As Assignment, ByVal ParamArray d() As DayOfWeek) As Assignment
        a.DateFrom = Today.AddDays(-1) : a.DateTo = Today.AddDays(1)
        a.Mondays = d.Contains(DayOfWeek.Monday) : a.Tuesdays = d.Contains(DayOfWeek.Tuesday) : a.Wednesdays = d.Contains(DayOfWeek.Wednesday)
        a.Thursdays = d.Contains(DayOfWeek.Thursday) : a.Fridays = d.Contains(DayOfWeek.Friday) : a.Saturdays = d.Contains(DayOfWeek.Saturday) : a.Sundays = d.Contains(DayOfWeek.Sunday)
        Return a
    End Function

    ''' <summary>
    ''' The schedule: of the assignments in force now the highest priority plays (P1 before P3); one
    ''' of higher priority on another weekday does not; one later today is the next playlist.
    ''' </summary>
    <Fact>
    Public Sub ScheduleChoosesByPriorityDayAndTime()
        Dim all() As DayOfWeek = [Enum].GetValues(GetType(DayOfWeek))
        Dim soon As TimeSpan = TimeSpan.FromMinutes(Math.Floor(Now.TimeOfDay.TotalMinutes) + 5)
        myPlayer.Player = New Player With {.DBID = "1", .Name = "RULES"}
        myLocalDatabase.Groups = New Collection
        myLocalDatabase.GroupPlayers = New Collection
        myLocalDatabase.Tickers = New Collection
        myLocalDatabase.Playlists = New Collection
        For Each n As String In {"A", "B", "C", "D"}
            myLocalDatabase.Playlists.Add(New Playlist With {.DBID = CStr(myLocalDatabase.Playlists.Count + 1), .Name = n, .Type = PlaylistType.Video})
        Next
        myLocalDatabase.Assignments = New Collection From {
            Days(New Assignment With {.DBID = "1", .Player = "rules", .Playlist = "A", .Type = AssignmentType.Video, .Priority = PlaylistPriority.P3}, all),
            Days(New Assignment With {.DBID = "2", .Player = "RULES", .Playlist = "B", .Type = AssignmentType.Video, .Priority = PlaylistPriority.P1}, Today.DayOfWeek),
            Days(New Assignment With {.DBID = "3", .Player = "RULES", .Playlist = "C", .Type = AssignmentType.Video, .Priority = PlaylistPriority.P0}, Today.AddDays(1).DayOfWeek),
            Days(New Assignment With {.DBID = "4", .Player = "RULES", .Playlist = "D", .Type = AssignmentType.Video, .Priority = PlaylistPriority.P0, .TimeFrom = soon, .TimeTo = soon.Add(TimeSpan.FromMinutes(5))}, all)}
        myLocalDatabase.RefreshPlaylists(AssignmentType.Video)
        Assert.Equal("B", myLocalDatabase.CurrentPlaylist(AssignmentType.Video).Name)
        ' Near midnight the later one would fall on tomorrow's timeline.
        If soon.TotalHours < 23.8 Then Assert.Equal("D", myLocalDatabase.NextPlaylist(AssignmentType.Video).Name)
    End Sub

    ''' <summary>
    ''' Synchronization times: each quarter hour is due at the next quarter, every two hours at the
    ''' next even hour, at a time of day at that time today or, once past, tomorrow; a missing local
    ''' folder is due at once, and without synchronization nothing is due.
    ''' </summary>
    <Fact>
    Public Sub SynchronizationIsDueOnTheSchedule()
        Dim local As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "player-sync-" & Guid.NewGuid.ToString("N"))).FullName
        Dim p As New Player With {.Name = "RULES", .FolderSynchronization = True, .LocalFolder = local}
        myPlayer.Player = p
        Dim t As Date = Now
        p.SynchronizeSchedule = PlayerSynchronizeSchedule.Each15Minutes
        mySynchronization.CalculateNextSynchronization()
        Assert.Equal(t.Date.AddHours(t.Hour).AddMinutes((t.Minute \ 15 + 1) * 15), mySynchronization.NextSynchronization, TimeSpan.FromSeconds(1))
        p.SynchronizeSchedule = PlayerSynchronizeSchedule.Each2Hours
        mySynchronization.CalculateNextSynchronization()
        Assert.Equal(t.Date.AddHours((t.Hour \ 2 + 1) * 2), mySynchronization.NextSynchronization, TimeSpan.FromSeconds(1))
        p.SynchronizeSchedule = PlayerSynchronizeSchedule.AtTime
        p.SynchronizeAt = Math.Floor(Now.AddHours(-1).TimeOfDay.TotalMinutes) * 60
        mySynchronization.CalculateNextSynchronization()
        Dim at As Date = Today.AddSeconds(p.SynchronizeAt)
        Assert.Equal(If(at <= Now, at.AddDays(1), at), mySynchronization.NextSynchronization, TimeSpan.FromSeconds(1))
        p.LocalFolder = Path.Combine(local, "missing")
        mySynchronization.CalculateNextSynchronization()
        Assert.InRange(mySynchronization.NextSynchronization, Now.AddSeconds(-2), Now)
        p.FolderSynchronization = False
        mySynchronization.CalculateNextSynchronization()
        Assert.Equal(#12/31/9999#, mySynchronization.NextSynchronization)
    End Sub

    ''' <summary>
    ''' Usage: an item playing longer than a quarter of an hour is reported in parts, the part so far
    ''' when the usage timer finds it that old and the rest when it stops.
    ''' </summary>
    <Fact>
    Public Sub LongUsageIsReportedInParts()
        Configure(True)
        Try
            myServer.Start()
            Assert.True(WaitFor(Function() myServer.Connected), "not connected")
            Dim started As Date = Date.UtcNow.AddMinutes(-16)
            myLogging.UsageStart("Radio", AssignmentType.Audio, "song.mp3")
            myLogging.UsageInfo(AssignmentType.Audio).Start = started
            GetType(clsLogging).GetMethod("_tmrUsage_Elapsed", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(myLogging, {Nothing, Nothing})
            Thread.Sleep(1000)
            myLogging.UsageStop(AssignmentType.Audio)
                Dim rows As List(Of DataRow) = Nothing
            Assert.True(WaitFor(Function()
                                    rows = Instance.GetUsage(SchedulerSession(), {Environment.MachineName}, {CDbl(AssignmentType.Audio)}, Today.AddDays(-1), Today.AddDays(1)).Rows.Cast(Of DataRow).Where(Function(r) r("Playlist") = "Radio").OrderBy(Function(r) CDate(r("Start"))).ToList
                                    Return rows.Count = 2
                                End Function), "usage not reported in two parts")
            Assert.Equal(started, CDate(rows(0)("Start")))
            Assert.Equal(CDate(rows(0)("Stop")), CDate(rows(1)("Start")))
            Assert.True(CDate(rows(1)("Stop")) > CDate(rows(1)("Start")))
            Assert.Equal("song.mp3", rows(1)("Item"))
        Finally
            myServer.Stop()
        End Try
    End Sub

End Class

Public Class ScheduleCultureTests

    ''' <summary>
    ''' The schedule is found whatever the computer's culture: Finnish writes times as 12.00.00 and
    ''' Thai counts the years in another calendar.
    ''' </summary>
    <Theory>
    <InlineData("fi-FI")>
    <InlineData("th-TH")>
    Public Sub ScheduleIsFoundUnderTheComputersCulture(ByVal name As String)
        Configure(True)  ' the test site first: it sets the config folder
        myPlayer.Player = New Player With {.DBID = "1", .Name = "CULTURE"}
        myLocalDatabase.Groups = New Collection
        myLocalDatabase.GroupPlayers = New Collection
        myLocalDatabase.Tickers = New Collection
        myLocalDatabase.Playlists = New Collection From {New Playlist With {.DBID = "1", .Name = "Local " & name, .Type = PlaylistType.Video}}
        myLocalDatabase.Assignments = New Collection From {AllDay(New Assignment With {.DBID = "1", .Player = "CULTURE", .Playlist = "Local " & name, .Type = AssignmentType.Video, .Priority = PlaylistPriority.P1})}
        ' The culture is set on a thread of its own, so that no timer of the other tests takes it on.
        Dim t As New Thread(Sub()
                                Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(name)
                                myLocalDatabase.RefreshPlaylists(AssignmentType.Video)
                            End Sub)
        t.Start()
        t.Join()
        Assert.Equal("Local " & name, myLocalDatabase.CurrentPlaylist(AssignmentType.Video)?.Name)
    End Sub

End Class
