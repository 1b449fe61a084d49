' Drives the main window's playlist, ticker and player commands: tree and menu events resolve the
' selected node's Tag, and helper methods either reuse an already open tab or build a new one, or
' send a request to _server tagged with _clientid. Tab lookup matches on DBID, so a playlist or
' ticker already open is brought to the front and not opened twice. Player commands ask for
' confirmation, write a line to OutputWindowApplication, then call the server, and any exception
' becomes a message box. Creation dialogs fill fixed defaults, record the new name in
' _lastcreatedplayer or _lastcreatedplaylist, then call the matching _server.Add method. The
' thumbnail size properties store the value first and then re-apply it to the panel or the open
' player tabs.
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports System.Collections.CollectionBase
Imports System.Management
Imports System.Xml.XPath
Imports System.ComponentModel
Imports Janus.Windows.GridEX
Imports System.Windows.Forms

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "TabPages"
    ''' <summary>
    ''' Scans the open tabs for a PlaylistTab whose Playlist has the same DBID and selects it.
    ''' Otherwise it builds a new tab wired to _server and this form. Matching is by DBID, not by
    ''' reference, so passing a fresh Playlist object for an open playlist selects the old tab and
    ''' leaves its Playlist unchanged.
    ''' </summary>
    Private Sub OpenPlaylistInfo(ByVal playlist As Server.Playlist)
        With TabControlMain.TabPages
            Dim Exists As Boolean = False
            For Each tab As TabPage In TabControlMain.TabPages
                If TypeOf tab Is PlaylistTab Then
                    Dim playlisttabinfo As PlaylistTab = CType(tab, PlaylistTab)
                    Dim obj As Server.Playlist = playlisttabinfo.Playlist
                    If obj.DBID = playlist.DBID Then
                        TabControlMain.SelectedTab = tab
                        Exists = True
                        Exit For
                    End If
                End If
            Next
            If Not Exists Then
                Dim newtab As PlaylistTab = New PlaylistTab
                newtab.Server = _server
                newtab.ParentObject = Me
                newtab.Playlist = playlist
                ' The items are fetched from the server before the tab is added, so if this call
                ' throws, no half-built tab ends up in TabControlMain and the exception reaches
                ' the caller.
                newtab.PlaylistItems = _server.PlaylistItems(_clientid, playlist.DBID, False)
                TabControlMain.TabPages.Add(newtab)
                TabControlMain.SelectedTab = newtab
            End If
        End With
    End Sub
    ''' <summary>
    ''' Only nodes tagged with a Server.Ticker open anything; nodes with no Tag or another Tag type
    ''' are ignored.
    ''' </summary>
    Private Sub OpenTickersTreeNode()
        Dim node As TreeNode = Me.tvTickers.SelectedNode
        If Not node Is Nothing Then
            If Not node.Tag Is Nothing Then
                If TypeOf node.Tag Is Server.Ticker Then
                    OpenTickerInfo(CType(node.Tag, Server.Ticker))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both tab classes are checked, so a ticker already open with or without a preview is reused
    ''' whatever the PreviewTicker setting is now.
    ''' </summary>
    Private Sub OpenTickerInfo(ByVal Ticker As Server.Ticker)
        With TabControlMain.TabPages
            Dim Exists As Boolean = False
            For Each tab As TabPage In TabControlMain.TabPages
                If TypeOf tab Is TickerTab Then
                    Dim tickertabinfo As TickerTab = CType(tab, TickerTab)
                    Dim obj As Server.Ticker = tickertabinfo.Ticker
                    If obj.DBID = Ticker.DBID Then
                        TabControlMain.SelectedTab = tab
                        Exists = True
                        Exit For
                    End If
                ElseIf TypeOf tab Is TickerTabNoPreview Then
                    Dim tickertabinfo As TickerTabNoPreview = CType(tab, TickerTabNoPreview)
                    Dim obj As Server.Ticker = tickertabinfo.Ticker
                    If obj.DBID = Ticker.DBID Then
                        TabControlMain.SelectedTab = tab
                        Exists = True
                        Exit For
                    End If
                End If
            Next
            If Not Exists Then
                Dim ShowPreviewTab As Boolean = False
                Dim previewticker As String = GetConfigFileSetting(_configfile, "PreviewTicker")
                ' A missing, empty or "1" setting shows the preview tab; any other value, for
                ' example "0", opens the TickerTabNoPreview variant.
                If previewticker = Nothing Or previewticker = "" Or previewticker = "1" Then
                    ShowPreviewTab = True
                End If
                If ShowPreviewTab Then
                    Dim newtab As TickerTab = New TickerTab
                    newtab.Server = _server
                    newtab.ParentObject = Me
                    newtab.Ticker = Ticker
                    TabControlMain.TabPages.Add(newtab)
                    TabControlMain.SelectedTab = newtab
                    ' GetPreview runs only after the tab has been added and selected.
                    newtab.GetPreview()
                Else
                    Dim newtab As TickerTabNoPreview = New TickerTabNoPreview
                    newtab.Server = _server
                    newtab.ParentObject = Me
                    newtab.Ticker = Ticker
                    TabControlMain.TabPages.Add(newtab)
                    TabControlMain.SelectedTab = newtab
                End If
            End If
        End With
    End Sub
