Imports System.Drawing
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters
Imports System.Threading
Imports ValneRio.mileLio
Imports ValneRio.MileLio.IServer

''' <summary>
''' A Server of 001 published as "Connect" on a free loopback port of this test process, with its
''' data in a folder of its own, and the player kernel's globals kept in a config folder of the
''' tests. The server holds this computer's player, in a group with a playlist assigned all day.
''' </summary>
Friend Module Site
    Public ReadOnly Port As Integer
    Public ReadOnly Instance As ValneRio.MileLio.Server

    Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath, "player-tests-" & Guid.NewGuid.ToString("N")))
        Dim folder As String = Path.Combine(Path.GetTempPath, "player-tests-site-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "site.xml"), "<configuration><appSettings /></configuration>")
        File.WriteAllText(Path.Combine(folder, "database.mdb"), "")
        ModServer._EnvironmentVariable_ExecutingAssemblyLocation = folder

        Dim provServer As New BinaryServerFormatterSinkProvider With {.TypeFilterLevel = TypeFilterLevel.Full}
        Dim props As New Hashtable From {{"port", 0}, {"bindTo", "127.0.0.1"}, {"machineName", "127.0.0.1"}}
        Dim chan As New TcpChannel(props, New BinaryClientFormatterSinkProvider, provServer)
        ChannelServices.RegisterChannel(chan, False)
        RemotingConfiguration.CustomErrorsMode = CustomErrorsModes.Off
        Port = New Uri(CType(chan.ChannelData, ChannelDataStore).ChannelUris(0)).Port
        Instance = New ValneRio.MileLio.Server
        ' players connect only under a valid licence
        License(Instance, Today.AddDays(1), 10)
        RemotingServices.Marshal(Instance, "Connect")

        ' Three plain images the player fetches and shows in turn.
        Media = Path.Combine(folder, "media")
        Directory.CreateDirectory(Media)
        For Each c As Color In {Color.Red, Color.Lime, Color.Blue}
            Using bmp As New Bitmap(64, 48)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(c)
                End Using
                bmp.Save(Path.Combine(Media, c.Name & ".png"), Imaging.ImageFormat.Png)
            End Using
        Next
        TempFolder = Path.Combine(folder, "temp")

        Dim id As Guid = SchedulerSession()
        Instance.AddPlayer(id, New Player With {.Name = Environment.MachineName, .ProgramType = 0, .LogUsage = True, .TempFolder = TempFolder})
        Instance.AddGroup(id, New Group With {.Name = "Lobby"})
        Instance.SaveGroupPlayers(id, Find(Of Group)(Instance.Groups(id), "Lobby"), New Collection From {Environment.MachineName})
        AddImages(id, "Welcome", "Red", "Lime")
        Instance.AddTicker(id, New Ticker With {.Name = "News", .Text = "Hello ={VAR NOW yyyy}="})
        Instance.AddAssignment(id, AllDay(New Assignment With {.Group = "Lobby", .Playlist = "Welcome", .Type = AssignmentType.Video, .Priority = PlaylistPriority.P2}))
    End Sub

    Public ReadOnly Media As String
    Public ReadOnly TempFolder As String

    ''' <summary>A video playlist of the named test images, copied to the player, each shown one second.</summary>
    Public Sub AddImages(ByVal id As Guid, ByVal name As String, ByVal ParamArray colors() As String)
        If Find(Of Playlist)(Instance.Playlists(id), name) Is Nothing Then Instance.AddPlaylist(id, New Playlist With {.Name = name, .Type = PlaylistType.Video, .CopyLocal = True, .AdvanceTime = 1})
        Dim items As New Collection
        For i As Integer = 0 To colors.Length - 1
            items.Add(New PlaylistItem With {.Sequence = i + 1, .FileName = Path.Combine(Media, colors(i) & ".png")})
        Next
        Instance.SavePlaylistItems(id, Find(Of Playlist)(Instance.Playlists(id), name), items)
    End Sub

    ''' <summary>In force all day, every day, from yesterday to tomorrow.</summary>
    Public Function AllDay(ByVal a As Assignment) As Assignment
        a.DateFrom = Today.AddDays(-1) : a.DateTo = Today.AddDays(1)
        a.Mondays = True : a.Tuesdays = True : a.Wednesdays = True : a.Thursdays = True : a.Fridays = True : a.Saturdays = True : a.Sundays = True
        Return a
    End Function

    ''' <summary>A session as the scheduler opens one, for changing the server's data.</summary>
    Public Function SchedulerSession() As Guid
        Return Instance.Connect("*", "scheduler", False, Nothing, "", New Hashtable)
    End Function

    Public Function Find(Of T)(ByVal c As Collection, ByVal name As String) As T
        For Each o As Object In c
            If o.Name = name Then Return o
        Next
        Return Nothing
    End Function

    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 15) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition() OrElse Now > until
            Thread.Sleep(50)
        Loop
        Return condition()
    End Function

    ''' <summary>Points the kernel's connection at the test server, as frmMain does from the config file.</summary>
    Public Sub Configure(ByVal active As Boolean)
        myServer.ServerComputerName = "127.0.0.1"
        myServer.ServerPortNumber = Port
        myServer.ServerAuthenticationString = ""
        myServer.ServerActiveConnection = active
    End Sub
End Module

Public Class PlayerTests

    ''' <summary>
    ''' The connect-and-load job: the kernel's connection connects, finds the player record named
    ''' after this computer, loads groups, memberships, playlists, items, tickers and assignments
    ''' into the local database, works out the playlist that plays now through the group, and logs
    ''' that it is connected, which reaches the schedulers through the server.
    ''' </summary>
    <Fact>
    Public Sub ConnectsAndLoadsItsSchedule()
        Configure(True)
        Dim watcher As Guid = SchedulerSession()
        Dim logged As String = ""
        Try
            myServer.Start()
            Assert.True(WaitFor(Function() myServer.Connected), "not connected")
            Assert.True(WaitFor(Function()
                                    For Each n As Object In Instance.GetNotifications(watcher)
                                        If TypeOf n Is ValneRio.MileLio.Notifications.tLogPlayerMessage Then logged &= n.Message & vbLf
                                    Next
                                    Return logged.Contains("Connected to server 127.0.0.1:" & Port & " as player " & Environment.MachineName)
                                End Function), "connection not logged to the server")
            Assert.Equal(Environment.MachineName, myPlayer.Player.Name)
            Assert.Equal(1, myLocalDatabase.Groups.Count)
            Assert.Equal(Environment.MachineName, CType(myLocalDatabase.GroupPlayers(1), GroupPlayer).Player)
            Assert.Equal(2, myLocalDatabase.PlaylistItems.Count)
            Assert.Equal("News", CType(myLocalDatabase.Tickers(1), Ticker).Name)
            Assert.Equal(1, myLocalDatabase.Assignments.Count)
            Assert.Equal("Welcome", myLocalDatabase.CurrentPlaylist(AssignmentType.Video).Name)
        Finally
            myServer.Stop()
        End Try
        Assert.False(myServer.Connected)
    End Sub

    ''' <summary>
    ''' In passive mode the server cannot call the player: the connection's heartbeat fetches the
    ''' queued changes and hands them to the Hoster, which applies them to the local database.
    ''' </summary>
    <Fact>
    Public Sub PassivePlayerFetchesServerChanges()
        Configure(False)
        Try
            myServer.Start()
            Assert.True(WaitFor(Function() myServer.Connected), "not connected")
            Instance.AddPlaylist(SchedulerSession(), New Playlist With {.Name = "Evening", .Type = PlaylistType.Video})
            Assert.True(WaitFor(Function() Find(Of Playlist)(myLocalDatabase.Playlists, "Evening") IsNot Nothing), "change not fetched")
        Finally
            myServer.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Thumbnails: the scheduler's server options save the switch as CInt of the check box, "0"
    ''' or "-1"; the connected player follows each change.
    ''' </summary>
    <Fact>
    Public Sub ThumbnailsFollowTheSchedulersSwitch()
        Configure(True)
        Try
            myServer.Start()
            Assert.True(WaitFor(Function() myServer.Connected), "not connected")
            Instance.SaveSetting(SchedulerSession(), "Player Send Thumbnails Enabled", CInt(False))
            Assert.True(WaitFor(Function() Not myPlayer.ThumbnailsEnabled), "not turned off")
            Instance.SaveSetting(SchedulerSession(), "Player Send Thumbnails Enabled", CInt(True))
            Assert.True(WaitFor(Function() myPlayer.ThumbnailsEnabled), "not turned on")
        Finally
            myServer.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' A computer the server has no player record for is not connected: it keeps trying, and its
    ''' session is not left open on the server.
    ''' </summary>
    <Fact>
    Public Sub UnknownPlayerStaysDisconnected()
        Configure(True)
        Dim name As String = myPlayer.PlayerName
        myPlayer.PlayerName = "NOSUCHPLAYER"
        Try
            myServer.Start()
            Thread.Sleep(1500)
            Assert.False(myServer.Connected)
            Assert.Null(_server)
        Finally
            myServer.Stop()
            myPlayer.PlayerName = name
        End Try
    End Sub

    ''' <summary>
    ''' The settings dialog's test connection answers from the server: it passes with the player
    ''' authentication string the server holds, fails with another one, and fails with the error
    ''' kept when no server listens on the port.
    ''' </summary>
    <Fact>
    Public Sub SettingsDialogTestsTheConnection()
        Dim id As Guid = SchedulerSession()
        Instance.SaveSetting(id, "Authentication string player", "secret")
        Try
            ' server.exe has a frmSettings of the same name: the kernel's is taken from its assembly.
            Using f As Object = Activator.CreateInstance(GetType(frmMain).Assembly.GetType("ValneRio.mileLio.frmSettings"))
                f.ServerComputerName = "127.0.0.1"
                f.ServerPortNumber = Port
                f.ServerAuthenticationString = "secret"
                Assert.True(f.ConnectionSuccess())
                f.ServerAuthenticationString = "guess"
                Assert.False(f.ConnectionSuccess())
                Assert.Equal("", f.LastError)
                f.ServerPortNumber = 1
                Assert.False(f.ConnectionSuccess())
                Assert.NotEqual("", f.LastError)
            End Using
        Finally
            Instance.SaveSetting(id, "Authentication string player", "")
        End Try
    End Sub

End Class
