' Handles the players tree and the main and output tab controls of the main form. A double-click
' or the Open item on a tree node goes through OpenPlayersTreeNode, which focuses or builds a
' PlayerTab or GroupTab keyed by DBID and loads it from _server with _clientid. The public
' name-based entry points find players in the shared _players collection while holding
' _playersSyncRoot. The assignment entry points may run off the UI thread: they hand the work to
' BeginInvoke, and the handler then reloads the assignments of every open PlayerTab. Saving and
' closing check the concrete tab type, read its Modified flag and call its Save, asking the user
' before changes are dropped.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Can be called from any thread. BeginInvoke queues ChangeAssignment on the form's UI thread
    ''' and returns without waiting, so the tab controls are only touched by the thread that owns
    ''' them.
    ''' </summary>
    Public Sub ChangeAssignmentThread(ByVal value As MileLio.Server.Assignment)
        Dim args As Object = New AssignmentEventArgs(value)
        Me.BeginInvoke(New System.EventHandler(AddressOf Me.ChangeAssignment), New Object() {Me, args})
    End Sub
    ''' <summary>
    ''' Runs on the UI thread. The refresh does not depend on which assignment changed: each open
    ''' PlayerTab gets a fresh list for its own player DBID from the server, so one call brings
    ''' every player tab up to date.
    ''' </summary>
    Private Sub ChangeAssignment(ByVal o As Object, ByVal e As System.EventArgs)
        Dim args As AssignmentEventArgs = CType(e, AssignmentEventArgs)
        Dim p As TabPage
        For Each p In TabControlMain.TabPages
            If TypeOf (p) Is PlayerTab Then
                Dim tabPlayer As PlayerTab = CType(p, PlayerTab)
                tabPlayer.Assignments = _server.Assignments(_clientid, tabPlayer.Player.DBID, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same marshalling as ChangeAssignmentThread. A delete from a background thread reaches the
    ''' tabs only through the UI-thread message queue.
    ''' </summary>
    Public Sub DeleteAssignmentThread(ByVal value As MileLio.Server.Assignment)
        Dim args As Object = New AssignmentEventArgs(value)
        Me.BeginInvoke(New System.EventHandler(AddressOf Me.DeleteAssignment), New Object() {Me, args})
    End Sub
    ''' <summary>
    ''' The body matches ChangeAssignment. Every open PlayerTab is reloaded from the server, so a
    ''' deleted assignment drops out of any tab that listed it.
    ''' </summary>
    Private Sub DeleteAssignment(ByVal o As Object, ByVal e As System.EventArgs)
        Dim args As AssignmentEventArgs = CType(e, AssignmentEventArgs)
        Dim p As TabPage
        For Each p In TabControlMain.TabPages
            If TypeOf (p) Is PlayerTab Then
                Dim tabPlayer As PlayerTab = CType(p, PlayerTab)
                tabPlayer.Assignments = _server.Assignments(_clientid, tabPlayer.Player.DBID, False)
            End If
        Next
    End Sub

    Private Sub ToolStripPlayersNewGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripPlayersNewGroup.Click
        NewGroup()
    End Sub
    Private Sub ToolStripPlayerNewPlayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripPlayerNewPlayer.Click
        AddNewPlayer()
    End Sub
    Private Sub ToolStripPlayersOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripPlayersOpen.Click
        OpenPlayersTreeNode()
    End Sub
    Private Sub ToolStripMenuItemPlayersLogging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPlayersLogging.Click
        OpenPlayerLogging()
    End Sub
    Private Sub ToolStripPlayersDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripPlayersDelete.Click
        DeleteCurrentPlayer()
    End Sub
    ''' <summary>
    ''' Works on whatever node is selected in tvPlayers, which the right-click handler sets to the
    ''' node under the cursor. A node without a Tag, or whose Tag is neither a Player nor a Group,
    ''' does nothing.
    ''' </summary>
    Private Sub DeleteCurrentPlayer()
        With tvPlayers
            Dim aNode As TreeNode = .SelectedNode
            If Not aNode Is Nothing AndAlso Not aNode.Tag Is Nothing Then
                If TypeOf (aNode.Tag) Is MileLio.Server.Player Then
                    Dim aPlayer As MileLio.Server.Player = CType(aNode.Tag, MileLio.Server.Player)
                    ' %1 is filled with the kind of item and %2 with its name. For example, a
                    ' player named Lobby gives "Are you sure to delete player Lobby?".
                    Dim message As String = "Are you sure to delete %1 %2?"
                    message = message.Replace("%1", "player")
                    message = message.Replace("%2", aPlayer.Name)
                    ' The server delete call runs only for a Yes result. Cancel leaves at once,
                    ' and every other result ends the Select without deleting.
                    Select Case MsgBox(message, MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, ccProgramName)
                        Case MsgBoxResult.Yes
                            _server.DeletePlayer(_clientid, aPlayer)
                        Case MsgBoxResult.Cancel
                            Exit Sub
                        Case MsgBoxResult.Abort
                        Case MsgBoxResult.Retry
                        Case MsgBoxResult.Ignore
                    End Select
                ElseIf TypeOf (aNode.Tag) Is MileLio.Server.Group Then
                    ' The group branch follows the player branch but calls DeleteGroup, and it
                    ' lists only the Yes and Cancel results.
                    Dim aGroup As MileLio.Server.Group = CType(aNode.Tag, MileLio.Server.Group)
                    Dim message As String = "Are you sure to delete %1 %2?"
                    message = message.Replace("%1", "group")
                    message = message.Replace("%2", aGroup.Name)
                    Select Case MsgBox(message, MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, ccProgramName)
                        Case MsgBoxResult.Yes
                            _server.DeleteGroup(_clientid, aGroup)
                        Case MsgBoxResult.Cancel
                            Exit Sub
                    End Select
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Shared by the double-click handler and the Open menu item. The Tag decides which kind of tab
    ''' opens, and nodes with no Tag, such as plain folders, are ignored.
    ''' </summary>
    Private Sub OpenPlayersTreeNode()
        With tvPlayers
            Dim aNode As TreeNode = .SelectedNode
            If Not aNode Is Nothing AndAlso Not aNode.Tag Is Nothing Then
                If TypeOf (aNode.Tag) Is MileLio.Server.Player Then
                    Dim aPlayer As MileLio.Server.Player = CType(aNode.Tag, MileLio.Server.Player)
                    OpenPlayerInfo(aPlayer)
                ElseIf TypeOf (aNode.Tag) Is MileLio.Server.Group Then
                    OpenGroupInfo(CType(aNode.Tag, MileLio.Server.Group))
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Public name-based entry point. The players collection is read under _playersSyncRoot because
    ''' other threads share it.
    ''' </summary>
    Public Sub OpenPlayerInfo(ByVal name As String)
        SyncLock _playersSyncRoot
            Dim n As Integer
            ' _players is a 1-based VB Collection, so the loop runs from 1 to Count. The loop does
            ' not stop at the first hit, so every player with a matching name gets a tab opened or
            ' focused.
            For n = 1 To _players.Count
                Dim aPlayer As MileLio.Server.Player = CType(_players.Item(n), MileLio.Server.Player)
                If aPlayer.Name = name Then
                    OpenPlayerInfo(aPlayer)
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Opens at most one tab per player. An open PlayerTab with the same DBID is brought to the
    ''' front, and only when none exists is a new tab built.
    ''' </summary>
    Private Sub OpenPlayerInfo(ByVal player As MileLio.Server.Player)
        With TabControlMain.TabPages
            Dim existing As Boolean = False
            Dim t As TabPage
            For Each t In TabControlMain.TabPages
                If TypeOf (t) Is PlayerTab Then
                    Dim tabOpened As PlayerTab = CType(t, PlayerTab)
                    Dim aPlayer As MileLio.Server.Player = tabOpened.Player
                    If aPlayer.DBID = player.DBID Then
                        TabControlMain.SelectedTab = t
                        existing = True
                        Exit For
                    End If
                End If
            Next
            ' Every property is set before the tab is added to TabControlMain, so the tab is
            ' complete when it first appears.
            If Not existing Then
                Dim newTab As New PlayerTab
                newTab.Server = _server
                newTab.ParentObject = Me
                newTab.Player = player
                newTab.Playlists = _server.Playlists(_clientid)
                newTab.Tickers = _server.Tickers(_clientid)

                ' Assignments are matched to the player by name, not by DBID. An assignment whose
                ' Player field equals player.Name is included.
                Dim aCol As New Collection
                Dim aAssignment As MileLio.Server.Assignment
                For Each aAssignment In _server.Assignments(_clientid)
                    If aAssignment.Player = player.Name Then
                        aCol.Add(aAssignment)
                    End If
                Next
                newTab.Assignments = aCol
                ' Thumbnails and alive timestamps are cached in collections keyed by the player
                ' DBID, looked up here as a string key. A player with no entry simply opens
                ' without them.
                If _playerThumbnails.Contains(player.DBID) Then
                    Dim thumbnailinfo As clsThumbnailInfo = _playerThumbnails.Item(CStr(player.DBID))
                    newTab.Thumbnail = thumbnailinfo.Image
                End If
                If _playerAliveTimestamps.Contains(player.DBID) Then
                    newTab.AliveTimestamp = _playerAliveTimestamps.Item(CStr(player.DBID))
                End If
                ' The tab copies the form's current player size setting when it is created.
                newTab.SizeFactor = _ToolStripMenuItemPlayerSize
                TabControlMain.TabPages.Add(newTab)
                TabControlMain.SelectedTab = newTab
            End If
        End With
    End Sub

    ''' <summary>
    ''' Looks up the first player with the given name under the lock, then finds or creates that
    ''' player's logging tab in TabControlOutputs. An unknown name does nothing.
    ''' </summary>
    Public Sub OpenPlayerLogging(ByVal name As String)
        Dim exist As Boolean = False
        Dim s As MileLio.Server.Player = Nothing
        SyncLock _playersSyncRoot
            Dim n As Integer
            For n = 1 To _players.Count
                Dim aPlayer As MileLio.Server.Player = CType(_players.Item(n), MileLio.Server.Player)
                If aPlayer.Name = name Then
                    s = aPlayer
                    Exit For
                End If
            Next
        End SyncLock
        If s Is Nothing = False Then
            With TabControlOutputs
                Dim tp As TabPage
                ' A logging tab is recognised by an OutputWindow inside it whose PlayerID equals
                ' the player's DBID, not by the tab's caption.
                For Each tp In TabControlOutputs.TabPages
                    Dim c As Control
                    For Each c In tp.Controls
                        If TypeOf (c) Is OutputWindow Then
                            Dim ow As OutputWindow = CType(c, OutputWindow)
                            If ow.PlayerID = s.DBID Then
                                TabControlOutputs.SelectedTab = tp
                                exist = True
                                Exit For
                            End If
                        End If
                    Next
                Next
            End With
            ' A new logging page is captioned with the player name and holds one OutputWindow
            ' docked to fill it, set to the Player logging type for this DBID.
            If Not exist Then
                With TabControlOutputs
                    Dim newTab As New TabPage(s.Name)
                    Dim newOutputWindow As New OutputWindow
                    newOutputWindow.OutputType = OutputWindow.LoggingType.Player
                    newOutputWindow.PlayerID = s.DBID
                    newOutputWindow.Location = New Point(3, 3)
                    newOutputWindow.Dock = DockStyle.Fill
                    newTab.Controls.Add(newOutputWindow)
                    .TabPages.Add(newTab)
                    .SelectedTab = newTab
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the player from the selected tree node and reuses the name-based overload. Group nodes
    ''' have no logging view, so they are ignored here.
    ''' </summary>
    Private Sub OpenPlayerLogging()
        With tvPlayers
            Dim aNode As TreeNode = .SelectedNode
            If Not aNode Is Nothing AndAlso Not aNode.Tag Is Nothing Then
                If TypeOf (aNode.Tag) Is MileLio.Server.Player Then
                    Dim aPlayer As MileLio.Server.Player = CType(aNode.Tag, MileLio.Server.Player)
                    OpenPlayerLogging(aPlayer.Name)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Called when a PlayerTab becomes the selected main tab. The player's logging tab, if one is
    ''' already open, is brought to the front so both views stay in step. Unlike OpenPlayerLogging,
    ''' no logging tab is created.
    ''' </summary>
    Public Sub PlayerSelected(ByVal name As String)
        Dim exist As Boolean = False
        Dim s As MileLio.Server.Player = Nothing
        SyncLock _playersSyncRoot
            Dim n As Integer
            For n = 1 To _players.Count
                Dim aPlayer As MileLio.Server.Player = CType(_players.Item(n), MileLio.Server.Player)
                If aPlayer.Name = name Then
                    s = aPlayer
                    Exit For
                End If
            Next
        End SyncLock
        If s Is Nothing = False Then
            With TabControlOutputs
                Dim tp As TabPage
                For Each tp In TabControlOutputs.TabPages
                    Dim c As Control
                    For Each c In tp.Controls
                        If TypeOf (c) Is OutputWindow Then
                            Dim ow As OutputWindow = CType(c, OutputWindow)
                            If ow.PlayerID = s.DBID Then
                                TabControlOutputs.SelectedTab = tp
                                exist = True
                                Exit For
                            End If
                        End If
                    Next
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Mirrors OpenPlayerInfo for groups. An open GroupTab with the same DBID is focused, otherwise
    ''' a new one is built and selected.
    ''' </summary>
    Private Sub OpenGroupInfo(ByVal Group As MileLio.Server.Group)
        With TabControlMain.TabPages
            Dim existing As Boolean = False
            Dim t As TabPage
            For Each t In TabControlMain.TabPages
                If TypeOf (t) Is GroupTab Then
                    Dim GroupOpened As GroupTab = CType(t, GroupTab)
                    Dim aGroupGroup As MileLio.Server.Group = GroupOpened.Group
                    If aGroupGroup.DBID = Group.DBID Then
                        TabControlMain.SelectedTab = t
                        existing = True
                        Exit For
                    End If
                End If
            Next
            If Not existing Then
                Dim newTab As New GroupTab
                newTab.Server = _server
                newTab.ParentObject = Me
                newTab.Group = Group
                ' The tab gets the full player list together with the players already in this
                ' group, so it can offer and mark group members.
                newTab.Players = _server.Players(_clientid)
                newTab.SelectedPlayers = _server.GroupPlayers(_clientid, Group.DBID)
                newTab.Playlists = _server.Playlists(_clientid)
                newTab.Tickers = _server.Tickers(_clientid)

                ' Group assignments are matched by group name, the same way player assignments are
                ' matched by player name.
                Dim aCol As New Collection
                Dim aAssignment As MileLio.Server.Assignment
                For Each aAssignment In _server.Assignments(_clientid)
                    If aAssignment.Group = Group.Name Then
                        aCol.Add(aAssignment)
                    End If
                Next
                newTab.Assignments = aCol
                TabControlMain.TabPages.Add(newTab)
                TabControlMain.SelectedTab = newTab
            End If
        End With
    End Sub

    ''' <summary>
    ''' Clicking a tab that is already selected raises no Selected event. Calling the handler
    ''' directly refreshes the property view anyway. The handler does not use its arguments, so
    ''' passing Nothing is harmless.
    ''' </summary>
    Private Sub TabControlMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlMain.Click
        TabControlMain_Selected(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' A right-click does not select a tab by itself. This hit test selects the tab under the mouse
    ''' first, so the context menu then works on that tab.
    ''' </summary>
    Private Sub TabControlMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabControlMain.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim i As Integer
            For i = 0 To TabControlMain.TabPages.Count - 1
                Dim r As Rectangle: r = TabControlMain.GetTabRect(i)
                ' Both edges count as inside. For a tab rectangle at Left 10 with Width 80, any X
                ' from 10 to 90 is a hit, if Y is also in range.
                If r.Left <= e.X And e.X <= r.Left + r.Width AndAlso r.Top <= e.Y And e.Y <= r.Top + r.Height Then
                    TabControlMain.SelectedTab = TabControlMain.TabPages(i)
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each editable tab type shows its own properties and enables Close. Any other page, or no
    ''' page at all, shows the server properties and disables Close and Save.
    ''' </summary>
    Private Sub TabControlMain_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControlMain.Selected
        If TypeOf (TabControlMain.SelectedTab) Is PlayerTab Then
            Dim aPlayerTab As PlayerTab = CType(TabControlMain.SelectedTab, PlayerTab)
            aPlayerTab.ShowProperties()
            ContextMenuStripMainClose.Enabled = True
            TabControlMain.ContextMenuStrip = ContextMenuStripMain
            ' Keeps the output area in step with the selected player by focusing its logging tab
            ' when one exists.
            PlayerSelected(aPlayerTab.Player.Name)
        ElseIf TypeOf (TabControlMain.SelectedTab) Is GroupTab Then
            Dim aGroupTab As GroupTab = CType(TabControlMain.SelectedTab, GroupTab)
            aGroupTab.ShowProperties()
            ContextMenuStripMainClose.Enabled = True
            TabControlMain.ContextMenuStrip = ContextMenuStripMain
        ElseIf TypeOf (TabControlMain.SelectedTab) Is PlaylistTab Then
            Dim aPlaylistTab As PlaylistTab = CType(TabControlMain.SelectedTab, PlaylistTab)
            aPlaylistTab.ShowProperties()
            ContextMenuStripMainClose.Enabled = True
            TabControlMain.ContextMenuStrip = ContextMenuStripMain
        ElseIf TypeOf (TabControlMain.SelectedTab) Is TickerTab Then
            Dim aTickerTab As TickerTab = CType(TabControlMain.SelectedTab, TickerTab)
            aTickerTab.ShowProperties()
            ContextMenuStripMainClose.Enabled = True
            TabControlMain.ContextMenuStrip = ContextMenuStripMain
        ElseIf TypeOf (TabControlMain.SelectedTab) Is TickerTabNoPreview Then
            Dim aTickerTabNoPreview As TickerTabNoPreview = CType(TabControlMain.SelectedTab, TickerTabNoPreview)
            aTickerTabNoPreview.ShowProperties()
            ContextMenuStripMainClose.Enabled = True
            TabControlMain.ContextMenuStrip = ContextMenuStripMain
        Else
            ' The grid is set to Nothing before it is given the server properties.
            TabControlMain.ContextMenuStrip = ContextMenuStripMain
            PropertyGrid1.SelectedObject = Nothing
            PropertyGrid1.SelectedObject = _serverproperties
            ContextMenuStripMainClose.Enabled = False
            ContextMenuStripMainSave.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' A double-click opens the selected node. The first click of the double-click has already
    ''' selected it.
    ''' </summary>
    Private Sub tvPlayers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvPlayers.DoubleClick
        OpenPlayersTreeNode()
    End Sub
    ''' <summary>
    ''' On right-click, the node under the cursor becomes the selected node, so Open, Delete and
    ''' Logging act on it. Clicking empty space sets the selection to Nothing.
    ''' </summary>
    Private Sub tvPlayers_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvPlayers.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim aNode As TreeNode = tvPlayers.GetNodeAt(tvPlayers.PointToClient(System.Windows.Forms.Cursor.Position))
            tvPlayers.SelectedNode = aNode
        End If
    End Sub
    ''' <summary>
    ''' Enables menu items based on what the cursor is over when the menu opens.
    ''' </summary>
    Private Sub ContextMenuPlayers_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuPlayers.Opening
        Dim aNode As TreeNode = tvPlayers.SelectedNode

        Dim exist As Boolean = False
        ' The hit test runs only when some node is selected. Opening the menu over empty space, or
        ' with nothing selected, leaves exist False.
        If Not aNode Is Nothing Then
            aNode = tvPlayers.GetNodeAt(tvPlayers.PointToClient(System.Windows.Forms.Cursor.Position))
            exist = Not aNode Is Nothing
        End If
        ' Over empty space, only the two create items are available.
        If exist = False Then
            ToolStripPlayersNewGroup.Enabled = True
            ToolStripPlayerNewPlayer.Enabled = True
            ToolStripPlayersOpen.Enabled = False
            ToolStripMenuItemAssignments.Enabled = False
            ToolStripMenuItemPlayersLogging.Enabled = False
            ToolStripMenuItemPlayersSpecialActions.Enabled = False
            ToolStripPlayersDelete.Enabled = False
        Else
            ' Group nodes allow opening, assignments and delete, but not logging or special
            ' actions.
            If TypeOf (aNode.Tag) Is MileLio.Server.Group Then
                ToolStripPlayersNewGroup.Enabled = True
                ToolStripPlayerNewPlayer.Enabled = True
                ToolStripPlayersOpen.Enabled = True
                ToolStripMenuItemAssignments.Enabled = True
                ToolStripMenuItemPlayersLogging.Enabled = False
                ToolStripMenuItemPlayersSpecialActions.Enabled = False
                ToolStripPlayersDelete.Enabled = True
            ElseIf TypeOf (aNode.Tag) Is MileLio.Server.Player Then
                ToolStripPlayersNewGroup.Enabled = True
                ToolStripPlayerNewPlayer.Enabled = True
                ToolStripPlayersOpen.Enabled = True
                ToolStripMenuItemAssignments.Enabled = True
                ToolStripMenuItemPlayersLogging.Enabled = True
                ToolStripMenuItemPlayersSpecialActions.Enabled = True
                ' For players, the special-actions submenu is enabled but each of its listed
                ' actions is disabled.
                ToolStripMenuItemSynchronizeFolder.Enabled = False
                ToolStripMenuItemPlayersReboot.Enabled = False
                ToolStripMenuItemPlayersStartViewer.Enabled = False
                ToolStripMenuItemPlayersStopViewer.Enabled = False
                ToolStripMenuItemPlayersRestartSoftware.Enabled = False
                ToolStripMenuItemPlayersShutdown.Enabled = False
                ToolStripPlayersDelete.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Save is enabled only when the selected tab reports Modified. Close is set here only for
    ''' PlayerTab; for the other types it keeps the state set when the tab was selected.
    ''' </summary>
    Private Sub ContextMenuStripMain_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripMain.Opening
        Dim p As TabPage = TabControlMain.SelectedTab
        If Not p Is Nothing Then
            If TypeOf (p) Is PlayerTab Then
                Dim PlayerTab As PlayerTab = CType(p, PlayerTab)
                ContextMenuStripMainSave.Enabled = PlayerTab.Modified
                ContextMenuStripMainClose.Enabled = True
                ContextMenuStripMainCloseAllBut.Enabled = True
            ElseIf TypeOf (p) Is GroupTab Then
                Dim GroupTab As GroupTab = CType(p, GroupTab)
                ContextMenuStripMainSave.Enabled = GroupTab.Modified
                ContextMenuStripMainCloseAllBut.Enabled = True
            ElseIf TypeOf (p) Is PlaylistTab Then
                Dim PlaylistTab As PlaylistTab = CType(p, PlaylistTab)
                ContextMenuStripMainSave.Enabled = PlaylistTab.Modified
                ContextMenuStripMainCloseAllBut.Enabled = True
            ElseIf TypeOf (p) Is TickerTab Then
                Dim TickerTab As TickerTab = CType(p, TickerTab)
                ContextMenuStripMainSave.Enabled = TickerTab.Modified
                ContextMenuStripMainCloseAllBut.Enabled = True
            ElseIf TypeOf (p) Is TickerTabNoPreview Then
                Dim TickerTabNoPreview As TickerTabNoPreview = CType(p, TickerTabNoPreview)
                ContextMenuStripMainSave.Enabled = TickerTabNoPreview.Modified
                ContextMenuStripMainCloseAllBut.Enabled = True
            End If
        End If
    End Sub

    Private Sub ContextMenuStripMainClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuStripMainClose.Click
        CloseSelectedTab()
    End Sub

    ''' <summary>
    ''' Closes the selected main tab. A modified tab prompts first: a Yes result saves through
    ''' ControlMainSaveSelectedTab and Cancel keeps the tab open. Any other result closes the tab
    ''' without saving.
    ''' </summary>
    Private Sub CloseSelectedTab()
        Dim p As TabPage = TabControlMain.SelectedTab
        If Not p Is Nothing Then
            Dim aModified As Boolean = False
            If TypeOf (p) Is PlayerTab Then
                Dim PlayerTab As PlayerTab = CType(p, PlayerTab)
                aModified = PlayerTab.Modified
            ElseIf TypeOf (p) Is GroupTab Then
                Dim GroupTab As GroupTab = CType(p, GroupTab)
                aModified = GroupTab.Modified
            ElseIf TypeOf (p) Is PlaylistTab Then
                Dim PlaylistTab As PlaylistTab = CType(p, PlaylistTab)
                aModified = PlaylistTab.Modified
            ElseIf TypeOf (p) Is TickerTab Then
                Dim TickerTab As TickerTab = CType(p, TickerTab)
                aModified = TickerTab.Modified
            ElseIf TypeOf (p) Is TickerTabNoPreview Then
                Dim TickerTabNoPreview As TickerTabNoPreview = CType(p, TickerTabNoPreview)
                aModified = TickerTabNoPreview.Modified
            End If
            If aModified Then
                Select Case MsgBox("Do you want to save the changes?", MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, ccProgramName)
                    Case MsgBoxResult.Yes
                        ControlMainSaveSelectedTab()
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
            End If
            ' A tab of an unrecognised type keeps aModified False, so it is removed with no
            ' prompt.
            TabControlMain.TabPages.Remove(p)
        End If
    End Sub

    ''' <summary>
    ''' Closes every main tab except the selected one, prompting for each modified tab the same way
    ''' CloseSelectedTab does.
    ''' </summary>
    Private Sub ContextMenuStripMainCloseAllBut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuStripMainCloseAllBut.Click
        Dim p As TabPage = TabControlMain.SelectedTab
        If Not p Is Nothing Then
            Dim asrc As TabPage
            ' over a copy: pages are removed as the loop goes
            For Each asrc In New ArrayList(TabControlMain.TabPages)
                If asrc.Equals(p) = False Then
                    Dim aModified As Boolean = False
                    If TypeOf (asrc) Is PlayerTab Then
                        Dim PlayerTab As PlayerTab = CType(asrc, PlayerTab)
                        aModified = PlayerTab.Modified
                    ElseIf TypeOf (asrc) Is GroupTab Then
                        Dim GroupTab As GroupTab = CType(asrc, GroupTab)
                        aModified = GroupTab.Modified
                    ElseIf TypeOf (asrc) Is PlaylistTab Then
                        Dim PlaylistTab As PlaylistTab = CType(asrc, PlaylistTab)
                        aModified = PlaylistTab.Modified
                    ElseIf TypeOf (asrc) Is TickerTab Then
                        Dim TickerTab As TickerTab = CType(asrc, TickerTab)
                        aModified = TickerTab.Modified
                    ElseIf TypeOf (asrc) Is TickerTabNoPreview Then
                        Dim TickerTabNoPreview As TickerTabNoPreview = CType(asrc, TickerTabNoPreview)
                        aModified = TickerTabNoPreview.Modified
                    End If
                    ' Saving here calls the tab's own Save, because ControlMainSaveSelectedTab
                    ' works only on the selected tab, which this loop never closes.
                    If aModified Then
                        Select Case MsgBox("Do you want to save the changes?", MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, ccProgramName)
                            Case MsgBoxResult.Yes
                                If TypeOf (asrc) Is PlayerTab Then
                                    Dim PlayerTab As PlayerTab = CType(asrc, PlayerTab)
                                    PlayerTab.Save()
                                ElseIf TypeOf (asrc) Is GroupTab Then
                                    Dim GroupTab As GroupTab = CType(asrc, GroupTab)
                                    GroupTab.Save()
                                ElseIf TypeOf (asrc) Is PlaylistTab Then
                                    Dim PlaylistTab As PlaylistTab = CType(asrc, PlaylistTab)
                                    PlaylistTab.Save()
                                ElseIf TypeOf (asrc) Is TickerTab Then
                                    Dim TickerTab As TickerTab = CType(asrc, TickerTab)
                                    TickerTab.Save()
                                ElseIf TypeOf (asrc) Is TickerTabNoPreview Then
                                    Dim TickerTabNoPreview As TickerTabNoPreview = CType(asrc, TickerTabNoPreview)
                                    TickerTabNoPreview.Save()
                                End If
                            ' Cancel stops the whole operation. Tabs closed earlier in the loop
                            ' stay closed, and the remaining tabs stay open.
                            Case MsgBoxResult.Cancel
                                Exit Sub
                        End Select
                    End If
                    ' Only the five editable tab types are removed. A page of any other type stays
                    ' open even though it is not the selected tab.
                    If TypeOf (asrc) Is PlayerTab Then
                        Dim PlayerTab As PlayerTab = CType(asrc, PlayerTab)
                        TabControlMain.TabPages.Remove(PlayerTab)
                    ElseIf TypeOf (asrc) Is GroupTab Then
                        Dim GroupTab As GroupTab = CType(asrc, GroupTab)
                        TabControlMain.TabPages.Remove(GroupTab)
                    ElseIf TypeOf (asrc) Is PlaylistTab Then
                        Dim PlaylistTab As PlaylistTab = CType(asrc, PlaylistTab)
                        TabControlMain.TabPages.Remove(PlaylistTab)
                    ElseIf TypeOf (asrc) Is TickerTab Then
                        Dim TickerTab As TickerTab = CType(asrc, TickerTab)
                        TabControlMain.TabPages.Remove(TickerTab)
                    ElseIf TypeOf (asrc) Is TickerTabNoPreview Then
                        Dim TickerTabNoPreview As TickerTabNoPreview = CType(asrc, TickerTabNoPreview)
                        TabControlMain.TabPages.Remove(TickerTabNoPreview)
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub ContextMenuStripMainSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuStripMainSave.Click
        ControlMainSaveSelectedTab()
    End Sub

    ''' <summary>
    ''' Saves the selected tab whether or not it reports Modified. It is also called by
    ''' CloseSelectedTab after the user confirms saving.
    ''' </summary>
    Public Sub ControlMainSaveSelectedTab()
        Dim p As TabPage = TabControlMain.SelectedTab
        If Not p Is Nothing Then
            Dim aModified As Boolean = False
            If TypeOf (p) Is PlayerTab Then
                Dim PlayerTab As PlayerTab = CType(p, PlayerTab)
                PlayerTab.Save()
            ElseIf TypeOf (p) Is GroupTab Then
                Dim GroupTab As GroupTab = CType(p, GroupTab)
                GroupTab.Save()
            ElseIf TypeOf (p) Is PlaylistTab Then
                Dim PlaylistTab As PlaylistTab = CType(p, PlaylistTab)
                PlaylistTab.Save()
            ElseIf TypeOf (p) Is TickerTab Then
                Dim TickerTab As TickerTab = CType(p, TickerTab)
                TickerTab.Save()
            ElseIf TypeOf (p) Is TickerTabNoPreview Then
                Dim TickerTabNoPreview As TickerTabNoPreview = CType(p, TickerTabNoPreview)
                TickerTabNoPreview.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the selected playlist node. As with the players tree, the first click has already
    ''' selected it.
    ''' </summary>
    Private Sub tvPlaylists_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvPlaylists.DoubleClick
        OpenPlaylistsTreeNode()
    End Sub
    ''' <summary>
    ''' Right-click selects the playlist node under the cursor, the same way tvPlayers does.
    ''' </summary>
    Private Sub tvPlaylists_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvPlaylists.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim aNode As TreeNode = tvPlaylists.GetNodeAt(tvPlaylists.PointToClient(System.Windows.Forms.Cursor.Position))
            tvPlaylists.SelectedNode = aNode
        End If
    End Sub
    ''' <summary>
    ''' Only nodes whose Tag is a Playlist are opened. Nodes with no Tag or with another kind of Tag
    ''' are ignored.
    ''' </summary>
    Private Sub OpenPlaylistsTreeNode()
        With tvPlaylists
            Dim aNode As TreeNode = .SelectedNode
            If Not aNode Is Nothing AndAlso Not aNode.Tag Is Nothing Then
                If TypeOf (aNode.Tag) Is MileLio.Server.Playlist Then
                    OpenPlaylistInfo(CType(aNode.Tag, MileLio.Server.Playlist))
                End If
            End If
        End With
    End Sub
End Class