#End Region
    ''' <summary>
    ''' Enables items from the node under the mouse, not only from the selection. If nothing is
    ''' selected, Open and Delete stay disabled even when the cursor is over a node. New Playlist is
    ''' always enabled.
    ''' </summary>
    Private Sub ContextMenuPlayLists_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuPlaylists.Opening
        Dim node As TreeNode = Me.tvPlaylists.SelectedNode
        Dim removable As Boolean = False
        If Not node Is Nothing Then
            Dim clientpoint As Point = Me.tvPlaylists.PointToClient(Cursor.Position)
            node = Me.tvPlaylists.GetNodeAt(clientpoint)
            removable = Not node Is Nothing
        End If
        Me.ToolStripPlaylistsNewPlaylist.Enabled = True
        Me.ToolStripPlaylistsOpen.Enabled = removable
        Me.ToolStripPlaylistsDelete.Enabled = removable

        If Not node Is Nothing Then
            ' Level 0 nodes are the root groups, so they can never be opened or deleted from this
            ' menu.
            If node.Level = 0 Then
                Me.ToolStripPlaylistsOpen.Enabled = False
                Me.ToolStripPlaylistsDelete.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the playlist type from the root group's index. It climbs only one level, which assumes
    ''' a two-level tree. Example: a playlist under the second root gives parent Index 1, so Video.
    ''' Any index other than 0 or 1 opens no dialog, and with no selection the default is Video.
    ''' </summary>
    Private Sub ToolStripPlaylistsNewPlaylist_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripPlaylistsNewPlaylist.Click
        Dim targetnode As TreeNode = Me.tvPlaylists.SelectedNode
        If Not targetnode Is Nothing Then
            If Not targetnode.Parent Is Nothing Then
                targetnode = targetnode.Parent
            End If
            Select Case targetnode.Index
                Case 0
                    Me.AddNewPlaylist(Server.PlaylistType.Audio)
                Case 1
                    Me.AddNewPlaylist(Server.PlaylistType.Video)
            End Select
        Else
            Me.AddNewPlaylist(Server.PlaylistType.Video)
        End If

    End Sub

    Private Sub ToolStripPlaylistsOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripPlaylistsOpen.Click
        OpenPlaylistsTreeNode()
    End Sub

    Private Sub ToolStripPlaylistsDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripPlaylistsDelete.Click
        Me.DeleteCurrentPlaylist()
    End Sub

    ''' <summary>
    ''' Casts the selected node's Tag straight to Server.Playlist, so callers must only reach here
    ''' on playlist nodes. The context menu handler keeps Delete disabled on root nodes.
    ''' </summary>
    Private Sub DeleteCurrentPlaylist()
        Dim node As TreeNode = Me.tvPlaylists.SelectedNode
        If Not node Is Nothing Then
            If Not node.Tag Is Nothing Then
                Dim playlist As Server.Playlist = CType(node.Tag, Server.Playlist)
                ' The %1 and %2 placeholders are filled in, for example "Are you sure to delete
                ' playlist Lobby?" for a playlist named Lobby.
                Dim msg As String = "Are you sure to delete %1 %2?"
                msg = msg.Replace("%1", "playlist")
                msg = msg.Replace("%2", playlist.Name)
                ' Only Yes deletes. No falls through the Select and Cancel returns, so neither
                ' changes anything.
                Select Case MsgBox(msg, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, ccProgramName)
                    Case Microsoft.VisualBasic.MsgBoxResult.Yes
                        _server.DeletePlaylist(_clientid, playlist)
                    Case Microsoft.VisualBasic.MsgBoxResult.Cancel
                        Return
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes every thumbnail on each tick. Every control in FlowLayoutPanel1 must be a
    ''' PlayerThumbnail, or the For Each cast throws.
    ''' </summary>
    Private Sub tmrUpdateThumbnails_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdateThumbnails.Tick
        With FlowLayoutPanel1
            For Each thumbnail As PlayerThumbnail In .Controls
                thumbnail.RefreshInfo()
            Next
        End With
    End Sub

    ''' <summary>
    ''' Resolves the selected player node to its name and hands it to ShutdownPlayer, which does the
    ''' confirming.
    ''' </summary>
    Private Sub ToolStripMenuItemPlayersShutdown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPlayersShutdown.Click
        Dim node As TreeNode = Me.tvPlayers.SelectedNode
        If Not node Is Nothing Then
            If Not node.Tag Is Nothing Then
                If TypeOf node.Tag Is Server.Player Then
                    Dim playerinfo As Server.Player = CType(node.Tag, Server.Player)
                    ShutdownPlayer(playerinfo.Name)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves the selected player node to its name and hands it to RebootPlayer, which does the
    ''' confirming.
    ''' </summary>
    Private Sub ToolStripMenuItemPlayersReboot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPlayersReboot.Click
        Dim node As TreeNode = Me.tvPlayers.SelectedNode
        If Not node Is Nothing Then
            If Not node.Tag Is Nothing Then
                If TypeOf node.Tag Is Server.Player Then
                    Dim playerinfo As Server.Player = CType(node.Tag, Server.Player)
                    RebootPlayer(playerinfo.Name)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a Yes answer sends the request. The log line is written before the server call, so it
    ''' appears even if the call fails, and the failure is then shown as a message box.
    ''' </summary>
    Public Sub RebootPlayer(ByVal name As String)
        Try
            Dim msg As String = "Are you sure to reboot player %1?"
            Dim question As String = msg.Replace("%1", name)
            If MsgBox(question, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, ccProgramName) = MsgBoxResult.Yes Then
                OutputWindowApplication.Add("Request to reboot player " & name & ". ")
                _server.RebootPlayer(_clientid, name)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Same confirm, log, then request pattern as RebootPlayer. No and Cancel both do nothing.
    ''' </summary>
    Public Sub ShutdownPlayer(ByVal name As String)
        Try
            Dim msg As String = "Are you sure to shutdown player %1?"
            Dim question As String = msg.Replace("%1", name)
            If MsgBox(question, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, ccProgramName) = MsgBoxResult.Yes Then
                OutputWindowApplication.Add("Request to shutdown player " & name & ". ")
                _server.ShutdownPlayer(_clientid, name)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike reboot and shutdown, no confirmation is asked before requesting the folder
    ''' synchronisation.
    ''' </summary>
    Public Sub SynchronizeFolder(ByVal name As String)
        Try
            OutputWindowApplication.Add("Request to synchronize folder of player " & name & ". ")
            _server.SynchronizeFolder(_clientid, name)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected output tab. This menu is attached only to tabs that pass the check in
    ''' TabControlOutputs_Selected.
    ''' </summary>
    Private Sub ToolStripOutputTabsClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripOutputTabsClose.Click
        Dim tab As TabPage = Me.TabControlOutputs.SelectedTab
        If Not tab Is Nothing Then
            Me.TabControlOutputs.TabPages.Remove(tab)
        End If
    End Sub

    ''' <summary>
    ''' The context menu is cleared first so it does not stay from the previously selected tab. It
    ''' is then attached only when the tab holds an OutputWindow whose PlayerID differs from Nothing
    ''' (its type's default). Tabs without a PlayerID therefore cannot be closed through
    ''' ToolStripOutputTabsClose.
    ''' </summary>
    Private Sub TabControlOutputs_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControlOutputs.Selected
        Dim tab As TabPage = Me.TabControlOutputs.SelectedTab
        Me.TabControlOutputs.ContextMenuStrip = Nothing
        If Not tab Is Nothing Then
            For Each ctl As Control In tab.Controls
                If TypeOf ctl Is OutputWindow Then
                    Dim outputwin As OutputWindow = CType(ctl, OutputWindow)
                    If outputwin.PlayerID = Nothing Then

                    Else
                        Me.TabControlOutputs.ContextMenuStrip = Me.ContextMenuStripOutputTabs
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Resolves the selected player node to its name and hands it to RestartSoftware.
    ''' </summary>
    Private Sub ToolStripMenuItemPlayersRestartSoftware_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPlayersRestartSoftware.Click
        Dim node As TreeNode = Me.tvPlayers.SelectedNode
        If Not node Is Nothing Then
            If Not node.Tag Is Nothing Then
                If TypeOf node.Tag Is Server.Player Then
                    Dim playerinfo As Server.Player = CType(node.Tag, Server.Player)
                    RestartSoftware(playerinfo.Name)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The confirmation speaks of restarting software, but the request sent is
    ''' _server.RestartPlayer. The log line is written before the call.
    ''' </summary>
    Public Sub RestartSoftware(ByVal name As String)
        Try
            Dim msg As String = "Are you sure to restart the software of player %1?"
            Dim question As String = msg.Replace("%1", name)
            If MsgBox(question, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, ccProgramName) = MsgBoxResult.Yes Then
                OutputWindowApplication.Add("Request to restart software of player " & name & ". ")
                _server.RestartPlayer(_clientid, name)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Sets DialogResult to OK before closing, and any exception raised while closing is ignored.
    ''' </summary>
    Private Sub ToolStripMenuItemExit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The player name comes from the dialog text. All other settings are fixed defaults: sound on
    ''' at volume 100, monitor 0, black background and energy save mode on.
    ''' </summary>
    Private Sub AddNewPlayer()
        Try
            Dim dialog As AddPlayer = New AddPlayer
            If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim newplayer As Server.Player = New Server.Player
                newplayer.Name = dialog.txtName.Text
                newplayer.SoundEnabled = True
                newplayer.SoundVolume = 100
                newplayer.ProgramType = Server.ProgramType.ValneRioViewer
                newplayer.MonitorScreenCapture = Server.ScreenCapture.Enabled
                newplayer.DisplayMonitor = 0
                newplayer.AutoLogon = False
                newplayer.MonitorEnergySaveMode = True
                newplayer.BackColor = Color.Black
                ' The name is recorded before AddPlayer runs, so _lastcreatedplayer holds it even
                ' if the server call throws.
                _lastcreatedplayer = newplayer.Name
                _server.AddPlayer(_clientid, newplayer)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' The type argument only preselects a radio button. The final type is read back from the
    ''' dialog, so the user can change it, and if neither button is checked, Type keeps the Playlist
    ''' default.
    ''' </summary>
    Private Sub AddNewPlaylist(ByVal type As Server.PlaylistType)
        Try
            Dim dialog As AddPlaylist = New AddPlaylist
            Select Case type
                Case Server.PlaylistType.Video
                    dialog.RadioButtonVideoPlaylist.Checked = True
                Case Server.PlaylistType.Audio
                    dialog.RadioButtonAudioPlaylist.Checked = True
            End Select
            If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim newplaylist As Server.Playlist = New Server.Playlist
                newplaylist.Name = dialog.txtName.Text
                If dialog.RadioButtonVideoPlaylist.Checked Then
                    newplaylist.Type = Server.PlaylistType.Video
                ElseIf dialog.RadioButtonAudioPlaylist.Checked Then
                    newplaylist.Type = Server.PlaylistType.Audio
                End If
                ' New playlists start with fixed defaults: manual selection, local copy, no
                ' randomising, AdvanceTime 10.0, no animation and AnimationSpeed 3.0.
                newplaylist.FolderFiles = Server.FolderFiles.SubFoldersAndFiles
                newplaylist.Selection = Server.Selection.ManualSelection
                newplaylist.CopyLocal = True
                newplaylist.Randomize = False
                newplaylist.AdvanceTime = 10.0
                newplaylist.Animation = Server.Animation.None
                newplaylist.AnimationSpeed = 3.0
                ' The name is recorded before AddPlaylist runs, so _lastcreatedplaylist holds it
                ' even if the server call throws.
                _lastcreatedplaylist = newplaylist.Name
                _server.AddPlaylist(_clientid, newplaylist)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Copies _players into a fresh Collection, skipping Nothing entries, so the dialog never sees
    ''' empty slots. The loop runs 1 To Count because Visual Basic Collections are 1-based.
    ''' _playlists is passed through as it is.
    ''' </summary>
    Private Sub AddNewAssignment()
        Try
            Dim dialog As PlaylistAssignment = New PlaylistAssignment
            Dim players As Collection = New Collection
            For i As Integer = 1 To _players.Count
                Dim playerinfo As Server.Player = CType(_players(i), Server.Player)
                If Not playerinfo Is Nothing Then
                    players.Add(playerinfo)
                End If
            Next
            dialog.Players = players
            dialog.Playlists = _playlists
            If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim assignment As Server.Assignment = dialog.Assignment
                ' The dialog builds the Assignment itself. This method only forwards it to the
                ' server on OK.
                _server.AddAssignment(_clientid, assignment)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Same player filtering as AddNewAssignment, but the dialog receives _tickers. Its result goes
    ''' through the same _server.AddAssignment call.
    ''' </summary>
    Private Sub AddNewTickerAssignment()
        Try
            Dim dialog As TickerAssignment = New TickerAssignment
            Dim players As Collection = New Collection
            For i As Integer = 1 To _players.Count
                Dim playerinfo As Server.Player = CType(_players(i), Server.Player)
                If Not playerinfo Is Nothing Then
                    players.Add(playerinfo)
                End If
            Next
            dialog.Players = players
            dialog.Tickers = _tickers
            If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim assignment As Server.Assignment = dialog.Assignment
                _server.AddAssignment(_clientid, assignment)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Only players are supplied here; the VideoSignalAssignment dialog receives no playlist or
    ''' ticker list.
    ''' </summary>
    Private Sub AddNewTelevisionAssignment()
        Try
            Dim dialog As VideoSignalAssignment = New VideoSignalAssignment
            Dim players As Collection = New Collection
            For i As Integer = 1 To _players.Count
                Dim playerinfo As Server.Player = CType(_players(i), Server.Player)
                If Not playerinfo Is Nothing Then
                    players.Add(playerinfo)
                End If
            Next
            dialog.Players = players
            If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim assignment As Server.Assignment = dialog.Assignment
                _server.AddAssignment(_clientid, assignment)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    Private Sub LinkLabelAddANewPlayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabelAddANewPlayer.Click
        AddNewPlayer()
    End Sub

    Private Sub LinkLabelCreateAPlaylist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabelCreateAPlaylist.Click
        ' The link label always starts the dialog preset to a video playlist.
        AddNewPlaylist(Server.PlaylistType.Video)
    End Sub

    Private Sub LinkLabelAddAssignment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabelAddAssignment.Click
        AddNewAssignment()
    End Sub

    Private Sub LinkLabelAddNewTicker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabelAddNewTicker.Click
        AddNewTicker()
    End Sub

    Private Sub LinkLabelAssignTelevision_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabelAssignVideoSignal.Click
        AddNewTelevisionAssignment()
    End Sub

    Private Sub LinkLabelAssignTicker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabelAssignTicker.Click
        AddNewTickerAssignment()
    End Sub

    Private Sub ToolStripMenuItemServerConnection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Only sets _canconnect; no connection is made in this method.
    ''' </summary>
    Private Sub ToolStripMenuItemConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _canconnect = True
    End Sub

    Private Sub ToolStripMenuItemDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The flag is cleared before disconnecting, and the log line is written after
        ' DisconnectServer returns.
        _canconnect = False
        Me.DisconnectServer()
        OutputWindowApplication.Add("Disconnected from server")
    End Sub

    ''' <summary>
    ''' Connect and Disconnect are enabled from _running, so exactly one of them is enabled at a
    ''' time.
    ''' </summary>
    Private Sub ToolStripMenuItemFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtonCommandFileConnect.Enabled = Not _running
        ButtonCommandFileDisconnect.Enabled = _running
    End Sub

    ''' <summary>
    ''' The dialog gets the server connection. Its result leads to no further action.
    ''' </summary>
    Private Sub ToolStripMenuItemLicenses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dialog As frmLicenses = New frmLicenses
        dialog.Server = _server
        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
        End If
    End Sub

    Private Sub ToolStripMenuItemServerOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

#Region "Resize thumbnails"
    ''' <summary>
    ''' Each size item sets ThumbnailSize, whose setter resizes the thumbnails and moves the check
    ''' mark.
    ''' </summary>
    Private Sub ToolStripMenuItemSize1x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSize1x.Click
        ThumbnailSize = 1
    End Sub

    Private Sub ToolStripMenuItemSize2x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSize2x.Click
        ThumbnailSize = 2
    End Sub

    Private Sub ToolStripMenuItemSize3x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSize3x.Click
        ThumbnailSize = 3
    End Sub

    Private Sub ToolStripMenuItemSize4x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSize4x.Click
        ThumbnailSize = 4
    End Sub

    Private Sub ToolStripMenuItemSize5x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSize5x.Click
        ThumbnailSize = 5
    End Sub

    ''' <summary>
    ''' The size is multiplied by (_ToolStripMenuItemSize + 1). Example: size 2 gives three times
    ''' ccMainThumbnailSizeWidth by three times ccMainThumbnailSizeHeight, so size 1 already doubles
    ''' the base constants.
    ''' </summary>
    Private Sub UpdateThumbnailSize()
        With FlowLayoutPanel1
            For Each thumbnail As PlayerThumbnail In .Controls
                thumbnail.Width = ccMainThumbnailSizeWidth * (_ToolStripMenuItemSize + 1)
                thumbnail.Height = ccMainThumbnailSizeHeight * (_ToolStripMenuItemSize + 1)
            Next
        End With
        ' All items are unchecked before one is checked, so at most one stays checked. A value
        ' outside 1 to 5 still resizes the thumbnails but leaves none checked.
        ToolStripMenuItemSize1x.Checked = False
        ToolStripMenuItemSize2x.Checked = False
        ToolStripMenuItemSize3x.Checked = False
        ToolStripMenuItemSize4x.Checked = False
        ToolStripMenuItemSize5x.Checked = False
        Select Case _ToolStripMenuItemSize
            Case 1
                ToolStripMenuItemSize1x.Checked = True
            Case 2
                ToolStripMenuItemSize2x.Checked = True
            Case 3
                ToolStripMenuItemSize3x.Checked = True
            Case 4
                ToolStripMenuItemSize4x.Checked = True
            Case 5
                ToolStripMenuItemSize5x.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Pushes the current player size into every open PlayerTab. Tabs opened later are not touched
    ''' by this method.
    ''' </summary>
    Private Sub UpdatePlayerThumbnailSize()
        For Each tab As TabPage In TabControlMain.TabPages
            If TypeOf tab Is PlayerTab Then
                Dim playertablocal As PlayerTab = CType(tab, PlayerTab)
                playertablocal.SizeFactor = _ToolStripMenuItemPlayerSize
            End If
        Next
    End Sub

    ''' <summary>
    ''' The setter stores the value before calling UpdateThumbnailSize, which reads the field.
    ''' Setting the same value again still re-applies it.
    ''' </summary>
    Public Property ThumbnailSize() As Integer
        Get
            Return _ToolStripMenuItemSize
        End Get
        Set(ByVal value As Integer)
            _ToolStripMenuItemSize = value
            UpdateThumbnailSize()
        End Set
    End Property
    ''' <summary>
    ''' Only the menu check marks follow the mode here. A mode other than ShowAll or ShowActiveOnly
    ''' is stored but leaves the checks unchanged.
    ''' </summary>
    Public Property ShowPlayers() As ShowPlayersMode
        Get
            Return _ShowPlayers
        End Get
        Set(ByVal value As ShowPlayersMode)
            _ShowPlayers = value
            Select Case _ShowPlayers
                Case ShowPlayersMode.ShowAll
                    AllPlayersToolStripMenuItem.Checked = True
                    ActivePlayersOnlyToolStripMenuItem.Checked = False
                Case ShowPlayersMode.ShowActiveOnly
                    AllPlayersToolStripMenuItem.Checked = False
                    ActivePlayersOnlyToolStripMenuItem.Checked = True
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the value before UpdatePlayerThumbnailSize reads the field and copies it
    ''' into each PlayerTab's SizeFactor.
    ''' </summary>
    Public Property ThumbnailPlayerSize() As Integer
        Get
            Return _ToolStripMenuItemPlayerSize
        End Get
        Set(ByVal value As Integer)
            _ToolStripMenuItemPlayerSize = value
            UpdatePlayerThumbnailSize()
        End Set
    End Property
#End Region

End Class
