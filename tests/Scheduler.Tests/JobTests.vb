Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Linq
Imports System.IO
Imports ValneRio.mileLio
Imports ValneRio.MileLio.IServer

''' <summary>The scheduler's jobs, each through its own forms and classes against a real Server.</summary>
<Collection("frmMain")>
Public Class JobTests

    ''' <summary>
    ''' Seeds one player, one group, a video and an audio playlist and one ticker through the second
    ''' session. The tests below find PC1 and Clips under DBID "1", Songs under "2" and News as the
    ''' first ticker, in the order these are added.
    ''' </summary>
    Private Shared Sub Seed(ByVal s As IServer, ByVal id As Guid)
        s.AddPlayer(id, New Player With {.Name = "PC1", .Description = "hall"})
        s.AddGroup(id, New Group With {.Name = "G1"})
        s.AddPlaylist(id, New Playlist With {.Name = "Clips", .Type = PlaylistType.Video})
        s.AddPlaylist(id, New Playlist With {.Name = "Songs", .Type = PlaylistType.Audio})
        s.AddTicker(id, New Ticker With {.Name = "News", .Text = "hello"})
    End Sub

    ''' <summary>
    ''' Finds a root node of the players tree whose tag is a Player with the given DBID. Groups
    ''' share this tree, so the type test comes before the late-bound DBID. Nothing comes back when
    ''' no such player is shown, so Pump conditions can wait for a node to appear or go.
    ''' </summary>
    Private Shared Function PlayerNode(ByVal f As frmMain, ByVal dbid As String) As TreeNode
        Return f.tvPlayers.Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) TypeOf n.Tag Is Player AndAlso n.Tag.DBID = dbid)
    End Function

    ''' <summary>
    ''' Checks the first load from the seeded server, and that the form follows the notices another
    ''' session causes: a player's add, edit and delete, a new ticker and playlist, a player's
    ''' connection, log, thumbnail and playlist state, and a log line of the server itself.
    ''' </summary>
    <Fact>
    Public Sub LoadsServerDataAndFollowsItsNotices()
        Using h As New Harness(AddressOf Seed)
            Dim f As frmMain = h.Form
            ' The root holds PC1 and G1, so two nodes. Pump handles UI messages until both counts
            ' hold, and fails after its default ten seconds.
            Harness.Pump(Function() f.tvPlayers.Nodes.Count = 2 AndAlso f.tvTickers.Nodes.Count = 1)
            ' A player's node reads its name with the description in parentheses, here "PC1
            ' (hall)".
            Assert.Equal("PC1 (hall)", PlayerNode(f, "1").Text)
            Assert.Equal("G1", f.tvPlayers.Nodes.Cast(Of TreeNode).First(Function(n) TypeOf n.Tag Is Group).Text)
            Assert.Single(f.FlowLayoutPanel1.Controls.OfType(Of PlayerThumbnail))
            ' Playlists sit under category nodes keyed by DBID: the video playlist Clips under the
            ' second category, the audio playlist Songs under the first.
            Assert.Equal("Clips", f.tvPlaylists.Nodes(1).Nodes("1").Text)
            Assert.Equal("Songs", f.tvPlaylists.Nodes(0).Nodes("2").Text)

            ' another scheduler's changes arrive as notices
            h.Other.AddPlayer(h.OtherId, New Player With {.Name = "PC2"})
            ' The add comes from the other session, so the form learns of it only through the
            ' server's notice. The new player gets DBID "2".
            Harness.Pump(Function() PlayerNode(f, "2") IsNot Nothing)
            ' Each player also gets a thumbnail in the flow panel, so there are two now.
            Assert.Equal(2, f.FlowLayoutPanel1.Controls.Count)
            ' Fetched from the server so that the edit sends the whole record with its DBID.
            Dim p As Player = h.Other.Players(h.OtherId)("2")
            p.Description = "bar"
            h.Other.EditPlayer(h.OtherId, p)
            Harness.Pump(Function() PlayerNode(f, "2").Text = "PC2 (bar)")
            h.Other.DeletePlayer(h.OtherId, p)
            ' Waits until PC2's node has left the tree after the delete notice.
            Harness.Pump(Function() Not PlayerNode(f, "2") IsNot Nothing)
            h.Other.AddTicker(h.OtherId, New Ticker With {.Name = "Weather"})
            Harness.Pump(Function() f.tvTickers.Nodes.Count = 2)
            h.Other.AddPlaylist(h.OtherId, New Playlist With {.Name = "More", .Type = PlaylistType.Audio})
            ' Audio playlists go under the first category, which now holds Songs and More.
            Harness.Pump(Function() f.tvPlaylists.Nodes(0).Nodes.Count = 2)

            ' the player PC1 connects, logs, sends its screen and its playlist state
            Dim player As New FakePlayer
            ' The test's own player session: it connects under the seeded name with a FakePlayer
            ' as its callback, and it is accepted under the licence the harness gave the server.
            Dim pid As Guid = h.Other.Connect("*", "PC1", False, player, "", New Hashtable)
            ' Waits until the form marks PC1 alive.
            Harness.Pump(Function() f.PlayerIsAlive("PC1"))
            ' Opens PC1's log pane. The error must still reach the errors pane as a line ending in
            ' "PC1: disk full".
            f.OpenPlayerLogging("PC1")
            h.Other.LogPlayerMessage(pid, EventLogEntryType.Error, "disk full")
            Harness.Pump(Function() h.Lines(f.OutputWindowErrors).Any(Function(l) l.EndsWith("PC1: disk full")))
            Dim thumb As New IO.MemoryStream
            Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' The thumbnail travels as a bitmap serialized with BinaryFormatter, here a blank 8 by
            ' 6 image.
            bf.Serialize(thumb, New Drawing.Bitmap(8, 6))
            h.Other.PlayerThumbnail(pid, thumb.ToArray)
            ' The form keys thumbnails by the player's DBID, "1" for PC1.
            Harness.Pump(Function() f._playerThumbnails.Contains("1"))
            ' The player reports its playlist state along with its record, read through the other
            ' session. The form's copy of player "1" takes its CurrentPlaylist from this report.
            h.Other.UpdatePlaylistInfo(pid, h.Other.Players(h.OtherId)("1"), "Clips", "a.avi", "1", 0, "Songs", Now)
            Harness.Pump(Function() CType(f._players("1"), Player).CurrentPlaylist = "Clips")
            h.Other.Disconnect(pid)
            ' A disconnect removes the player's alive timestamp, so the form no longer counts it
            ' as alive.
            Harness.Pump(Function() Not f._playerAliveTimestamps.Contains("1"))
            ' a line of the server's log (a mail that failed) in the server and errors panes
            h.Other.SendMail(h.OtherId, "a@b.c", "d@e.f", "", "127.0.0.1", "s", "b", 1, False, "", "", False, False)
            ' The mail here is expected to fail. The server logs the failure, and the form shows
            ' it with a "Server:" prefix in the errors pane as well as in the server application
            ' pane, which is checked next.
            Harness.Pump(Function() h.Lines(f.OutputWindowErrors).Any(Function(l) l.Contains("Server: Mail to d@e.f failed")))
            Assert.Contains(h.Lines(f.OutputServerApplication), Function(l) l.Contains("Mail to d@e.f failed"))
        End Using
    End Sub

    ''' <summary>
    ''' Finds a node by its tag's Name, read late-bound so that players, groups, playlists and
    ''' tickers all match. Nodes without a tag are skipped, so the lookup does not fail on them.
    ''' </summary>
    Private Shared Function Named(ByVal nodes As TreeNodeCollection, ByVal name As String) As TreeNode
        Return nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Tag IsNot Nothing AndAlso n.Tag.Name = name)
    End Function

    ''' <summary>
    ''' Fills a name dialog and sets its DialogResult. On a modal form this closes the dialog and
    ''' hands that result back to ShowDialog.
    ''' </summary>
    Private Shared Sub Answer(ByVal d As NewNameDialog, ByVal name As String)
        d.txtName.Text = name
        d.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Creates a player, a group, an audio playlist and a ticker through their name dialogs, each
    ''' opening its tab. It then deletes them through menus and the Del key, answering the
    ''' confirmation each time.
    ''' </summary>
    <Fact>
    Public Sub NewAndDeleteThroughDialogsMenusAndDelKey()
        Using h As New Harness
            Dim f As frmMain = h.Form
            ' The click handler is called with no sender or arguments. WithDialog answers the
            ' AddPlayer dialog from inside its modal loop.
            Harness.WithDialog(Of AddPlayer)(Sub() h.Run("ButtonCommandNewPlayer_Click", Nothing, Nothing), Sub(d) Answer(d, "PC9"))
            ' The node arrives by notice and the new tab opens, so the test waits for both.
            Harness.Pump(Function() Named(f.tvPlayers.Nodes, "PC9") IsNot Nothing AndAlso f.TabControlMain.TabPages.OfType(Of PlayerTab).Any)
            ' A new player starts with its volume at 100.
            Assert.Equal(100.0, CType(Named(f.tvPlayers.Nodes, "PC9").Tag, Player).SoundVolume)
            Harness.WithDialog(Of AddGroup)(Sub() h.Run("ButtonCommandNewGroup_Click", Nothing, Nothing), Sub(d) Answer(d, "Hall"))
            Harness.Pump(Function() Named(f.tvPlayers.Nodes, "Hall") IsNot Nothing AndAlso f.TabControlMain.TabPages.OfType(Of GroupTab).Any)
            Harness.WithDialog(Of AddPlaylist)(Sub() h.Run("ButtonCommandNewPlaylist_Click", Nothing, Nothing),
                Sub(d)
                    ' Audio is chosen, so the playlist lands under the first category.
                    d.RadioButtonAudioPlaylist.Checked = True
                    Answer(d, "Songs")
                End Sub)
            Harness.Pump(Function() Named(f.tvPlaylists.Nodes(0).Nodes, "Songs") IsNot Nothing AndAlso f.TabControlMain.TabPages.OfType(Of PlaylistTab).Any)
            Harness.WithDialog(Of AddTicker)(Sub() h.Run("ButtonCommandNewTicker_Click", Nothing, Nothing), Sub(d) Answer(d, "News"))
            Harness.Pump(Function() Named(f.tvTickers.Nodes, "News") IsNot Nothing)
            ' The server stores a placeholder text for a new ticker.
            Assert.Equal("Enter your text here", h.Other.Tickers(h.OtherId)(1).Text)

            ' delete: the player from its menu, the group with the Del key, asked first
            f.tvPlayers.SelectedNode = Named(f.tvPlayers.Nodes, "PC9")
            ' The menu asks first. MessageOf reads the box's text and answers Yes, so the delete
            ' goes ahead and the player's tab closes.
            Assert.Equal("Are you sure to delete player PC9?", Harness.MessageOf(Sub() h.Run("ToolStripPlayersDelete_Click", Nothing, EventArgs.Empty), DialogResult.Yes))
            Harness.Pump(Function() Named(f.tvPlayers.Nodes, "PC9") Is Nothing AndAlso Not f.TabControlMain.TabPages.OfType(Of PlayerTab).Any)
            f.tvPlayers.SelectedNode = Named(f.tvPlayers.Nodes, "Hall")
            ' Answering No keeps the group: after a short pump the server still holds one group.
            Harness.MessageOf(Sub() h.Run("tvPlayers_KeyDown", f.tvPlayers, New KeyEventArgs(Keys.Delete)), DialogResult.No)
            Harness.Pump()
            Assert.Equal(1, h.Other.Groups(h.OtherId).Count)
            Harness.MessageOf(Sub() h.Run("tvPlayers_KeyDown", f.tvPlayers, New KeyEventArgs(Keys.Delete)), DialogResult.Yes)
            ' PC9 is already gone, so the tree is empty once the group's delete notice is handled.
            Harness.Pump(Function() f.tvPlayers.Nodes.Count = 0)
            f.tvPlaylists.SelectedNode = Named(f.tvPlaylists.Nodes(0).Nodes, "Songs")
            ' There is no wait here; the pump after the ticker's delete covers both trees.
            Harness.MessageOf(Sub() h.Run("tvPlaylists_KeyDown", f.tvPlaylists, New KeyEventArgs(Keys.Delete)), DialogResult.Yes)
            f.tvTickers.SelectedNode = Named(f.tvTickers.Nodes, "News")
            Harness.MessageOf(Sub() h.Run("ToolStripTickersDelete_Click", Nothing, EventArgs.Empty), DialogResult.Yes)
            Harness.Pump(Function() f.tvTickers.Nodes.Count = 0 AndAlso f.tvPlaylists.Nodes(0).Nodes.Count = 0)
            ' No playlist is left on the server.
            Assert.Equal(0, h.Other.Playlists(h.OtherId).Count)
        End Using
    End Sub

    ''' <summary>
    ''' Edits PC1 through the property grid. The first change opens the modified-player warning and
    ''' stars the tab; a save then sends the description and a new assignment and clears the star.
    ''' </summary>
    <Fact>
    Public Sub PlayerTabWarnsWhenModifiedAndSavesPlayerAndAssignments()
        Using h As New Harness(AddressOf Seed)
            Dim f As frmMain = h.Form
            ' Opening the player's info adds a PlayerTab and selects it.
            f.OpenPlayerInfo("PC1")
            Dim tab As PlayerTab = f.TabControlMain.TabPages.OfType(Of PlayerTab).Single
            Assert.Same(f.TabControlMain.SelectedTab, tab)
            ' ShowProperties puts the tab's PlayerProperties into the form's property grid, which
            ' is read back next.
            tab.ShowProperties()
            ' The change below goes through the property's descriptor, the way the grid makes it,
            ' and the warning is closed without an answer.
            Dim props As PlayerProperties = f.PropertyGrid1.SelectedObject
            ' a change through the grid marks the tab and warns once
            Dim warning = Harness.WithDialog(Of frmWarningPlayerModified)(
                Sub() TypeDescriptor.GetProperties(props)("Description").SetValue(props, "lobby"),
                Sub(d) d.Close())
            ' The warning opened, the tab title gained " *", and the Save command became enabled.
            Assert.NotNull(warning)
            Assert.Equal("Player PC1 *", tab.Text)
            Assert.True(f.QATBSave.Enabled)
            ' The assignments are set directly with AssignmentsChanged raised, so the save writes
            ' them together with the player.
            props.AssignmentsChanged = True
            props.Assignments = New Collection From {New Assignment With {.DBID = "-1", .Player = "PC1", .Playlist = "Clips", .Type = 1, .Priority = 102, .DateFrom = Today, .DateTo = Today}}
            ' The save runs synchronously, so the title and the server's data are checked right
            ' after it without pumping.
            h.Run("DropDownCommandSave_Click", Nothing, Nothing)
            Assert.Equal("Player PC1", tab.Text)
            Assert.Equal("lobby", CType(h.Other.Players(h.OtherId)("1"), Player).Description)
            ' The server's assignment list for the player holds the new Clips assignment.
            Assert.Equal("Clips", CType(h.Other.Assignments(h.OtherId, 1, False)(1), Assignment).Playlist)
            ' The tree node changes only when the notice arrives, so the test waits for it.
            Harness.Pump(Function() PlayerNodeText(f) = "PC1 (lobby)")
        End Using
    End Sub

    ''' <summary>
    ''' Null-conditional, so a missing node gives Nothing and the wait's condition stays false
    ''' instead of throwing.
    ''' </summary>
    Private Shared Function PlayerNodeText(ByVal f As frmMain) As String
        Return PlayerNode(f, "1")?.Text
    End Function

    ''' <summary>
    ''' Opens G1's tab, ticks its player and adds a video assignment through the timeline editor. It
    ''' then saves the tab and checks the member and the assignment on the server.
    ''' </summary>
    <Fact>
    Public Sub GroupTabSavesMembersAndAssignments()
        Using h As New Harness(AddressOf Seed)
            Dim f As frmMain = h.Form
            f.tvPlayers.SelectedNode = Named(f.tvPlayers.Nodes, "G1")
            ' The Open menu acts on the selected node, here G1.
            h.Run("ToolStripPlayersOpen_Click", Nothing, EventArgs.Empty)
            Dim tab As GroupTab = f.TabControlMain.TabPages.OfType(Of GroupTab).Single
            Dim details As GroupDetails = tab.Controls.OfType(Of GroupDetails).Single
            ' Ticking the list's first player, PC1, marks the group tab modified at once.
            details.CheckedListBoxPlayers.SetItemChecked(0, True)
            Assert.Equal("Group G1 *", tab.Text)
            ' the group's assignments through the details' menu and the timeline editor
            Harness.WithDialog(Of AssignmentEditor)(Sub() Harness.Call(details, "ToolStripMenuItemAssignments_Click", Nothing, EventArgs.Empty),
                Sub(ed)
                    ' The PlaylistAssignment dialog opens inside the editor's own modal loop, so a
                    ' nested WithDialog answers it. OK takes the dialog's defaults, which the
                    ' checks below expect to name Clips.
                    Harness.WithDialog(Of PlaylistAssignment)(Sub() Harness.Call(ed, "OpenNewVideoPlaylistAssignment"), Sub(d) d.btnOK.PerformClick())
                    ed.DialogResult = DialogResult.OK
                End Sub)
            ' The editor's OK only records the assignments in the tab's properties; nothing
            ' reaches the server until the save.
            Assert.True(tab._properties.AssignmentsChanged)
            ' The group tab is the selected tab, so this call saves it.
            f.ControlMainSaveSelectedTab()
            Assert.Equal("Group G1", tab.Text)
            ' The group's members, read by its DBID 1, list PC1.
            Assert.Equal("PC1", CType(h.Other.GroupPlayers(h.OtherId, 1)(1), GroupPlayer).Player)
            Dim a As Assignment = h.Other.Assignments(h.OtherId)(1)
            Assert.Equal("G1", a.Group)
            Assert.Equal("Clips", a.Playlist)
        End Using
    End Sub

    ''' <summary>
    ''' Assignments edited in one player's or group's tab are that tab's: another tab saved first
    ''' neither writes them nor forgets them, and the tab's own save writes them.
    ''' </summary>
    <Fact>
    Public Sub AssignmentsEditedInATabAreSavedByThatTab()
        ' Adds a second player and a second group, so two tabs of each kind can be open at once.
        Using h As New Harness(Sub(s, id)
                                   Seed(s, id)
                                   s.AddPlayer(id, New Player With {.Name = "PC2"})
                                   s.AddGroup(id, New Group With {.Name = "G2"})
                               End Sub)
            Dim f As frmMain = h.Form
            ' The warning is turned off, so the edits in these tabs open no dialog that would need
            ' an answer.
            _ShowWarningPlayerModified = False
            ' Adds one default video assignment through a details control's menu and the timeline
            ' editor. The same routine serves player details and group details.
            Dim addVideo = Sub(details As Control)
                               Harness.WithDialog(Of AssignmentEditor)(Sub() Harness.Call(details, "ToolStripMenuItemAssignments_Click", Nothing, EventArgs.Empty),
                                   Sub(ed)
                                       Harness.WithDialog(Of PlaylistAssignment)(Sub() Harness.Call(ed, "OpenNewVideoPlaylistAssignment"), Sub(d) d.btnOK.PerformClick())
                                       ed.DialogResult = DialogResult.OK
                                   End Sub)
                           End Sub
            f.OpenPlayerInfo("PC1")
            f.OpenPlayerInfo("PC2")
            For Each name As String In {"G1", "G2"}
                f.tvPlayers.SelectedNode = Named(f.tvPlayers.Nodes, name)
                h.Run("ToolStripPlayersOpen_Click", Nothing, EventArgs.Empty)
            Next
            ' Tabs are listed in the order they were opened, so index 0 holds PC1 and G1.
            Dim players As List(Of PlayerTab) = f.TabControlMain.TabPages.OfType(Of PlayerTab).ToList
            Dim groups As List(Of GroupTab) = f.TabControlMain.TabPages.OfType(Of GroupTab).ToList
            addVideo(players(0).Controls.OfType(Of PlayerDetails).Single)
            addVideo(groups(0).Controls.OfType(Of GroupDetails).Single)
            ' Saving the other two tabs first must write none of the assignments held by the first
            ' ones.
            players(1).Save()
            groups(1).Save()
            ' Nothing has been written yet.
            Assert.Equal(0, h.Other.Assignments(h.OtherId).Count)
            players(0).Save()
            groups(0).Save()
            Dim saved = h.Other.Assignments(h.OtherId).Cast(Of Assignment).ToList
            ' Each saved assignment names either a player or a group. & "" turns a missing name
            ' into "", so sorted descending the list reads {"PC1", ""}, and the group check reads
            ' {"G1", ""}.
            Assert.Equal({players(0).Player.Name, ""}, saved.Select(Function(a) a.Player & "").OrderByDescending(Function(n) n))
            Assert.Equal({groups(0).Group.Name, ""}, saved.Select(Function(a) a.Group & "").OrderByDescending(Function(n) n))
        End Using
    End Sub

    ''' <summary>
    ''' Adds a television channel range of 1 to 3 to the seed, for the tests that add television
    ''' assignments.
    ''' </summary>
    Private Shared Sub SeedWithTelevision(ByVal s As IServer, ByVal id As Guid)
        Seed(s, id)
        s.SaveSetting(id, "Minimum television channel", "1")
        s.SaveSetting(id, "Maximum television channel", "3")
    End Sub

    ''' <summary>
    ''' Each quick-add command of the ribbon opens its assignment dialog, and OK with the defaults
    ''' saves one assignment per dialog.
    ''' </summary>
    <Fact>
    Public Sub QuickAddDialogsOfTheRibbonAddAssignments()
        Using h As New Harness(AddressOf SeedWithTelevision)
            Harness.WithDialog(Of PlaylistAssignment)(Sub() h.Run("ButtonCommandNewAssignment_Click", Nothing, Nothing), Sub(d) d.btnOK.PerformClick())
            Harness.WithDialog(Of TickerAssignment)(Sub() h.Run("ButtonCommandNewTickerAssignment_Click", Nothing, Nothing), Sub(d) d.btnOK.PerformClick())
            Harness.WithDialog(Of VideoSignalAssignment)(Sub() h.Run("ButtonCommandNewTelevisionAssignment_Click", Nothing, Nothing), Sub(d) d.btnOK.PerformClick())
            ' Sorted by type, each assignment is written as player:type:playlist:ticker. The
            ' playlist one carries Clips, the ticker one News, and the television one neither.
            Dim added = h.Other.Assignments(h.OtherId).Cast(Of Assignment).OrderBy(Function(a) a.Type).ToList
            Assert.Equal({"PC1:1:Clips:", "PC1:3::", "PC1:4::News"}, added.Select(Function(a) a.Player & ":" & a.Type & ":" & a.Playlist & ":" & a.Ticker))
        End Using
    End Sub

    ''' <summary>
    ''' Adds one assignment of each of five kinds in the editor, changes its zoom, filters audio,
    ''' saves, then opens and deletes the ticker. It checks what the server holds at the Save button
    ''' and after the closing OK.
    ''' </summary>
    <Fact>
    Public Sub AssignmentEditorAddsEachKindAndSavesOnTheServersScale()
        Using h As New Harness(AddressOf SeedWithTelevision)
            Dim f As frmMain = h.Form
            ' The editor opens for the selected player node, PC1.
            f.tvPlayers.SelectedNode = PlayerNode(f, "1")
            Dim shown As Integer
            Dim atSave As List(Of Double) = Nothing
            Dim zoom As Object() = Nothing
            Harness.WithDialog(Of AssignmentEditor)(Sub() h.Run("ToolStripMenuItemAssignments_Click", Nothing, EventArgs.Empty),
                Sub(ed)
                    Harness.WithDialog(Of PlaylistAssignment)(Sub() Harness.Call(ed, "OpenNewVideoPlaylistAssignment"), Sub(d) d.btnOK.PerformClick())
                    Harness.WithDialog(Of PlaylistAssignment)(Sub() Harness.Call(ed, "OpenNewAudioPlaylistAssignment"), Sub(d) d.btnOK.PerformClick())
                    Harness.WithDialog(Of TickerAssignment)(Sub() Harness.Call(ed, "OpenNewTickerAssignment"), Sub(d) d.btnOK.PerformClick())
                    Harness.WithDialog(Of VideoSignalAssignment)(Sub() Harness.Call(ed, "OpenNewTelevisionAssignment"), Sub(d) d.btnOK.PerformClick())
                    ' Unlike the other dialogs, this one is given a channel address before OK.
                    Harness.WithDialog(Of MMSAssignment)(Sub() Harness.Call(ed, "OpenNewMMSAssignment"),
                        Sub(d)
                            d.TextBoxMMSChannel.Text = "mms://127.0.0.1/live"
                            d.btnOK.PerformClick()
                        End Sub)
                    ' Five kinds were added, so there are five timeline items.
                    shown = ed.TimeLine.Items.Count
                    ' zoom from the menus: hours under days, 200 wide, kept for the next editor
                    ed.ToolStripSplitButtonIntervalHour.PerformClick()
                    ed.ToolStripSplitButtonIntervalSize200.PerformClick()
                    ' Captures both tiers, the interval size, and the shared AssignmentInterval
                    ' and AssignmentIntervalSize that the next editor starts from.
                    zoom = {ed.TimeLine.MiddleTier.Interval, ed.TimeLine.BottomTier.Interval, ed.TimeLine.IntervalSize, AssignmentInterval, AssignmentIntervalSize}
                    ' Sets the shared zoom to Day and 100, so the values just captured do not
                    ' carry over into later editors.
                    AssignmentInterval = Janus.Windows.TimeLine.TimeLineInterval.Day : AssignmentIntervalSize = 100
                    ' the audio filter hides the audio item
                    ed.ToolStripButtonAudioIncluded.Checked = False
                    Harness.Call(ed, "ToolStripButtonAudioIncluded_Click", Nothing, EventArgs.Empty)
                    Harness.Call(ed, "SaveToolStripButton_Click", Nothing, EventArgs.Empty)
                    ' The priorities the server holds at the Save button for each assignment of
                    ' type 2 or more, in the server's order. The expected values are 102, 300, 200
                    ' and 102.
                    atSave = h.Other.Assignments(h.OtherId, 1, False).Cast(Of Assignment).Where(Function(a) a.Type >= 2).Select(Function(a) a.Priority).ToList
                    ' the ticker's bar: selected, opened and deleted
                    Dim selectTicker = Sub() ed.TimeLine.SelectedItems.Add(ed.TimeLine.Items.Cast(Of Janus.Windows.TimeLine.TimeLineItem).First(Function(i) i.DataRow("Display") = "News"))
                    selectTicker()
                    Harness.WithDialog(Of TickerAssignment)(Sub() Harness.Call(ed, "OpenToolStripButton_Click", Nothing, EventArgs.Empty), Sub(d) d.btnOK.PerformClick())
                    ' Selected again, so the delete acts on the ticker whatever selection the open
                    ' left behind.
                    selectTicker()
                    ' The delete asks first, and Yes removes the bar.
                    Harness.MessageOf(Sub() Harness.Call(ed, "DeleteToolStripButton_Click", Nothing, EventArgs.Empty), DialogResult.Yes)
                    ed.DialogResult = DialogResult.OK
                End Sub)
            ' All five items were shown before the filter was applied.
            Assert.Equal(5, shown)
            Assert.Equal(New Object() {Janus.Windows.TimeLine.TimeLineInterval.Day, Janus.Windows.TimeLine.TimeLineInterval.Hour, 200, Janus.Windows.TimeLine.TimeLineInterval.Hour, 200}, zoom)
            ' Keyed by type, so ToDictionary would throw if two saved assignments shared a type.
            Dim saved = h.Other.Assignments(h.OtherId, 1, False).Cast(Of Assignment).ToDictionary(Function(a) CInt(a.Type))
            ' the Save button and the closing OK both send the server's scale
            Assert.Equal({102.0, 300.0, 200.0, 102.0}, atSave)
            ' Of the five kinds added, four remain after the ticker's delete and the closing OK.
            Assert.Equal({1, 2, 3, 5}, saved.Keys.OrderBy(Function(k) k))
            ' Types 2 and 5 still hold 102 after the closing OK.
            Assert.Equal(102.0, saved(2).Priority)
            Assert.Equal(102.0, saved(5).Priority)
        End Using
    End Sub

    ''' <summary>Answers Mono's file dialog with one file, as a user typing its path.</summary>
    Private Shared Sub ChooseFile(ByVal d As Form, ByVal file As String)
        ' Collects the dialog and every control nested in it, because the name field and the
        ' buttons sit at different depths.
        Dim all As New List(Of Control)
        Dim walk As Action(Of Control) = Sub(c)
                                             all.Add(c)
                                             For Each x As Control In c.Controls
                                                 walk(x)
                                             Next
                                         End Sub
        walk(d)
        ' The file name box is the plain ComboBox closest in height to the "File name:" label. The
        ' exact type test leaves out subclasses of ComboBox.
        Dim label As Label = all.OfType(Of Label).First(Function(l) l.Text = "File name:")
        Dim name As ComboBox = all.OfType(Of ComboBox).Where(Function(c) c.GetType Is GetType(ComboBox)).OrderBy(Function(c) Math.Abs(c.Top - label.Top)).First
        ' the dialog fills its folder view after it opens and may clear the name meanwhile: typed again until it takes
        For attempt As Integer = 1 To 20
            ' Each pass pumps for about 0.3 s, so twenty passes give the dialog some six seconds
            ' to settle.
            Harness.Pump()
            ' Once the dialog has a result it has taken the file, and typing again would act on a
            ' closed form.
            If d.DialogResult <> DialogResult.None Then Exit Sub
            name.Text = file
            ' Mnemonic ampersands are removed, so both the Open and the Save buttons match.
            all.OfType(Of Button).First(Function(b) {"Open", "Save"}.Contains(b.Text.Replace("&", ""))).PerformClick()
        Next
    End Sub

    ''' <summary>Answers Mono's folder dialog by opening the named nodes of its tree in turn.</summary>
    Private Shared Sub ChooseFolder(ByVal d As Form, ParamArray names() As String)
        ' Expects exactly one tree in the folder dialog; its first root is where the path starts.
        Dim tv As TreeView = d.Controls.OfType(Of TreeView).Single
        Dim node As TreeNode = tv.Nodes(0)
        For Each name As String In names
            ' The node is expanded first so its children exist before one is searched for by text.
            ' First throws when a name is missing.
            node.Expand()
            node = node.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = name)
        Next
        tv.SelectedNode = node
        ' OK accepts the selected folder.
        d.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
    End Sub

    ''' <summary>
    ''' Adds three files to the Clips playlist through Mono's file dialog, then reorders, removes
    ''' and dates them and saves. It then clears the list, and finally switches the playlist to a
    ''' folder selection.
    ''' </summary>
    <Fact>
    Public Sub PlaylistTabEditsItemsAndSavesThem()
        Using h As New Harness(AddressOf Seed)
            Dim f As frmMain = h.Form
            ' Under the harness folder, which Dispose deletes.
            Dim folder As String = Path.Combine(h.Folder, "media")
            Directory.CreateDirectory(folder)
            ' Empty files are enough, because only their names are checked.
            For Each n As String In {"a.jpg", "b.jpg", "c.jpg"}
                File.WriteAllText(Path.Combine(folder, n), "")
            Next
            ' Clips, the video playlist with DBID "1".
            f.tvPlaylists.SelectedNode = f.tvPlaylists.Nodes(1).Nodes("1")
            h.Run("tvPlaylists_DoubleClick", f.tvPlaylists, EventArgs.Empty)
            Dim tab As PlaylistTab = f.TabControlMain.TabPages.OfType(Of PlaylistTab).Single
            Dim details As PlaylistDetails = tab.Controls.OfType(Of PlaylistDetails).Single
            ' the first change warns once
            _ShowWarningPlaylistModified = True
            ' The inner WithDialog answers the file dialog, while the outer one waits for the
            ' warning that the first added file brings.
            Harness.WithDialog(Of frmWarningPlaylistModified)(
                Sub() Harness.WithDialog(Of Form)(Sub() details.btnAdd.PerformClick(), Sub(d) ChooseFile(d, Path.Combine(folder, "a.jpg"))),
                Sub(d) d.Close())
            For Each n As String In {"b.jpg", "c.jpg"}
                Harness.WithDialog(Of Form)(Sub() details.btnAdd.PerformClick(), Sub(d) ChooseFile(d, Path.Combine(folder, n)))
            Next
            Assert.Equal(3, details.ListBoxItems.Items.Count)
            ' Trace: the list is a, b, c. Moving c up gives a, c, b, and removing the first item
            ' leaves c, b, which is the order the server check expects.
            details.ListBoxItems.SelectedIndex = 2
            details.btnUp.PerformClick()
            details.ListBoxItems.SelectedIndex = 0
            details.btnRemove.PerformClick()
            ' expiry of the selected item, as the grid sets it
            details.ListBoxItems.SelectedIndex = 0
            ' Selecting an item shows its properties in the grid, so the expiry is set on c.jpg.
            Dim item As Object = f.PropertyGrid1.SelectedObject
            TypeDescriptor.GetProperties(item)("Expiration").SetValue(item, #1/1/2030#)
            ' Back to the playlist's own properties for the description.
            tab.ShowProperties()
            Dim props As Object = f.PropertyGrid1.SelectedObject
            TypeDescriptor.GetProperties(props)("Description").SetValue(props, "lobby clips")
            ' The save writes the items and the description and clears the star from the title.
            details.btnSave.PerformClick()
            Assert.Equal("Playlist Clips", tab.Text)
            Dim saved = h.Other.PlaylistItems(h.OtherId, 1, False).Cast(Of PlaylistItem).ToList
            Assert.Equal({"c.jpg", "b.jpg"}, saved.Select(Function(i) Path.GetFileName(i.FileName)))
            ' The expiration belongs to the first saved item, c.jpg.
            Assert.Equal(#1/1/2030#, saved(0).Expiration)
            Assert.Equal("lobby clips", CType(h.Other.Playlists(h.OtherId)("1"), Playlist).Description)
            Assert.Equal(2, details.ListBoxItems.Items.Count)
            ' cleared and saved: the server's list empties, and the user is told
            details.btnClear.PerformClick()
            ' Saving an empty list still empties the server's list, and a box tells the user so.
            Assert.Equal("This playlist contains no files nor folders.", Harness.MessageOf(Sub() details.btnSave.PerformClick()))
            Assert.Equal(0, h.Other.PlaylistItems(h.OtherId, 1, False).Count)
            ' a folder playlist: the folder is opened in the dialog's tree under the home folder, as a user would
            Dim mine As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "scheduler-tests-" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(mine)
            Try
                tab.ShowProperties()
                ' Switching the playlist to folder selection makes Add open a folder dialog
                ' instead of a file dialog.
                CType(f.PropertyGrid1.SelectedObject, PlaylistProperties).Selection = PlaylistSelection.Folder
                Harness.WithDialog(Of Form)(Sub() details.btnAdd.PerformClick(), Sub(d) ChooseFolder(d, "Personal", Path.GetFileName(mine)))
                details.btnSave.PerformClick()
                ' The saved item carries the full folder path, and the playlist carries its Folder
                ' selection.
                Assert.Equal(mine, CType(h.Other.PlaylistItems(h.OtherId, 1, False)(1), PlaylistItem).Folder)
                Assert.Equal(PlaylistSelection.Folder, CType(h.Other.Playlists(h.OtherId)("1"), Playlist).Selection)
            Finally
                ' The folder is empty, so a plain delete removes it.
                Directory.Delete(mine)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Edits News in the preview tab and saves it. It then reopens the ticker with PreviewTicker
    ''' set to 0 and saves a speed change from the tab without preview.
    ''' </summary>
    <Fact>
    Public Sub TickerTabSavesEditsWithAndWithoutPreview()
        Using h As New Harness(AddressOf Seed)
            Dim f As frmMain = h.Form
            f.tvTickers.SelectedNode = f.tvTickers.Nodes(0)
            h.Run("tvTickers_DoubleClick", f.tvTickers, EventArgs.Empty)
            Dim tab As TickerTab = f.TabControlMain.TabPages.OfType(Of TickerTab).Single
            tab.ShowProperties()
            Dim props As TickerProperties = f.PropertyGrid1.SelectedObject
            ' The new text opens the modified-ticker warning.
            Harness.WithDialog(Of frmWarningTickerModified)(Sub() props.Text = New TickerProperties.MultiLineString("breaking"), Sub(d) d.Close())
            ' The ticker control is looked for both among the tab's controls and among their
            ' children.
            Assert.Equal("breaking", tab.Controls.OfType(Of Control).SelectMany(Function(c) c.Controls.OfType(Of ucfTicker).Concat(If(TypeOf c Is ucfTicker, {CType(c, ucfTicker)}, {}))).First.TickerText)
            ' The quick-access save of the selected tab.
            h.Run("QATBSave_Click", Nothing, Nothing)
            Assert.Equal("breaking", CType(h.Other.Tickers(h.OtherId)("1"), Ticker).Text)
            ' Waits for the title to lose its star.
            Harness.Pump(Function() Not tab.Text.EndsWith("*"))

            ' PreviewTicker 0: the tab without preview
            h.Run("DropDownCommandClose_Click", Nothing, Nothing)
            ' Written to the scheduler's config file and in force when the tab is next opened. The
            ' Finally sets it back to "" so later tests get the preview tab.
            modLogging.SaveConfigFileSetting(_configfile, "PreviewTicker", "0")
            Try
                h.Run("tvTickers_DoubleClick", f.tvTickers, EventArgs.Empty)
                Dim plain As TickerTabNoPreview = f.TabControlMain.TabPages.OfType(Of TickerTabNoPreview).Single
                ' IsNotType checks only the exact runtime type.
                Assert.IsNotType(Of TickerTab)(plain)
                plain.ShowProperties()
                props = f.PropertyGrid1.SelectedObject
                ' The speed change warns as well, and the warning is closed without an answer.
                Harness.WithDialog(Of frmWarningTickerModified)(Sub() props.Speed = 50, Sub(d) d.Close())
                f.ControlMainSaveSelectedTab()
                ' The server stores the speed as 50.
                Assert.Equal(50.0, CType(h.Other.Tickers(h.OtherId)("1"), Ticker).Speed)
            Finally
                modLogging.SaveConfigFileSetting(_configfile, "PreviewTicker", "")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Sends each special action of the players menu to the connected PC1 and checks the notices
    ''' queued for it. It then checks volume and mute from the player's thumbnail, and the answer
    ''' given for a player that is no longer connected.
    ''' </summary>
    <Fact>
    Public Sub SpecialActionsReachTheConnectedPlayer()
        Using h As New Harness(AddressOf Seed)
            Dim f As frmMain = h.Form
            ' PC1 connects with a FakePlayer callback, and its notices are read back from the
            ' server below.
            Dim pid As Guid = h.Other.Connect("*", "PC1", False, New FakePlayer, "", New Hashtable)
            f.tvPlayers.SelectedNode = PlayerNode(f, "1")
            h.Run("ToolStripMenuItemSynchronizeFolder_Click", Nothing, EventArgs.Empty)
            h.Run("ToolStripMenuItemPlayersStartViewer_Click", Nothing, EventArgs.Empty)
            h.Run("ToolStripMenuItemPlayersStopViewer_Click", Nothing, EventArgs.Empty)
            For Each item As String In {"ToolStripMenuItemPlayersRestartSoftware_Click", "ToolStripMenuItemPlayersShutdown_Click", "ToolStripMenuItemPlayersReboot_Click"}
                ' The three restarting or stopping actions ask first and are confirmed with Yes.
                Harness.MessageOf(Sub() h.Run(item, Nothing, EventArgs.Empty), DialogResult.Yes)
            Next
            ' In the order sent. tSetSystemTime is filtered out wherever it falls in the queue.
            Assert.Equal({"tSynchronizeFolder", "tStartViewer", "tStopViewer", "tRestartPlayer", "tShutdownPlayer", "tRebootPlayer"},
                         h.Other.GetNotifications(pid).Cast(Of Object).Select(Function(n) n.GetType.Name).Where(Function(n) n <> "tSetSystemTime"))
            ' volume and mute on the thumbnail
            Dim thumb As PlayerThumbnail = f.FlowLayoutPanel1.Controls.OfType(Of PlayerThumbnail).Single
            ' The thumbnail's current state is kept, so the click's toggle can be checked
            ' whichever way it started.
            Dim sound As Boolean = thumb.SoundEnabled
            thumb.tbVolume.Value = 40
            ' The click sends the player to the server with the slider's 40 and with sound
            ' toggled.
            Harness.Call(thumb, "pbSoundEnabled_Click", Nothing, EventArgs.Empty)
            Harness.Pump(Function() CType(h.Other.Players(h.OtherId)("1"), Player).SoundVolume = 40)
            Assert.Equal(Not sound, CType(h.Other.Players(h.OtherId)("1"), Player).SoundEnabled)
            ' a player that is not connected: the server's answer is shown
            h.Other.Disconnect(pid)
            ' With the player gone, the server's answer shows in a box.
            Assert.Equal("Player PC1 is not connected.", Harness.MessageOf(Sub() h.Run("ToolStripMenuItemSynchronizeFolder_Click", Nothing, EventArgs.Empty)))
        End Using
    End Sub

    ''' <summary>
    ''' Changes server, television and mail-alert settings through their dialogs and grid editors.
    ''' It sends a test mail to the local MailServer and reads the licence dialog.
    ''' </summary>
    <Fact>
    Public Sub OptionsMailAlertsAndLicencesGoThroughTheServersSettings()
        ' Two resources in one Using, both disposed when the block ends.
        Using h As New Harness(AddressOf Seed), mail As New Harness.MailServer
            Dim f As frmMain = h.Form
            Harness.WithDialog(Of frmServerOptions)(Sub() h.Run("ButtonCommandServerOptions_Click", Nothing, Nothing),
                Sub(d)
                    ' Threshold is saved as the "Archive Value" setting.
                    d.Properties.Threshold = 7
                    ' EditInGrid runs the property's UITypeEditor as the grid would. Its dialog
                    ' shows through GridContext.ShowDialog and is answered here.
                    Harness.WithDialog(Of MappedDriveEditor)(Sub() Harness.EditInGrid(d.Properties, "MappedDrives"),
                        Sub(ed)
                            ' The third row's second cell is expected to become the setting for
                            ' drive E.
                            ed.Controls.OfType(Of DataGridView).Single.Rows(2).Cells(1).Value = "//nas/media"
                            ed.DialogResult = DialogResult.OK
                        End Sub)
                    ' OK writes all the settings to the server.
                    d.btnOK.PerformClick()
                End Sub)
            Assert.Equal("7", h.Other.GetSetting(h.OtherId, "Archive Value"))
            Assert.Equal("//nas/media", h.Other.GetSetting(h.OtherId, "Mapped Network Drive E"))

            Harness.WithDialog(Of frmTelevisionOptions)(Sub() h.Run("ButtonCommandTelevisionOptions_Click", Nothing, Nothing),
                Sub(d)
                    d.Properties.MinimumChannel = 2
                    d.Properties.MaximumChannel = 4
                    Harness.WithDialog(Of ChannelEditor)(Sub() Harness.EditInGrid(d.Properties, "Channels"),
                        Sub(ed)
                            ' With the minimum channel at 2, the second row is expected to be
                            ' saved as channel 3.
                            ed.Controls.OfType(Of DataGridView).Single.Rows(1).Cells(1).Value = "News 24"
                            ed.DialogResult = DialogResult.OK
                        End Sub)
                    d.btnOK.PerformClick()
                End Sub)
            Assert.Equal("News 24", h.Other.GetSetting(h.OtherId, "Television channel 3"))
            ' Once channels are set, the ribbon enables the television assignment command.
            Assert.True(f.ButtonCommandNewTelevisionAssignment.Enabled)

            Dim sent As String = Nothing
            Harness.WithDialog(Of frmMailAlerts)(Sub() h.Run("ButtonCommandMailAlerts_Click", Nothing, Nothing),
                Sub(d)
                    d.TextBoxFrom.Text = "scheduler@example.org" : d.TextBoxTo.Text = "admin@example.org"
                    ' The port of the local MailServer, picked free when it started.
                    d.TextBoxSMTP.Text = "127.0.0.1" : d.TextBoxPort.Text = CStr(mail.Port)
                    d.CheckBoxEnabled.Checked = True
                    ' The test's result box opens inside the mail dialog's modal loop, so a nested
                    ' MessageOf reads it and closes it.
                    sent = Harness.MessageOf(Sub() d.ButtonTest.PerformClick())
                    d.OK_Button.PerformClick()
                End Sub)
            Assert.Equal("Test mail successfully sent.", sent)
            ' MailServer accepts a single connection and keeps each message's DATA lines, so
            ' Single sees only the test mail.
            Assert.Contains("This is a manually requested test mail.", mail.Messages.Single)
            Assert.Equal("127.0.0.1", h.Other.GetSetting(h.OtherId, "Mail Alert SMTP Server"))
            Assert.Equal("1", h.Other.GetSetting(h.OtherId, "Mail Alert Enabled"))

            ' If the dialog never opens, maxPlayers stays Nothing and the check after it fails.
            Dim licensed As Boolean = True
            Dim maxPlayers As String = Nothing
            Harness.WithDialog(Of frmLicenses)(Sub() h.Run("ButtonCommandLicenses_Click", Nothing, Nothing),
                Sub(d)
                    licensed = d.chkLicensed.Checked
                    maxPlayers = d.txtMaxPlayers.Text
                    d.Close()
                End Sub)
            Assert.True(licensed)
            ' "10" is the player count of the licence the harness gave the server.
            Assert.Equal("10", maxPlayers)
        End Using
    End Sub

    ''' <summary>
    ''' Logs six usage rows, reads them back in the usage dialog both as they are and consolidated,
    ''' and exports them to XML.
    ''' </summary>
    <Fact>
    Public Sub UsageReportShowsConsolidatesAndExports()
        Using h As New Harness(AddressOf Seed)
            ' One hour past midnight UTC, so every interval, the latest ending at 01:30, falls on
            ' the same day.
            Dim start As Date = DateTime.UtcNow.Date.AddHours(1)
            ' Two back-to-back a.jpg rows, from 0 to 15 and from 15 to 30 minutes, which
            ' consolidation merges.
            h.Other.UsageLog(h.OtherId, "PC1", "Clips", AssignmentType.Video, "a.jpg", start, start.AddMinutes(15))
            h.Other.UsageLog(h.OtherId, "PC1", "Clips", AssignmentType.Video, "a.jpg", start.AddMinutes(15), start.AddMinutes(30))
            h.Other.UsageLog(h.OtherId, "PC1", "Songs", AssignmentType.Audio, "b.mp3", start, start.AddMinutes(5))
            ' a video row with nothing to merge, a television and a ticker row
            h.Other.UsageLog(h.OtherId, "PC1", "Clips", AssignmentType.Video, "c.jpg", start, start.AddMinutes(5))
            h.Other.UsageLog(h.OtherId, "PC1", "", AssignmentType.Television, "5", start, start.AddMinutes(5))
            h.Other.UsageLog(h.OtherId, "PC1", "News", AssignmentType.Ticker, "hello", start, start.AddMinutes(5))
            Dim file As String = Path.Combine(h.Folder, "usage.xml")
            Dim shown, consolidated As Integer
            Harness.WithDialog(Of frmUsage)(Sub() h.Run("ButtonCommandUsage_Click", Nothing, Nothing),
                Sub(d)
                    d.ButtonSelectAll.PerformClick()
                    d.ButtonRetrieve.PerformClick()
                    ' The grid's new-row placeholder is not counted.
                    shown = d.DataGridView1.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
                    d.CheckBoxConsolidate.Checked = True
                    ' The second retrieve shows no box.
                    Assert.Null(Harness.MessageOf(Sub() d.ButtonRetrieve.PerformClick()))
                    consolidated = d.DataGridView1.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
                    ' Export opens Mono's save dialog, which is answered with the path.
                    Harness.WithDialog(Of Form)(Sub() d.ButtonExport.PerformClick(), Sub(x) ChooseFile(x, file))
                    d.OK_Button.PerformClick()
                End Sub)
            Assert.Equal(6, shown)
            ' Worked: of the six rows, the two a.jpg rows merge into one, so five remain.
            Assert.Equal(5, consolidated)
            Dim ds As New DataSet
            ds.ReadXml(file)
            ' Each exported row is read as item and playlist type and sorted; the a.jpg row
            ' appears only once, consolidated.
            Assert.Equal({"5 Video signal", "a.jpg Video playlist", "b.mp3 Audio playlist", "c.jpg Video playlist", "hello Ticker"},
                         ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("Item") & " " & r("Playlist type")).OrderBy(Function(x) x))
        End Using
    End Sub

    ''' <summary>
    ''' Runs the software distribution wizard on a release folder of three files for the connected
    ''' PC1. It checks the files sent and the restart that follows them.
    ''' </summary>
    <Fact>
    Public Sub SoftwareDistributionSendsFilesThenRestarts()
        Using h As New Harness(AddressOf Seed)
            Dim f As frmMain = h.Form
            Dim pid As Guid = h.Other.Connect("*", "PC1", False, New FakePlayer, "", New Hashtable)
            ' The run may take up to a minute, and the server drops sessions that stay silent for
            ' 15 s, so the harness keeps this one alive.
            h.KeepAlive(pid)
            Harness.Pump(Function() f.PlayerIsAlive("PC1"))
            Dim folder As String = Path.Combine(h.Folder, "release")
            Directory.CreateDirectory(Path.Combine(folder, "lib"))
            File.WriteAllText(Path.Combine(folder, "Player.exe"), "new")
            File.WriteAllText(Path.Combine(folder, "lib", "a.dll"), "lib")
            ' Three files are written. Two of them come checked in the file list, and Player.xml
            ' is not among the files sent.
            File.WriteAllText(Path.Combine(folder, "Player.xml"), "config")
            Dim report As String = Nothing
            Dim files As Integer
            Harness.WithDialog(Of frmSoftwareDistribution)(Sub() h.Run("ButtonCommandDistributeNewSoftware_Click", Nothing, Nothing),
                Sub(d)
                    ' The wizard's pages come in turn: agreement, folder, files, players, run. The
                    ' select button on the players page picks the players.
                    d.chkAgree.Checked = True
                    d.btnNext.PerformClick()
                    d.txtP2SelectedFolder.Text = folder
                    d.btnNext.PerformClick()
                    ' The number of files checked on the files page.
                    files = d.chlbP3Files.CheckedIndices.Count
                    d.btnNext.PerformClick()
                    d.btnP4Select.PerformClick()
                    d.btnNext.PerformClick()
                    ' The run's report box is answered while the inner Pump waits up to 60 s for
                    ' the run button to read Close.
                    report = Harness.MessageOf(
                        Sub()
                            d.btnRun.PerformClick()
                            Harness.Pump(Function() d.btnRun.Text = "Close", 60)
                        End Sub)
                    ' The second click closes the wizard.
                    d.btnRun.PerformClick()
                End Sub)
            Harness.Pump()
            ' The form is enabled again once the wizard has closed.
            Assert.True(f.Enabled)
            Assert.Equal(2, files)
            Assert.Equal("Distribution completed without errors.", report)
            Dim sent = h.Other.GetNotifications(pid).Cast(Of Object).ToList
            ' Names are relative to the release folder. Sorted by length, lib/a.dll (9 characters)
            ' comes before Player.exe (10).
            Assert.Equal({Path.Combine("lib", "a.dll"), "Player.exe"}, sent.OfType(Of ValneRio.MileLio.Notifications.tPutFile).Select(Function(p) p.FileName).OrderBy(Function(n) n.Length))
            ' The restart is queued after every file.
            Assert.IsType(Of tRestartPlayer)(sent.Last)
        End Using
    End Sub

    ''' <summary>
    ''' Exercises the tab strip's close commands, a player's log pane, the about box, and
    ''' disconnecting and reconnecting.
    ''' </summary>
    <Fact>
    Public Sub TabStripOutputPanesConnectionAndAbout()
        Using h As New Harness(AddressOf Seed)
            Dim f As frmMain = h.Form
            f.OpenPlayerInfo("PC1")
            f.tvTickers.SelectedNode = f.tvTickers.Nodes(0)
            h.Run("tvTickers_DoubleClick", f.tvTickers, EventArgs.Empty)
            f.tvPlaylists.SelectedNode = f.tvPlaylists.Nodes(1).Nodes("1")
            h.Run("tvPlaylists_DoubleClick", f.tvPlaylists, EventArgs.Empty)
            ' Counts three tabs: the player, ticker and playlist tabs just opened.
            Dim docs = Function() f.TabControlMain.TabPages.Cast(Of TabPage).Where(Function(t) TypeOf t Is PlayerTab OrElse TypeOf t Is PlaylistTab OrElse TypeOf t Is TickerTabNoPreview).ToList
            Assert.Equal(3, docs().Count)
            ' close others: the modified player tab asks first and is saved
            Dim player As PlayerTab = docs().OfType(Of PlayerTab).Single
            _ShowWarningPlayerModified = False
            ' Changed straight on the tab's properties, with no warning to answer.
            player._properties.Description = "hall"
            f.TabControlMain.SelectedTab = docs().OfType(Of PlaylistTab).Single
            ' Closes all tabs but the selected playlist tab. The modified player tab asks to save
            ' first, and Yes writes its description.
            Assert.Equal("Do you want to save the changes?", Harness.MessageOf(Sub() h.Run("ContextMenuStripMainCloseAllBut_Click", Nothing, EventArgs.Empty), DialogResult.Yes))
            Assert.IsType(Of PlaylistTab)(docs().Single)
            Assert.Equal("hall", CType(h.Other.Players(h.OtherId)("1"), Player).Description)
            ' Closes the selected tab, the last one left.
            h.Run("ContextMenuStripMainClose_Click", Nothing, EventArgs.Empty)
            Assert.Empty(docs())

            ' a player's log pane, opened and closed
            f.OpenPlayerLogging("PC1")
            ' The pane just opened is the last output tab, and it belongs to the player with DBID
            ' "1".
            Dim pane As TabPage = f.TabControlOutputs.TabPages.Cast(Of TabPage).Last
            Assert.Equal("1", pane.Controls.OfType(Of OutputWindow).Single.PlayerID)
            f.TabControlOutputs.SelectedTab = pane
            h.Run("ToolStripOutputTabsClose_Click", Nothing, EventArgs.Empty)
            Assert.DoesNotContain(pane, f.TabControlOutputs.TabPages.Cast(Of TabPage))

            ' The about box opens modally and is closed.
            Harness.WithDialog(Of frmAbout)(Sub() h.Run("ButtonCommandAbout_Click", Nothing, Nothing), Sub(d) d.Close())

            ' disconnect ends the session and empties the views; connect lets the timer connect again
            Dim session As Guid = _clientid
            ' _clientid is the form's session. The disconnect ends it on the server and empties
            ' the trees.
            h.Run("ButtonCommandFileDisconnect_Click", Nothing, Nothing)
            Assert.Equal(0, f.tvPlayers.Nodes.Count)
            ' IsAlive throws for the ended session.
            Assert.ThrowsAny(Of Exception)(Sub() h.Other.IsAlive(session))
            ' Connect only lets the form's timer connect again. The wait below gives it up to 20 s
            ' to get a new session and reload the data.
            h.Run("ButtonCommandFileConnect_Click", Nothing, Nothing)
            ' the timer connects again and, under the licence of the test's server, loads the data anew
            Harness.Pump(Function() _clientid <> session AndAlso f.tvPlayers.Nodes.Count > 0, 20)
            Assert.NotEqual(session, _clientid)
            ' The new session is alive on the server.
            h.Other.IsAlive(_clientid)
        End Using
    End Sub

    ' ---- the console's jobs on plain input: server data, distribution, ticker text

    <Fact>
    Public Sub NewAssignmentIsOfferedWithPlayersAndPlaylistsButNoTickers()
        ' Seeds only a player and a video playlist, with no group and no ticker.
        Using h As New Harness(Sub(s, id)
                                   s.AddPlayer(id, New Player With {.Name = "PC1"})
                                   s.AddPlaylist(id, New Playlist With {.Name = "Clips", .Type = PlaylistType.Video})
                               End Sub)
            ' Both assignment commands are enabled although no ticker exists.
            Assert.True(h.Form.ButtonCommandNewPlaylistAssignment.Enabled)
            Assert.True(h.Form.DropDownCommandNewAssignment.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Checks that the preview replaces the ={VAR NOW yyyy}= variable with the year and keeps the
    ''' text's other equal signs as they are.
    ''' </summary>
    <Fact>
    Public Sub TickerPreviewKeepsTheEqualSignsOfItsText()
        Using h As New Harness(AddressOf Seed)
            Dim f As frmMain = h.Form
            f.tvTickers.SelectedNode = f.tvTickers.Nodes(0)
            h.Run("tvTickers_DoubleClick", f.tvTickers, EventArgs.Empty)
            Dim tab As TickerTab = f.TabControlMain.TabPages.OfType(Of TickerTab).Single
            tab.ShowProperties()
            Dim props As TickerProperties = f.PropertyGrid1.SelectedObject
            Harness.WithDialog(Of frmWarningTickerModified)(Sub() props.Text = New TickerProperties.MultiLineString("1+1=2 in ={VAR NOW yyyy}="), Sub(d) d.Close())
            ' Expected as "1+1=2 in " followed by the four-digit year taken from Now.
            Assert.Equal("1+1=2 in " & Now.Year, tab.Controls.OfType(Of Control).SelectMany(Function(c) c.Controls.OfType(Of ucfTicker).Concat(If(TypeOf c Is ucfTicker, {CType(c, ucfTicker)}, {}))).First.TickerText)
        End Using
    End Sub

    ''' <summary>
    ''' A release folder given with a trailing separator must still yield names relative to that
    ''' folder.
    ''' </summary>
    <Fact>
    Public Sub SoftwareDistributionFromAFolderEndingInASeparatorKeepsTheFileNames()
        Using h As New Harness(AddressOf Seed)
            Dim pid As Guid = h.Other.Connect("*", "PC1", False, New FakePlayer, "", New Hashtable)
            ' The wizard's run can outlast the server's 15 s of silence, so this session is kept
            ' alive.
            h.KeepAlive(pid)
            Harness.Pump(Function() h.Form.PlayerIsAlive("PC1"))
            Dim folder As String = Path.Combine(h.Folder, "release")
            Directory.CreateDirectory(Path.Combine(folder, "lib"))
            File.WriteAllText(Path.Combine(folder, "lib", "a.dll"), "lib")
            Harness.WithDialog(Of frmSoftwareDistribution)(Sub() h.Run("ButtonCommandDistributeNewSoftware_Click", Nothing, Nothing),
                Sub(d)
                    d.chkAgree.Checked = True
                    d.btnNext.PerformClick()
                    ' The path ends in the platform's directory separator.
                    d.txtP2SelectedFolder.Text = folder & Path.DirectorySeparatorChar
                    d.btnNext.PerformClick()
                    d.btnNext.PerformClick()
                    d.btnP4Select.PerformClick()
                    d.btnNext.PerformClick()
                    Harness.MessageOf(
                        Sub()
                            d.btnRun.PerformClick()
                            Harness.Pump(Function() d.btnRun.Text = "Close", 60)
                        End Sub)
                    d.btnRun.PerformClick()
                End Sub)
            Dim sent = h.Other.GetNotifications(pid).Cast(Of Object).ToList
            ' Only lib/a.dll is sent, named relative to the folder just as without the separator.
            Assert.Equal({Path.Combine("lib", "a.dll")}, sent.OfType(Of ValneRio.MileLio.Notifications.tPutFile).Select(Function(p) p.FileName))
        End Using
    End Sub

    ''' <summary>
    ''' Ends the form's session and then closes the form. Closing asks to save the modified player
    ''' tab, the save fails, and the form stays open with its tab.
    ''' </summary>
    <Fact>
    Public Sub ClosingKeepsTheWindowOpenWhenTheSaveItWasToldToDoFails()
        Using h As New Harness(AddressOf Seed)
            Dim f As frmMain = h.Form
            f.OpenPlayerInfo("PC1")
            Dim tab As PlayerTab = f.TabControlMain.TabPages.OfType(Of PlayerTab).Single
            ' The warning is closed before the session is cut.
            Harness.WithDialog(Of frmWarningPlayerModified)(Sub() tab._properties.Description = "lobby", Sub(d) d.Close())
            ' the session ends, so the save throws; the form's timer stays out of it
            h.SetField("_canconnect", False)
            ' Ends the form's own session through the form's own server proxy.
            f._server.Disconnect(_clientid)
            Dim shown As New List(Of String)
            ' A timer answers each message box while Close runs its modal loops on this thread.
            Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler tmr.Tick,
                Sub()
                    ' Mono's message box keeps its text in a private msgbox_text field.
                    For Each box As Form In Harness.OpenForms.Where(Function(x) x.Modal AndAlso x.GetType.Name = "MessageBoxForm")
                        Dim text As String = box.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                        ' A box that is still open on the next tick is skipped, so each text is
                        ' counted once.
                        If shown.Contains(text) Then Continue For
                        shown.Add(text)
                        ' The first box, the save question, gets Yes; any box after it gets OK.
                        box.DialogResult = If(shown.Count = 1, DialogResult.Yes, DialogResult.OK)
                    Next
                End Sub
            tmr.Start()
            Try
                f.Close()
            Finally
                tmr.Dispose()
            End Try
            Assert.Equal("Do you want to save the changes?", shown.First)
            ' Two boxes: the save question, and one more shown after the save fails.
            Assert.Equal(2, shown.Count)
            ' The form is not disposed and still holds its tab.
            Assert.False(f.IsDisposed)
            Assert.Contains(tab, f.TabControlMain.TabPages.Cast(Of TabPage))
        End Using
    End Sub
End Class

''' <summary>A player's callback object (the player part is not in this test).</summary>
Public Class FakePlayer
    Inherits PlayerApplication
    ''' <summary>
    ''' Returns the name of the seeded PC1.
    ''' </summary>
    Public Overrides ReadOnly Property PlayerName() As String
        Get
            Return "PC1"
        End Get
    End Property
    ''' <summary>
    ''' Takes the notice lists it is given and keeps none of them. The tests read the notices queued
    ''' for the player through GetNotifications instead.
    ''' </summary>
    Public Sub Notifications(ByVal al As ArrayList)
    End Sub
End Class
