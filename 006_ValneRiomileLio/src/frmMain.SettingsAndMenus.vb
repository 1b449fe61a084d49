' Saves and restores the main window's layout, thumbnail sizes, player display mode and warning
' flags in the Visual Basic per-user settings store, and handles the menu and ribbon commands for
' players, assignments, television channels and the server connection. Player thumbnails in
' FlowLayoutPanel1 are tied to players by a Tag holding the player's DBID, and several handlers
' scan that panel to find a player's alive state. The ShowPlayers mode decides whether the panel
' shows every player or only live ones. Changing the mode from the menu saves it at once, and
' IsAliveChanged adds or removes thumbnails only in active-only mode. The assignment and
' television dialogs load data through _server with _clientid, open modally, and write back only
' when the dialog returns OK.
Imports Janus.Windows.TimeLine
Imports Microsoft.Win32
Imports ValneRio.MileLio.Server

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The UI values are applied only when a saved WindowState key exists, so a first run keeps the
    ''' designer defaults. On Error Resume Next makes a value that fails conversion skip only its
    ''' own assignment. The warning flags are read in every case.
    ''' </summary>
    Private Sub ReadApplicationSettings()
        On Error Resume Next
        Dim tmp As String
        ' Default mode for a first run. When saved settings exist, the ShowPlayers value read
        ' further down replaces it.
        ShowPlayers = ShowPlayersMode.ShowAll
        tmp = GetSetting(ccProgramName, "UI", "WindowState", "")
        If tmp <> "" Then
            ' A stored 1 is FormWindowState.Minimized. It is turned into Normal so the window
            ' never opens minimized, while 0 (Normal) and 2 (Maximized) are applied as stored.
            If GetSetting(ccProgramName, "UI", "WindowState", CStr(0)) = 1 Then
                Me.WindowState = FormWindowState.Normal
            Else
                Me.WindowState = GetSetting(ccProgramName, "UI", "WindowState", CStr(0))
            End If
            ' _LastWindowState keeps the last state that was not minimized, and
            ' SaveApplicationSettings writes it in place of Minimized.
            If Me.WindowState <> FormWindowState.Minimized Then
                _LastWindowState = Me.WindowState
            End If
            ' The empty default cannot convert to Integer. If a key is missing, the assignment
            ' raises an error that On Error Resume Next skips, and the splitter keeps its designer
            ' distance.
            Me.SplitContainerTop.SplitterDistance = GetSetting(ccProgramName, "UI", "TopContainerSplitterDistance", "")
            Me.SplitContainerMain.SplitterDistance = GetSetting(ccProgramName, "UI", "MainContainerSplitterDistance", "")
            Me.SplitContainerMiddleRight.SplitterDistance = GetSetting(ccProgramName, "UI", "MiddleContainerSplitterDistance", "")
            Me.ThumbnailSize = GetSetting(ccProgramName, "UI", "ThumbnailSize", "")
            Me.ThumbnailPlayerSize = GetSetting(ccProgramName, "UI", "ThumbnailPlayerSize", "")
            Me.ShowPlayers = GetSetting(ccProgramName, "UI", "ShowPlayers", CStr(1))
            AssignmentInterval = GetSetting(ccProgramName, "UI", "assignmentinterval", "")
        End If
        ' The default "1" converts to True, so each warning is shown until the user turns it off.
        ' Saving writes CStr of the Boolean, which reads back the same way.
        _ShowWarningPlayerModified = GetSetting(ccProgramName, "Warnings", "PlayerModified", CStr(1))
        _ShowWarningPlaylistModified = GetSetting(ccProgramName, "Warnings", "PlaylistModified", CStr(1))
        _ShowWarningTickerModified = GetSetting(ccProgramName, "Warnings", "TickerModified", CStr(1))
    End Sub
    ''' <summary>
    ''' Writes the keys that ReadApplicationSettings reads. A minimized window stores
    ''' _LastWindowState instead, so the next start restores the last visible state. A failed write
    ''' does not stop the remaining writes.
    ''' </summary>
    Private Sub SaveApplicationSettings()
        On Error Resume Next
        If WindowState = FormWindowState.Minimized Then
            SaveSetting(ccProgramName, "UI", "WindowState", CStr(_LastWindowState))
        Else
            SaveSetting(ccProgramName, "UI", "WindowState", CStr(WindowState))
        End If
        SaveSetting(ccProgramName, "UI", "TopContainerSplitterDistance", CStr(SplitContainerTop.SplitterDistance))
        SaveSetting(ccProgramName, "UI", "MainContainerSplitterDistance", CStr(SplitContainerMain.SplitterDistance))
        SaveSetting(ccProgramName, "UI", "MiddleContainerSplitterDistance", CStr(SplitContainerMiddleRight.SplitterDistance))
        SaveSetting(ccProgramName, "UI", "ThumbnailSize", CStr(ThumbnailSize))
        SaveSetting(ccProgramName, "UI", "ThumbnailPlayerSize", CStr(ThumbnailPlayerSize))
        SaveSetting(ccProgramName, "UI", "AssignmentInterval", CStr(AssignmentInterval))
        SaveSetting(ccProgramName, "UI", "ShowPlayers", CStr(ShowPlayers))
        SaveSetting(ccProgramName, "Warnings", "PlayerModified", CStr(_ShowWarningPlayerModified))
        SaveSetting(ccProgramName, "Warnings", "PlaylistModified", CStr(_ShowWarningPlaylistModified))
        SaveSetting(ccProgramName, "Warnings", "TickerModified", CStr(_ShowWarningTickerModified))
    End Sub

    ''' <summary>
    ''' Sets the per-player commands from the alive state of the selected player's thumbnail. If no
    ''' thumbnail carries that player's DBID, for example in active-only mode, the items keep
    ''' whatever Enabled state they already had.
    ''' </summary>
    Private Sub ToolStripMenuItemPlayersSpecialActions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPlayersSpecialActions.Click
        Dim node As TreeNode
        Dim player As Server.Player
        Dim ptn As PlayerThumbnail
        node = Me.tvPlayers.SelectedNode
        If Not node Is Nothing Then
            If Not node.Tag Is Nothing AndAlso TypeOf node.Tag Is Server.Player Then
                player = node.Tag
                With FlowLayoutPanel1
                    ' The loop variable is typed PlayerThumbnail, so every control in the panel
                    ' must be one. The match uses the Tag, which holds the player's DBID.
                    For Each ptn In .Controls
                        If ptn.Tag = player.DBID Then
                            If ptn.IsAlive Then
                                Me.ToolStripMenuItemPlayersReboot.Enabled = True
                                Me.ToolStripMenuItemPlayersStartViewer.Enabled = True
                                Me.ToolStripMenuItemPlayersStopViewer.Enabled = True
                                Me.ToolStripMenuItemPlayersRestartSoftware.Enabled = True
                                Me.ToolStripMenuItemPlayersShutdown.Enabled = True
                                ' Folder synchronization is offered only for a live player that
                                ' also has FolderSynchronization set. The other commands need only
                                ' the player to be alive.
                                Me.ToolStripMenuItemSynchronizeFolder.Enabled = player.FolderSynchronization
                            Else
                                Me.ToolStripMenuItemPlayersReboot.Enabled = False
                                Me.ToolStripMenuItemPlayersStartViewer.Enabled = False
                                Me.ToolStripMenuItemPlayersStopViewer.Enabled = False
                                Me.ToolStripMenuItemPlayersRestartSoftware.Enabled = False
                                Me.ToolStripMenuItemPlayersShutdown.Enabled = False
                                Me.ToolStripMenuItemSynchronizeFolder.Enabled = False
                            End If
                        End If
                    Next ptn
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Changes the panel only in active-only mode. A player going alive gets a new thumbnail if
    ''' none exists yet, and a player going dead has its first matching thumbnail removed and
    ''' disposed. In ShowAll mode the panel is left unchanged.
    ''' </summary>
    Public Sub IsAliveChanged(ByVal Player As Server.Player, ByVal IsAlive As Boolean)
        If ShowPlayers = ShowPlayersMode.ShowActiveOnly Then
            Dim ptn As PlayerThumbnail
            If IsAlive Then
                ' ContainsKey matches on the control's Name. The loop below also matches on the
                ' Tag, so a thumbnail whose Name is not the DBID still counts as present and no
                ' duplicate is added.
                If Not FlowLayoutPanel1.Controls.ContainsKey(CStr(Player.DBID)) Then
                    Dim playerFound As Boolean
                    playerFound = False
                    With FlowLayoutPanel1
                        For Each ptn In .Controls
                            If ptn.Tag = Player.DBID Then
                                playerFound = True
                                Exit For
                            End If
                        Next ptn
                    End With
                    If Not playerFound Then
                        Dim newptn As New PlayerThumbnail
                        With newptn
                            .Tag = Player.DBID
                            .Server = _server
                            .Player = Player
                            .Playlists = _server.Playlists(_clientid)
                            .Tickers = _server.Tickers(_clientid)
                            .PlayerName = Player.Name
                            .ParentObject = Me
                            ' The size scales with _ToolStripMenuItemSize plus one. A value of 0
                            ' gives the base size, and a value of 1 gives twice the base width and
                            ' height.
                            .Width = ccMainThumbnailSizeWidth * (_ToolStripMenuItemSize + 1)
                            .Height = ccMainThumbnailSizeHeight * (_ToolStripMenuItemSize + 1)
                            FlowLayoutPanel1.Controls.Add(newptn)
                        End With
                    End If
                End If
            ElseIf ShowPlayers = ShowPlayersMode.ShowActiveOnly Then
                With FlowLayoutPanel1
                    For Each ptn In .Controls
                        If ptn.Tag = Player.DBID Then
                            ' The loop exits right after Remove, because changing Controls during
                            ' For Each would break the enumeration. Dispose releases the removed
                            ' control.
                            FlowLayoutPanel1.Controls.Remove(ptn)
                            ptn.Dispose()
                            Exit For
                        End If
                    Next ptn
                End With
            End If
        End If
    End Sub
    ''' <summary>
    ''' Searches by display name rather than DBID and returns the first match. A player with no
    ''' thumbnail, as can happen in active-only mode, reports False.
    ''' </summary>
    Public Function PlayerIsAlive(ByVal playername As String) As Boolean
        Dim ptn As PlayerThumbnail
        With FlowLayoutPanel1
            For Each ptn In .Controls
                If ptn.PlayerName = playername Then
                    Return ptn.IsAlive
                End If
            Next ptn
        End With
        Return False
    End Function

    ''' <summary>
    ''' Opens the assignment editor for a selected player or group node and ignores any other node.
    ''' The Finally block resets the cursor on every path, including errors, which are shown in a
    ''' message box.
    ''' </summary>
    Private Sub ToolStripMenuItemAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAssignments.Click
        Try
            Dim node As TreeNode
            Dim editor As AssignmentEditor
            Dim player As Server.Player
            Dim group As Server.Group
            Dim assignment As Server.Assignment
            Dim assignments As Collection
            Dim editor2 As AssignmentEditor
            node = Me.tvPlayers.SelectedNode
            If Not node Is Nothing Then
                If Not node.Tag Is Nothing Then
                    If TypeOf node.Tag Is Server.Player Then
                        Me.Cursor = Cursors.WaitCursor
                        player = node.Tag
                        editor = New AssignmentEditor
                        With editor
                            .Player = player
                            .Playlists = _playlists
                            .Tickers = _tickers
                            ' A player's assignments are fetched directly by its DBID. For a
                            ' group, the list is built by filtering all of the client's
                            ' assignments.
                            .Assignments = _server.Assignments(_clientid, player.DBID, False)
                            ._fmain = Me
                            ._server = _server
                            ._CanSave = True
                        End With
                        Me.Cursor = Cursors.Default
                        If editor.ShowDialog(Me) = DialogResult.OK Then
                            If editor.Changed Then
                                Me.Cursor = Cursors.WaitCursor
                                ' The group argument is 0 here and the player argument is 0 in the
                                ' group branch, so only one of the two ids is set on each save.
                                _server.SaveAssignments(_clientid, 0, player.DBID, editor.Assignments)
                                Me.Cursor = Cursors.Default
                            End If
                        End If
                        ' A form shown with ShowDialog is not disposed when it closes, so the
                        ' editor is disposed explicitly.
                        editor.Dispose()
                        Me.Cursor = Cursors.Default
                    ElseIf TypeOf node.Tag Is Server.Group Then
                        Me.Cursor = Cursors.WaitCursor
                        group = node.Tag
                        editor2 = New AssignmentEditor
                        With editor2
                            .Group = group
                            .Playlists = _playlists
                            .Tickers = _tickers
                            assignments = New Collection
                            ' Group assignments are matched by the group's Name, not its DBID.
                            For Each assignment In _server.Assignments(_clientid)
                                If assignment.Group = group.Name Then
                                    assignments.Add(assignment)
                                End If
                            Next assignment
                            .Assignments = assignments
                            ._fmain = Me
                            ._server = _server
                            ._CanSave = True
                        End With
                        Me.Cursor = Cursors.Default
                        If editor2.ShowDialog(Me) = DialogResult.OK Then
                            If editor2.Changed Then
                                Me.Cursor = Cursors.WaitCursor
                                _server.SaveAssignments(_clientid, group.DBID, 0, editor2.Assignments)
                                Me.Cursor = Cursors.Default
                            End If
                        End If
                        editor2.Dispose()
                        Me.Cursor = Cursors.Default
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Copies every non-Nothing entry of _players, a Collection indexed from 1, into a new
    ''' collection and hands it to the software distribution dialog.
    ''' </summary>
    Private Sub ToolStripMenuItemDistributeSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim editor As New frmSoftwareDistribution
        Dim players As New Collection
        With editor
            Dim i As Integer
            Dim p As Player
            For i = 1 To _players.Count
                p = _players(i)
                If Not p Is Nothing Then
                    players.Add(p)
                End If
            Next i
            .Server = _server
            .Players = players
            .ShowDialog()
        End With
    End Sub

    Private Sub ToolStripMenuItemVisitWebsite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        ' Failures to launch the browser are ignored.
        Process.Start(ccOEMWebsiteURL)
    End Sub
    Private Sub ToolStripMenuItemCheckForUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        ' The query string carries a fixed product code, the language constant and this form's
        ' ProductVersion.
        Process.Start(ccCheckForUpdatesURL & "?ProductCode=IP10ENT&Language=" & ccLanguage & "&Version=" & Me.ProductVersion)
    End Sub
    Private Sub ToolStripMenuItemHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        ' Help opens only when a help URL is set, so an empty constant makes this item do nothing.
        If ccOEMWebsiteHelpURL.Length > 0 Then
            Process.Start(ccOEMWebsiteHelpURL)
        End If
    End Sub
    ''' <summary>
    ''' Loads the channel range and each channel's value from server settings into the editor's
    ''' properties. After OK it saves them back and refreshes with GetServerSettings.
    ''' </summary>
    Private Sub ToolStripMenuItemTelevisionOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim editor As New frmTelevisionOptions
        Dim tvoptions As TelevisionOptions
        Dim channels As Collection
        Dim chn As String
        Dim i As Integer
        tvoptions = editor.Properties
        chn = _server.GetSetting(_clientid, "Minimum television channel")
        If Not IsDBNull(chn) Then
            ' A missing or non-numeric setting leaves the editor's own default bound in place.
            If IsNumeric(chn) Then
                tvoptions.MinimumChannel = CShort(chn)
            End If
        End If
        chn = _server.GetSetting(_clientid, "Maximum television channel")
        If Not IsDBNull(chn) Then
            If IsNumeric(chn) Then
                tvoptions.MaximumChannel = CShort(chn)
            End If
        End If
        channels = New Collection
        ' Each channel number in the range becomes a Collection key. With min 2 and max 4 the keys
        ' are "2", "3" and "4". If min is above max, the collection stays empty.
        For i = tvoptions.MinimumChannel To tvoptions.MaximumChannel
            chn = _server.GetSetting(_clientid, "Television channel " & CStr(i))
            If Not chn Is Nothing Then
                channels.Add(chn, CStr(i))
            Else
                ' An unset channel is stored as an empty string, so every number in the range has
                ' an entry for the editor.
                channels.Add("", CStr(i))
            End If
        Next i
        tvoptions.Channels = channels
        With editor
            If .ShowDialog = DialogResult.OK Then
                tvoptions = .Properties
                _server.SaveSetting(_clientid, "Minimum television channel", CStr(tvoptions.MinimumChannel))
                _server.SaveSetting(_clientid, "Maximum television channel", CStr(tvoptions.MaximumChannel))
                ' The range comes from the edited properties, so a widened range saves only the
                ' numbers the Channels collection actually holds.
                For i = tvoptions.MinimumChannel To tvoptions.MaximumChannel
                    If tvoptions.Channels.Contains(CStr(i)) Then
                        _server.SaveSetting(_clientid, "Television channel " & CStr(i), CStr(tvoptions.Channels(CStr(i))))
                    End If
                Next i
                GetServerSettings()
            End If
        End With
    End Sub
    Private Sub AllPlayersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllPlayersToolStripMenuItem.Click
        Dim i As Integer
        Dim player As Player
        ' The mode is saved immediately, not only when the form closes, so the choice survives an
        ' abnormal exit.
        ShowPlayers = ShowPlayersMode.ShowAll
        SaveSetting(ccProgramName, "UI", "ShowPlayers", CStr(ShowPlayers))
        ' Holds the player-list lock so another thread holding the same lock cannot change the list
        ' during the loop.
        SyncLock _playersSyncRoot
            For i = 1 To _players.Count
                player = _players(i)
                ' Thumbnails are added with the alive flag set to False. Any live state has to
                ' arrive through later updates.
                AddPlayerThumbnailThread(player, False)
            Next i
        End SyncLock
    End Sub
    Private Sub ActivePlayersOnlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivePlayersOnlyToolStripMenuItem.Click
        ShowPlayers = ShowPlayersMode.ShowActiveOnly
        SaveSetting(ccProgramName, "UI", "ShowPlayers", CStr(ShowPlayers))
        ' Dead thumbnails are first collected into todelete, because removing controls while
        ' enumerating Controls would break the loop.
        Dim todelete As New Collection
        Dim ptn As PlayerThumbnail
        For Each ptn In FlowLayoutPanel1.Controls
            If Not ptn.IsAlive Then
                todelete.Add(ptn)
            End If
        Next ptn
        For Each ptn In todelete
            FlowLayoutPanel1.Controls.Remove(ptn)
        Next ptn
    End Sub
    ''' <summary>
    ''' Rebuilds the thumbnail panel for the current mode while holding the player-list lock.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Dim player As Player
        Dim i As Integer
        SyncLock _playersSyncRoot
            Select Case ShowPlayers
                Case ShowPlayersMode.ShowAll
                    ClearPlayerThumbnails()
                    For i = 1 To _players.Count
                        player = _players(i)
                        ' In ShowAll mode, a player counts as alive when _playerAliveTimestamps
                        ' has a key equal to its DBID as a string.
                        AddPlayerThumbnailThread(player, _playerAliveTimestamps.Contains(CStr(player.DBID)))
                    Next i
                Case ShowPlayersMode.ShowActiveOnly
                    Dim active As New Collection
                    Dim j As Integer
                    Dim player2 As Player
                    Dim ptn As PlayerThumbnail
                    ' The live players are gathered before ClearPlayerThumbnails runs, because
                    ' their IsAlive state is read from the thumbnails that clearing removes. A
                    ' player is kept only if its thumbnail is alive and it also has an alive
                    ' timestamp.
                    For j = 1 To _players.Count
                        player2 = _players(j)
                        For Each ptn In FlowLayoutPanel1.Controls
                            If player2.DBID = ptn.Player.DBID Then
                                If ptn.IsAlive And _playerAliveTimestamps.Contains(CStr(player2.DBID)) Then
                                    active.Add(player2)
                                End If
                            End If
                        Next ptn
                    Next j
                    ClearPlayerThumbnails()
                    For Each player In active
                        AddPlayerThumbnailThread(player, True)
                    Next player
            End Select
        End SyncLock
    End Sub
    Private Sub ButtonCommandFileConnect_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandFileConnect.Click
        ' Only sets the flag. No connection is made in this handler.
        _canconnect = True
    End Sub
    Private Sub ButtonCommandFileDisconnect_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandFileDisconnect.Click
        ' The flag is cleared before DisconnectServer runs, and the log line is written
        ' afterwards.
        _canconnect = False
        DisconnectServer()
        OutputWindowApplication.Add("Disconnected from server")
    End Sub
End Class
