Imports System.Data
Imports System.Drawing
Imports System.IO.Compression
Imports System.Linq
Imports System.Threading
Imports ValneRio.mileLio
Imports ValneRio.MileLio.IServer
Imports ValneRio.MileLio.Notifications

''' <summary>
''' The player connected to the test server with its viewer started by the server's command, as a
''' scheduler starts it, and a scheduler session that keeps what the server tells the schedulers.
''' </summary>
Public Class RunningViewer
    Implements IDisposable

    Public ReadOnly Notices As New List(Of Object)
    Private ReadOnly _watcher As Guid = SchedulerSession()
    Private ReadOnly _poll As System.Threading.Timer

    Public Sub New()
        _poll = New System.Threading.Timer(Sub()
                              Dim al As ArrayList = Instance.GetNotifications(_watcher)
                              SyncLock Notices
                                  Notices.AddRange(al.ToArray)
                              End SyncLock
                          End Sub, Nothing, 0, 500)
        Configure(True)
        myServer.Start()
        Assert.True(WaitFor(Function() myServer.Connected), "not connected")
        Instance.StartViewer(SchedulerSession(), Environment.MachineName)
        Assert.True(WaitFor(Function() Showing() <> Color.Empty, 40), "viewer shows nothing")
    End Sub

    Public Function Seen(Of T)(ByVal condition As Func(Of T, Boolean)) As Boolean
        Return WaitFor(Function()
                           SyncLock Notices
                               Return Notices.OfType(Of T).Any(condition)
                           End SyncLock
                       End Function)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Instance.StopViewer(SchedulerSession(), Environment.MachineName)
            WaitFor(Function() myViewer Is Nothing)
        Finally
            myServer.Stop()
            _poll.Dispose()
        End Try
    End Sub
End Class

