' Loads a media server's players, groups, playlists, tickers and settings into the main form, and
' empties it again on disconnect. GetServerData checks the licence, then queues each load and
' reads the settings, stepping the progress bar after each step. Each method ending in "Thread"
' packs Me and an EventArgs into an array and passes the matching handler to BeginInvoke, so the
' work runs later on the form's own thread. The methods share _server and _clientid, the _players
' collection, and the FlowLayoutPanel1 thumbnails, which are matched by the player DBID kept in
' Tag. SetControls turns commands on to match _running and the loaded counts, and DisconnectServer
' turns them off and calls ClearData.
#Region "Imports"
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Threading.Thread
Imports System.Windows.Forms
#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns the shared controls on first, then lets the branch on _running decide the
    ''' data-dependent ones. Under On Error Resume Next, a statement that throws is skipped and the
    ''' next one runs, so one failing control does not stop the rest.
    ''' </summary>
    Private Sub SetControls()
        ' SetControls: sets the enabled state of all controls to comply with the application state
        On Error Resume Next

        ' Explorer bar
        TabControlExplorer.Enabled = True
        TabControlMain.Enabled = True

        ' Side pane
        PropertyGrid1.Enabled = True

        ' Ribbon: Manage
        ButtonCommandServerOptions.Enabled = True
        ButtonCommandTelevisionOptions.Enabled = True
        ButtonCommandLicenses.Enabled = True
        ButtonCommandUsage.Enabled = True
        ButtonCommandMailAlerts.Enabled = True
        ButtonCommandDistributeNewSoftware.Enabled = True

        ' Quick Access links
        LinkLabelAddANewPlayer.Enabled = True
        LinkLabelCreateAPlaylist.Enabled = True
        LinkLabelAddNewTicker.Enabled = True

        ' View
        ButtonCommandViewPlayers.Enabled = True
        ButtonCommandViewPlaylists.Enabled = True
        ButtonCommandViewTickers.Enabled = True

        ' New
        ButtonCommandNewGroup.Enabled = True
        ButtonCommandNewPlayer.Enabled = True
        ButtonCommandNewPlaylist.Enabled = True
        ButtonCommandNewPlaylistAssignment.Enabled = True
        ButtonCommandNewTicker.Enabled = True

        ' Open
        DropDownCommandOpenGroups.Enabled = True
        DropDownCommandOpenPlayers.Enabled = True
        DropDownCommandOpenPlaylists.Enabled = True

        ' Dropdown
        DropDownCommandNew.Enabled = True
        DropDownCommandOpen.Enabled = False
        DropDownCommandSave.Enabled = False
        DropDownCommandClose.Enabled = False

        ' QAT
        QATBSave.Enabled = False

        ' `And` evaluates both operands, unlike AndAlso. Both branches below must assign every
        ' data-dependent control, because the lines above already set many of them to True.
        If _running And _players IsNot Nothing Then
            ' Enable/disable assignment buttons
            If (_players.Count > 0) And (_playlists.Count > 0) Then
                ' Playlist assignments possible
                LinkLabelAddAssignment.Enabled = True
                ButtonCommandNewPlaylistAssignment.Enabled = True
                DropDownCommandNewAssignment.Enabled = True
            Else
                ' No playlist assignments possible
                LinkLabelAddAssignment.Enabled = False
                ButtonCommandNewPlaylistAssignment.Enabled = False
                DropDownCommandNewAssignment.Enabled = False
            End If

            ' DropDownCommandNewAssignment covers both kinds of assignment, so this branch must
            ' not undo the playlist result. With 3 players, 0 playlists and 2 tickers, the first
            ' branch sets it False and this one sets it True. With 3 players, 2 playlists and 0
            ' tickers, the Else recomputes (3>0 And 2>0) and it stays True.
            If (_players.Count > 0) And (_tickers.Count > 0) Then
                ' Ticker assignments possible
                LinkLabelAssignTicker.Enabled = True
                ButtonCommandNewTickerAssignment.Enabled = True
                DropDownCommandNewAssignment.Enabled = True
            Else
                ' No ticker assignments possible
                LinkLabelAssignTicker.Enabled = False
                ButtonCommandNewTickerAssignment.Enabled = False
                DropDownCommandNewAssignment.Enabled = (_players.Count > 0) And (_playlists.Count > 0)

            End If

            ' Enable/disable television related buttons
            ButtonCommandNewTelevisionAssignment.Enabled = _televisionset
            LinkLabelAssignVideoSignal.Enabled = _televisionset
        Else
            ' Quickstart links
            LinkLabelAddANewPlayer.Enabled = False
            LinkLabelAddAssignment.Enabled = False
            LinkLabelCreateAPlaylist.Enabled = False
            LinkLabelAddNewTicker.Enabled = False
            LinkLabelAssignVideoSignal.Enabled = False

            ' Media
            LinkLabelAddNewTicker.Enabled = False
            LinkLabelAssignTicker.Enabled = False
            LinkLabelAssignVideoSignal.Enabled = False

            ' View
            ButtonCommandViewPlayers.Enabled = False
            ButtonCommandViewPlaylists.Enabled = False
            ButtonCommandViewTickers.Enabled = False
            ButtonCommandNewTelevisionAssignment.Enabled = False

            ' Open
            DropDownCommandOpenGroups.Enabled = False
            DropDownCommandOpenPlayers.Enabled = False
            DropDownCommandOpenPlaylists.Enabled = False

            ' New
            ButtonCommandNewGroup.Enabled = False
            ButtonCommandNewPlayer.Enabled = False
            ButtonCommandNewPlaylist.Enabled = False
            ButtonCommandNewTicker.Enabled = False
            ButtonCommandNewPlaylistAssignment.Enabled = False
            DropDownCommandNew.Enabled = False
            DropDownCommandOpen.Enabled = False
            DropDownCommandSave.Enabled = False
            DropDownCommandClose.Enabled = False

            ' QAT
            QATBSave.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Calls Disconnect on the server only while _running is set, but resets the local state in
    ''' every case. A second call therefore only clears the form again.
    ''' </summary>
    Private Sub DisconnectServer()
        ' DisconnectServer: disconnects from the server

        On Error Resume Next

        ' Disconnect from server
        If _running Then
            _server.Disconnect(_clientid)
        End If

        ' Reset variables
        _running = False
        _clientid = Nothing
        _progressbarVisible = False
        ' Updating _serverproperties before PropertyGrid1.Refresh lets the side pane show the
        ' disconnected state.
        _serverproperties.Connected = False
        _serverproperties.ConnectedSince = Nothing

        ' Close all tabs
        ToolStripMenuItemFile_Click(Nothing, Nothing)

        ' Update side pane
        PropertyGrid1.Refresh()

        ' Disable controls
        TabControlExplorer.Enabled = False
        TabControlMain.Enabled = False
        PropertyGrid1.Enabled = False

        ' Ribbon: Manage
        ButtonCommandServerOptions.Enabled = False
        ButtonCommandTelevisionOptions.Enabled = False
        ButtonCommandLicenses.Enabled = False
        ButtonCommandUsage.Enabled = False
        ButtonCommandMailAlerts.Enabled = False
        ButtonCommandDistributeNewSoftware.Enabled = False

        ' Quick Access links
        LinkLabelAddANewPlayer.Enabled = False
        LinkLabelAddAssignment.Enabled = False
        LinkLabelCreateAPlaylist.Enabled = False
        LinkLabelAddNewTicker.Enabled = False

        ' View
        ButtonCommandViewPlayers.Enabled = False
        ButtonCommandViewPlaylists.Enabled = False
        ButtonCommandViewTickers.Enabled = False

        ' Open
        DropDownCommandOpenGroups.Enabled = False
        DropDownCommandOpenPlayers.Enabled = False
        DropDownCommandOpenPlaylists.Enabled = False

        ' New
        ButtonCommandNewGroup.Enabled = False
        ButtonCommandNewPlayer.Enabled = False
        ButtonCommandNewPlaylist.Enabled = False
        ButtonCommandNewTicker.Enabled = False
        ButtonCommandNewPlaylistAssignment.Enabled = False

        ' Update progressbar
        UpdateProgressBarThread()

        ' Clear data
        ClearData()

        ' Update status toolbar
        tssServer.Text = "Disconnected from server"
    End Sub

    ''' <summary>
    ''' Both licence checks run before anything is loaded. A failure there, or an exception rethrown
    ''' by GetServerSettings, lands in the Catch and is shown as a message box. The four Populate
    ''' loads only run later on the form's thread, so their errors never reach this Catch.
    ''' </summary>
    Private Sub GetServerData()
        ' GetServerData: gets server data

        Try
            ' Check license
            If Not (_server.IsDemo(_clientid)) And Not (_server.IsLicensed(_clientid)) Then
                Throw New Exception("No valid license available or license expired.")
            End If

            ' Check server properties
            If _server.MaxPlayers(_clientid) = 0 Or _server.MaxSchedulers(_clientid) = 0 Then
                Throw New Exception("No valid license available or license expired.")
            End If

            ' Get players
            PopulatePlayersThread()
            ' The counter goes up when each load is queued, not when it finishes.
            ' UpdateProgressBar reads _progressbarValue only when it runs, so several queued
            ' updates may all show the latest value.
            _progressbarValue += 1 : UpdateProgressBarThread()

            ' Get groups
            PopulateGroupsThread()
            _progressbarValue += 1 : UpdateProgressBarThread()

            ' Get playlists
            PopulatePlaylistsThread()
            _progressbarValue += 1 : UpdateProgressBarThread()

            ' Get ticker texts
            PopulateTickersThread()
            _progressbarValue += 1 : UpdateProgressBarThread()

            ' Get server settings
            GetServerSettings()
            _progressbarValue += 1 : UpdateProgressBarThread()

            ' Update output window
            OutputWindowApplication.Add("Application ready for operations")
            ToolStripProgressBar.Visible = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the player panel. Each thumbnail is disposed, as a control taken off a form is not.
    ''' </summary>
    Private Sub ClearPlayerThumbnails()
        For parControlIndex As Integer = FlowLayoutPanel1.Controls.Count - 1 To 0 Step -1
            FlowLayoutPanel1.Controls(parControlIndex).Dispose()
        Next
        FlowLayoutPanel1.Controls.Clear()
    End Sub

    Private Sub ClearData()
        ' ClearData: clears all server data

        Try
            ' Clear playlists
            tvPlayers.Nodes.Clear()
            ' The top-level playlist nodes stay in place and only their children are removed,
            ' walking backwards so the index stays valid as nodes go. This needs at least two root
            ' nodes; otherwise the exception ends the method at this point, and the ticker tree
            ' and thumbnails are left as they were.
            For PlaylistIndex As Integer = tvPlaylists.Nodes(0).Nodes.Count - 1 To 0 Step -1
                tvPlaylists.Nodes(0).Nodes(PlaylistIndex).Remove()
            Next
            For PlaylistIndex As Integer = tvPlaylists.Nodes(1).Nodes.Count - 1 To 0 Step -1
                tvPlaylists.Nodes(1).Nodes(PlaylistIndex).Remove()
            Next
            tvTickers.Nodes.Clear()

            ' Clear player control
            ClearPlayerThumbnails()
        Catch ex As Exception
            ' Catch any error
        End Try
    End Sub

    ''' <summary>
    ''' Each setting overwrites its field only when the value passes its check, so a missing value
    ''' keeps the field's earlier value. Any exception, including an overflow, is rethrown with a
    ''' prefix so GetServerData can show it.
    ''' </summary>
    Public Sub GetServerSettings()
        ' GetServerSettings: gets server settings

        Try
            Dim parValue As String
            Dim parKey As String
            Dim parTelevisionMinimum As Int16 = 0
            Dim parTelevisionMaximum As Int16 = 0
            Dim parIndex As Int32

            ' Get settings

            ' Get player thumbnail sending
            parValue = _server.GetSetting(_clientid, "Player Send Thumbnails Enabled")
            ' Any value other than the exact string "0" turns thumbnail sending on. For example
            ' "1" gives True and "0" gives False.
            If Not (IsDBNull(parValue)) Then _PlayerSendThumbnailsEnabled = Not (parValue = "0")

            parValue = _server.GetSetting(_clientid, "Player Send Thumbnails Interval")
            ' The numeric string is converted implicitly to the field's type when it is assigned.
            If Not (IsDBNull(parValue)) AndAlso IsNumeric(parValue) Then _PlayerSendThumbnailsInterval = parValue

            parValue = _server.GetSetting(_clientid, "Player Dead")
            If Not (IsDBNull(parValue)) AndAlso IsNumeric(parValue) Then _PlayerDeadAfter = parValue

            ' Television
            parTelevisionMinimum = 0
            parTelevisionMaximum = 0
            ' The channel list is rebuilt from scratch on every call, so channels from an earlier
            ' connection do not carry over.
            _TelevisionChannels = New SortedList()
            parValue = _server.GetSetting(_clientid, "Minimum television channel")
            ' The value is converted to Int16, so anything outside -32768 to 32767 throws and ends
            ' up in the Catch below.
            If Not (IsDBNull(parValue)) AndAlso IsNumeric(parValue) Then parTelevisionMinimum = parValue
            parValue = _server.GetSetting(_clientid, "Maximum television channel")
            If Not (IsDBNull(parValue)) AndAlso IsNumeric(parValue) Then parTelevisionMaximum = parValue
            ' Television is on only when both bounds are nonzero. Min 1 and max 0 gives False.
            _televisionset = (parTelevisionMinimum <> 0) And Not (parTelevisionMaximum = 0)
            ' The loop runs even when _televisionset is False. With both bounds at 0 it runs once,
            ' for channel 0, and if min is greater than max it does not run at all.
            For parIndex = parTelevisionMinimum To parTelevisionMaximum
                parValue = _server.GetSetting(_clientid, "Television channel " & parIndex)
                ' A channel with no stored name is kept with an empty string, so every index in
                ' the range gets an entry.
                If parValue Is Nothing Then parValue = ""
                ' Keys are padded to four digits so the SortedList's string order matches numeric
                ' order. "0009" sorts before "0010", whereas "9" would sort after "10". With min 2
                ' and max 4 the keys are "0002", "0003" and "0004".
                parKey = Format(parIndex, "0000")
                ' The Contains check stops SortedList.Add from throwing on a key that is already
                ' present.
                If Not _TelevisionChannels.Contains(parKey) Then _TelevisionChannels.Add(parKey, parValue)
            Next

            ' Get FTP settings
            parValue = _server.GetSetting(_clientid, "FTP upload mode")
            If Not (IsDBNull(parValue)) Then
                ' There is no IsNumeric check here, so a non-numeric value makes CInt throw and
                ' the whole settings read fails through the Catch.
                _FTPUpload = CInt(parValue)
            End If

            parValue = _server.GetSetting(_clientid, "FTP server")
            If Not (IsDBNull(parValue)) Then
                _FTPServer = parValue
            End If

            parValue = _server.GetSetting(_clientid, "FTP folder")
            If Not (IsDBNull(parValue)) Then
                _FTPFolder = parValue
            End If

            parValue = _server.GetSetting(_clientid, "FTP username")
            If Not (IsDBNull(parValue)) Then
                _FTPUsername = parValue
            End If

            parValue = _server.GetSetting(_clientid, "FTP password")
            If Not (IsDBNull(parValue)) Then
                _FTPPassword = parValue
            End If

            ' Allocation period
            parValue = _server.GetSetting(_clientid, "Default allocation period")
            ' This check is on Nothing and numeric content. CShort throws for values above 32767,
            ' which is then wrapped by the Catch.
            If Not parValue Is Nothing AndAlso IsNumeric(parValue) Then
                _DefaultAllocationPeriod = CShort(parValue)
            End If
        Catch ex As Exception
            Throw New Exception("Error while reading server settings: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Me and EventArgs.Empty fill the sender and e parameters of EventHandler. BeginInvoke returns
    ''' at once, and it needs the form's window handle to exist.
    ''' </summary>
    Private Sub UpdateProgressBarThread()
        Dim parParameters(1) As Object
        parParameters(0) = Me
        parParameters(1) = System.EventArgs.Empty
        BeginInvoke(New EventHandler(AddressOf UpdateProgressBar), parParameters)
    End Sub

    Private Sub UpdateProgressBar(ByVal o As Object, ByVal e As EventArgs)
        ' UpdateProgressBar: update progressbar

        On Error Resume Next

        ' Values
        ToolStripProgressBar.Minimum = _progressbarMinimum
        ToolStripProgressBar.Maximum = _progressbarMaximum
        ' Value is assigned only when it lies within the bounds, since the progress bar throws for
        ' a value outside its range. With min 0, max 5 and value 6, the bar keeps its previous
        ' value.
        If _progressbarValue >= ToolStripProgressBar.Minimum And _progressbarValue <= ToolStripProgressBar.Maximum Then ToolStripProgressBar.Value = _progressbarValue
        ToolStripProgressBar.Visible = _progressbarVisible
    End Sub

    Private Sub PopulatePlayersThread()
        Dim parParameters(1) As Object
        parParameters(0) = Me
        parParameters(1) = System.EventArgs.Empty
        BeginInvoke(New EventHandler(AddressOf PopulatePlayers), parParameters)
    End Sub

    ''' <summary>
    ''' Rebuilds the player tree nodes and thumbnails from a fresh server list. The 1-based loop
    ''' matches the Collection-style indexing of _players, and an empty list adds nothing.
    ''' </summary>
    Private Sub PopulatePlayers(ByVal o As Object, ByVal e As EventArgs)
        ' PopulatePlayers: populates the players

        Try
            ' Variables
            ' loop
            Dim parIndex As Int32

            ' Clear player control
            ClearPlayerThumbnails()

            ' Get players
            _players = _server.Players(_clientid)

            ' Populate player listview and show players
            Dim parPlayer As Server.Player, parTVPlayer As TreeNode
            ' Intialize collection
            _playerThumbnails = New Collection()
            ' Both collections are replaced with empty ones here and not filled in this method.
            _playerAliveTimestamps = New Collection()


            For parIndex = 1 To _players.Count
                parPlayer = _players.Item(parIndex)

                ' Add new node in the treeview explorer
                parTVPlayer = tvPlayers.Nodes.Add(parPlayer.DBID, parPlayer.Name)
                ' Concatenating with "" turns a Nothing description into an empty string. Name
                ' "Lobby" with description "Floor 1" gives "Lobby (Floor 1)".
                If Not ((parPlayer.Description & "") = "") Then parTVPlayer.Text = parTVPlayer.Text & " (" & parPlayer.Description & ")"
                parTVPlayer.Tag = parPlayer
                parTVPlayer.ImageKey = "Player"
                parTVPlayer.SelectedImageKey = "Player"

                ' Initialize thumbnail
                Dim parPlayerThumbnail As New PlayerThumbnail

                ' The DBID in Tag is the key that AddPlayer, AddPlayerThumbnail and
                ' DeletePlayerThumbnail use to find this thumbnail again.
                parPlayerThumbnail.Tag = parPlayer.DBID
                parPlayerThumbnail.Server = _server
                parPlayerThumbnail.Player = parPlayer
                ' Playlists and tickers are fetched from the server once per player, so N players
                ' cost 2N extra server calls.
                parPlayerThumbnail.Playlists = _server.Playlists(_clientid)
                parPlayerThumbnail.Tickers = _server.Tickers(_clientid)
                parPlayerThumbnail.PlayerName = parPlayer.Name
                parPlayerThumbnail.ParentObject = Me

                ' Size
                parPlayerThumbnail.Width = ccMainThumbnailSizeWidth * (_ToolStripMenuItemSize + 1)
                parPlayerThumbnail.Height = ccMainThumbnailSizeHeight * (_ToolStripMenuItemSize + 1)

                ' Load
                parPlayerThumbnail.Loaded = True

                ' Add player to the control
                Select Case ShowPlayers
                    Case ShowPlayersMode.ShowAll
                        ' Add 
                        FlowLayoutPanel1.Controls.Add(parPlayerThumbnail)

                    Case ShowPlayersMode.ShowActiveOnly
                        If parPlayerThumbnail.IsAlive Then

                            ' Add 
                            FlowLayoutPanel1.Controls.Add(parPlayerThumbnail)

                        End If
                End Select
            Next

            ' Select first node
            If tvPlayers.Nodes.Count > 0 Then
                ' The first node is selected before Sort. Sorting reorders by text, so the
                ' selected node may no longer be first afterwards.
                tvPlayers.SelectedNode = tvPlayers.Nodes(0)
                tvPlayers.Select()
            End If

            ' Sort treeview
            tvPlayers.Sort()
        Catch ex As Exception
            ' Nodes and thumbnails added before the failure stay on the form.
            MsgBox("Error while retrieving players: " & ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    Private Sub PopulateGroupsThread()
        Dim parParameters(1) As Object
        parParameters(0) = Me
        parParameters(1) = System.EventArgs.Empty
        BeginInvoke(New EventHandler(AddressOf PopulateGroups), parParameters)
    End Sub

    ''' <summary>
    ''' Group nodes go into the same tvPlayers root as the player nodes and are told apart by the
    ''' Tag type and the "Group" image key. There is no Try here, so an exception escapes the queued
    ''' handler.
    ''' </summary>
    Private Sub PopulateGroups(ByVal o As Object, ByVal e As EventArgs)
        ' PopulateGroups: populates the groups

        ' Get groups
        _groups = _server.Groups(_clientid)

        ' Populate groups listview
        Dim parGroup As Server.Group, parTVGroup As TreeNode

        ' Add treeview nodes for the groups
        For Each parGroup In _groups
            ' Add new node in the treeview explorer
            parTVGroup = tvPlayers.Nodes.Add(parGroup.DBID, parGroup.Name)
            If Not ((parGroup.Description & "") = "") Then parTVGroup.Text = parTVGroup.Text & " (" & parGroup.Description & ")"
            parTVGroup.Tag = parGroup
            parTVGroup.ImageKey = "Group"
            parTVGroup.SelectedImageKey = "Group"
        Next

        ' Select first node
        If tvPlayers.Nodes.Count > 0 Then
            tvPlayers.SelectedNode = tvPlayers.Nodes(0)
            tvPlayers.Select()
        End If

        ' Sort treeview
        tvPlayers.Sort()
    End Sub

    ''' <summary>
    ''' Wraps the player in PlayerEventArgs so the queued AddPlayer can read it through the e
    ''' parameter.
    ''' </summary>
    Public Sub AddPlayerThread(ByVal value As Server.Player)
        Dim parParameters(1) As Object
        parParameters(0) = Me
        parParameters(1) = New PlayerEventArgs(value)
        BeginInvoke(New EventHandler(AddressOf AddPlayer), parParameters)
    End Sub

    ''' <summary>
    ''' Adds one player without a full reload. It adds the tree node, refreshes _players, adds a
    ''' thumbnail if needed, then passes the new player list to every open GroupTab.
    ''' </summary>
    Private Sub AddPlayer(ByVal o As Object, ByVal e As EventArgs)
        ' AddPlayer: adds a player
        Dim parPlayerEventArgs As PlayerEventArgs = CType(e, PlayerEventArgs)

        ' Variables
        Dim parCollection As Collection
        ' Loop
        Dim parIndex As Int32

        ' Add a new node in the treeview explorer
        Dim parTVPlayer As TreeNode = tvPlayers.Nodes.Add(parPlayerEventArgs.Value.DBID, parPlayerEventArgs.Value.Name)
        parTVPlayer.Tag = parPlayerEventArgs.Value
        parTVPlayer.ImageKey = "Player"
        parTVPlayer.SelectedImageKey = "Player"

        ' Initialize thumbnail
        Dim parPlayerThumbnail As PlayerThumbnail, parNewPlayerThumbnail As PlayerThumbnail

        ' Get new players
        SyncLock _playersSyncRoot
            ' Get players
            _players = _server.Players(_clientid)
        End SyncLock

        ' Select treenode and tabpage
        If _lastcreatedplayer = parPlayerEventArgs.Value.Name Then
            tvPlayers.SelectedNode = parTVPlayer
            _lastcreatedplayer = ""

            ' Select treenode and tabpage
            OpenPlayersTreeNode()
        End If

        ' Add a new node in the treeview explorer: add a new control
        Dim parAliveFound As Boolean = False
        ' A thumbnail is added here only in ShowAll mode; in ShowActiveOnly mode this method adds
        ' none.
        If _ShowPlayers = ShowPlayersMode.ShowAll Then
            With FlowLayoutPanel1

                ' Check if player is already in player thumbnail
                For Each parPlayerThumbnail In .Controls
                    If parPlayerThumbnail.Tag = parPlayerEventArgs.Value.DBID Then
                        ' Already in, update
                        parAliveFound = True
                        Exit For
                    End If
                Next
                ' If alive in not found, add
                If Not parAliveFound Then
                    parNewPlayerThumbnail = New PlayerThumbnail
                    parNewPlayerThumbnail.Tag = parPlayerEventArgs.Value.DBID
                    parNewPlayerThumbnail.Server = _server
                    parNewPlayerThumbnail.Player = parPlayerEventArgs.Value
                    parNewPlayerThumbnail.Playlists = _server.Playlists(_clientid)
                    parNewPlayerThumbnail.Tickers = _server.Tickers(_clientid)
                    parNewPlayerThumbnail.PlayerName = parPlayerEventArgs.Value.Name
                    parNewPlayerThumbnail.ParentObject = Me

                    ' Size
                    parNewPlayerThumbnail.Width = ccMainThumbnailSizeWidth * (_ToolStripMenuItemSize + 1)
                    parNewPlayerThumbnail.Height = ccMainThumbnailSizeHeight * (_ToolStripMenuItemSize + 1)

                    ' Add player to the control
                    FlowLayoutPanel1.Controls.Add(parNewPlayerThumbnail)
                End If
            End With
        End If

        ' Add players to groups

        ' Create temporary collection
        parCollection = New Collection

        ' Add players to collection
        For parIndex = 1 To _players.Count
            Dim parPlayer As Server.Player = _players.Item(parIndex)

            If Not (parPlayer Is Nothing) Then
                ' Add
                parCollection.Add(parPlayer)
            End If
        Next

        ' Update tabs
        For Each parTabPage As TabPage In TabControlMain.TabPages
            If TypeOf (parTabPage) Is GroupTab Then
                ' Change players in grouptab
                Dim parGroupTab As GroupTab = CType(parTabPage, GroupTab)

                ' Update players in tab
                parGroupTab.Players = parCollection
            End If
        Next

        ' Set controls
        SetControls()
    End Sub

    Public Sub AddPlayerThumbnailThread(ByVal value As Server.Player, ByVal IsAlive As Boolean)
        ' AddPlayerThumbnailThread: adds a player thumbnail to the control

        On Error Resume Next

        Dim parParameters(1) As Object
        parParameters(0) = Me
        parParameters(1) = New PlayerThumbnailEventArgs(value, IsAlive)
        BeginInvoke(New EventHandler(AddressOf AddPlayerThumbnail), parParameters)
    End Sub

    ''' <summary>
    ''' Adds a thumbnail whatever the ShowPlayers mode. A thumbnail already present for the DBID is
    ''' left as it is, and Alive is called only on a newly created one when IsAlive is set.
    ''' </summary>
    Private Sub AddPlayerThumbnail(ByVal o As Object, ByVal e As EventArgs)
        ' AddPlayerThumbnail: adds a player thumbnail

        ' Variables
        Dim parPlayerThumbnailEventArgs As PlayerThumbnailEventArgs = CType(e, PlayerThumbnailEventArgs)
        Dim parPlayerThumbnail As PlayerThumbnail, parNewPlayerThumbnail As PlayerThumbnail
        Dim parAliveFound As Boolean

        With FlowLayoutPanel1
            For Each parPlayerThumbnail In .Controls
                If parPlayerThumbnail.Tag = parPlayerThumbnailEventArgs.Value.DBID Then
                    ' Player is already in, update
                    parAliveFound = True
                    Exit For
                End If
            Next
            ' If alive is not found in the thumbnail, add it
            If Not parAliveFound Then
                ' Alive is not yet in thumbnail

                ' Add a new node in the treeview explorer: add a new control
                parNewPlayerThumbnail = New PlayerThumbnail
                parNewPlayerThumbnail.Tag = parPlayerThumbnailEventArgs.Value.DBID
                parNewPlayerThumbnail.Server = _server
                parNewPlayerThumbnail.Player = parPlayerThumbnailEventArgs.Value
                parNewPlayerThumbnail.Playlists = _server.Playlists(_clientid)
                parNewPlayerThumbnail.Tickers = _server.Tickers(_clientid)
                parNewPlayerThumbnail.PlayerName = parPlayerThumbnailEventArgs.Value.Name
                parNewPlayerThumbnail.ParentObject = Me

                ' Size
                parNewPlayerThumbnail.Width = ccMainThumbnailSizeWidth * (_ToolStripMenuItemSize + 1)
                parNewPlayerThumbnail.Height = ccMainThumbnailSizeHeight * (_ToolStripMenuItemSize + 1)

                ' Update alive status
                If parPlayerThumbnailEventArgs.IsAlive Then parNewPlayerThumbnail.Alive()

                ' Add player to the control
                FlowLayoutPanel1.Controls.Add(parNewPlayerThumbnail)
            End If
        End With
    End Sub

    Public Sub DeletePlayerThumbnailThread(ByVal value As Server.Player)
        ' DeletePlayerThumbnailThread: deletes a player thumbnail

        Dim parParameters(1) As Object
        parParameters(0) = Me
        parParameters(1) = New PlayerEventArgs(value)
        BeginInvoke(New EventHandler(AddressOf DeletePlayerThumbnail), parParameters)
    End Sub

    ''' <summary>
    ''' Removes a thumbnail only in ShowActiveOnly mode; in ShowAll mode the thumbnail stays.
    ''' </summary>
    Private Sub DeletePlayerThumbnail(ByVal o As Object, ByVal e As EventArgs)
        ' DeletePlayerThumbnail: deletes a player thumbnail from the control

        ' Variables
        Dim parPlayerEventArgs As PlayerEventArgs = CType(e, PlayerEventArgs)

        ' Delete
        If _ShowPlayers = ShowPlayersMode.ShowActiveOnly Then
            Dim parPlayerThumbnail As PlayerThumbnail

            With FlowLayoutPanel1
                ' Remove control
                For Each parPlayerThumbnail In .Controls
                    If parPlayerThumbnail.Tag = parPlayerEventArgs.Value.DBID Then
                        .Controls.Remove(parPlayerThumbnail)
                        parPlayerThumbnail.Dispose()
                        ' Leaving the loop right after Remove matters, because the For Each would
                        ' otherwise go on over a Controls collection that has just changed.
                        Exit For
                    End If
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Queues ChangePlayer on the form's thread with the player wrapped in PlayerEventArgs, the
    ''' same way AddPlayerThread does.
    ''' </summary>
    Public Sub ChangePlayerThread(ByVal value As Server.Player)
        Dim parParameters(1) As Object
        parParameters(0) = Me
        parParameters(1) = New PlayerEventArgs(value)
        BeginInvoke(New EventHandler(AddressOf ChangePlayer), parParameters)
    End Sub

End Class
