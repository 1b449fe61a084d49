' Handles the main form's ribbon buttons, drop-down menu items, explorer tree events and ticker
' context-menu commands. Most handlers either show a dialog or pass straight to helper routines of
' the same form, such as AddNewPlayer or OpenTickersTreeNode. Both options dialogs follow one
' pattern. Each setting is read from _server for _clientid into the dialog's Properties, the
' dialog is shown, and on OK every value is written back with SaveSetting and GetServerSettings is
' called. The Open command's enabled state follows whichever tree has focus, through its Enter,
' AfterSelect and Leave handlers. The handlers share the fields _server, _clientid, _running and
' _players.
Imports Janus.Windows.TimeLine
Imports Janus.Windows.Ribbon
Imports Janus.Windows.Common
Imports System.ComponentModel

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the options dialog from server settings and shows it. On OK it writes every option
    ''' back. The defaults assigned first stay in place for any setting that is missing or not
    ''' numeric. Any exception ends the handler with a message, and the Finally block always restores the
    ''' cursor.
    ''' </summary>
    Private Sub ButtonCommandServerOptions_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandServerOptions.Click
        ' Loading and saving sit in one Try, so a failure in any GetSetting or SaveSetting call
        ' skips the rest of that phase and only shows the message.
        Try

            ' The wait cursor is set after the dialog is created and is kept for the whole series
            ' of server reads.
            Dim f As New frmServerOptions
            Me.Cursor = Cursors.WaitCursor
            With f.Properties
                .Enabled = True
                ' Action starts as Archive, and the Archive Action setting overrides it only for
                ' "1" or "2".
                .Action = ServerOptions.enumArchiveAction.Archive
                .Threshold = 3
                .ArchiveDelete = 365
                .UsageDelete = 60
                .SendThumbnails = True
                .SendInterval = 10
                .DeadAfter = 10
                .PlayerAuthentication = ""
                .SchedulerAuthentication = ""
                .Upload = ValneRio.MileLio.Server.FTPUploadPlayersMode.ManuallyStart
                .DefaultPeriod = ServerOptions.enumDefaultAllocationPeriod.OneWeek
                Dim s As String
                s = _server.GetSetting(_clientid, "Archive Action")
                ' Archive Action is a three-state code. "0" disables archiving. "1" means Delete
                ' and "2" means Archive. Any other value leaves archiving enabled with the default
                ' Action. For example, "1" gives Enabled = True and Action = Delete, while "0"
                ' gives Enabled = False and Action stays Archive.
                .Enabled = Not (s = "0")
                If s = "1" Then .Action = ServerOptions.enumArchiveAction.Delete
                If s = "2" Then .Action = ServerOptions.enumArchiveAction.Archive
                s = _server.GetSetting(_clientid, "Archive Value")
                If IsDBNull(s) = False Then
                    ' The numeric string is converted implicitly when it is assigned to the
                    ' property. A non-numeric value such as "abc" is skipped by IsNumeric instead
                    ' of throwing.
                    If IsNumeric(s) Then .Threshold = s
                End If
                s = _server.GetSetting(_clientid, "Archive Permanent Delete")
                If IsDBNull(s) = False Then
                    If IsNumeric(s) Then .ArchiveDelete = s
                End If
                s = _server.GetSetting(_clientid, "Usage Permanent Delete")
                If IsDBNull(s) = False Then
                    If IsNumeric(s) Then .UsageDelete = s
                End If
                s = _server.GetSetting(_clientid, "Player Send Thumbnails Enabled")
                If IsDBNull(s) = False Then
                    ' Anything other than "0" counts as enabled, including "-1". That is the value
                    ' the save path writes for True.
                    .SendThumbnails = Not (s = "0")
                End If
                s = _server.GetSetting(_clientid, "Player Send Thumbnails Interval")
                If IsDBNull(s) = False Then
                    If IsNumeric(s) Then .SendInterval = s
                End If
                s = _server.GetSetting(_clientid, "Player Dead")
                If IsDBNull(s) = False Then
                    If IsNumeric(s) Then .DeadAfter = s
                End If
                s = _server.GetSetting(_clientid, "Authentication string player")
                If IsDBNull(s) = False Then
                    ' The authentication strings are copied as read, with no format check.
                    .PlayerAuthentication = s
                End If
                s = _server.GetSetting(_clientid, "Authentication string scheduler")
                If IsDBNull(s) = False Then
                    .SchedulerAuthentication = s
                End If
                ' Upload mode "0" maps to ManuallyStart. Any other value is cast with CInt, so a
                ' non-numeric string throws. The catch below then reports the error and ends the load
                ' without showing the dialog.
                s = _server.GetSetting(_clientid, "FTP upload mode")
                If IsDBNull(s) Then
                    .Upload = ValneRio.MileLio.Server.FTPUploadPlayersMode.ManuallyStart
                Else
                    If s = "0" Then
                        .Upload = ValneRio.MileLio.Server.FTPUploadPlayersMode.ManuallyStart
                    Else
                        .Upload = CInt(s)
                    End If
                End If
                ' The FTP server, folder, username and password have no defaults above, so they
                ' keep whatever the dialog's Properties already hold when no setting comes back.
                s = _server.GetSetting(_clientid, "FTP server")
                If IsDBNull(s) = False Then
                    .Server = s
                End If
                s = _server.GetSetting(_clientid, "FTP folder")
                If IsDBNull(s) = False Then
                    .Folder = s
                End If
                s = _server.GetSetting(_clientid, "FTP username")
                If IsDBNull(s) = False Then
                    .Username = s
                End If
                s = _server.GetSetting(_clientid, "FTP password")
                If IsDBNull(s) = False Then
                    .Password = s
                End If
                s = _server.GetSetting(_clientid, "Default allocation period")
                ' This setting is tested for Nothing instead of DBNull. A non-numeric string makes
                ' CInt throw, and the catch then ends the load without showing the dialog.
                If Not s Is Nothing Then
                    .DefaultPeriod = CInt(s)
                End If
                ' The collection is keyed by drive letter, so the dialog can look up a mapping by
                ' letter.
                Dim c As New Microsoft.VisualBasic.Collection
                ' The character codes 67 through 90 give the letters C through Z, so this reads
                ' the 24 settings "Mapped Network Drive C" through "Mapped Network Drive Z".
                For cc As Integer = 67 To 90
                    s = _server.GetSetting(_clientid, "Mapped Network Drive " & Chr(cc).ToString)
                    If IsDBNull(s) = False Then
                        c.Add(s, Chr(cc), Nothing, Nothing)
                    End If
                Next
                .MappedDrives = c
            End With

            ' The normal cursor is restored before the modal dialog opens so the user can work in
            ' it. The wait cursor returns only after OK is pressed.
            Me.Cursor = Cursors.Default
            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                With f.Properties
                    ' When archiving is disabled only "0" is saved, and Action is ignored.
                    ' Otherwise Delete is saved as "1" and Archive as "2", which is the same code
                    ' the load path reads.
                    If .Enabled = False Then
                        _server.SaveSetting(_clientid, "Archive Action", "0")
                    Else
                        If .Action = ServerOptions.enumArchiveAction.Delete Then _server.SaveSetting(_clientid, "Archive Action", "1")
                        If .Action = ServerOptions.enumArchiveAction.Archive Then _server.SaveSetting(_clientid, "Archive Action", "2")
                    End If
                    _server.SaveSetting(_clientid, "Archive Value", .Threshold)
                    _server.SaveSetting(_clientid, "Archive Permanent Delete", .ArchiveDelete)
                    _server.SaveSetting(_clientid, "Usage Permanent Delete", .UsageDelete)
                    ' CInt of a Boolean gives -1 for True and 0 for False. The saved value is
                    ' therefore "-1" or "0", and the load path turns it back into the same
                    ' Boolean.
                    _server.SaveSetting(_clientid, "Player Send Thumbnails Enabled", CInt(.SendThumbnails))
                    _server.SaveSetting(_clientid, "Player Send Thumbnails Interval", .SendInterval)
                    _server.SaveSetting(_clientid, "Player Dead", .DeadAfter)
                    _server.SaveSetting(_clientid, "Authentication string player", .PlayerAuthentication)
                    _server.SaveSetting(_clientid, "Authentication string scheduler", .SchedulerAuthentication)
                    ' Upload is saved as its enum value, which the load path turns back with CInt.
                    _server.SaveSetting(_clientid, "FTP upload mode", .Upload)
                    _server.SaveSetting(_clientid, "FTP server", .Server)
                    _server.SaveSetting(_clientid, "FTP folder", .Folder)
                    _server.SaveSetting(_clientid, "FTP username", .Username)
                    _server.SaveSetting(_clientid, "FTP password", .Password)
                    _server.SaveSetting(_clientid, "Default allocation period", .DefaultPeriod)
                    ' Writes one setting per letter C to Z, looking up each letter as a key in
                    ' MappedDrives.
                    For cc As Integer = 67 To 90
                        _server.SaveSetting(_clientid, "Mapped Network Drive " & Chr(cc).ToString, .MappedDrives(Chr(cc)))
                    Next
                    ' Runs only after every SaveSetting call has succeeded. If any save throws,
                    ' the catch shows the message and this refresh is skipped.
                    GetServerSettings()
                End With
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Loads the television channel range and one name per channel into the options dialog. On OK
    ''' it saves the range, sets _televisionset and saves each channel name the dialog still holds,
    ''' then refreshes the server settings.
    ''' </summary>
    Private Sub ButtonCommandTelevisionOptions_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandTelevisionOptions.Click
        Try

            Dim f As New frmTelevisionOptions
            Me.Cursor = Cursors.WaitCursor
            With f.Properties
                Dim s As String
                s = _server.GetSetting(_clientid, "Minimum television channel")
                If IsDBNull(s) = False Then
                    ' When a range setting is missing or not numeric, the property keeps the value
                    ' the dialog's Properties already hold. That value then bounds the loop below.
                    If IsNumeric(s) Then .MinimumChannel = s
                End If
                s = _server.GetSetting(_clientid, "Maximum television channel")
                If IsDBNull(s) = False Then
                    If IsNumeric(s) Then .MaximumChannel = s
                End If
                Dim c As New Microsoft.VisualBasic.Collection
                ' The loop runs once per channel in the range and not at all when the minimum is
                ' above the maximum. For example, a minimum of 2 and a maximum of 5 read
                ' "Television channel 2" through "Television channel 5" into the keys "2" through
                ' "5".
                For cc As Integer = .MinimumChannel To .MaximumChannel
                    s = _server.GetSetting(_clientid, "Television channel " & cc)
                    ' A missing channel name becomes "", so every channel in the range has an
                    ' entry in the collection.
                    If s Is Nothing Then s = ""
                    c.Add(s, CStr(cc), Nothing, Nothing)
                Next
                .Channels = c
            End With

            Me.Cursor = Cursors.Default
            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                With f.Properties
                    _server.SaveSetting(_clientid, "Minimum television channel", .MinimumChannel)
                    _server.SaveSetting(_clientid, "Maximum television channel", .MaximumChannel)
                    ' Television support counts as set only when both range ends are nonzero. For
                    ' example, a range of 0 to 12 gives False.
                    _televisionset = .MinimumChannel <> 0 AndAlso .MaximumChannel <> 0
                    For i As Integer = .MinimumChannel To .MaximumChannel
                        ' Contains is checked first, so channels that are in the new range but
                        ' have no entry in the collection are not saved.
                        If .Channels.Contains(CStr(i)) Then
                            _server.SaveSetting(_clientid, "Television channel " & CStr(i), .Channels(CStr(i)))
                        End If
                    Next
                    GetServerSettings()
                End With
            End If
            ' SetControls runs whether the dialog was accepted or cancelled, but not when an
            ' exception was caught.
            SetControls()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub ButtonCommandLicenses_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandLicenses.Click
        ' Passes the shared server object to the licenses dialog. Nothing else is done whatever
        ' the dialog returns.
        Dim f As New frmLicenses
        f.Server = _server
        If f.ShowDialog = DialogResult.OK Then
        End If
    End Sub
    Private Sub ButtonCommandDistributeNewSoftware_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandDistributeNewSoftware.Click
        ' The software distribution dialog gets this form, the server and the current players
        ' collection before it is shown modally.
        Dim f As New frmSoftwareDistribution
        f.ParentObject = Me
        f.Server = _server
        f.Players = _players
        f.ShowDialog()
    End Sub
    Private Sub ButtonCommandWebsite_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandWebsite.Click
        ' On Error Resume Next means a failure to start the browser is ignored with no message.
        On Error Resume Next
        System.Diagnostics.Process.Start(ccOEMWebsiteURL)
    End Sub
    Private Sub ButtonCommandHelp_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandHelp.Click
        On Error Resume Next
        ' Nothing is opened when the help URL is empty.
        If ccOEMWebsiteHelpURL.Length > 0 Then
            System.Diagnostics.Process.Start(ccOEMWebsiteHelpURL)
        End If
    End Sub
    Private Sub ButtonCommandCheckForUpdates_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandCheckForUpdates.Click
        On Error Resume Next
        ' The update URL carries the product code, the interface language and this form's
        ' ProductVersion as query-string values.
        System.Diagnostics.Process.Start(ccCheckForUpdatesURL & "?ProductCode=IP10ENTSCHEDULER&Language=" & ccLanguage & "&Version=" & Me.ProductVersion)
    End Sub
    Private Sub DropDownCommandExit_Click(ByVal sender As Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles DropDownCommandExit.Click
        Try
            ' DialogResult is set to OK before closing, so code that opened this form as a dialog
            ' sees OK. Any exception from closing is ignored.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Close()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub DropDownCommandServerConnection_Click(ByVal sender As Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles DropDownCommandServerConnection.Click
        Dim t As Boolean = True
        Try
            Dim f As New frmConnection
            f.ComputerName = ServerComputerName
            f.PortNumber = ServerPortNumber
            f.AuthenticationString = ServerAuthenticationString
            f.ActiveConnection = ServerActiveConnection
            ' The dialog starts with the current connection values. Nothing changes unless OK is
            ' pressed and at least one of the four values differs.
            If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If ServerComputerName <> f.ComputerName Or _
                    ServerPortNumber <> f.PortNumber Or _
                    ServerAuthenticationString <> f.AuthenticationString Or _
                    ServerActiveConnection <> f.ActiveConnection _
                    Then
                    ServerComputerName = f.ComputerName
                    ServerPortNumber = f.PortNumber
                    ServerAuthenticationString = f.AuthenticationString
                    ServerActiveConnection = f.ActiveConnection
                    ' The new values are written to the config file. ServerActiveConnection is
                    ' stored as "0" or "1" rather than as a Boolean string.
                    SaveConfigFileSetting(_configfile, "ServerComputerName", ServerComputerName)
                    SaveConfigFileSetting(_configfile, "ServerPortNumber", ServerPortNumber)
                    SaveConfigFileSetting(_configfile, "ServerAuthenticationString", ServerAuthenticationString)
                    Select Case ServerActiveConnection
                        Case False
                            SaveConfigFileSetting(_configfile, "ServerActiveConnection", "0")
                        Case True
                            SaveConfigFileSetting(_configfile, "ServerActiveConnection", "1")
                    End Select

                    _serverproperties.ServerName = ServerComputerName
                    ' The server properties object stores the port as a string, so the number is
                    ' converted before the property grid is rebound to it.
                    _serverproperties.PortNumber = CStr(ServerPortNumber)

                    PropertyGrid1.SelectedObject = _serverproperties

                    ' The current server connection is dropped only after the new settings are
                    ' saved, and the output window records it.
                    DisconnectServer()

                    OutputWindowApplication.Add("Disconnected from server")
                    ' The timer's next tick comes one second after the disconnect.
                    _tmr.Interval = 1000

                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub
    Private Sub ButtonCommandAbout_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandAbout.Click
        Dim f As New frmAbout
        f.ShowDialog()
    End Sub
    Private Sub ButtonCommandViewPlayers_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandViewPlayers.Click
        ' The explorer tabs are fixed by index: 0 is players, 1 is playlists and 2 is tickers.
        TabControlExplorer.SelectedIndex = 0
    End Sub
    Private Sub ButtonCommandViewPlaylists_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandViewPlaylists.Click
        TabControlExplorer.SelectedIndex = 1
    End Sub
    Private Sub ButtonCommandViewTickers_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandViewTickers.Click
        TabControlExplorer.SelectedIndex = 2
    End Sub
    Private Sub NewGroup()
        Try
            ' Asks for a name and creates a group with only that name. The name is kept in
            ' _lastcreatedgroup before the server call, so it is set even if AddGroup then throws.
            Dim f As New AddGroup
            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim g As New Server.Group
                g.Name = f.txtName.Text
                _lastcreatedgroup = g.Name
                _server.AddGroup(_clientid, g)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub
    Private Sub ButtonCommandNewGroup_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandNewGroup.Click
        NewGroup()
    End Sub
    Private Sub ButtonCommandNewPlayer_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandNewPlayer.Click
        AddNewPlayer()
    End Sub
    Private Sub ButtonCommandNewPlaylist_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandNewPlaylist.Click
        ' The ribbon button and the drop-down item both create a general playlist through the same
        ' helper.
        AddNewPlaylist(Server.PlaylistType.GeneralPlaylist)
    End Sub
    Private Sub ButtonCommandNewAssignment_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandNewPlaylistAssignment.Click
        AddNewAssignment()
    End Sub
    Private Sub ButtonCommandNewTelevisionAssignment_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandNewTelevisionAssignment.Click
        AddNewTelevisionAssignment()
    End Sub
    Private Sub ButtonCommandNewTickerAssignment_Click(ByVal sender As System.Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandNewTickerAssignment.Click
        AddNewTickerAssignment()
    End Sub
    Private Sub DropDownCommandOpenGroups_DropDownOpening(ByVal sender As Object, ByVal e As Janus.Windows.Ribbon.CommandCancelEventArgs) Handles DropDownCommandOpenGroups.DropDownOpening
        ' The list is cleared and rebuilt each time it opens, so entries never pile up. It always
        ' ends up with five commands whose text is "1".
        DropDownCommandOpenGroups.Commands.Clear()
        Dim t1 As New Janus.Windows.Ribbon.DropDownCommand
        Dim t2 As New Janus.Windows.Ribbon.DropDownCommand
        Dim t3 As New Janus.Windows.Ribbon.DropDownCommand
        Dim t4 As New Janus.Windows.Ribbon.DropDownCommand
        Dim t5 As New Janus.Windows.Ribbon.DropDownCommand
        t1.Text = "1"
        t2.Text = "1"
        t3.Text = "1"
        t4.Text = "1"
        t5.Text = "1"
        DropDownCommandOpenGroups.Commands.AddRange(New CommandBase() {t1, t2, t3, t4, t5})
    End Sub
    Private Sub DropDownCommandNewGroup_Click(ByVal sender As Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles DropDownCommandNewGroup.Click
        NewGroup()
    End Sub
    Private Sub DropDownCommandNewPlayer_Click(ByVal sender As Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles DropDownCommandNewPlayer.Click
        AddNewPlayer()
    End Sub
    Private Sub DropDownCommandNewPlaylist_Click(ByVal sender As Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles DropDownCommandNewPlaylist.Click
        AddNewPlaylist(Server.PlaylistType.GeneralPlaylist)
    End Sub
    Private Sub DropDownCommandNewAssignment_Click(ByVal sender As Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles DropDownCommandNewAssignment.Click
        AddNewAssignment()
    End Sub
    Private Sub TabControlExplorer_Deselected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControlExplorer.Deselected
    End Sub
    Private Sub TabControlExplorer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlExplorer.GotFocus
    End Sub
    Private Sub TabControlExplorer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlExplorer.LostFocus
    End Sub
    Private Sub TabControlExplorer_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControlExplorer.Selected
    End Sub
    Private Sub tvPlayers_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvPlayers.Enter
        ' Open is enabled only while _running is true and this tree has a selected node. The Leave
        ' handler turns it off again, so Open always reflects the tree that has focus.
        DropDownCommandOpen.Enabled = _running And (tvPlayers.SelectedNode Is Nothing = False)
    End Sub
    Private Sub tvPlayers_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvPlayers.AfterSelect
        DropDownCommandOpen.Enabled = _running And (tvPlayers.SelectedNode Is Nothing = False)
    End Sub
    Private Sub tvPlayers_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvPlayers.Leave
        DropDownCommandOpen.Enabled = False
    End Sub
    Private Sub tvPlaylists_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvPlaylists.Enter
        DropDownCommandOpen.Enabled = _running And (tvPlaylists.SelectedNode Is Nothing = False)
    End Sub
    Private Sub tvPlaylists_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvPlaylists.AfterSelect
        DropDownCommandOpen.Enabled = _running And (tvPlaylists.SelectedNode Is Nothing = False)
    End Sub
    Private Sub tvPlaylists_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvPlaylists.Leave
        DropDownCommandOpen.Enabled = False
    End Sub
    Private Sub DropDownCommandOpen_Click(ByVal sender As Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles DropDownCommandOpen.Click
        ' The players, playlists and tickers trees are handled here, picked by the name of the focused
        ' control from the outer split container inward. Tickers can also be opened from the context
        ' menu or by double-click.
        If Not SplitContainerMain.ActiveControl Is Nothing AndAlso SplitContainerMain.ActiveControl.Name = SplitContainerTop.Name AndAlso Not SplitContainerTop.ActiveControl Is Nothing Then
            If SplitContainerTop.ActiveControl.Name = tvPlayers.Name Then
                If tvPlayers.SelectedNode Is Nothing = False Then
                    OpenPlayersTreeNode()
                End If
            ElseIf SplitContainerTop.ActiveControl.Name = tvPlaylists.Name Then
                If tvPlaylists.SelectedNode Is Nothing = False Then
                    OpenPlaylistsTreeNode()
                End If
            ElseIf SplitContainerTop.ActiveControl.Name = tvTickers.Name Then
                If tvTickers.SelectedNode Is Nothing = False Then
                    OpenTickersTreeNode()
                End If
            End If

        End If
    End Sub
    Private Sub DropDownCommandClose_Click(ByVal sender As Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles DropDownCommandClose.Click
        CloseSelectedTab()
    End Sub
    Private Sub DropDownCommandSave_Click(ByVal sender As Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles DropDownCommandSave.Click
        ' The Save drop-down item and the quick-access Save button both save through the same
        ' routine.
        ControlMainSaveSelectedTab()
    End Sub

    Private Sub QATBSave_Click(ByVal sender As Object, ByVal e As Janus.Windows.Ribbon.CommandEventArgs) Handles QATBSave.Click
        ControlMainSaveSelectedTab()

    End Sub
    Private Sub ContextMenuTickers_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuTickers.Opening
        ' The selected node alone is not enough. Open and Delete are enabled only when a node is
        ' also under the mouse pointer where the menu was opened, and New is always enabled.
        Dim t As TreeNode = tvTickers.SelectedNode
        Dim s As Boolean = False
        If Not t Is Nothing Then
            ' Cursor.Position is in screen coordinates, so it is converted to the tree's client
            ' coordinates before GetNodeAt.
            Dim p As Point = tvTickers.PointToClient(New Point(Cursor.Position.X, Cursor.Position.Y))
            t = tvTickers.GetNodeAt(p)
            If Not t Is Nothing Then
                s = True
            End If
        End If
        ToolStripTickersNewticker.Enabled = True
        ToolStripTickersOpen.Enabled = s
        ToolStripTickersDelete.Enabled = s
    End Sub
    Private Sub ToolStripTickersNewTicker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTickersNewticker.Click
        AddNewTicker()
    End Sub
    Private Sub ToolStripTickersOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTickersOpen.Click
        OpenTickersTreeNode()
    End Sub
    Private Sub ToolStripTickersDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTickersDelete.Click
        DeleteCurrentTicker()
    End Sub
    Private Sub DeleteCurrentTicker()
        Dim t As TreeNode = tvTickers.SelectedNode
        If Not t Is Nothing Then
            ' Only nodes whose Tag holds a Server.Ticker can be deleted. Nodes with no Tag, and
            ' the case with no selection, do nothing.
            If t.Tag Is Nothing Then
            Else
                Dim cc As Server.Ticker = t.Tag
                Dim s As String
                ' The placeholders are filled in turn. For example, a ticker named News gives "Are
                ' you sure to delete ticker News?".
                s = "Are you sure to delete %1 %2?"
                s = s.Replace("%1", "ticker")
                s = s.Replace("%2", cc.Name)
                ' The ticker is removed on the server only when the message box returns Yes. Any
                ' other answer leaves it unchanged.
                Select Case MsgBox(s, MsgBoxStyle.Question Or MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore, ccProgramName)
                    Case MsgBoxResult.Yes
                        _server.DeleteTicker(_clientid, cc)
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
            End If
        Else
        End If
    End Sub
    Private Sub AddNewTicker()
        Try
            ' Creates a ticker from only the name the dialog returns. Every other field gets a
            ' fixed starting value, which the user can later change in the ticker editor.
            Dim f As New AddTicker
            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim j As New Server.Ticker
                With j
                    .Name = f.txtName.Text
                    .Description = ""
                    .Mode = Server.Ticker.TickerMode.RawText
                    .Text = "Enter your text here"
                    .BackColor = Color.Transparent
                    .FontColor = Color.White
                    .Font = "Arial"
                    .Location = Server.Ticker.TickerLocation.Bottom
                    ' Size, speed and refresh rate are given as plain numbers: 40, 30 and 60.
                    .Size = 40
                    .Speed = 30
                    .Direction = Server.Ticker.TickerDirection.RightToLeft
                    .Database = ""
                    .DataObject = ""
                    .DataField = ""
                    .RecordSeparator = " * "
                    .RefreshRate = 60
                    ' The name is kept before AddTicker is called, so _lastcreatedticker is set
                    ' even if the server call throws.
                    _lastcreatedticker = .Name
                End With
                _server.AddTicker(_clientid, j)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub
    Private Sub tvTickers_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvTickers.AfterSelect
        ' Follows the same rule as the players and playlists trees: Open is enabled only while
        ' _running is true and a ticker node is selected.
        DropDownCommandOpen.Enabled = _running And (tvTickers.SelectedNode Is Nothing = False)
    End Sub

    Private Sub tvTickers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvTickers.DoubleClick
        ' A double-click opens the selected ticker directly, without checking _running the way the
        ' Open command's enabled state does.
        OpenTickersTreeNode()
    End Sub

    Private Sub tvTickers_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvTickers.Enter
        DropDownCommandOpen.Enabled = _running And (tvTickers.SelectedNode Is Nothing = False)
    End Sub

    Private Sub tvTickers_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvTickers.Leave
        DropDownCommandOpen.Enabled = False
    End Sub

    Private Sub tvTickers_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvTickers.MouseClick
        ' A right-click selects the node under the pointer before the context menu opens, so Open
        ' and Delete act on that node. A click on empty space sets SelectedNode to Nothing.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim tn As TreeNode
            tn = Me.tvTickers.GetNodeAt(tvTickers.PointToClient(Cursor.Position))
            Me.tvTickers.SelectedNode = tn
        End If
    End Sub

End Class
