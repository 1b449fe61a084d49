Imports ValneRio.MileLio.IServer

''' <summary>
''' Tests of sessions: the active and passive delivery of notices, authentication strings, dropping
''' a silent session, the licence and settings lookup. Each test runs against its own Server on a
''' fresh site folder.
''' </summary>
Public Class SessionTests

    <Fact>
    Public Sub ActiveClientGetsChangesPushedAndPassiveOnePolls()
        Dim svr As IServer = StartServer(NewSiteFolder)
        Dim pushed As New TestScheduler, polled As New TestScheduler
        ' The third argument of Connect is True for the session whose callback gets notices pushed
        ' and False for the one that must poll them.
        Dim idPushed As Guid = svr.Connect("*", "A", True, pushed, "", New Hashtable)
        Dim idPolled As Guid = svr.Connect("*", "B", False, polled, "", New Hashtable)

        svr.AddPlayer(idPushed, New Player With {.Name = "PC1"})

        ' The pushed scheduler receives the tPlayer through its callback; the polled one gets it
        ' only from GetNotifications.
        WaitFor(Function() OfType(Of tPlayer)(pushed.Received).Count = 1)
        Dim polledList As ArrayList = svr.GetNotifications(idPolled)
        Assert.Equal("PC1", OfType(Of tPlayer)(polledList)(0).Player.Name)
        Assert.Equal(EventAction.eaAdd, OfType(Of tPlayer)(polledList)(0).Action)
        ' A second GetNotifications returns nothing, so reading the queue empties it.
        ' polled.Received stays empty because nothing is pushed to a passive session.
        Assert.Equal(0, svr.GetNotifications(idPolled).Count)
        Assert.Empty(polled.Received)
        Assert.InRange(svr.SystemTime, DateTime.UtcNow.AddMinutes(-1), DateTime.UtcNow.AddMinutes(1))

        svr.IsAlive(idPolled)
        svr.Disconnect(idPolled)
        ' IsAlive works before Disconnect and throws after it, because the session id is no longer
        ' known.
        Assert.ThrowsAny(Of Exception)(Sub() svr.IsAlive(idPolled))
    End Sub

    <Fact>
    Public Sub WrongAuthenticationStringIsRefused()
        Dim svr As IServer = StartServer(NewSiteFolder)
        ' This first session connects with an empty string, before any authentication string has
        ' been saved.
        Dim id As Guid = svr.Connect("*", "A", False, New TestScheduler, "", New Hashtable)
        svr.SaveSetting(id, "Authentication string scheduler", "secret")
        svr.SaveSetting(id, "Authentication string player", "p")

        ' Once saved, a scheduler must give the scheduler string: "wrong" is refused and "secret"
        ' is accepted.
        Assert.ThrowsAny(Of Exception)(Function() svr.Connect("*", "B", False, New TestScheduler, "wrong", New Hashtable))
        svr.Connect("*", "B", False, New TestScheduler, "secret", New Hashtable)
        ' A player is checked against the player string "p", so the scheduler's "secret" is
        ' refused for PC1, and TestConnectPlayer accepts only "p".
        Assert.ThrowsAny(Of Exception)(Function() svr.Connect("*", "PC1", False, New TestPlayer, "secret", New Hashtable))
        Assert.False(svr.TestConnectPlayer("*", "secret"))
        Assert.True(svr.TestConnectPlayer("*", "p"))
    End Sub

    <Fact>
    Public Sub SilentSessionIsDroppedAfterPlayerDead()
        Dim svr As IServer = StartServer(NewSiteFolder)
        Dim scheduler As New TestScheduler
        Dim id As Guid = svr.Connect("*", "A", True, scheduler, "", New Hashtable)
        ' Player Dead is set to 0, so by the test's own reckoning a silent player is dropped after
        ' the 5-second alive interval alone.
        svr.SaveSetting(id, "Player Dead", "0")
        svr.AddPlayer(id, New Player With {.Name = "PC1"})
        Dim idPlayer As Guid = svr.Connect("*", "PC1", False, New TestPlayer, "", New Hashtable)
        WaitFor(Function() OfType(Of tPlayerConnected)(scheduler.Received).Count = 1)

        ' the scheduler keeps calling, the player stays silent: 5 s alive interval + 0 s
        Dim until As Date = Now.AddSeconds(20)
        ' The scheduler keeps its own session alive every 500 ms while the player never calls, for
        ' at most 20 seconds.
        Do While Now < until AndAlso OfType(Of tPlayerDisconnected)(scheduler.Received).Count = 0
            svr.IsAlive(id)
            Threading.Thread.Sleep(500)
        Loop
        ' The disconnect notice carries ID 1.0, which the test expects for PC1, the only player
        ' added. The player's session id is then refused.
        Assert.Equal(1.0, OfType(Of tPlayerDisconnected)(scheduler.Received)(0).ID)
        Assert.ThrowsAny(Of Exception)(Sub() svr.IsAlive(idPlayer))
    End Sub

    <Fact>
    Public Sub LicenceIsNotLicensedWhenItsDatabaseCannotBeReadAndAdmitsNoPlayer()
        ' No licence is given, and the site folder's database.mdb is an empty file that cannot be
        ' read as a licence.
        Dim svr As IServer = StartServer(NewSiteFolder, Nothing, False)
        ' a scheduler connects, reads the licence and refuses itself; a player is refused by the server
        Dim id As Guid = svr.Connect("*", "A", False, New TestScheduler, "", New Hashtable)
        ' An unreadable licence reads as not demo, not licensed, ending today and allowing 0
        ' schedulers and 0 players. A scheduler can still connect, but a player is refused with
        ' the licence message.
        Assert.False(svr.IsDemo(id))
        Assert.False(svr.IsLicensed(id))
        Assert.Equal(Today, svr.EndDate(id))
        Assert.Equal(0.0, svr.MaxSchedulers(id))
        Assert.Equal(0.0, svr.MaxPlayers(id))
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() svr.Connect("*", "PC1", False, New TestPlayer, "", New Hashtable))
        Assert.Equal("No valid license available or license expired.", ex.Message)
    End Sub

    <Fact>
    Public Sub LicenceLimitsPlayersByCountAndEndsAtItsEndDate()
        Dim instance As Server = Nothing
        Dim svr As IServer = StartServer(NewSiteFolder, instance, False)
        ' The licence is applied to the running instance after start: one player, ending tomorrow.
        License(instance, Today.AddDays(1), 1)
        Dim id As Guid = svr.Connect("*", "PC1", False, New TestPlayer, "", New Hashtable)
        ' "pc1" is accepted although the limit is one player, so names that differ only in case
        ' count as the same player. PC2 is the second player and is refused.
        svr.Connect("*", "pc1", False, New TestPlayer, "", New Hashtable)
        Assert.Equal("The license allows no more players.", Assert.ThrowsAny(Of Exception)(Function() svr.Connect("*", "PC2", False, New TestPlayer, "", New Hashtable)).Message)
        ' the end date passes while the server runs
        License(instance, Now.AddSeconds(-1), 1)
        Assert.False(svr.IsLicensed(id))
        Assert.Equal("No valid license available or license expired.", Assert.ThrowsAny(Of Exception)(Function() svr.Connect("*", "PC1", False, New TestPlayer, "", New Hashtable)).Message)
        ' Even with an expired licence a scheduler still connects; only players are refused.
        svr.Connect("*", "S", False, New TestScheduler, "", New Hashtable)
    End Sub

    <Fact>
    Public Sub SettingsAreFoundWithoutRegardToCase()
        Dim svr As IServer = StartServer(NewSiteFolder)
        Dim scheduler As New TestScheduler
        Dim id As Guid = svr.Connect("*", "A", True, scheduler, "", New Hashtable)
        svr.SaveSetting(id, "Mail Alert SMTP server", "smtp.local")
        ' The setting saved as "...SMTP server" is found under "...SMTP Server", while an unknown
        ' name returns Nothing. The active scheduler receives one tServerSettingEvent for the
        ' save.
        Assert.Equal("smtp.local", svr.GetSetting(id, "Mail Alert SMTP Server"))
        Assert.Null(svr.GetSetting(id, "Archive Value"))
        WaitFor(Function() OfType(Of tServerSettingEvent)(scheduler.Received).Count = 1)
    End Sub
End Class

''' <summary>
''' Tests that data outlives a restart and that renames, deletes and batch saves carry over to the
''' records that refer to what changed.
''' </summary>
Public Class DataTests

    <Fact>
    Public Sub DataIsReadBackAfterARestart()
        Dim folder As String = NewSiteFolder()
        Dim svr As IServer = StartServer(folder)
        Dim id As Guid = svr.Connect("*", "A", False, New TestScheduler, "", New Hashtable)
        svr.AddPlayer(id, New Player With {.Name = "PC1", .BackColor = Drawing.Color.Red, .SynchronizeSchedule = PlayerSynchronizeSchedule.AtTime})
        Dim pl As New Playlist With {.Name = "Videos", .Type = PlaylistType.Video}
        svr.AddPlaylist(id, pl)
        ' The playlist is read back from the server, at Collection index 1, so that it carries the
        ' DBID the item save needs.
        pl = svr.Playlists(id)(1)
        Dim items As New Collection
        ' The items are saved in the order b then a, with sequences 2 and 1; they are read back as
        ' a then b, so the read follows Sequence.
        items.Add(New PlaylistItem With {.FileName = "b.avi", .Sequence = 2})
        items.Add(New PlaylistItem With {.FileName = "a.avi", .Sequence = 1})
        svr.SavePlaylistItems(id, pl, items)
        svr.AddAssignment(id, New Assignment With {.Player = "PC1", .Playlist = "Videos", .Priority = 102, .TimeFrom = New TimeSpan(8, 0, 0)})

        ' A new Server on the same folder has to read everything from disk; data.xml is checked at
        ' the end as the file it used.
        svr = StartServer(folder)
        id = svr.Connect("*", "A", False, New TestScheduler, "", New Hashtable)
        Dim p As Player = svr.Players(id)(1)
        Assert.Equal("PC1", p.Name)
        ' Colours are compared through ToArgb, because Color equality also compares the colour's
        ' name, and a named colour would not equal one read back as ARGB.
        Assert.Equal(Drawing.Color.Red.ToArgb, p.BackColor.ToArgb)
        Assert.Equal(PlayerSynchronizeSchedule.AtTime, p.SynchronizeSchedule)
        Dim read As Collection = svr.PlaylistItems(id, CDbl(pl.DBID), False)
        Assert.Equal("a.avi", read(1).FileName)
        Assert.Equal("b.avi", read(2).FileName)
        Dim a As Assignment = svr.Assignments(id, CDbl(p.DBID), False)(1)
        ' The assignment was added without a Type, yet reads back as Video, the type of its
        ' playlist Videos.
        Assert.Equal(AssignmentType.Video, a.Type)
        Assert.Equal(New TimeSpan(8, 0, 0), a.TimeFrom)
        Assert.True(File.Exists(Path.Combine(folder, "data.xml")))
    End Sub

    <Fact>
    Public Sub RenamesAndDeletesCarryToWhatNamesThem()
        Dim svr As IServer = StartServer(NewSiteFolder)
        Dim scheduler As New TestScheduler
        Dim id As Guid = svr.Connect("*", "A", True, scheduler, "", New Hashtable)
        svr.AddPlayer(id, New Player With {.Name = "PC1"})
        svr.AddGroup(id, New Group With {.Name = "Hall"})
        svr.AddPlaylist(id, New Playlist With {.Name = "Videos", .Type = PlaylistType.Video})
        Dim p As Player = svr.Players(id)(1), g As Group = svr.Groups(id)(1), pl As Playlist = svr.Playlists(id)(1)
        Dim members As New Collection
        members.Add("PC1", "PC1")
        svr.SaveGroupPlayers(id, g, members)
        svr.AddAssignment(id, New Assignment With {.Player = "PC1", .Playlist = "Videos", .Type = AssignmentType.Video})
        svr.AddAssignment(id, New Assignment With {.Group = "Hall", .Playlist = "Videos", .Type = AssignmentType.Video})
        Dim items As New Collection
        items.Add(New PlaylistItem With {.FileName = "a.avi", .Sequence = 1})
        svr.SavePlaylistItems(id, pl, items)

        p.Name = "PC2"
        svr.EditPlayer(id, p)
        ' After PC1 is renamed PC2, the group membership and the player's assignment name PC2, and
        ' the active scheduler is told of the changed assignment.
        Assert.Equal("PC2", svr.GroupPlayers(id, CDbl(g.DBID))(1).Player)
        Assert.Equal(1, svr.Assignments(id, CDbl(p.DBID), False).Count)
        WaitFor(Function() OfType(Of tAssignment)(scheduler.Received).Exists(Function(n) n.Action = EventAction.eaChange AndAlso n.Assignment.Player = "PC2"))

        svr.DeleteGroup(id, g)
        ' Deleting Hall removes the group's assignment, leaving 1. Deleting Videos then removes
        ' the player's assignment and the playlist's items.
        Assert.Equal(1, svr.Assignments(id).Count)
        svr.DeletePlaylist(id, pl)
        Assert.Equal(0, svr.Assignments(id).Count)
        Assert.Equal(0, svr.PlaylistItems(id, CDbl(pl.DBID), False).Count)
        WaitFor(Function() OfType(Of tGroupPlayer)(scheduler.Received).Exists(Function(n) n.Action = EventAction.eaDelete AndAlso n.GroupPlayer.Player = "PC2"))
    End Sub

    <Fact>
    Public Sub SaveAssignmentsAddsChangesAndDrops()
        Dim svr As IServer = StartServer(NewSiteFolder)
        Dim id As Guid = svr.Connect("*", "A", False, New TestScheduler, "", New Hashtable)
        svr.AddPlayer(id, New Player With {.Name = "PC1"})
        svr.AddPlayer(id, New Player With {.Name = "PC9"})
        Dim pid As Double = CDbl(svr.Players(id)(1).DBID)
        svr.AddAssignment(id, New Assignment With {.Player = "PC1", .Ticker = "keep", .Type = AssignmentType.Ticker, .Priority = 300})
        svr.AddAssignment(id, New Assignment With {.Player = "PC1", .Ticker = "drop", .Type = AssignmentType.Ticker, .Priority = 300})
        svr.AddAssignment(id, New Assignment With {.Player = "PC9", .Ticker = "other", .Type = AssignmentType.Ticker, .Priority = 300})
        Dim list As New Collection
        For Each a As Assignment In svr.Assignments(id, pid, False)
            ' Only "keep" goes into the list, with its priority raised to 301. "drop" is left out,
            ' and PC9's "other" belongs to another player.
            If a.Ticker = "keep" Then a.Priority = 301 : list.Add(a)
        Next
        ' DBID "-1" marks an assignment the server has not stored yet; it must get a positive DBID
        ' on save.
        list.Add(New Assignment With {.DBID = "-1", .Player = "PC1", .Ticker = "new", .Type = AssignmentType.Ticker, .Priority = 300})

        ' The list is saved for PC1 (pid). The result shows that entries missing from the list are
        ' deleted, listed ones are changed or added, and other players' assignments are untouched.
        svr.SaveAssignments(id, 0, pid, list)

        Dim names As New List(Of String)
        For Each a As Assignment In svr.Assignments(id)
            names.Add(a.Ticker & a.Priority)
            If a.Ticker = "new" Then Assert.True(CDbl(a.DBID) > 0)
        Next
        names.Sort()
        Assert.Equal({"keep301", "new300", "other300"}, names.ToArray)
        ' This session is passive, so the delete and change notices are polled.
        Dim notices As List(Of tAssignment) = OfType(Of tAssignment)(svr.GetNotifications(id))
        Assert.Contains(notices, Function(n) n.Action = EventAction.eaDelete AndAlso n.Assignment.Ticker = "drop")
        Assert.Contains(notices, Function(n) n.Action = EventAction.eaChange AndAlso n.Assignment.Ticker = "keep")
    End Sub

    <Fact>
    Public Sub UsageIsLoggedAndFiltered()
        Dim svr As IServer = StartServer(NewSiteFolder)
        Dim id As Guid = svr.Connect("*", "PC1", False, New TestPlayer, "", New Hashtable)
        Dim t As Date = DateTime.UtcNow
        svr.UsageLog(id, "PC1", "Videos", AssignmentType.Video, "a.avi", t.AddMinutes(-15), t)
        svr.UsageLog(id, "PC1", "Music", AssignmentType.Audio, "a.mp3", t.AddMinutes(-15), t)
        svr.UsageLog(id, "PC2", "Videos", AssignmentType.Video, "a.avi", t.AddMinutes(-15), t)

        ' Of the three logged rows, only one passes this filter.
        Dim dt As DataTable = svr.GetUsage(id, {"PC1", Nothing}, {1, 0, 0, 0, 0}, Today.AddDays(-1), Today)

        Assert.Equal({"Player", "Playlist", "Type", "Item", "Start", "Stop"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray)
        Assert.Equal(1, dt.Rows.Count)
        ' Column 3 is Item, in the column order asserted above.
        Assert.Equal("a.avi", dt.Rows(0)(3))
    End Sub
End Class

''' <summary>
''' Tests of the traffic between players and schedulers: commands, file chunks and folder info,
''' player reports, ticker texts and mail.
''' </summary>
Public Class PlayerTests

    <Fact>
    Public Sub CommandReachesOnlyThePlayerOfThatName()
        Dim svr As IServer = StartServer(NewSiteFolder)
        Dim a As New TestPlayer, b As New TestPlayer
        Dim id As Guid = svr.Connect("*", "S", False, New TestScheduler, "", New Hashtable)
        svr.Connect("*", "PC-A", True, a, "", New Hashtable)
        svr.Connect("*", "PC-B", True, b, "", New Hashtable)

        ' "pc-a" reaches PC-A, so the player name in commands is matched without regard to case.
        svr.RebootPlayer(id, "pc-a")
        svr.PutFile(id, "PC-A", "bin\x.dll", {1, 2})

        ' The test waits for the later PutFile; by then the earlier reboot notice is expected too.
        ' PC-B receives neither, and an unknown player name throws.
        WaitFor(Function() OfType(Of tPutFile)(a.Received).Count = 1)
        Assert.Equal(1, OfType(Of tRebootPlayer)(a.Received).Count)
        Assert.Equal(0, OfType(Of tRebootPlayer)(b.Received).Count + OfType(Of tPutFile)(b.Received).Count)
        Assert.ThrowsAny(Of Exception)(Sub() svr.ShutdownPlayer(id, "PC-C"))
    End Sub

    <Fact>
    Public Sub GetFileServesFullChunksThenTheLastThenNothing()
        Dim folder As String = NewSiteFolder()
        Dim svr As IServer = StartServer(folder)
        Dim id As Guid = svr.Connect("*", "PC1", False, New TestPlayer, "", New Hashtable)
        ' The array holds 32768 + 100 = 32868 bytes, because VB gives the upper bound. Byte 32768
        ' is set to 7 to mark the start of the second chunk.
        Dim data(32768 + 99) As Byte
        data(32768) = 7
        Dim sFile As String = Path.Combine(folder, "sub", "a.bin")
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        File.WriteAllBytes(sFile, data)

        ' Offset 0 gives a full chunk of 32768 bytes, offset 32768 gives the 100 bytes left
        ' starting with the 7, and offset 65536 lies past the end and gives an empty array.
        Assert.Equal(32768, svr.GetFile(id, sFile, 0, 32768).Length)
        Dim last As Byte() = svr.GetFile(id, sFile, 32768, 32768)
        Assert.Equal(100, last.Length)
        Assert.Equal(7, last(0))
        Assert.Empty(svr.GetFile(id, sFile, 65536, 32768))

        ' With True the listing reaches a.bin in "sub"; with False it lists only the folder's own
        ' entries, "sub" among them. A missing folder reports Exists False instead of throwing.
        Assert.Contains(svr.FolderInfo(id, folder, True).GetFiles, Function(f) f.Name = "a.bin")
        Assert.DoesNotContain(svr.FolderInfo(id, folder, False).GetFiles, Function(f) f.Name = "a.bin")
        Assert.Equal("sub", svr.FolderInfo(id, folder, False).GetDirectories.Single.Name)
        Assert.False(svr.FolderInfo(id, Path.Combine(folder, "none"), False).Exists)
        Assert.Equal(File.GetLastWriteTimeUtc(sFile), svr.FileInfo(id, sFile).LastWriteTimeUTC)
    End Sub

    <Fact>
    Public Sub PlayerReportsReachTheSchedulers()
        Dim svr As IServer = StartServer(NewSiteFolder)
        Dim scheduler As New TestScheduler, player As New TestPlayer
        Dim id As Guid = svr.Connect("*", "S", True, scheduler, "", New Hashtable)
        svr.AddPlayer(id, New Player With {.Name = "PC1"})
        Dim idPlayer As Guid = svr.Connect("*", "PC1", True, player, "", New Hashtable)

        svr.IsAlive(idPlayer)
        svr.LogPlayerMessage(idPlayer, EventLogEntryType.Error, "disk full")
        svr.PlayerThumbnail(idPlayer, {1})
        ' Every report is made on the player's session, so all of them must be forwarded to the
        ' scheduler.
        svr.UpdatePlaylistInfo(idPlayer, svr.Players(idPlayer)(1), "Videos", "a.avi", "1", 0, "Music", Now)

        WaitFor(Function() OfType(Of tPlayerPlaylistInfo)(scheduler.Received).Count = 1)
        ' The scheduler gets the player's IsAlive as ID 1.0, and the log and thumbnail with PC1's
        ' name. The player gets no copy of its own log message, and each side has received exactly
        ' one tSetSystemTime.
        Assert.Equal(1.0, OfType(Of tIsAlive)(scheduler.Received)(0).ID)
        Assert.Equal("PC1", OfType(Of tLogPlayerMessage)(scheduler.Received)(0).Player)
        Assert.Equal("PC1", OfType(Of tPlayerThumbnail)(scheduler.Received)(0).Player.Name)
        Assert.Equal(0, OfType(Of tLogPlayerMessage)(player.Received).Count)
        Assert.Equal(1, OfType(Of tSetSystemTime)(player.Received).Count)
        Assert.Equal(1, OfType(Of tSetSystemTime)(scheduler.Received).Count)
    End Sub

    <Fact>
    Public Sub TickerTextsAreWorkedOutAgainAfterTheirRefreshRateAndSentToPlayers()
        Dim svr As IServer = StartServer(NewSiteFolder)
        Dim scheduler As New TestScheduler, player As New TestPlayer
        Dim id As Guid = svr.Connect("*", "S", True, scheduler, "", New Hashtable)
        svr.Connect("*", "PC1", True, player, "", New Hashtable)
        ' Clock has a refresh rate of 2 and Still has none, so only Clock is expected to be worked
        ' out again.
        svr.AddTicker(id, New Ticker With {.Name = "Clock", .Text = "Time ={VAR NOW HH:mm:ss}=", .RefreshRate = 2})
        svr.AddTicker(id, New Ticker With {.Name = "Still", .Text = "Time ={VAR NOW HH:mm:ss}="})
        WaitFor(Function() OfType(Of tTickerTextChanged)(player.Received).Count >= 2, 10)
        Dim texts As List(Of tTickerTextChanged) = OfType(Of tTickerTextChanged)(player.Received)
        ' All texts carry ID 1.0, the first ticker, Clock. Two texts must differ because the time
        ' moved on, and the whole ={...}= token is replaced by the time.
        Assert.All(texts, Sub(t) Assert.Equal(1.0, t.ID))
        Assert.NotEqual(texts(0).Text, texts(1).Text)
        Assert.Matches("^Time \d\d:\d\d:\d\d$", texts(1).Text)
        ' Ticker texts go to players only; the scheduler receives none.
        Assert.Empty(OfType(Of tTickerTextChanged)(scheduler.Received))
    End Sub

    <Fact>
    Public Sub SendMailReportsAFailureWithoutASession()
        Dim svr As IServer = StartServer(NewSiteFolder)
        ' Port 0 lets the system choose a free port; stopping the listener leaves nothing
        ' listening on it.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim closedPort As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        ' The send to the closed port fails. With the last argument True the failure is thrown;
        ' the same call with only that argument False returns without throwing. Both run with
        ' Guid.Empty, not a connected session.
        Assert.ThrowsAny(Of Exception)(Sub() svr.SendMail(Guid.Empty, "a@b.c", "d@e.f", "", "127.0.0.1", "s", "b", closedPort, False, "", "", False, True))
        svr.SendMail(Guid.Empty, "a@b.c", "d@e.f", "", "127.0.0.1", "s", "b", closedPort, False, "", "", False, False)
    End Sub
End Class
