Imports System.Collections.Generic
Imports System.Linq
Imports ValneRio.mileLio
Imports ValneRio.MileLio.IServer

''' <summary>The rules the scheduler's jobs rest on.</summary>
<Collection("frmMain")>
Public Class RuleTests

    <Fact>
    Public Sub DeleteAllInTheAssignmentEditorEmptiesWhatIsSaved()
        ' The seeded assignment for PC1 on playlist Clips covers today only and every weekday, so
        ' there is exactly one saved assignment for Delete all to remove.
        Using h As New Harness(Sub(s, id)
                                   s.AddPlayer(id, New Player With {.Name = "PC1"})
                                   s.AddPlaylist(id, New Playlist With {.Name = "Clips", .Type = PlaylistType.Video})
                                   s.AddAssignment(id, New Assignment With {.Player = "PC1", .Playlist = "Clips", .Priority = 101, .DateFrom = Today, .DateTo = Today,
                                       .Mondays = True, .Tuesdays = True, .Wednesdays = True, .Thursdays = True, .Fridays = True, .Saturdays = True, .Sundays = True})
                               End Sub)
            ' Selects the first node of the players tree, PC1 as seeded, so that the Assignments
            ' menu item opens the editor for that player.
            h.Form.tvPlayers.SelectedNode = h.Form.tvPlayers.Nodes(0)
            ' WithDialog runs the menu handler and hands the dialog it opens to the second lambda,
            ' which works the dialog while it is shown.
            Harness.WithDialog(Of AssignmentEditor)(Sub() h.Run("ToolStripMenuItemAssignments_Click", Nothing, EventArgs.Empty),
                Sub(ed)
                    ' Delete all first asks for confirmation; answering Yes lets the rows be
                    ' removed from the editor.
                    Harness.MessageOf(Sub() ed.btnDeleteAll.PerformClick(), DialogResult.Yes)
                    ' Setting OK closes the editor as saved; the assert then reads the assignments
                    ' back through the harness's Other connection, so a count of 0 proves the
                    ' deletion reached the server and not only the editor's grid.
                    ed.DialogResult = DialogResult.OK
                End Sub)
            Assert.Equal(0, h.Other.Assignments(h.OtherId).Count)
        End Using
    End Sub

    <Fact>
    Public Sub ChangingAPlaylistsSelectionModeClearsItsItemsOnlyWhenConfirmed()
        Using h As New Harness(Sub(s, id)
                                   s.AddPlaylist(id, New Playlist With {.Name = "Clips", .Type = PlaylistType.Video, .Selection = PlaylistSelection.Files})
                                   ' The single item is saved to the playlist stored under key
                                   ' "1", the one just added; it gives the details list box the
                                   ' one entry that the later asserts count.
                                   s.SavePlaylistItems(id, s.Playlists(id)("1"), New Collection From {New PlaylistItem With {.FileName = "/media/a.jpg", .Sequence = 1}})
                               End Sub)
            Dim f As frmMain = h.Form
            ' Nodes(1) is the second root of the playlists tree, and its child is found by the key
            ' "1", the same key the seeded playlist has in Playlists(id).
            f.tvPlaylists.SelectedNode = f.tvPlaylists.Nodes(1).Nodes("1")
            ' The double-click opens the playlist in its own tab; Single on the next line requires
            ' that exactly one PlaylistTab exists afterwards.
            h.Run("tvPlaylists_DoubleClick", f.tvPlaylists, EventArgs.Empty)
            Dim tab As PlaylistTab = f.TabControlMain.TabPages.OfType(Of PlaylistTab).Single
            Dim details As PlaylistDetails = tab.Controls.OfType(Of PlaylistDetails).Single
            tab.ShowProperties()
            Dim props As PlaylistProperties = f.PropertyGrid1.SelectedObject
            ' The test takes MessageOf's result as the text of the box that the action raises,
            ' answered here with No.
            Assert.Equal("This update will clear the list of selected items in your playlist. Do you want to continue?",
                         Harness.MessageOf(Sub() props.Selection = PlaylistSelection.Folder, DialogResult.No))
            ' After No, the selection mode stays Files and the item stays in the list, so a
            ' refusal changes nothing.
            Assert.Equal(PlaylistSelection.Files, props.Selection)
            Assert.Equal(1, details.ListBoxItems.Items.Count)
            ' Cleared before the change that is answered Yes, so that only the clearing question
            ' is answered in the second MessageOf.
            _ShowWarningPlaylistModified = False
            Harness.MessageOf(Sub() props.Selection = PlaylistSelection.Folder, DialogResult.Yes)
            ' Only the confirmed change empties the list and marks the tab as modified.
            Assert.Equal(0, details.ListBoxItems.Items.Count)
            Assert.True(tab.Modified)
        End Using
    End Sub

    <Fact>
    Public Sub ServerLogLinesGoToTheServerPaneAndErrorsAlsoToTheErrorPane()
        Using h As New Harness
            Dim hoster As New Hoster With {.Main = h.Form}
            ' Two server log notices are delivered directly to Hoster.Notifications: an
            ' Information one and an Error one.
            hoster.Notifications(New ArrayList From {
                New ValneRio.MileLio.Notifications.tLogServerMessage With {.EventType = EventLogEntryType.Information, .Message = "started"},
                New ValneRio.MileLio.Notifications.tLogServerMessage With {.EventType = EventLogEntryType.Error, .Message = "disk full"}})
            ' The test waits until both lines are in the server pane, which shows that errors go
            ' there too; Single on the next line then shows that only the error, prefixed "Server:
            ' ", reached the error pane.
            Harness.Pump(Function() h.Lines(h.Form.OutputServerApplication).Count = 2)
            Assert.EndsWith("Server: disk full", h.Lines(h.Form.OutputWindowErrors).Single)
        End Using
    End Sub

    <Fact>
    Public Sub SaveOnTheRibbonSavesTheTabThatHasTheFocus()
        Using h As New Harness(Sub(s, id) s.AddPlayer(id, New Player With {.Name = "PC1"}))
            h.Form.OpenPlayerInfo("PC1")
            Dim tab As PlayerTab = h.Form.TabControlMain.TabPages.OfType(Of PlayerTab).Single
            _ShowWarningPlayerModified = False
            tab._properties.Description = "lobby"
            ' Moving the focus into the tab makes it the focused tab that the ribbon's Save has to
            ' pick.
            tab.SelectNextControl(Nothing, True, True, True, False)
            Assert.True(tab.ContainsFocus)
            ' a click on the quick-access Save: button down and up, as the display hands them
            Dim ribbon As Control = h.Form.Ribbon1
            ' The ribbon's private _hits list pairs each drawn rectangle with its item; reflection
            ' finds where the quick-access Save button is drawn.
            Dim hits = CType(ribbon.GetType.GetField("_hits", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ribbon), List(Of KeyValuePair(Of Drawing.Rectangle, Object)))
            Dim at As Drawing.Point = hits.First(Function(kv) kv.Value Is h.Form.QATBSave).Key.Location
            ' &H201 and &H202 are the Win32 left-button down and up messages. wParam is 1 (left
            ' button held) on the down message only. lParam holds y in the high word and x in the
            ' low word, 2 pixels inside the rectangle. For example, a rectangle at (10,4) gives (6
            ' << 16) Or 12 = 393228.
            For Each msg As Integer In {&H201, &H202}
                Harness.Call(ribbon, "WndProc", Message.Create(ribbon.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr((at.Y + 2) << 16 Or (at.X + 2))))
            Next
            ' The description is read back through the Other connection, so "lobby" there proves
            ' that the click saved PlayerTab's edit to the server.
            Assert.Equal("lobby", CType(h.Other.Players(h.OtherId)("1"), Player).Description)
        End Using
    End Sub

    <Fact>
    Public Sub TelevisionIsOfferedOnlyWhenBothChannelBoundsAreSet()
        ' Only the minimum channel is set, to "0", so the television button starts disabled.
        Using h As New Harness(Sub(s, id) s.SaveSetting(id, "Minimum television channel", "0"))
            Assert.False(h.Form.ButtonCommandNewTelevisionAssignment.Enabled)
            h.Other.SaveSetting(h.OtherId, "Minimum television channel", "1")
            h.Other.SaveSetting(h.OtherId, "Maximum television channel", "5")
            ' the setting notices make the form read the settings again
            Harness.Pump(Function() _TelevisionChannels.Count = 5)
            ' Enabled is only worked out again when SetControls runs, so the test runs it before
            ' checking.
            h.Run("SetControls")
            Assert.True(h.Form.ButtonCommandNewTelevisionAssignment.Enabled)
        End Using
    End Sub

    ' The assignment dialogs: their weekday boxes and their OK button.

    ''' <summary>A new assignment dialog of each kind, for player PC1.</summary>
    Private Shared Function NewAssignmentDialogs() As Form()
        ' Each of the four dialog kinds gets the same PC1 player. Only the playlist dialog gets a
        ' playlist, Clips, and only the MMS dialog gets a channel address, so that each dialog has
        ' what its OK needs.
        Dim pc1 As New Player With {.Name = "PC1"}
        Dim mms As New MMSAssignment With {.Player = pc1}
        mms.TextBoxMMSChannel.Text = "mms://127.0.0.1/live"
        Return {New PlaylistAssignment With {.Player = pc1, .Playlists = New Collection From {New Playlist With {.Name = "Clips"}}},
                New TickerAssignment With {.Player = pc1}, New VideoSignalAssignment With {.Player = pc1}, mms}
    End Function

    <Fact>
    Public Sub EachWeekdayBoxOfTheAssignmentDialogsStoresTheDayItShows()
        ' The current culture is swapped for a Saturday-first copy of en-US. If the boxes took
        ' their day from their position and not from the culture, the check below would fail. The
        ' copy comes from Clone because GetCultureInfo returns a read-only culture.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim saturdayFirst As Globalization.CultureInfo = CType(Globalization.CultureInfo.GetCultureInfo("en-US").Clone, Globalization.CultureInfo)
        saturdayFirst.DateTimeFormat.FirstDayOfWeek = DayOfWeek.Saturday
        Threading.Thread.CurrentThread.CurrentCulture = saturdayFirst
        Try
            For Each d As Form In NewAssignmentDialogs()
                Using d
                    ' The seven boxes are CheckBoxDay1 to CheckBoxDay7, searched through all child
                    ' controls; (0) takes the first match of each name.
                    Dim boxes = Enumerable.Range(1, 7).Select(Function(n) CType(d.Controls.Find("CheckBoxDay" & n, True)(0), CheckBox)).ToList
                    For Each box As CheckBox In boxes
                        ' Exactly one box is ticked on each pass.
                        boxes.ForEach(Sub(b) b.Checked = b Is box)
                        ' CObj makes the call late-bound, because the four dialog types are
                        ' handled here only as Form.
                        Dim a As Assignment = CObj(d).Assignment
                        ' The stored flags are put in DayOfWeek order, Sunday = 0 to Saturday = 6,
                        ' the same order that DayNames is indexed in.
                        Dim stored As Boolean() = {a.Sundays, a.Mondays, a.Tuesdays, a.Wednesdays, a.Thursdays, a.Fridays, a.Saturdays}
                        ' The names of the stored days must be exactly the ticked box's text. For
                        ' example, if CheckBoxDay1 reads "Saturday", only stored(6) may be True,
                        ' and DayNames(6) is "Saturday".
                        Assert.Equal({box.Text}, Enumerable.Range(0, 7).Where(Function(i) stored(i)).Select(Function(i) saturdayFirst.DateTimeFormat.DayNames(i)))
                    Next
                End Using
            Next
        Finally
            ' The original culture is restored even on failure, so later tests on this thread do
            ' not run Saturday-first.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub OKOfTheAssignmentDialogsTakesAllDayAndReportsABadTime()
        For Each d As Form In NewAssignmentDialogs()
            Using d
                Dim find As Func(Of String, Control) = Function(name) d.Controls.Find(name, True)(0)
                Dim allDay As CheckBox = find("CheckBoxAllDay")
                Dim messages As New List(Of String)
                Dim results As New List(Of DialogResult)
                ' an end before the start, then All day: the disabled time boxes count no more
                Harness.WithDialog(Of Form)(Sub() d.ShowDialog(),
                    Sub(f)
                        ' An end time before the start time is entered while All day is off; All
                        ' day is then ticked, so the disabled time boxes must no longer be
                        ' checked.
                        allDay.Checked = False
                        find("MaskedTextBoxTimeFrom").Text = "18:00"
                        find("MaskedTextBoxTimeTo").Text = "08:00"
                        allDay.Checked = True
                        messages.Add(Harness.MessageOf(Sub() CType(find("btnOK"), Button).PerformClick()))
                        results.Add(d.DialogResult)
                        ' If OK left the dialog open, Cancel closes it so that ShowDialog returns
                        ' and the test goes on.
                        If d.DialogResult = DialogResult.None Then d.DialogResult = DialogResult.Cancel
                    End Sub)
                ' an incomplete time: a message, and the dialog stays open
                Harness.WithDialog(Of Form)(Sub() d.ShowDialog(),
                    Sub(f)
                        allDay.Checked = False
                        find("MaskedTextBoxTimeFrom").Text = ""
                        ' An exception from OK is recorded as a message, so the assert on
                        ' messages(1) shows its text.
                        Try
                            messages.Add(Harness.MessageOf(Sub() CType(find("btnOK"), Button).PerformClick()))
                        Catch ex As Exception
                            messages.Add("thrown: " & ex.Message)
                        End Try
                        results.Add(d.DialogResult)
                        ' The dialog is closed with Cancel whatever OK did; the result was
                        ' recorded first.
                        d.DialogResult = DialogResult.Cancel
                    End Sub)
                ' Null means the first OK showed no box. Together with "OK None", the All day OK
                ' succeeded and the incomplete time kept the dialog open with result None.
                Assert.Null(messages(0))
                Assert.StartsWith("Error occured: ", messages(1))
                Assert.Equal("OK None", String.Join(" ", results))
            End Using
        Next
    End Sub
End Class