Friend Module Viewing
    ''' <summary>The colour of the image the viewer shows, Empty when it shows none.</summary>
    Public Function Showing() As Color
        Try
            Dim img As Bitmap = myViewer.PictureBox1.Image
            If img IsNot Nothing AndAlso myViewer.PictureBox1.Visible Then Return Color.FromArgb(img.GetPixel(1, 1).ToArgb)
        Catch
        End Try
        Return Color.Empty
    End Function

    Public Function Shows(ByVal c As Color) As Boolean
        Return WaitFor(Function() Showing().ToArgb = c.ToArgb, 20)
    End Function
End Module

Public Class ViewerJobs
    Implements IClassFixture(Of RunningViewer)

    Private ReadOnly _viewer As RunningViewer

    Public Sub New(ByVal viewer As RunningViewer)
        _viewer = viewer
    End Sub

    ''' <summary>
    ''' Playing: the group's image playlist is scheduled, its files are fetched from the server into
    ''' the player's temp folder, and the images are shown full screen in turn.
    ''' </summary>
    <Fact>
    Public Sub ShowsTheImagesInTurnFetchedFromTheServer()
        Dim layer As frmViewer.clsPlayerLayer = myViewer.VideoLayer
        Assert.Equal("Welcome", layer.Playlist.Name)
        For Each item As clsLocalDatabase.PlaylistItemDetail In layer.PlaylistItems
            Assert.StartsWith(TempFolder, item.LocalFilename)
            Assert.Equal(File.ReadAllBytes(item.RemoteFilename), File.ReadAllBytes(item.LocalFilename))
        Next
        Assert.True(Shows(Color.Red) AndAlso Shows(Color.Lime) AndAlso Shows(Color.Red), "images not shown in turn")
    End Sub

    ''' <summary>
    ''' Reports: each image shown is logged as usage on the server, the schedulers learn the current
    ''' playlist, get thumbnails of the screen and the player's log lines.
    ''' </summary>
    <Fact>
    Public Sub ReportsUsagePlaylistThumbnailsAndLogLines()
        Assert.True(_viewer.Seen(Of tPlayerPlaylistInfo)(Function(n) n.CurrentPlaylistName = "Welcome" AndAlso n.Player.Name = Environment.MachineName), "no playlist info")
        Assert.True(_viewer.Seen(Of tPlayerThumbnail)(Function(n) n.Thumbnail.Length > 0), "no thumbnail")
        Assert.True(_viewer.Seen(Of tLogPlayerMessage)(Function(n) n.Message.StartsWith("[Video] Starting file ")), "no log line")
        Assert.True(WaitFor(Function()
                                Dim items = Instance.GetUsage(SchedulerSession(), {Environment.MachineName}, {CDbl(AssignmentType.Video)}, Today.AddDays(-1), Today.AddDays(1)).Rows.Cast(Of DataRow).Where(Function(r) r("Playlist") = "Welcome").Select(Function(r) Path.GetFileName(r("Item"))).ToList
                                Return items.Contains("Red.png") AndAlso items.Contains("Lime.png")
                            End Function), "no usage")
    End Sub

    ''' <summary>
    ''' Live changes: a playlist assigned on the server with a higher priority takes over at once; a
    ''' change of its items is picked up at the end of its pass; once its assignment is gone the
    ''' group's playlist plays again.
    ''' </summary>
    <Fact>
    Public Sub ServerChangesTakeOverThePlaying()
        Try
            AddImages(SchedulerSession(), "Evening", "Blue")
            Instance.AddAssignment(SchedulerSession(), AllDay(New Assignment With {.Player = Environment.MachineName, .Playlist = "Evening", .Type = AssignmentType.Video, .Priority = PlaylistPriority.P1}))
            Assert.True(Shows(Color.Blue), "assigned playlist did not take over")
            AddImages(SchedulerSession(), "Evening", "Blue", "Red")
            Assert.True(WaitFor(Function() myViewer.VideoLayer.Playlist IsNot Nothing AndAlso myViewer.VideoLayer.Playlist.Name = "Evening" AndAlso myViewer.VideoLayer.PlaylistItems.Count = 2, 20), "changed playlist not picked up")
            Assert.True(Shows(Color.Red))
        Finally
            Instance.DeletePlaylist(SchedulerSession(), Find(Of Playlist)(Instance.Playlists(SchedulerSession()), "Evening"))
        End Try
        Assert.True(Shows(Color.Lime), "group playlist did not come back")
    End Sub

    ''' <summary>
    ''' Presentations: a playlist of a presentation assigned on the server is fetched and played as a
    ''' slide show through PowerPoint, every slide set to advance on time (5 seconds where none set).
    ''' The playlist that takes over from it gets its first item's whole time.
    ''' </summary>
    <Fact>
    Public Sub PlaysAPresentationAsASlideShow()
        Dim pptx As String = Path.Combine(Media, "Talk.pptx")
        Using z As ZipArchive = ZipFile.Open(pptx, ZipArchiveMode.Create)
            z.CreateEntry("ppt/slides/slide1.xml") : z.CreateEntry("ppt/slides/slide2.xml")
        End Using
        Try
            Instance.AddPlaylist(SchedulerSession(), New Playlist With {.Name = "Talk", .Type = PlaylistType.Video, .CopyLocal = True})
            Instance.SavePlaylistItems(SchedulerSession(), Find(Of Playlist)(Instance.Playlists(SchedulerSession()), "Talk"), New Collection From {New PlaylistItem With {.Sequence = 1, .FileName = pptx}})
            Instance.AddAssignment(SchedulerSession(), AllDay(New Assignment With {.Player = Environment.MachineName, .Playlist = "Talk", .Type = AssignmentType.Video, .Priority = PlaylistPriority.P1}))
            Assert.True(WaitFor(Function() myViewer.myPowerPoint IsNot Nothing AndAlso myViewer.myPowerPoint.SlideShowWindows.Count = 1, 20), "slide show not run")
            Dim show As Microsoft.Office.Interop.PowerPoint.Presentation = myViewer.myPowerPoint.SlideShowWindows(1).Presentation
            Assert.Equal(myViewer.VideoLayer.PlaylistItems(1).LocalFilename, show.FullName)
            Assert.Equal(File.ReadAllBytes(pptx), File.ReadAllBytes(show.FullName))
            Assert.Equal({5.0F, 5.0F}, Enumerable.Range(1, show.Slides.Count).Select(Function(i) show.Slides(i).SlideShowTransition).Select(Function(t) If(t.AdvanceOnTime = Microsoft.Office.Core.MsoTriState.msoTrue, t.AdvanceTime, 0)))
        Finally
            Instance.DeletePlaylist(SchedulerSession(), Find(Of Playlist)(Instance.Playlists(SchedulerSession()), "Talk"))
        End Try
        Assert.True(WaitFor(Function() Showing() <> Color.Empty, 20), "group playlist did not come back")
        Assert.Equal(Color.Red.ToArgb, Showing().ToArgb)
        Thread.Sleep(500)
        Assert.Equal(Color.Red.ToArgb, Showing().ToArgb)
        Assert.True(Shows(Color.Lime) AndAlso myViewer.myPowerPoint.SlideShowWindows.Count = 0, "group playlist did not go on")
    End Sub

    ''' <summary>
    ''' Flash movies: a movie, first in a playlist that takes over from one of images, plays to its
    ''' end, then the item after it gets its whole time.
    ''' </summary>
    <Fact>
    Public Sub TheItemAfterAFlashMoviePlays()
        ' An uncompressed SWF: no stage, one frame a second, three frames.
        Dim swf As String = Path.Combine(Media, "Movie.swf")
        File.WriteAllBytes(swf, {70, 87, 83, 6, 13, 0, 0, 0, 0, 0, 1, 3, 0})
        Try
            Instance.AddPlaylist(SchedulerSession(), New Playlist With {.Name = "Movie", .Type = PlaylistType.Video, .CopyLocal = True, .AdvanceTime = 2})
            Instance.SavePlaylistItems(SchedulerSession(), Find(Of Playlist)(Instance.Playlists(SchedulerSession()), "Movie"), New Collection From {New PlaylistItem With {.Sequence = 1, .FileName = swf}, New PlaylistItem With {.Sequence = 2, .FileName = Path.Combine(Media, "Red.png")}})
            Instance.AddAssignment(SchedulerSession(), AllDay(New Assignment With {.Player = Environment.MachineName, .Playlist = "Movie", .Type = AssignmentType.Video, .Priority = PlaylistPriority.P1}))
            Assert.True(WaitFor(Function() myViewer.Flash.Movie.EndsWith(".swf"), 20), "movie not played")
            Dim started As Date = Now
            Assert.True(Shows(Color.Red), "item after the movie not shown")
            Assert.True(Now > started.AddSeconds(2.5), "movie cut short")
            Thread.Sleep(1000)
            Assert.Equal(Color.Red.ToArgb, Showing().ToArgb)
        Finally
            Instance.DeletePlaylist(SchedulerSession(), Find(Of Playlist)(Instance.Playlists(SchedulerSession()), "Movie"))
        End Try
    End Sub

    ''' <summary>
    ''' Ticker, video signal and streaming video: their assignments start the layers. The ticker
    ''' takes its text from the server with the date fields filled in (the WPF strip itself cannot
    ''' load under Mono), and new texts as its refresh rate passes; the video signal opens in its
    ''' window over the viewer on its channel; the streaming video plays its address in the media
    ''' player control.
    ''' </summary>
    <Fact>
    Public Sub TickerVideoSignalAndStreamingLayersStart()
        Dim player As Player = Find(Of Player)(Instance.Players(SchedulerSession()), Environment.MachineName)
        Dim news As Ticker = Find(Of Ticker)(Instance.Tickers(SchedulerSession()), "News")
        Try
            Instance.AddAssignment(SchedulerSession(), AllDay(New Assignment With {.Player = player.Name, .Ticker = "News", .Type = AssignmentType.Ticker, .Priority = PlaylistPriority.Ticker}))
            Instance.AddAssignment(SchedulerSession(), AllDay(New Assignment With {.Player = player.Name, .Type = AssignmentType.Television, .Priority = PlaylistPriority.Television, .TVChannel = 5, .TVMode = TVMode.Window, .TVLeft = 10, .TVTop = 20, .TVWidth = 200, .TVHeight = 150}))
            Instance.AddAssignment(SchedulerSession(), AllDay(New Assignment With {.Player = player.Name, .Type = AssignmentType.MMS, .Priority = PlaylistPriority.P2, .MMSChannel = "mms://127.0.0.1/live"}))
            Assert.True(WaitFor(Function() myViewer._ppTicker IsNot Nothing, 20), "ticker not started")
            Assert.Equal("Hello " & Now.Year, myViewer.TickerLayer.Playlist.TickerText)
            ' a ticker whose refresh rate has passed gets its text from the server anew
            news.Text = "Time ={VAR NOW HH:mm:ss}=" : news.RefreshRate = 1
            Instance.EditTicker(SchedulerSession(), news)
            Const changed As String = "TickerTextChanged Time ??:??:??"
            Assert.True(_viewer.Seen(Of tLogPlayerMessage)(Function(n) n.Message Like changed), "ticker text not refreshed")
            Dim first As String
            SyncLock _viewer.Notices
                first = _viewer.Notices.OfType(Of tLogPlayerMessage).First(Function(n) n.Message Like changed).Message
            End SyncLock
            Assert.True(_viewer.Seen(Of tLogPlayerMessage)(Function(n) n.Message Like changed AndAlso n.Message <> first), "ticker text refreshed once only")
            Assert.True(WaitFor(Function() myViewer._pptv.Ready AndAlso myViewer._pptv.Visible), "video signal not shown")
            Assert.Equal(New Rectangle(myViewer.Left + 10, myViewer.Top + 20, 200, 150), myViewer._pptv.Bounds)
            Assert.Equal(5, myViewer.TelevisionLayer.Playlist.TVChannel)
            Assert.True(WaitFor(Function() myViewer._ppmms.wmMMS.URL = "mms://127.0.0.1/live" AndAlso myViewer._ppmms.Visible), "stream not played")
        Finally
            Instance.SaveAssignments(SchedulerSession(), 0, CDbl(player.DBID), New Collection)
            news.Text = "Hello ={VAR NOW yyyy}=" : news.RefreshRate = 0
            Instance.EditTicker(SchedulerSession(), news)
        End Try
        Assert.True(WaitFor(Function() myViewer.TelevisionLayer.Playlist Is Nothing AndAlso myViewer.MMSLayer.Playlist Is Nothing AndAlso myViewer.TickerLayer.Playlist Is Nothing, 20), "layers not stopped")
    End Sub

    ''' <summary>
    ''' Folder synchronization: switched on for the player, the local folder, missing, is due at
    ''' once on the player's schedule and becomes a mirror of the server's folder, sub folders and
    ''' file times included; the scheduler's "synchronize now" mirrors it again and removes what the
    ''' server no longer has. The next run is then due on the schedule (daily: at midnight). A pass
    ''' with nothing changed copies and deletes nothing.
    ''' </summary>
    <Fact>
    Public Sub SynchronizesTheServerFolderOnDemand()
        Dim remote As String = Path.Combine(Path.GetTempPath, "player-remote-" & Guid.NewGuid.ToString("N"))
        Dim local As String = Path.Combine(Path.GetTempPath, "player-local-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(remote, "sub"))
        File.WriteAllText(Path.Combine(remote, "a.txt"), "a")
        File.Copy(Path.Combine(Media, "Blue.png"), Path.Combine(remote, "sub", "b.png"))
        Dim player As Player = Find(Of Player)(Instance.Players(SchedulerSession()), Environment.MachineName)
        Try
            player.FolderSynchronization = True : player.RemoteFolder = remote : player.LocalFolder = local : player.SynchronizeSchedule = PlayerSynchronizeSchedule.Each24Hours
            Instance.EditPlayer(SchedulerSession(), player)
            Assert.True(WaitFor(Function() File.Exists(Path.Combine(local, "sub", "b.png")) AndAlso Math.Abs((mySynchronization.NextSynchronization - Today.AddDays(1)).TotalSeconds) < 1), "not mirrored on schedule")
            Assert.Equal("a", File.ReadAllText(Path.Combine(local, "a.txt")))
            Assert.Equal(File.GetLastWriteTimeUtc(Path.Combine(remote, "a.txt")), File.GetLastWriteTimeUtc(Path.Combine(local, "a.txt")), TimeSpan.FromSeconds(1))
            File.WriteAllText(Path.Combine(local, "stale.txt"), "old")
            Instance.SynchronizeFolder(SchedulerSession(), player.Name)
            Assert.True(WaitFor(Function() Not File.Exists(Path.Combine(local, "stale.txt"))), "not mirrored on demand")
            ' Once the pass is over, another pass with nothing changed copies and deletes nothing.
            Assert.True(WaitFor(Function() Not mySynchronization.SynchronizationRunning()))
            Thread.Sleep(1000)
            Dim before As Integer = _viewer.Notices.Count
            Dim pass As List(Of String) = Nothing
            Instance.SynchronizeFolder(SchedulerSession(), player.Name)
            Assert.True(WaitFor(Function()
                                    SyncLock _viewer.Notices
                                        pass = _viewer.Notices.Skip(before).OfType(Of tLogPlayerMessage).Select(Function(n) n.Message).ToList
                                    End SyncLock
                                    Return pass.Contains("File synchronization done.")
                                End Function), "second pass not run")
            Assert.DoesNotContain(pass, Function(m) m.StartsWith("Synchronizing file ") OrElse (m.StartsWith("File ") AndAlso m.EndsWith(" deleted.")))
        Finally
            player.FolderSynchronization = False
            Instance.EditPlayer(SchedulerSession(), player)
        End Try
    End Sub

    ''' <summary>
    ''' Monitor energy saving: with nothing to show the viewer starts its monitor-off timer; content
    ''' coming back turns the monitor on again.
    ''' </summary>
    <Fact>
    Public Sub MonitorIsTurnedOnWhenContentComesBack()
        Dim lobby As Group = Find(Of Group)(Instance.Groups(SchedulerSession()), "Lobby")
        SyncLock _viewer.Notices
            _viewer.Notices.Clear()
        End SyncLock
        Try
            Instance.SaveAssignments(SchedulerSession(), CDbl(lobby.DBID), 0, New Collection)
            Assert.True(WaitFor(Function() myViewer.VideoLayer.Playlist Is Nothing AndAlso Showing() = Color.Empty, 20), "playlist not stopped")
        Finally
            Instance.AddAssignment(SchedulerSession(), AllDay(New Assignment With {.Group = "Lobby", .Playlist = "Welcome", .Type = AssignmentType.Video, .Priority = PlaylistPriority.P2}))
        End Try
        Assert.True(_viewer.Seen(Of tLogPlayerMessage)(Function(n) n.Message = "TurnMonitorOn"), "monitor not turned on")
        Assert.True(Shows(Color.Red) OrElse Shows(Color.Lime))
    End Sub

End Class

''' <summary>
''' Playing from the synchronized folder: an item whose file lies in the player's synchronized
''' folder is copied from that local mirror, and a newer version of the file, mirrored there, is
''' copied anew and shown when the item comes round again.
''' </summary>
Public Class SynchronizedFolderJobs
    Implements IClassFixture(Of RunningViewer)

    Public Sub New(ByVal viewer As RunningViewer)
    End Sub

    <Fact>
    Public Sub AChangedFileOfTheSynchronizedFolderIsShown()
        Dim remote As String = Path.Combine(Path.GetTempPath, "player-remote-" & Guid.NewGuid.ToString("N"))
        Dim local As String = Path.Combine(Path.GetTempPath, "player-local-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(remote)
        File.Copy(Path.Combine(Media, "Red.png"), Path.Combine(remote, "x.png"))
        Dim player As Player = Find(Of Player)(Instance.Players(SchedulerSession()), Environment.MachineName)
        Try
            player.FolderSynchronization = True : player.RemoteFolder = remote : player.LocalFolder = local : player.SynchronizeSchedule = PlayerSynchronizeSchedule.Each24Hours
            Instance.EditPlayer(SchedulerSession(), player)
            Assert.True(WaitFor(Function() File.Exists(Path.Combine(local, "x.png"))), "not mirrored")
            ' the file name as the scheduler keeps it on Windows, where the folder is matched
            Instance.AddPlaylist(SchedulerSession(), New Playlist With {.Name = "Mirrored", .Type = PlaylistType.Video, .CopyLocal = True, .AdvanceTime = 1})
            Instance.SavePlaylistItems(SchedulerSession(), Find(Of Playlist)(Instance.Playlists(SchedulerSession()), "Mirrored"), New Collection From {New PlaylistItem With {.Sequence = 1, .FileName = remote & "\x.png"}, New PlaylistItem With {.Sequence = 2, .FileName = Path.Combine(Media, "Lime.png")}})
            Instance.AddAssignment(SchedulerSession(), AllDay(New Assignment With {.Player = Environment.MachineName, .Playlist = "Mirrored", .Type = AssignmentType.Video, .Priority = PlaylistPriority.P1}))
            Assert.True(WaitFor(Function() myViewer.VideoLayer.Playlist IsNot Nothing AndAlso myViewer.VideoLayer.Playlist.Name = "Mirrored", 20), "playlist not taken over")
            Assert.True(Shows(Color.Red), "mirrored file not shown")
            File.Copy(Path.Combine(Media, "Blue.png"), Path.Combine(remote, "x.png"), True)
            File.SetLastWriteTimeUtc(Path.Combine(remote, "x.png"), Date.UtcNow.AddHours(1))
            Instance.SynchronizeFolder(SchedulerSession(), player.Name)
            Assert.True(WaitFor(Function() File.GetLastWriteTimeUtc(Path.Combine(local, "x.png")) = File.GetLastWriteTimeUtc(Path.Combine(remote, "x.png"))), "change not mirrored")
            Assert.True(Shows(Color.Blue), "changed file not shown")
        Finally
            Instance.DeletePlaylist(SchedulerSession(), Find(Of Playlist)(Instance.Playlists(SchedulerSession()), "Mirrored"))
            player.FolderSynchronization = False
            Instance.EditPlayer(SchedulerSession(), player)
        End Try
    End Sub

End Class

Public Class TunerJobs

    ''' <summary>
    ''' A channel the tuner does not take and a configured video device that is missing: the video
    ''' signal still starts.
    ''' </summary>
    <Fact>
    Public Sub VideoSignalStartsWhenTheTunerRefusesTheChannel()
        Configure(True)  ' the test site first: it sets the config folder
        myPlayer.Player = New Player With {.Name = Environment.MachineName}
        Dim config As String = _configfile
        _configfile = Path.Combine(Path.GetTempPath, "player-tv-" & Guid.NewGuid.ToString("N") & ".xml")
        Try
            myLogging.SaveConfigFileSetting(_configfile, "VideoDeviceIndex", "3")
            Using tv As New frmTV
                tv.Start(New clsLocalDatabase.Schedule With {.TVChannel = 100})
                Assert.True(tv.Ready)
            End Using
        Finally
            _configfile = config
        End Try
    End Sub

End Class

Public Class SynchronizationJobs

    ''' <summary>
    ''' Folder synchronization switched on before a server folder is set: when it falls due no run
    ''' can start, and the next time is taken from the schedule again.
    ''' </summary>
    <Fact>
    Public Sub SynchronizationStaysScheduledWhenNoRunCanStart()
        Dim local As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "player-sync-" & Guid.NewGuid.ToString("N"))).FullName
        Configure(True)
        Try
            myServer.Start()
            Assert.True(WaitFor(Function() myServer.Connected), "not connected")
            myPlayer.Player = New Player With {.Name = Environment.MachineName, .FolderSynchronization = True, .RemoteFolder = "", .LocalFolder = local, .SynchronizeSchedule = PlayerSynchronizeSchedule.Each15Minutes}
            mySynchronization.NextSynchronization = Now
            Assert.True(WaitFor(Function() mySynchronization.NextSynchronization > Now AndAlso mySynchronization.NextSynchronization <= Now.AddMinutes(15), 5), "not scheduled again")
        Finally
            myPlayer.Player.FolderSynchronization = False
            mySynchronization.CalculateNextSynchronization()
            myServer.Stop()
        End Try
    End Sub

End Class

Public Class TelevisionJobs

    ''' <summary>
    ''' A player whose sound is switched off keeps the video signal silent.
    ''' </summary>
    <Fact>
    Public Sub VideoSignalIsSilentWithSoundOff()
        Configure(True)  ' the test site first: it sets the config folder
        myPlayer.Player = New Player With {.Name = Environment.MachineName, .SoundEnabled = False, .SoundVolume = 80}
        Using tv As New frmTV
            tv.Playlist(New clsLocalDatabase.Schedule With {.TVChannel = 5})
            Assert.Equal(-10000, tv.Pptv1.ltmmCapture.Volume)
        End Using
    End Sub

End Class
