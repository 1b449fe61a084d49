' Shows one player as a tab page: its property editor, a details panel with thumbnail and playlist
' lines, and a liveness check. The Player setter must run first, because it builds the
' PlayerProperties, the PlayerDetails panel and the 5-second timer that nearly every other member
' uses. Alive signals push the deadline in _InfoDeadAt forward. The timer blanks the panel once
' that deadline passes. Edits in the property grid raise Changed, which sets Modified and enables
' the main form's save commands. Save copies the edits back through the Player getter and sends
' them to the Server.
Imports System.Timers

Partial Public Class PlayerTab
    Inherits System.Windows.Forms.TabPage
    Public Server As Server
    Public ParentObject As frmMain
    Public Tab As TabPage
    Private _Playlists As Collection
    Private _Tickers As Collection
    Private _Assignments As Collection
    Private _player As Server.Player
    Public WithEvents _properties As PlayerProperties
    Private WithEvents _details As PlayerDetails
    Private WithEvents _tmrInfo As System.Timers.Timer
    ''' <summary>
    ''' Deadline in UTC after which the player counts as dead: now plus the send interval plus the
    ''' grace time, in seconds. With values of 60 and 30, the tab shows the player dead 90 seconds
    ''' after its last signal.
    ''' </summary>
    Private _InfoDeadAt As Date = Now.ToUniversalTime.AddSeconds(_PlayerSendAliveInterval + _PlayerDeadAfter)
    Private _isModified As Boolean = False ' will be used to control the enabled status of the save button
    Private _playlistinfo_currentplaylist As String
    Private _playlistinfo_currentplaylistfilename As String
    Private _playlistinfo_currentplaylistsequence As String
    Private _playlistinfo_nextplaylist As String
    Private _playlistinfo_nextplaylistat As Date
    Private _ModifiedWarningShown As Boolean = False

    ''' <summary>
    ''' The getter is how property-grid edits reach the Server.Player: each read copies every edited
    ''' field from _properties into _player and returns it.
    ''' </summary>
    Public Property Player() As Server.Player
        Get
            ' Keeps its value across calls, so a repeated identical error message is shown only
            ' once rather than on every read.
            Static lastError As String = ""
            Try
                _player.Name = _properties.Name
                _player.Description = _properties.Description
                _player.ProgramType = _properties.ProgramType
                _player.HideRecycleBin = _properties.HideRecycleBin
                _player.AutoLogon = _properties.AutoLogon
                _player.AutoLogonUsername = _properties.AutoLogonUsername
                _player.AutoLogonPassword = _properties.AutoLogonPassword
                _player.MonitorEnergySaveMode = _properties.EnergySaveMode
                _player.MonitorScreenCapture = _properties.ScreenCapture
                _player.DisplayMonitor = _properties.DisplayMonitor
                _player.PowerPointObjectResize = _properties.ObjectResize
                _player.FolderSynchronization = _properties.Enabled
                _player.SynchronizeSchedule = _properties.Schedule
                ' The schedule time is kept as text in the editor and converted to its numeric
                ' form here.
                _player.SynchronizeAt = _properties.TimeStringToNumeric
                _player.RemoteFolder = _properties.RemoteFolder
                _player.LocalFolder = _properties.LocalFolder
                _player.TVInput = _properties.Input
                _player.FTPUpload = _properties.Upload
                _player.FTPServer = _properties.Server
                _player.FTPFolder = _properties.Folder
                _player.FTPUsername = _properties.Username
                _player.FTPPassword = _properties.Password
                _player.FTPFilename = _properties.Filename
                _player.LogUsage = _properties.LogUsage
                _player.HomeFolder = _properties.HomeFolder
                _player.TempFolder = _properties.TempFolder
                _player.BackColor = _properties.BackColor
                Player = _player
            Catch ex As Exception
                ' If the copy fails, the getter returns Nothing, which Save relies on to abort.
                If lastError <> ex.Message Then
                    lastError = ex.Message
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
                End If
            End Try
        End Get
        Set(ByVal value As Server.Player)
            _player = value
            Me.Text = "Player " & value.Name
            ' Rebuilds the editor from the new player. Collections assigned before this point are
            ' not forwarded to the new PlayerProperties, so set Player before Playlists, Tickers
            ' or Assignments.
            _properties = New PlayerProperties(_player)
            _details = New PlayerDetails
            _details.Left = 0
            _details.Top = 0
            _details.Dock = DockStyle.Fill
            _details.ParentObject = Me.ParentObject
            _details.ParentTab = Me
            _details.Player = value
            Me.Controls.Add(_details)
            _isModified = False
            _tmrInfo = New System.Timers.Timer
            With _tmrInfo
                .AutoReset = True
                ' SynchronizingObject marshals Elapsed onto the control's thread, so the handler
                ' may touch controls directly.
                .SynchronizingObject = Me
                .Interval = 5000
                .Start()
            End With
        End Set
    End Property

    Public WriteOnly Property Thumbnail() As System.Drawing.Image
        Set(ByVal value As System.Drawing.Image)
            ' Errors are ignored so a thumbnail that arrives before the details panel exists is
            ' simply dropped.
            On Error Resume Next
            _details.PictureBoxThumbnail.Image = value
            _details.Refresh()
        End Set
    End Property

    Public Sub Alive()
        On Error Resume Next
        ' Uses the current time as the last-alive moment and marks the panel alive at once,
        ' without waiting for a timer tick.
        _InfoDeadAt = Now.ToUniversalTime.AddSeconds(_PlayerSendAliveInterval + _PlayerDeadAfter)
        _details.IsAlive = True
    End Sub
    Public Function IsAlive() As Boolean
        On Error Resume Next
        ' If _details is not yet created, the error is skipped and the function returns False.
        Return _details.IsAlive
    End Function

    Public WriteOnly Property AliveTimestamp() As Date
        Set(ByVal value As Date)
            On Error Resume Next
            ' sometimes it is more convenient to let Alive() use the current timestamp, 
            ' sometimes you would like to set the same timestamp as Player.LastAliveTimestamp
            _InfoDeadAt = value.AddSeconds(_PlayerSendAliveInterval + _PlayerDeadAfter)
            ' An old timestamp whose deadline has already passed marks the player dead immediately
            ' instead of waiting for the next tick.
            If _InfoDeadAt < Now.ToUniversalTime Then
                _details.IsAlive = False
            Else
                _details.IsAlive = True
            End If
        End Set
    End Property

    Public WriteOnly Property SizeFactor() As Integer
        Set(ByVal value As Integer)
            ' change the size of the thumbnail
            ' value 1 = 200 x 150
            ' value 2 = 400 x 300
            _details.PictureBoxThumbnail.Size = New System.Drawing.Point(200 * value, 150 * value)
            ' move the labels
            _details.lblPlaylistInfo1.Location = New System.Drawing.Point(4, _details.PictureBoxThumbnail.Height + 4 + 7)
            _details.lblPlaylistInfo2.Location = New System.Drawing.Point(4, _details.PictureBoxThumbnail.Height + 4 + 27)
            _details.lblPlaylistInfo3.Location = New System.Drawing.Point(4, _details.PictureBoxThumbnail.Height + 4 + 47)
            _details.lblPlaylistInfo4.Location = New System.Drawing.Point(4, _details.PictureBoxThumbnail.Height + 4 + 67)
        End Set
    End Property

    Public WriteOnly Property CurrentPlaylist() As String
        Set(ByVal value As String)
            _playlistinfo_currentplaylist = value
            ' special operation needed:
            WritePlaylistInfo(1)
        End Set
    End Property

    Public WriteOnly Property CurrentPlaylistFilename() As String
        Set(ByVal value As String)
            _playlistinfo_currentplaylistfilename = value
            ' A Nothing filename is stored but the label is left as it was.
            If value Is Nothing Then
                ' do nothing
            Else
                WritePlaylistInfo(2)
            End If
        End Set
    End Property

    Public WriteOnly Property CurrentPlaylistSequence() As String
        Set(ByVal value As String)
            If value = "0" Then value = ""
            _playlistinfo_currentplaylistsequence = value
            WritePlaylistInfo(2)
        End Set
    End Property

    Public WriteOnly Property NextPlaylist() As String
        Set(ByVal value As String)
            _playlistinfo_nextplaylist = value
            WritePlaylistInfo(3)
        End Set
    End Property

    Public WriteOnly Property NextPlaylistAt() As Date
        Set(ByVal value As Date)
            _playlistinfo_nextplaylistat = value
            WritePlaylistInfo(3)
        End Set
    End Property

    ''' <summary>
    ''' Redraws one label from the cached fields: 1 is the current playlist, 2 the filename with its
    ''' sequence, 3 the next playlist. Any other number changes nothing.
    ''' </summary>
    Private Sub WritePlaylistInfo(ByVal line As Integer)
        Dim message_currentplaylist As String = ""
        Dim message_currentplaylistfilename As String = ""
        Dim message_nextplaylist As String = ""
        'what to write:
        Select Case line
            Case 1
                If _playlistinfo_currentplaylist = "" Then
                    message_currentplaylist = "Current playlist: None"
                    message_currentplaylistfilename = ""
                Else
                    message_currentplaylist = "Current playlist: " & _playlistinfo_currentplaylist
                End If
                _details.lblPlaylistInfo1.Text = message_currentplaylist
            Case 2
                If _playlistinfo_currentplaylistsequence = "" Then
                    message_currentplaylistfilename = _playlistinfo_currentplaylistfilename
                Else
                    message_currentplaylistfilename = _playlistinfo_currentplaylistfilename & " (" & _playlistinfo_currentplaylistsequence & ")"
                End If
                _details.lblPlaylistInfo2.Text = message_currentplaylistfilename
            Case 3
                If _playlistinfo_nextplaylist = "" Then
                    message_nextplaylist = "Next playlist: None"
                Else
                    message_nextplaylist = "Next playlist: " & _playlistinfo_nextplaylist
                End If
                _details.lblPlaylistInfo3.Text = message_nextplaylist
        End Select
    End Sub

    Public Property Playlists() As Collection
        Get
            Playlists = _Playlists
        End Get
        Set(ByVal Value As Collection)
            _Playlists = Value
            ' The collection is passed on to the editor only once the Player setter has created
            ' it.
            If _properties IsNot Nothing Then
                _properties.Playlists = _Playlists
            End If
        End Set
    End Property

    Public Property Tickers() As Collection
        Get
            Tickers = _Tickers
        End Get
        Set(ByVal Value As Collection)
            _Tickers = Value
            If _properties IsNot Nothing Then
                _properties.Tickers = _Tickers
            End If
        End Set
    End Property


    Public Property Assignments() As Collection
        Get
            Assignments = _Assignments
        End Get
        Set(ByVal Value As Collection)
            _Assignments = Value
            If _properties IsNot Nothing Then
                _properties.Assignments = _Assignments
            End If
        End Set
    End Property

    Public WriteOnly Property InternalUpdate_SoundEnabled() As Boolean
        Set(ByVal value As Boolean)
            ' Writes straight to _player, bypassing the editor. It neither sets Modified nor shows
            ' up in the property grid.
            _player.SoundEnabled = value
        End Set
    End Property

    Public WriteOnly Property InternalUpdate_SoundVolume() As Double
        Set(ByVal value As Double)
            _player.SoundVolume = value
        End Set
    End Property

    Public Sub ShowProperties()
        ' Points the main form's shared property grid at this tab's editor, so its edits raise
        ' _properties.Changed.
        ParentObject.PropertyGrid1.SelectedObject = _properties
    End Sub

    Private Sub _properties_Changed() Handles _properties.Changed
        Modified = True
    End Sub

    Public Property Modified() As Boolean
        Get
            Return _isModified
        End Get
        Set(ByVal value As Boolean)
            _isModified = value
            If _isModified = False Then
                Me.Text = "Player " & _player.Name
            Else
                Me.Text = "Player " & _player.Name & " *"
                ' Shown at most once per tab, and not at all once the user has ticked the
                ' do-not-show box, which clears _ShowWarningPlayerModified.
                If Not _ModifiedWarningShown And _ShowWarningPlayerModified Then
                    Using Form As New frmWarningPlayerModified
                        _ModifiedWarningShown = True
                        Form.ShowDialog()
                        If Form.chbDoNotShow.Checked Then _ShowWarningPlayerModified = False
                    End Using
                End If
            End If

            ' The main form's save commands mirror this tab's modified state; Enter and Leave
            ' switch them again when the user moves between tabs.
            ParentObject.DropDownCommandSave.Enabled = _isModified
            ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        End Set
    End Property

    Public Sub Save()
        ' AssignmentsChanged belongs to this tab's properties; saving writes its assignments and
        ' clears it.
        Dim editedPlayer As Server.Player = Player
        ' A failed copy in the Player getter leaves nothing saved and Modified still True.
        If editedPlayer Is Nothing Then Exit Sub
        Server.EditPlayer(_clientid, editedPlayer)
        ' Assignments are written in a separate call, and only when the editor has flagged them as
        ' changed.
        If _properties.AssignmentsChanged Then
            Server.SaveAssignments(_clientid, 0, _player.DBID, _properties.Assignments)
            _properties.AssignmentsChanged = False
        End If
        ' Clearing Modified removes the " *" from the tab text and disables the save commands.
        Modified = False
    End Sub

    ''' <summary>
    ''' Elapsed is raised on the tab's thread through SynchronizingObject; the timer is stopped while this runs
    ''' to keep ticks from overlapping, and restarted in Finally so checking goes on even after an
    ''' error, which is swallowed.
    ''' </summary>
    Private Sub _tmrInfo_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrInfo.Elapsed
        Try
            _tmrInfo.Stop()
            ' Both this check and Alive work in UTC, so local clock-zone changes do not affect the
            ' comparison.
            If Date.UtcNow > _InfoDeadAt Then
                _playlistinfo_currentplaylist = ""
                _playlistinfo_currentplaylistfilename = ""
                _playlistinfo_currentplaylistsequence = ""
                _playlistinfo_nextplaylist = ""
                _playlistinfo_nextplaylistat = #12:00:00 PM#
                _details.IsAlive = False
                _details.PictureBoxThumbnail.Image = Nothing
                WritePlaylistInfo(1)
                WritePlaylistInfo(2)
                WritePlaylistInfo(3)
                ' Drops the main form's thumbnail entry stored under this player's DBID; the
                ' Contains check keeps Remove from failing on a missing key.
                If ParentObject._playerThumbnails.Contains(_player.DBID) Then
                    LogDebug("_tmrInfo_Elapsed x1 " & _player.DBID)
                    ParentObject._playerThumbnails.Remove(_player.DBID)
                End If
            End If
        Catch ex As Exception
            ' nothing
        Finally
            _tmrInfo.Start()
        End Try
    End Sub

    Private Sub PlayerTab_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' Entering the tab restores the save state for this player and enables Close.
        ParentObject.DropDownCommandSave.Enabled = _isModified
        ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        ParentObject.DropDownCommandClose.Enabled = True
    End Sub

    Private Sub PlayerTab_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' Leaving the tab disables Save and Close, so they cannot act on a tab that is no longer
        ' in use.
        ParentObject.DropDownCommandSave.Enabled = False
        ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        ParentObject.DropDownCommandClose.Enabled = False
    End Sub
End Class
