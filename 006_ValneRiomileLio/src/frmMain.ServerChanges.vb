' Mirrors server-side changes to players, groups, playlists, tickers and assignments into the main
' form's tree views, tab pages and thumbnail panel. Each *Thread method wraps the changed object
' in an event-args instance and queues the matching handler with BeginInvoke. The handler then
' runs later on the form's thread, with o set to the form and e to those args. Handlers find the
' affected tree node and patch or remove it. They re-fetch the cached _players, _playlists or
' _tickers list from _server for _clientid and push the fresh list into open PlayerTab and
' GroupTab pages and thumbnails. Most handlers finish with SetControls.
Imports ValneRio.MileLio.Server

Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Lock object around the reassignment of _players, which both ChangePlayer and DeletePlayer
    ''' replace with a fresh copy from the server.
    ''' </summary>
    Private ReadOnly _playersSyncRoot As New Object()

    ''' <summary>
    ''' Runs on the UI thread with e holding a PlayerEventArgs. It renames the player's tree node,
    ''' any output-window tab showing that player and its thumbnail, then refreshes _players and
    ''' calls SetControls.
    ''' </summary>
    Private Sub ChangePlayer(ByVal o As Object, ByVal e As EventArgs)
        ' The implicit narrowing cast needs e to be a PlayerEventArgs; any other EventArgs type
        ' throws InvalidCastException here.
        Dim PlayerEventArgs As PlayerEventArgs = e
        Dim oTreeNode As TreeNode = Nothing
        ' Only top-level nodes of tvPlayers are scanned, and nodes whose Tag is not a Player, such
        ' as group nodes, are skipped. A match is made by DBID rather than by the Tag object
        ' itself.
        For Each tn As TreeNode In tvPlayers.Nodes
            If TypeOf tn.Tag Is Server.Player Then
                If CType(tn.Tag, Server.Player).DBID = PlayerEventArgs.Value.DBID Then
                    oTreeNode = tn
                    Exit For
                End If
            End If
        Next
        ' The refetch takes _playersSyncRoot, the same lock DeletePlayer uses for this assignment.
        SyncLock _playersSyncRoot
            _players = _server.Players(_clientid)
        End SyncLock
        If Not oTreeNode Is Nothing Then
            oTreeNode.Text = PlayerEventArgs.Value.Name
            ' Concatenating with "" turns a Nothing description into an empty string, so null and
            ' empty both count as absent. For example, name "Lobby" with description "Front desk"
            ' gives "Lobby (Front desk)", and with no description just "Lobby".
            If PlayerEventArgs.Value.Description & "" <> "" Then
                oTreeNode.Text &= " (" & PlayerEventArgs.Value.Description & ")"
            End If
        End If
        ' Update Outputwindow Tabs
        For Each tabPage As TabPage In TabControlOutputs.TabPages
            ' An OutputWindow is found only as a direct child of a tab page, and its tab caption
            ' gets the bare name without the description.
            For Each ctrl As Control In tabPage.Controls
                If TypeOf ctrl Is OutputWindow Then
                    Dim OutputWindow As OutputWindow = ctrl
                    If OutputWindow.PlayerID = PlayerEventArgs.Value.DBID Then
                        tabPage.Text = PlayerEventArgs.Value.Name
                    End If
                End If
            Next
        Next

        With FlowLayoutPanel1
            ' The loop treats every control in FlowLayoutPanel1 as a PlayerThumbnail and matches
            ' one through its Tag holding the player's DBID.
            For Each PlayerThumbnail As PlayerThumbnail In .Controls
                If PlayerThumbnail.Tag = PlayerEventArgs.Value.DBID Then
                    PlayerThumbnail.PlayerName = PlayerEventArgs.Value.Name
                    ' Both the display name and the whole Player object are replaced, and the loop
                    ' stops at the first matching thumbnail.
                    PlayerThumbnail.Player = PlayerEventArgs.Value
                    Exit For
                End If
            Next
        End With
        ' Called last so it sees the refreshed _players and the renamed nodes and tabs.
        SetControls()
    End Sub

    ''' <summary>
    ''' Callable from any thread. The array supplies the two EventHandler arguments, Me as sender
    ''' and the PlayerEventArgs as e, and BeginInvoke returns at once while DeletePlayer runs later
    ''' on the form's thread.
    ''' </summary>
    Public Sub DeletePlayerThread(ByVal value As Server.Player)
        Dim aObj(1) As Object
        aObj(0) = Me
        Dim playereventargs As New PlayerEventArgs(value)
        aObj(1) = playereventargs
        Me.BeginInvoke(New EventHandler(AddressOf DeletePlayer), aObj)
    End Sub

    ''' <summary>
    ''' Removes the player's tree node, its PlayerTab and its thumbnail, then refreshes _players.
    ''' Any exception is reported in a message box instead of leaving the queued call.
    ''' </summary>
    Private Sub DeletePlayer(ByVal o As Object, ByVal e As EventArgs)
        Try
            Dim playereventargs As PlayerEventArgs = e
            Dim oTreeNode As TreeNode = Nothing
            For Each tn As TreeNode In tvPlayers.Nodes
                If TypeOf tn.Tag Is Server.Player Then
                    If CType(tn.Tag, Server.Player).DBID = playereventargs.Value.DBID Then
                        oTreeNode = tn
                        Exit For
                    End If
                End If
            Next
            ' Finding no node is tolerated, and the tab and thumbnail cleanup still runs.
            If Not oTreeNode Is Nothing Then
                oTreeNode.Remove()
            End If

            ' Update PlayerTabs
            For Each tabPage As TabPage In TabControlMain.TabPages
                ' PlayerTab pages are matched through the Player they hold, by DBID.
                If TypeOf tabPage Is PlayerTab Then
                    Dim PlayerTab As PlayerTab = tabPage
                    Dim Player As Server.Player = PlayerTab.Player
                    If Player.DBID = playereventargs.Value.DBID Then TabControlMain.TabPages.Remove(tabPage)
                End If
            Next

            With FlowLayoutPanel1
                For Each PlayerThumbnail As PlayerThumbnail In .Controls
                    If PlayerThumbnail.Tag = playereventargs.Value.DBID Then
                        ' Exit For right after the removal stops the loop from going on over the
                        ' changed Controls collection.
                        .Controls.Remove(PlayerThumbnail)
                        Exit For
                    End If
                Next
            End With
            ' _players is replaced only after the UI no longer shows the deleted player.
            SyncLock _playersSyncRoot
                _players = _server.Players(_clientid)
            End SyncLock
            SetControls()
        Catch ex As Exception
            ' ccProgramName becomes the message box title, and the message carries the exception
            ' text.
            MsgBox("Error while deleting player. " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ccProgramName)
        End Try

    End Sub

    ''' <summary>
    ''' Same marshalling as DeletePlayerThread, queuing AddGroup with a GroupEventArgs.
    ''' </summary>
    Public Sub AddGroupThread(ByVal value As Server.Group)
        Dim aObj(1) As Object
        aObj(0) = Me
        Dim GroupEventArgs As New GroupEventArgs(value)
        aObj(1) = GroupEventArgs
        Me.BeginInvoke(New EventHandler(AddressOf AddGroup), aObj)
    End Sub

    ''' <summary>
    ''' Adds a top-level group node keyed by the group's DBID and tags it with the Group, so the
    ''' DBID scans in ChangeGroup and DeleteGroup can find it.
    ''' </summary>
    Private Sub AddGroup(ByVal o As Object, ByVal e As EventArgs)
        Dim GroupEventArgs As GroupEventArgs = e
        Dim oTreeNode As TreeNode = tvPlayers.Nodes.Add(GroupEventArgs.Value.DBID, GroupEventArgs.Value.Name)
        oTreeNode.Tag = GroupEventArgs.Value
        oTreeNode.ImageKey = "Group"
        oTreeNode.SelectedImageKey = "Group"
        ' When the added group's name equals _lastcreatedgroup, the node is selected,
        ' OpenPlayersTreeNode is called, and the marker is cleared so a later group with the same
        ' name is not auto-selected. For example, with the marker "Floor 2", only the add for
        ' "Floor 2" selects its node; other groups are just listed.
        If _lastcreatedgroup = GroupEventArgs.Value.Name Then
            tvPlayers.SelectedNode = oTreeNode
            _lastcreatedgroup = ""
            OpenPlayersTreeNode()
        End If
    End Sub

    ''' <summary>
    ''' Queues ChangeGroup on the form's thread with the changed Group.
    ''' </summary>
    Public Sub ChangeGroupThread(ByVal value As Server.Group)
        Dim aObj(1) As Object
        aObj(0) = Me
        Dim GroupEventArgs As New GroupEventArgs(value)
        aObj(1) = GroupEventArgs
        Me.BeginInvoke(New EventHandler(AddressOf ChangeGroup), aObj)
    End Sub

    ''' <summary>
    ''' Renames the group's top-level node, appending the description in parentheses when present.
    ''' Unlike ChangePlayer, no cached list or tab is refreshed and SetControls is not called.
    ''' </summary>
    Private Sub ChangeGroup(ByVal o As Object, ByVal e As EventArgs)
        Dim GroupEventArgs As GroupEventArgs = e
        Dim oTreeNode As TreeNode = Nothing
        For Each tn As TreeNode In tvPlayers.Nodes
            If TypeOf tn.Tag Is Server.Group Then
                If CType(tn.Tag, Server.Group).DBID = GroupEventArgs.Value.DBID Then
                    oTreeNode = tn
                    Exit For
                End If
            End If
        Next
        If Not oTreeNode Is Nothing Then
            oTreeNode.Text = GroupEventArgs.Value.Name
            If GroupEventArgs.Value.Description & "" <> "" Then
                oTreeNode.Text &= " (" & GroupEventArgs.Value.Description & ")"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Queues DeleteGroup on the form's thread with the removed Group.
    ''' </summary>
    Public Sub DeleteGroupThread(ByVal value As Server.Group)
        Dim aObj(1) As Object
        aObj(0) = Me
        Dim GroupEventArgs As New GroupEventArgs(value)
        aObj(1) = GroupEventArgs
        Me.BeginInvoke(New EventHandler(AddressOf DeleteGroup), aObj)
    End Sub

    ''' <summary>
    ''' Removes the group's node and any GroupTab whose Group has the same DBID.
    ''' </summary>
    Private Sub DeleteGroup(ByVal o As Object, ByVal e As EventArgs)
        Dim GroupEventArgs As GroupEventArgs = e
        Dim oTreeNode As TreeNode = Nothing
        For Each tn As TreeNode In tvPlayers.Nodes
            If TypeOf tn.Tag Is Server.Group Then
                If CType(tn.Tag, Server.Group).DBID = GroupEventArgs.Value.DBID Then
                    oTreeNode = tn
                    Exit For
                End If
            End If
        Next
        If Not oTreeNode Is Nothing Then
            oTreeNode.Remove()
        End If

        ' Update GroupTabs
        For Each tabPage As TabPage In TabControlMain.TabPages
            If TypeOf tabPage Is GroupTab Then
                Dim GroupTab As GroupTab = tabPage
                Dim Group As Server.Group = GroupTab.Group
                If Group.DBID = GroupEventArgs.Value.DBID Then TabControlMain.TabPages.Remove(tabPage)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Passes EventArgs.Empty because PopulatePlaylists reads nothing from e.
    ''' </summary>
    Private Sub PopulatePlaylistsThread()
        Dim aObj(1) As Object
        aObj(0) = Me
        aObj(1) = EventArgs.Empty
        Me.BeginInvoke(New EventHandler(AddressOf PopulatePlaylists), aObj)
    End Sub

    ''' <summary>
    ''' Fetches all playlists and files each one under a category node. Nodes(0) takes Audio lists
    ''' and Nodes(1) Video lists, so both category nodes must already exist.
    ''' </summary>
    Private Sub PopulatePlaylists(ByVal o As Object, ByVal e As EventArgs)
        tvPlaylists.Sort()
        tvPlaylists.ExpandAll()
        _playlists = _server.Playlists(_clientid)
        For Each Playlist As Server.Playlist In _playlists
            Dim oTreeNode As TreeNode
            If Playlist.Type = mileLioType.Video Then
                ' The node key is the DBID, which ChangePlaylist and DeletePlaylist later use to
                ' look the node up with CStr(DBID).
                oTreeNode = tvPlaylists.Nodes(1).Nodes.Add(Playlist.DBID, Playlist.Name)
                oTreeNode.ImageKey = "Video"
                oTreeNode.SelectedImageKey = "Video"
            ElseIf Playlist.Type = mileLioType.Audio Then
                oTreeNode = tvPlaylists.Nodes(0).Nodes.Add(Playlist.DBID, Playlist.Name)
                oTreeNode.ImageKey = "Audio"
                oTreeNode.SelectedImageKey = "Audio"
            End If
            ' The description is appended as for players, and the Tag is set afterwards so the
            ' node carries its Playlist.
            If Playlist.Description & "" <> "" Then
                oTreeNode.Text &= " (" & Playlist.Description & ")"
            End If
            oTreeNode.Tag = Playlist
        Next
        ' Selects the first category node when any exist, and the final ExpandAll opens the
        ' categories with their new children.
        If tvPlaylists.Nodes.Count > 0 Then tvPlaylists.SelectedNode = tvPlaylists.Nodes(0)
        tvPlaylists.ExpandAll()
    End Sub

    ''' <summary>
    ''' Queues AddPlaylist on the form's thread with the new Playlist.
    ''' </summary>
    Public Sub AddPlaylistThread(ByVal value As Server.Playlist)
        Dim aObj(1) As Object
        aObj(0) = Me
        Dim PlaylistEventArgs As New PlaylistEventArgs(value)
        aObj(1) = PlaylistEventArgs
        Me.BeginInvoke(New EventHandler(AddressOf AddPlaylist), aObj)
    End Sub

    ''' <summary>
    ''' Adds the new playlist's node under its category without a description. It then re-fetches
    ''' _playlists and hands the fresh list to every open PlayerTab and GroupTab and to each
    ''' thumbnail.
    ''' </summary>
    Private Sub AddPlaylist(ByVal o As Object, ByVal e As EventArgs)
        Dim PlaylistEventArgs As PlaylistEventArgs = e
        Dim oTreeNode As TreeNode
        If PlaylistEventArgs.Value.Type = mileLioType.Video Then
            oTreeNode = tvPlaylists.Nodes(1).Nodes.Add(PlaylistEventArgs.Value.DBID, PlaylistEventArgs.Value.Name)
            oTreeNode.ImageKey = "Video"
            oTreeNode.SelectedImageKey = "Video"
        ElseIf PlaylistEventArgs.Value.Type = mileLioType.Audio Then
            oTreeNode = tvPlaylists.Nodes(0).Nodes.Add(PlaylistEventArgs.Value.DBID, PlaylistEventArgs.Value.Name)
            oTreeNode.ImageKey = "Audio"
            oTreeNode.SelectedImageKey = "Audio"
        End If
        ' Re-fetched from the server rather than appending e.Value, so the cache holds the
        ' server's full list.
        _playlists = _server.Playlists(_clientid)
        oTreeNode.Tag = PlaylistEventArgs.Value
        ' Same last-created selection as AddGroup, using _lastcreatedplaylist and
        ' OpenPlaylistsTreeNode.
        If _lastcreatedplaylist = PlaylistEventArgs.Value.Name Then
            tvPlaylists.SelectedNode = oTreeNode
            _lastcreatedplaylist = ""
            OpenPlaylistsTreeNode()
        End If
        For Each tabPage As TabPage In TabControlMain.TabPages
            If TypeOf tabPage Is PlayerTab Then
                Dim PlayerTab As PlayerTab = tabPage
                PlayerTab.Playlists = _playlists
            ElseIf TypeOf tabPage Is GroupTab Then
                Dim GroupTab As GroupTab = tabPage
                GroupTab.Playlists = _playlists
            End If
        Next
        For Each PlayerThumbnail As PlayerThumbnail In FlowLayoutPanel1.Controls
            PlayerThumbnail.Playlists = _playlists
        Next
        SetControls()
    End Sub

    ''' <summary>
    ''' Queues ChangePlaylist on the form's thread with the changed Playlist.
    ''' </summary>
    Public Sub ChangePlaylistThread(ByVal value As Server.Playlist)
        Dim aObj(1) As Object
        aObj(0) = Me
        Dim PlaylistEventArgs As New PlaylistEventArgs(value)
        aObj(1) = PlaylistEventArgs
        Me.BeginInvoke(New EventHandler(AddressOf ChangePlaylist), aObj)
    End Sub

    ''' <summary>
    ''' Looks the node up by its DBID key under the category for its type. Nodes(key) returns
    ''' Nothing when no child has that key, which the check below handles.
    ''' </summary>
    Private Sub ChangePlaylist(ByVal o As Object, ByVal e As EventArgs)
        Dim PlaylistEventArgs As PlaylistEventArgs = e
        Dim oTreeNode As TreeNode
        If PlaylistEventArgs.Value.Type = mileLioType.Video Then
            oTreeNode = tvPlaylists.Nodes(1).Nodes(CStr(PlaylistEventArgs.Value.DBID))
        ElseIf PlaylistEventArgs.Value.Type = mileLioType.Audio Then
            oTreeNode = tvPlaylists.Nodes(0).Nodes(CStr(PlaylistEventArgs.Value.DBID))
        End If
        ' The refresh comes before the loops below so the tabs and thumbnails receive the updated
        ' list.
        _playlists = _server.Playlists(_clientid)
        If Not oTreeNode Is Nothing Then
            oTreeNode.Text = PlaylistEventArgs.Value.Name
            If PlaylistEventArgs.Value.Description & "" <> "" Then
                oTreeNode.Text &= " (" & PlaylistEventArgs.Value.Description & ")"
            End If
        End If
        For Each tabPage As TabPage In TabControlMain.TabPages
            If TypeOf tabPage Is PlayerTab Then
                Dim PlayerTab As PlayerTab = tabPage
                PlayerTab.Playlists = _playlists
            ElseIf TypeOf tabPage Is GroupTab Then
                Dim GroupTab As GroupTab = tabPage
                GroupTab.Playlists = _playlists
            End If
        Next
        For Each PlayerThumbnail As PlayerThumbnail In FlowLayoutPanel1.Controls
            PlayerThumbnail.Playlists = _playlists
        Next
    End Sub

    ''' <summary>
    ''' Queues DeletePlaylist on the form's thread with the removed Playlist.
    ''' </summary>
    Public Sub DeletePlaylistThread(ByVal value As Server.Playlist)
        Dim aObj(1) As Object
        aObj(0) = Me
        Dim PlaylistEventArgs As New PlaylistEventArgs(value)
        aObj(1) = PlaylistEventArgs
        Me.BeginInvoke(New EventHandler(AddressOf DeletePlaylist), aObj)
    End Sub

    ''' <summary>
    ''' Removes the playlist's node and any PlaylistTab showing it, then refreshes _playlists and
    ''' hands it out again. Errors end in a message box.
    ''' </summary>
    Private Sub DeletePlaylist(ByVal o As Object, ByVal e As EventArgs)
        Try
            Dim PlaylistEventArgs As PlaylistEventArgs = e
            Dim oTreeNode As TreeNode
            If PlaylistEventArgs.Value.Type = mileLioType.Video Then
                oTreeNode = tvPlaylists.Nodes(1).Nodes(CStr(PlaylistEventArgs.Value.DBID))
            ElseIf PlaylistEventArgs.Value.Type = mileLioType.Audio Then
                oTreeNode = tvPlaylists.Nodes(0).Nodes(CStr(PlaylistEventArgs.Value.DBID))
            End If
            If Not oTreeNode Is Nothing Then
                oTreeNode.Remove()
            End If

            ' Update PlaylistTabs
            For Each tabPage As TabPage In TabControlMain.TabPages
                If TypeOf tabPage Is PlaylistTab Then
                    Dim PlaylistTab As PlaylistTab = tabPage
                    Dim Playlist As Server.Playlist = PlaylistTab.Playlist
                    If Playlist.DBID = PlaylistEventArgs.Value.DBID Then TabControlMain.TabPages.Remove(tabPage)
                End If
            Next
            ' Re-fetched after the tab removal, so the lists pushed to PlayerTab, GroupTab and
            ' thumbnails come from the server's current set.
            _playlists = _server.Playlists(_clientid)
            For Each tabPage As TabPage In TabControlMain.TabPages
                If TypeOf tabPage Is PlayerTab Then
                    Dim PlayerTab As PlayerTab = tabPage
                    PlayerTab.Playlists = _playlists
                ElseIf TypeOf tabPage Is GroupTab Then
                    Dim GroupTab As GroupTab = tabPage
                    GroupTab.Playlists = _playlists
                End If
            Next
            For Each PlayerThumbnail As PlayerThumbnail In FlowLayoutPanel1.Controls
                PlayerThumbnail.Playlists = _playlists
            Next
            SetControls()
        Catch ex As Exception
            MsgBox("Error while deleting playlist. " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Passes EventArgs.Empty because PopulateTickers reads nothing from e.
    ''' </summary>
    Private Sub PopulateTickersThread()
        Dim aObj(1) As Object
        aObj(0) = Me
        aObj(1) = EventArgs.Empty
        Me.BeginInvoke(New EventHandler(AddressOf PopulateTickers), aObj)
    End Sub

    ''' <summary>
    ''' Fills tvTickers with flat top-level nodes keyed by DBID. Each shows the name plus an
    ''' optional description and is tagged with its Ticker.
    ''' </summary>
    Private Sub PopulateTickers(ByVal o As Object, ByVal e As EventArgs)
        _tickers = _server.Tickers(_clientid)
        For Each Ticker As Server.Ticker In _tickers
            Dim oTreeNode As TreeNode = tvTickers.Nodes.Add(Ticker.DBID, Ticker.Name)
            If Ticker.Description & "" <> "" Then
                oTreeNode.Text &= " (" & Ticker.Description & ")"
            End If
            oTreeNode.Tag = Ticker
            oTreeNode.ImageKey = "Ticker"
            oTreeNode.SelectedImageKey = "Ticker"
        Next
        ' The first node is selected before Sort, so after sorting the selection stays on that
        ' node, which need not be the top row.
        If tvTickers.Nodes.Count > 0 Then tvTickers.SelectedNode = tvTickers.Nodes(0)
        tvTickers.Sort()
    End Sub

    ''' <summary>
    ''' Queues AddTicker on the form's thread with the new Ticker.
    ''' </summary>
    Public Sub AddTickerThread(ByVal value As Server.Ticker)
        Dim aObj(1) As Object
        aObj(0) = Me
        Dim TickerEventArgs As New TickerEventArgs(value)
        aObj(1) = TickerEventArgs
        Me.BeginInvoke(New EventHandler(AddressOf AddTicker), aObj)
    End Sub

    ''' <summary>
    ''' Mirrors AddPlaylist for tickers. The node is added first, _tickers is re-fetched, and a
    ''' last-created ticker is selected via _lastcreatedticker and OpenTickersTreeNode. The new list
    ''' is then pushed to PlayerTab, GroupTab and thumbnails.
    ''' </summary>
    Private Sub AddTicker(ByVal o As Object, ByVal e As EventArgs)
        Dim TickerEventArgs As TickerEventArgs = e
        ' Unlike PopulateTickers and ChangeTicker, no description is appended to the text here.
        Dim oTreeNode As TreeNode = tvTickers.Nodes.Add(TickerEventArgs.Value.DBID, TickerEventArgs.Value.Name)
        _tickers = _server.Tickers(_clientid)
        oTreeNode.Tag = TickerEventArgs.Value
        oTreeNode.ImageKey = "Ticker"
        oTreeNode.SelectedImageKey = "Ticker"
        If _lastcreatedticker = TickerEventArgs.Value.Name Then
            tvTickers.SelectedNode = oTreeNode
            _lastcreatedticker = ""
            OpenTickersTreeNode()
        End If
        For Each tabPage As TabPage In TabControlMain.TabPages
            If TypeOf tabPage Is PlayerTab Then
                Dim PlayerTab As PlayerTab = tabPage
                PlayerTab.Tickers = _tickers
            ElseIf TypeOf tabPage Is GroupTab Then
                Dim GroupTab As GroupTab = tabPage
                GroupTab.Tickers = _tickers
            End If
        Next
        For Each PlayerThumbnail As PlayerThumbnail In FlowLayoutPanel1.Controls
            PlayerThumbnail.Tickers = _tickers
        Next
        SetControls()
    End Sub

    ''' <summary>
    ''' Queues ChangeTicker on the form's thread with the changed Ticker.
    ''' </summary>
    Public Sub ChangeTickerThread(ByVal value As Server.Ticker)
        Dim aObj(1) As Object
        aObj(0) = Me
        Dim TickerEventArgs As New TickerEventArgs(value)
        aObj(1) = TickerEventArgs
        Me.BeginInvoke(New EventHandler(AddressOf ChangeTicker), aObj)
    End Sub

    Private Sub ChangeTicker(ByVal o As Object, ByVal e As EventArgs)
        Dim TickerEventArgs As TickerEventArgs = e
        ' The node is found by the string key CStr(DBID), matching the key given when it was
        ' added, and is Nothing when absent.
        Dim oTreeNode As TreeNode = tvTickers.Nodes(CStr(TickerEventArgs.Value.DBID))
        _tickers = _server.Tickers(_clientid)
        If Not oTreeNode Is Nothing Then
            oTreeNode.Text = TickerEventArgs.Value.Name
            If TickerEventArgs.Value.Description & "" <> "" Then
                oTreeNode.Text &= " (" & TickerEventArgs.Value.Description & ")"
            End If
        End If
        For Each tabPage As TabPage In TabControlMain.TabPages
            If TypeOf tabPage Is PlayerTab Then
                Dim PlayerTab As PlayerTab = tabPage
                PlayerTab.Tickers = _tickers
            ElseIf TypeOf tabPage Is GroupTab Then
                Dim GroupTab As GroupTab = tabPage
                GroupTab.Tickers = _tickers
            End If
        Next
        For Each PlayerThumbnail As PlayerThumbnail In FlowLayoutPanel1.Controls
            PlayerThumbnail.Tickers = _tickers
        Next
    End Sub

    ''' <summary>
    ''' Queues DeleteTicker on the form's thread with the removed Ticker.
    ''' </summary>
    Public Sub DeleteTickerThread(ByVal value As Server.Ticker)
        Dim aObj(1) As Object
        aObj(0) = Me
        Dim TickerEventArgs As New TickerEventArgs(value)
        aObj(1) = TickerEventArgs
        Me.BeginInvoke(New EventHandler(AddressOf DeleteTicker), aObj)
    End Sub

    ''' <summary>
    ''' Removes the ticker's node and any tab showing it. Both TickerTab and TickerTabNoPreview
    ''' pages are checked, since either type holds a Ticker.
    ''' </summary>
    Private Sub DeleteTicker(ByVal o As Object, ByVal e As EventArgs)
        Try
            Dim TickerEventArgs As TickerEventArgs = e
            Dim oTreeNode As TreeNode = tvTickers.Nodes(CStr(TickerEventArgs.Value.DBID))
            If Not oTreeNode Is Nothing Then
                oTreeNode.Remove()
            End If
            ' Update TickerTabs
            For Each tabPage As TabPage In TabControlMain.TabPages
                If TypeOf tabPage Is TickerTab Then
                    Dim TickerTab As TickerTab = tabPage
                    Dim Ticker As Server.Ticker = TickerTab.Ticker
                    If Ticker.DBID = TickerEventArgs.Value.DBID Then TabControlMain.TabPages.Remove(tabPage)
                ElseIf TypeOf tabPage Is TickerTabNoPreview Then
                    'Old Ticker
                    Dim TickerTab As TickerTabNoPreview = tabPage
                    Dim Ticker As Server.Ticker = TickerTab.Ticker
                    If Ticker.DBID = TickerEventArgs.Value.DBID Then TabControlMain.TabPages.Remove(tabPage)
                End If
            Next
            ' Re-fetched after the tab removal, so the lists pushed to PlayerTab, GroupTab and
            ' thumbnails come from the server's current set.
            _tickers = _server.Tickers(_clientid)
            For Each tabPage As TabPage In TabControlMain.TabPages
                If TypeOf tabPage Is PlayerTab Then
                    Dim PlayerTab As PlayerTab = tabPage
                    PlayerTab.Tickers = _tickers
                ElseIf TypeOf tabPage Is GroupTab Then
                    Dim GroupTab As GroupTab = tabPage
                    GroupTab.Tickers = _tickers
                End If
            Next
            For Each PlayerThumbnail As PlayerThumbnail In FlowLayoutPanel1.Controls
                PlayerThumbnail.Tickers = _tickers
            Next
            SetControls()
        Catch ex As Exception
            MsgBox("Error while deleting ticker. " & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Queues AddAssignment on the form's thread with the new Assignment.
    ''' </summary>
    Public Sub AddAssignmentThread(ByVal value As Server.Assignment)
        Dim aObj(1) As Object
        aObj(0) = Me
        Dim AssignmentEventArgs As New AssignmentEventArgs(value)
        aObj(1) = AssignmentEventArgs
        Me.BeginInvoke(New EventHandler(AddressOf AddAssignment), aObj)
    End Sub

    ''' <summary>
    ''' The event's Assignment is not read; it only triggers a reload. Each PlayerTab reloads its
    ''' assignments from the server for its own player's DBID, with False as the third argument.
    ''' GroupTabs and thumbnails are left unchanged.
    ''' </summary>
    Private Sub AddAssignment(ByVal o As Object, ByVal e As EventArgs)
        Dim AssignmentEventArgs As AssignmentEventArgs = e
        For Each tabPage As TabPage In TabControlMain.TabPages
            If TypeOf tabPage Is PlayerTab Then
                Dim PlayerTab As PlayerTab = tabPage
                PlayerTab.Assignments = _server.Assignments(_clientid, PlayerTab.Player.DBID, False)
            End If
        Next
    End Sub

End Class
