' Routes player menu commands, Delete key presses and ribbon buttons to server requests or
' dialogs, and tracks which players are alive so their thumbnails can be shown or cleared. The
' menu handlers read the Server.Player stored in the selected tree node's Tag and pass its name to
' StartViewer, StopViewer or SynchronizeFolder, which log the request and call _server with
' _clientid. PlayerSignalReceived runs under _playersSyncRoot: it refreshes a UTC timestamp per
' player id, asks for a thumbnail when none exists, and marks the matching thumbnail and PlayerTab
' alive. _tmrThumbnails_Elapsed clears thumbnails whose clsThumbnailInfo.LastUpdated has aged past
' the send interval plus the dead-after period, then restarts its timer. The mail alert settings
' are read and written through _server.GetSetting and SaveSetting as strings, with "1" and "0" as
' flag values.
Imports System.Threading
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports System.Timers

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Acts only when a node is selected and its Tag holds a Server.Player; an empty selection or
    ''' any other kind of node does nothing. The folder is identified by the player's name, not its
    ''' DBID.
    ''' </summary>
    Private Sub ToolStripMenuItemSynchronizeFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSynchronizeFolder.Click
        'Get the selected node
        Dim tn As TreeNode
        Dim r As Server.Player

        tn = tvPlayers.SelectedNode
        If Not tn Is Nothing AndAlso Not tn.Tag Is Nothing AndAlso TypeOf (tn.Tag) Is Server.Player Then
            r = CType(tn.Tag, Server.Player)
            SynchronizeFolder(r.Name)
        End If
    End Sub

    ''' <summary>
    ''' Same selection check as above; the viewer request is made by player name.
    ''' </summary>
    Private Sub ToolStripMenuItemPlayersStartViewer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPlayersStartViewer.Click
        'Get the selected node
        Dim tn As TreeNode
        Dim r As Server.Player

        tn = tvPlayers.SelectedNode
        If Not tn Is Nothing AndAlso Not tn.Tag Is Nothing AndAlso TypeOf (tn.Tag) Is Server.Player Then
            r = CType(tn.Tag, Server.Player)
            StartViewer(r.Name)
        End If
    End Sub

    ''' <summary>
    ''' Same selection check as above; the stop request is made by player name.
    ''' </summary>
    Private Sub ToolStripMenuItemPlayersStopViewer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPlayersStopViewer.Click
        'Get the selected node
        Dim tn As TreeNode
        Dim r As Server.Player

        tn = tvPlayers.SelectedNode
        If Not tn Is Nothing AndAlso Not tn.Tag Is Nothing AndAlso TypeOf (tn.Tag) Is Server.Player Then
            r = CType(tn.Tag, Server.Player)
            StopViewer(r.Name)
        End If
    End Sub

    ''' <summary>
    ''' Logs the request before the server call, so it shows in the output window even when the call
    ''' fails. Any exception from _server.StartViewer is shown in a message box and not passed on,
    ''' so callers get no sign of failure.
    ''' </summary>
    Public Sub StartViewer(ByVal name As String)
        Try
            OutputWindowApplication.Add("Request to start viewer of player " & name & ". ")
            _server.StartViewer(_clientid, name)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors StartViewer: logs first, then shows any server error in a message box without
    ''' rethrowing.
    ''' </summary>
    Public Sub StopViewer(ByVal name As String)
        Try
            OutputWindowApplication.Add("Request to stop viewer of player " & name & ". ")
            _server.StopViewer(_clientid, name)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Each pass treats a cached thumbnail as stale once LastUpdated plus
    ''' (_PlayerSendThumbnailsInterval + _PlayerDeadAfter) seconds has passed. For example,
    ''' LastUpdated 10:00:00 UTC with an interval of 30 and dead-after of 60 gives an expiry of
    ''' 10:01:30. A stale entry is removed from _playerThumbnails, and its image is cleared on the
    ''' matching panel thumbnail and on the matching PlayerTab.
    ''' </summary>
    Private Sub _tmrThumbnails_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrThumbnails.Elapsed
        Try
            If Not _playerThumbnails Is Nothing Then
                For Each _tmbInfo As clsThumbnailInfo In _playerThumbnails
                    Dim thumbnailExpires As DateTime = _tmbInfo.LastUpdated
                    ' Both sides are UTC because clsThumbnailInfo stamps LastUpdated with
                    ' DateTime.UtcNow; comparing against local time would shift every expiry by
                    ' the time-zone offset.
                    thumbnailExpires = _tmbInfo.LastUpdated.AddSeconds(_PlayerSendThumbnailsInterval + _PlayerDeadAfter)
                    If DateTime.UtcNow >= thumbnailExpires Then
                        If _playerThumbnails.Contains(_tmbInfo.DBID) Then
                            _playerThumbnails.Remove(CStr(_tmbInfo.DBID))
                        End If

                        If FlowLayoutPanel1 IsNot Nothing Then
                            Try
                                ' Thumbnails are matched by Tag against the DBID, and only the
                                ' first match is cleared. An error here is swallowed so that the
                                ' PlayerTab update below still runs.
                                For Each tb As PlayerThumbnail In FlowLayoutPanel1.Controls
                                    If tb.Tag = _tmbInfo.DBID Then
                                        tb.Thumbnail = Nothing
                                        Exit For
                                    End If
                                Next
                            Catch
                            End Try
                        End If

                        If TabControlMain IsNot Nothing Then
                            Try
                                For Each tabPage As TabPage In TabControlMain.TabPages
                                    ' Tab pages that are not PlayerTab are skipped, and the loop
                                    ' stops at the first player tab whose DBID matches.
                                    If TypeOf tabPage Is PlayerTab Then
                                        Dim playerTab As PlayerTab = CType(tabPage, PlayerTab)
                                        Dim player As Server.Player = playerTab.Player
                                        If player.DBID = _tmbInfo.DBID Then
                                            playerTab.Thumbnail = Nothing
                                            Exit For
                                        End If
                                    End If
                                Next
                            Catch
                            End Try
                        End If

                    End If
                Next
            End If
        Catch ex As Exception
            'we lezen alleen maar dus niet erg, 
            'moet ook niet locken of zo
        Finally
            ' Restarts the timer in Finally, so the next scan is scheduled whether or not this
            ' pass threw.
            _tmrThumbnails.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Delete removes the selected playlist only when a node is selected; the player and ticker
    ''' handlers below follow the same pattern.
    ''' </summary>
    Private Sub tvPlaylists_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvPlaylists.KeyDown
        If e.KeyCode = Keys.Delete AndAlso Not tvPlaylists.SelectedNode Is Nothing Then
            DeleteCurrentPlaylist()
        End If
    End Sub
    Private Sub tvPlayers_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvPlayers.KeyDown
        If e.KeyCode = Keys.Delete AndAlso Not tvPlayers.SelectedNode Is Nothing Then
            DeleteCurrentPlayer()
        End If
    End Sub
    Private Sub tvTickers_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvTickers.KeyDown
        If e.KeyCode = Keys.Delete AndAlso Not tvTickers.SelectedNode Is Nothing Then
            DeleteCurrentTicker()
        End If
    End Sub

    ''' <summary>
    ''' Stores only Normal or Maximized, so after a minimize the form still knows which state to
    ''' restore; minimizing leaves _LastWindowState unchanged.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not Me.WindowState = FormWindowState.Minimized Then
            _LastWindowState = WindowState
        End If

    End Sub

    Private Sub ButtonCommandNewTicker_Click(sender As Object, e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandNewTicker.Click
        AddNewTicker()
    End Sub


    ''' <summary>
    ''' Copies the non-null entries of the 1-based _players collection into a new Collection for the
    ''' usage dialog. ShowDialog is modal, so this handler returns only after the dialog closes.
    ''' </summary>
    Private Sub ButtonCommandUsage_Click(sender As Object, e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandUsage.Click
        Dim col As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        Dim frm As frmUsage = New frmUsage
        frm.ParentObject = Me
        frm.Server = _server
        For c As Integer = 1 To _players.Count
            Dim currentPLayer As Server.Player = DirectCast(_players(c), Server.Player)
            If Not currentPLayer Is Nothing Then
                col.Add(currentPLayer)
            End If
        Next
        frm.Players = col
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Fills every mail alert field from the server's settings, then writes all of them back only
    ''' when the dialog returns OK; cancelling saves nothing.
    ''' </summary>
    Private Sub ButtonCommandMailAlerts_Click(sender As Object, e As Janus.Windows.Ribbon.CommandEventArgs) Handles ButtonCommandMailAlerts.Click
        Dim frm As New frmMailAlerts
        With frm.CheckBoxEnabled
            .Checked = False
            Dim val As String = Nothing
            Dim bl As Boolean

            ' Flags are stored as strings: "1" checks the box and any other value unchecks it. A
            ' missing setting (Nothing) leaves the box unchecked as set above.
            val = _server.GetSetting(_clientid, "Mail Alert Enabled")
            If Not val Is Nothing Then
                bl = (val = "1")
                .Checked = bl
            End If
        End With

        With frm.TextBoxFrom
            .Text = _server.GetSetting(_clientid, "Mail Alert From Address")
        End With

        With frm.TextBoxTo
            .Text = _server.GetSetting(_clientid, "Mail Alert To Address")
        End With

        With frm.TextBoxCc
            .Text = _server.GetSetting(_clientid, "Mail Alert Cc Address")
        End With

        With frm.TextBoxSMTP
            .Text = _server.GetSetting(_clientid, "Mail Alert SMTP Server")
        End With

        With frm.TextBoxPort
            ' An empty stored port falls back to 25, the standard SMTP port, so a first setup
            ' shows a usable value.
            .Text = _server.GetSetting(_clientid, "Mail Alert SMTP Port")
            If .Text = "" Then
                .Text = "25"
            End If
        End With

        With frm.CheckBoxRequiresAuthentication
            Dim bl As Boolean
            Dim val As String = Nothing
            ' A missing setting leaves this box in whatever state the dialog gave it, unlike the
            ' Enabled box, which is unchecked explicitly first.
            val = _server.GetSetting(_clientid, "Mail Alert SMTP Requires Authentication")
            If Not val Is Nothing Then
                bl = (val = "1")
                .Checked = bl
            End If
        End With

        With frm.TextBoxUserName
            .Text = _server.GetSetting(_clientid, "Mail Alert SMTP Username")
        End With

        With frm.TextBoxPassword
            .Text = _server.GetSetting(_clientid, "Mail Alert SMTP Password")
        End With

        With frm.CheckBoxSSL
            Dim bl As Boolean
            Dim val As String = Nothing
            val = _server.GetSetting(_clientid, "Mail Alert SMTP SSL")
            If Not val Is Nothing Then
                bl = (val = "1")
                .Checked = bl
            End If
        End With

        frm.Server = _server

        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            With frm
                ' Booleans are written back as "0" or "1", which matches how they are parsed
                ' above. Text fields are saved exactly as typed, including empty strings.
                If Not .CheckBoxEnabled.Checked Then
                    _server.SaveSetting(_clientid, "Mail Alert Enabled", "0")
                Else
                    _server.SaveSetting(_clientid, "Mail Alert Enabled", "1")
                End If

                _server.SaveSetting(_clientid, "Mail Alert From Address", .TextBoxFrom.Text)
                _server.SaveSetting(_clientid, "Mail Alert To Address", .TextBoxTo.Text)
                _server.SaveSetting(_clientid, "Mail Alert Cc Address", .TextBoxCc.Text)
                _server.SaveSetting(_clientid, "Mail Alert SMTP server", .TextBoxSMTP.Text)
                _server.SaveSetting(_clientid, "Mail Alert SMTP Port", .TextBoxPort.Text)

                If Not .CheckBoxRequiresAuthentication.Checked Then
                    _server.SaveSetting(_clientid, "Mail Alert SMTP Requires Authentication", "0")
                Else
                    _server.SaveSetting(_clientid, "Mail Alert SMTP Requires Authentication", "1")
                End If

                _server.SaveSetting(_clientid, "Mail Alert SMTP Username", .TextBoxUserName.Text)
                _server.SaveSetting(_clientid, "Mail Alert SMTP Password", .TextBoxPassword.Text)

                If Not .CheckBoxSSL.Checked Then
                    _server.SaveSetting(_clientid, "Mail Alert SMTP SSL", "0")
                Else
                    _server.SaveSetting(_clientid, "Mail Alert SMTP SSL", "1")
                End If

            End With

        End If
    End Sub

    ''' <summary>
    ''' The explicit values start at 1, so 0 is not a defined mode.
    ''' </summary>
    Public Enum ShowPlayersMode As Integer
        ShowAll = 1
        ShowActiveOnly = 2
    End Enum

#Region "Client Signal Received Event"

    ''' <summary>
    ''' Each EventArgs type in this region wraps one server object in a read-only Value that is set
    ''' only through its constructor.
    ''' </summary>
    Private Class PlayerEventArgs
        Inherits System.EventArgs
        Private _value As Server.Player
        Sub New(ByVal value As Server.Player)
            _value = value
        End Sub
        ReadOnly Property Value() As Server.Player
            Get
                Return _value
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Carries the player together with an IsAlive flag; both are fixed at construction.
    ''' </summary>
    Private Class PlayerThumbnailEventArgs
        Inherits System.EventArgs
        Private _value As Server.Player
        Private _isAlive As Boolean
        Sub New(ByVal value As Server.Player, ByVal IsAlive As Boolean)
            _value = value
            _isAlive = IsAlive
        End Sub
        ReadOnly Property Value() As Server.Player
            Get
                Return _value
            End Get
        End Property
        ReadOnly Property IsAlive As Boolean
            Get
                Return _isAlive
            End Get
        End Property
    End Class
    Private Class GroupEventArgs
        Inherits System.EventArgs
        Private _value As Server.Group
        Sub New(ByVal value As Server.Group)
            _value = value
        End Sub
        ReadOnly Property Value() As Server.Group
            Get
                Return _value
            End Get
        End Property
    End Class
    Private Class PlaylistEventArgs
        Inherits System.EventArgs
        Private _value As Server.Playlist
        Sub New(ByVal value As Server.Playlist)
            _value = value
        End Sub
        ReadOnly Property Value() As Server.Playlist
            Get
                Return _value
            End Get
        End Property
    End Class
    Private Class TickerEventArgs
        Inherits System.EventArgs
        Private _value As Server.Ticker
        Sub New(ByVal value As Server.Ticker)
            _value = value
        End Sub
        ReadOnly Property Value() As Server.Ticker
            Get
                Return _value
            End Get
        End Property
    End Class
    Private Class AssignmentEventArgs
        Inherits System.EventArgs
        Private _value As Server.Assignment
        Sub New(ByVal value As Server.Assignment)
            _value = value
        End Sub
        ReadOnly Property Value() As Server.Assignment
            Get
                Return _value
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Takes a player's DBID when that player signals. While holding the lock, it replaces the
    ''' player's alive timestamp, requests a thumbnail if the panel has none for this id, and marks
    ''' the first matching thumbnail and PlayerTab alive. Every exception is logged and swallowed,
    ''' so the caller never sees a failure.
    ''' </summary>
    Public Sub PlayerSignalReceived(ByVal id As Double)
        Try
            ' Signals that arrive while _players is Nothing are ignored.
            If _players Is Nothing Then Return
            ' Serializes concurrent signals against each other and against other code that holds the
            ' player-list lock.
            SyncLock _playersSyncRoot
                LogDebug("PlayerSignalReceived " & id)
                If Not _playerAliveTimestamps Is Nothing Then
                    ' Remove-then-Add keeps one entry per id holding the newest UTC time; adding
                    ' under a key that already exists would raise an error, so the old entry is
                    ' removed first.
                    If _playerAliveTimestamps.Contains(id) Then
                        _playerAliveTimestamps.Remove(CStr(id))
                    End If
                    _playerAliveTimestamps.Add(Now.ToUniversalTime, id)

                    If FlowLayoutPanel1 IsNot Nothing Then
                        ' When no panel control is keyed by this id, the 1-based _players
                        ' collection is searched, and a thumbnail is requested for each player
                        ' whose DBID matches.
                        If Not FlowLayoutPanel1.Controls.ContainsKey(id) Then
                            For q As Integer = 1 To _players.Count
                                Dim p As Server.Player = CType(_players(q), Server.Player)
                                If Not p Is Nothing Then
                                    If p.DBID = id Then
                                        AddPlayerThumbnailThread(p, 1)
                                    End If
                                End If
                            Next
                        End If


                        ' Alive is queued through BeginInvoke so it runs on the thumbnail
                        ' control's UI thread. PTAliveThread carries the target control into the
                        ' parameterless delegate. BeginInvoke does not wait, so this thread does
                        ' not block on the UI while it holds _playersSyncRoot.
                        For Each tb As PlayerThumbnail In FlowLayoutPanel1.Controls
                            If tb.Tag = id Then
                                Dim d As New PTAliveThread
                                Dim t As New PlayerThumbnail.AliveDel(AddressOf d.Start)
                                d.pt = tb
                                tb.BeginInvoke(t)
                                Exit For
                            End If
                        Next


                    End If

                    ' Only the first PlayerTab whose player DBID matches the id is marked alive.
                    If TabControlMain IsNot Nothing Then
                        For Each tabPage As TabPage In TabControlMain.TabPages
                            If TypeOf tabPage Is PlayerTab Then
                                Dim playerTab As PlayerTab = CType(tabPage, PlayerTab)
                                Dim player As Server.Player = playerTab.Player
                                If player.DBID = id Then
                                    playerTab.Alive()
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                End If
            End SyncLock

        Catch ex As Exception
            LogDebug("PlayerSignalReceived error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Binds a PlayerThumbnail to a parameterless method so it can be wrapped in a
    ''' PlayerThumbnail.AliveDel delegate and marshalled with BeginInvoke.
    ''' </summary>
    Private Class PTAliveThread
        Public pt As PlayerThumbnail
        Public Sub Start()
            pt.Alive()
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' The field order and types follow the Win32 SYSTEMTIME structure: eight 16-bit unsigned
    ''' fields. If the structure is passed to native code, that order must not change.
    ''' </summary>
    Private Structure SYSTEMTIME
        ''' <summary>
        ''' The year as 4 digits.
        ''' </summary>
        Public wYear As UShort
        ''' <summary>
        ''' The month. January is 1, February is 2, etc.
        ''' </summary>
        Public wMonth As UShort
        ''' <summary>
        ''' The day of the week. Sunday is 0, Monday is 1, etc.
        ''' </summary>
        Public wDayOfWeek As UShort
        ''' <summary>
        ''' The day of the month.
        ''' </summary>
        Public wDay As UShort
        ''' <summary>
        ''' The hour of the day.
        ''' </summary>
        Public wHour As UShort
        ''' <summary>
        ''' The minute of the hour.
        ''' </summary>
        Public wMinute As UShort
        ''' <summary>
        ''' The second of the minute.
        ''' </summary>
        Public wSecond As UShort
        ''' <summary>
        ''' The millisecond of the second.
        ''' </summary>
        Public wMilliseconds As UShort
    End Structure

End Class
''' <summary>
''' Holds the cached thumbnail for one player, keyed by DBID. Setting Image stamps LastUpdated with
''' the current UTC time, and the thumbnail timer uses that stamp to decide expiry. LastUpdated has
''' no setter, so only a new image refreshes it; until one is set it stays at DateTime.MinValue.
''' </summary>
Public Class clsThumbnailInfo
    Public DBID As Double
    Private _Image As Bitmap
    Private _LastUpdated As DateTime

    Public Property Image() As Bitmap
        Get
            Return _Image
        End Get
        Set(ByVal value As Bitmap)
            _Image = value
            _LastUpdated = DateTime.UtcNow
            LogDebug("clsThumbnailInfo " & DBID & " image set, _lastupdated = " & _LastUpdated.ToString)
        End Set
    End Property
    Public ReadOnly Property LastUpdated As DateTime
        Get
            Return _LastUpdated
        End Get
    End Property

End Class
''' <summary>
''' Its handler matches the signature of the Application.ThreadException event.
''' </summary>
Friend Class ThreadExceptionHandler
    Public Sub Application_ThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        Try

        Catch
        End Try
    End Sub 'Application_ThreadException

    ''' <summary>
    ''' Builds a message from the exception's text, type name and stack trace, separated by blank
    ''' lines. It shows that message with Abort, Retry and Ignore buttons and returns the button the
    ''' user chose.
    ''' </summary>
    Private Function ShowThreadExceptionDialog(ByVal ex As Exception) As DialogResult
        Dim errorMsg As String = "Unhandled Exception:" & ControlChars.CrLf & ControlChars.CrLf & _
            ex.Message & ControlChars.CrLf & ControlChars.CrLf & _
            ex.GetType().ToString() & ControlChars.CrLf & ControlChars.CrLf & _
            "Stack Trace:" & ControlChars.CrLf & _
            ex.StackTrace

        Return MessageBox.Show(errorMsg, "Application Error", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Stop)
    End Function 'ShowThreadExceptionDialog 
End Class 'ThreadExceptionHandler
