''' <summary>
''' A Windows Forms control that shows one player's latest thumbnail image, its name, a sound toggle
''' and a volume slider, and tracks whether the player is still reachable. Alive moves a liveness
''' deadline forward and turns the name green; each RefreshInfo call compares that deadline and a
''' separate thumbnail deadline with the current UTC time, marking the player dead or clearing a
''' stale image. Thumbnail stores a new image and sets its expiry. Menu and click handlers pass the
''' displayed player name to ParentObject, so ParentObject must be set before the user interacts.
''' Sound changes go through tmrUpdate, which writes them to the server and copies them into the
''' matching PlayerTab.
''' </summary>
Public Class PlayerThumbnail

#Region "Constructor"
    Public Sub New()

        ' De aanroep is vereist door de Windows Form-ontwerper.
        InitializeComponent()
        ' The name starts red because the player counts as not alive until the first Alive call
        ' turns it green.
        lblComputerName.ForeColor = Drawing.Color.Red

        ' Reparenting the slider and both icons onto the picture box makes them draw over the
        ' thumbnail, with locations relative to the picture box.
        tbVolume.Parent = pbThumbnail

        pbSoundEnabled.Parent = pbThumbnail
        pbAssignments.Parent = pbThumbnail

        ' Sound shows as on until the Player setter copies the player's real setting.
        SoundEnabled = True
        pbSoundEnabled.Visible = True
        tbVolume.Visible = True
    End Sub
#End Region

#Region "Vars"
    ''' <summary>
    ''' Both deadlines start a year ahead, so neither check in RefreshInfo fires before the first
    ''' Alive or Thumbnail call sets a real deadline.
    ''' </summary>
    Private _DeadAt As Date = Now.AddYears(1)
    Private _ThumbnailDeadAt As Date = Now.AddYears(1)
    Private _server As Server
    Private _player As Server.Player
    Private _playlists As Collection
    Private _tickers As Collection
    ''' <summary>
    ''' _isAlive is the current state; _connlost records that the player timed out, which lets Alive
    ''' tell a re-established connection apart from the first contact.
    ''' </summary>
    Private _isAlive As Boolean = False
    Private _connlost As Boolean = False
    Public ParentObject As frmMain
    ''' <summary>
    ''' While this is False, volume changes (such as the one made by the Player setter) do not start
    ''' tmrUpdate, so no server write is scheduled.
    ''' </summary>
    Public Loaded As Boolean = False
#End Region

#Region "Properties"
    Public ReadOnly Property IsAlive() As Boolean
        Get
            Return _isAlive
        End Get
    End Property

    Public Property Server() As Server
        Get
            Return _server
        End Get
        Set(ByVal value As Server)
            _server = value
        End Set
    End Property

    Public Property Player() As Server.Player
        Get
            Return _player
        End Get
        Set(ByVal value As Server.Player)
            ' _player must not be Nothing here. CInt rounds the stored volume, and the result must
            ' lie within the TrackBar's Minimum and Maximum, or the assignment throws.
            _player = value
            SoundEnabled = _player.SoundEnabled
            tbVolume.Value = CInt(_player.SoundVolume)
        End Set
    End Property

    Public Property Playlists() As Collection
        Get
            Return _playlists
        End Get
        Set(ByVal value As Collection)
            _playlists = value
        End Set
    End Property

    Public Property Tickers() As Collection
        Get
            Return _tickers
        End Get
        Set(ByVal value As Collection)
            _tickers = value
        End Set
    End Property

    Public Property PlayerName() As String
        Get
            Return lblComputerName.Text
        End Get
        Set(ByVal value As String)
            lblComputerName.Text = value
        End Set
    End Property
#End Region

#Region "Functions"
    Public WriteOnly Property Thumbnail() As Image
        Set(ByVal value As Image)
            LogDebug("PlayerThumbnail " & _player.Name & " Thumbnail")
            pbThumbnail.Image = value
            ' Refresh repaints the picture box immediately rather than waiting for the next paint
            ' message.
            pbThumbnail.Refresh()
            ' The thumbnail expires after twice the send interval plus one second, but never
            ' sooner than 10 seconds: interval 10 gives 21 s, while interval 3 gives 10 s.
            If _PlayerSendThumbnailsInterval < 5 Then
                _ThumbnailDeadAt = Now.ToUniversalTime.AddSeconds(10)
            Else
                _ThumbnailDeadAt = Now.ToUniversalTime.AddSeconds(_PlayerSendThumbnailsInterval * 2 + 1)
            End If
        End Set
    End Property

    Public Sub Alive()
        ' The beep and the output message appear only on the change from lost to alive; the first
        ' Alive after creation is silent because _connlost is still False.
        If _isAlive = False And _connlost = True Then
            Beep()
            If ParentObject IsNot Nothing Then
                ParentObject.OutputWindowApplication.Add("Communication with player " & lblComputerName.Text & " re-established.")
            End If
        End If
        lblComputerName.ForeColor = Drawing.Color.Green
        lblComputerName.Visible = True
        _isAlive = True
        _connlost = False
        ' The deadline is set in UTC so it can be compared with the UTC time in RefreshInfo; with
        ' _PlayerDeadAfter = 30, the player is declared dead 31 seconds after the last Alive.
        _DeadAt = Now.ToUniversalTime.AddSeconds(_PlayerDeadAfter + 1)
        LogDebug("Alive " & lblComputerName.Text & " new deadat " & _DeadAt & " " & _PlayerSendAliveInterval & " " & _PlayerDeadAfter)
    End Sub

    ''' <summary>
    ''' Has the same signature as Alive.
    ''' </summary>
    Public Delegate Sub AliveDel()

    ''' <summary>
    ''' Runs two independent checks: one for the liveness deadline, which marks the player dead, and
    ''' one for the thumbnail deadline, which only clears the image.
    ''' </summary>
    Public Sub RefreshInfo()
        If _DeadAt < Now.ToUniversalTime Then
            ' Pushing the deadline a year ahead makes the dead branch run once per timeout instead
            ' of on every call until Alive sets a new deadline.
            _DeadAt = _DeadAt.AddYears(1)
            Beep()
            lblComputerName.ForeColor = Drawing.Color.Red
            _isAlive = False
            _connlost = True
            LogDebug("PlayerThumbnail " & _player.Name & " Refresh info set thumbnail nothing")
            pbThumbnail.Image = Nothing
            If ParentObject IsNot Nothing Then
                ' The parent form is told to drop the thumbnail thread for this player before the
                ' loss is logged to the output window.
                ParentObject.DeletePlayerThumbnailThread(_player)
                ParentObject.OutputWindowApplication.Add("Communication with player " & lblComputerName.Text & " is dead.")
            End If
        End If
        ' A stale image is cleared even while the player is still alive; the Nothing check keeps
        ' this from logging again on every call.
        If _ThumbnailDeadAt < Now.ToUniversalTime Then
            If pbThumbnail.Image IsNot Nothing Then
                LogDebug("PlayerThumbnail " & _player.Name & " Refresh info set thumbnail nothing 2")
                pbThumbnail.Image = Nothing
            End If
        End If

    End Sub
#End Region
#Region "Click in context menu"
    ''' <summary>
    ''' Every command identifies the player by the displayed name, so PlayerName must hold the name
    ''' ParentObject uses to find the player.
    ''' </summary>
    Private Sub RebootToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RebootToolStripMenuItem.Click
        ParentObject.RebootPlayer(lblComputerName.Text)
    End Sub

    Private Sub ShutdownToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShutdownToolStripMenuItem.Click
        ParentObject.ShutdownPlayer(lblComputerName.Text)
    End Sub

    Private Sub RestartSoftwareToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestartSoftwareToolStripMenuItem.Click
        ParentObject.RestartSoftware(lblComputerName.Text)
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        ParentObject.OpenPlayerInfo(lblComputerName.Text)
    End Sub

    Private Sub LoggingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoggingToolStripMenuItem.Click
        ParentObject.OpenPlayerLogging(lblComputerName.Text)
    End Sub

    ''' <summary>
    ''' The label and picture box raise their own click events, so each of them repeats the
    ''' control's select and open behaviour.
    ''' </summary>
    Private Sub PlayerThumbnail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ParentObject.PlayerSelected(lblComputerName.Text)
    End Sub

    Private Sub PlayerThumbnail_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        ParentObject.OpenPlayerInfo(lblComputerName.Text)
    End Sub

    Private Sub lblComputerName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblComputerName.Click
        ParentObject.PlayerSelected(lblComputerName.Text)
    End Sub

    Private Sub lblComputerName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblComputerName.DoubleClick
        ParentObject.OpenPlayerInfo(lblComputerName.Text)
    End Sub

    Private Sub pbThumbnail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbThumbnail.Click
        ParentObject.PlayerSelected(lblComputerName.Text)
    End Sub

    Private Sub pbThumbnail_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbThumbnail.DoubleClick
        ParentObject.OpenPlayerInfo(lblComputerName.Text)
    End Sub

    ''' <summary>
    ''' These items only set the parent's size; their check marks are updated when the menu opens.
    ''' </summary>
    Private Sub ToolStripMenuItemSize1x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSize1x.Click
        ParentObject.ThumbnailSize = 1
    End Sub

    Private Sub ToolStripMenuItemSize2x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSize2x.Click
        ParentObject.ThumbnailSize = 2
    End Sub

    Private Sub ToolStripMenuItemSize3x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSize3x.Click
        ParentObject.ThumbnailSize = 3
    End Sub

    Private Sub ToolStripMenuItemSize4x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSize4x.Click
        ParentObject.ThumbnailSize = 4
    End Sub

    Private Sub ToolStripMenuItemSize5x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSize5x.Click
        ParentObject.ThumbnailSize = 5
    End Sub

    ''' <summary>
    ''' Loads the assignments fresh from the server and shows the editor as a modal dialog. It saves
    ''' only when the dialog returns OK and the editor reports a change. The Finally block restores
    ''' the default cursor on every path.
    ''' </summary>
    Private Sub OpenAssignments()
        Try
            Me.Cursor = Cursors.WaitCursor
            Using f As New AssignmentEditor
                f.Player = _player
                f.Playlists = _playlists
                f.Tickers = _tickers
                f.Assignments = _server.Assignments(_clientid, _player.DBID, False)
                f._fmain = ParentObject
                f._server = _server
                f._CanSave = True
                ' The wait cursor is cleared before the dialog opens, so it is not shown while the
                ' user edits.
                Me.Cursor = Cursors.Default
                If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    If f.Changed = True Then
                        Me.Cursor = Cursors.WaitCursor
                        _server.SaveAssignments(_clientid, 0, _player.DBID, f.Assignments)
                    End If
                End If
            End Using
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub ToolStripMenuItemAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAssignments.Click
        OpenAssignments()
    End Sub

    Private Sub SynchronizeFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynchronizeFolderToolStripMenuItem.Click
        ParentObject.SynchronizeFolder(lblComputerName.Text)
    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Commands that need a reachable player are enabled only while it is alive; folder
        ' synchronization also depends on the player's own flag.
        If _isAlive = True Then
            ShutdownToolStripMenuItem.Enabled = True
            RebootToolStripMenuItem.Enabled = True
            StartViewerToolStripMenuItem.Enabled = True
            StopViewerToolStripMenuItem.Enabled = True
            RestartSoftwareToolStripMenuItem.Enabled = True
            SynchronizeFolderToolStripMenuItem.Enabled = _player.FolderSynchronization
        Else
            ShutdownToolStripMenuItem.Enabled = False
            RebootToolStripMenuItem.Enabled = False
            StartViewerToolStripMenuItem.Enabled = False
            StopViewerToolStripMenuItem.Enabled = False
            RestartSoftwareToolStripMenuItem.Enabled = False
            SynchronizeFolderToolStripMenuItem.Enabled = False
        End If
        ' All size checks are cleared, then the one matching the parent's size is checked; a size
        ' outside 1 to 5 leaves none checked.
        ToolStripMenuItemSize1x.Checked = False
        ToolStripMenuItemSize2x.Checked = False
        ToolStripMenuItemSize3x.Checked = False
        ToolStripMenuItemSize4x.Checked = False
        ToolStripMenuItemSize5x.Checked = False
        Dim ts As Integer = ParentObject.ThumbnailSize
        Select Case ts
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

    Private Sub StartViewerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartViewerToolStripMenuItem.Click
        ParentObject.StartViewer(lblComputerName.Text)
    End Sub

    Private Sub StopViewerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopViewerToolStripMenuItem.Click
        ParentObject.StopViewer(lblComputerName.Text)
    End Sub
#End Region

#Region "Sound"
    Private Sub pbSoundEnabled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbSoundEnabled.Click
        ' The click only flips the icon and its tag; the server write happens later, when
        ' tmrUpdate ticks.
        SoundEnabled = Not SoundEnabled
        tmrUpdate.Enabled = True
    End Sub

    Public Property SoundEnabled() As Boolean
        Get
            ' The state is kept in the icon's Tag. Any tag other than "ON" or "OFF" falls through
            ' the Select, so the getter returns the default False.
            Select Case pbSoundEnabled.Tag
                Case "ON" : Return True
                Case "OFF" : Return False
            End Select
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                pbSoundEnabled.Image = My.Resources.SoundOn2
                pbSoundEnabled.Tag = "ON"
            Else
                pbSoundEnabled.Image = My.Resources.SoundOff2
                pbSoundEnabled.Tag = "OFF"
            End If
        End Set
    End Property

    Private Sub tbVolume_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbVolume.ValueChanged
        ' Changes made before the timer ticks are sent together in one write, because the tick
        ' reads the current toggle and slider values.
        If Loaded = True Then tmrUpdate.Enabled = True
    End Sub

    Private Sub tmrUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        Try
            ' The timer is disabled first so each batch of changes is written once. A failing
            ' server call shows a message and skips the tab update.
            tmrUpdate.Enabled = False
            _player.SoundEnabled = SoundEnabled
            _player.SoundVolume = tbVolume.Value
            _server.EditPlayer(_clientid, _player)
            For Each c As TabPage In ParentObject.TabControlMain.TabPages
                If TypeOf c Is PlayerTab Then
                    Dim pl As PlayerTab = CType(c, PlayerTab)
                    ' Tabs are matched by DBID, and only the first matching PlayerTab receives the
                    ' new sound values.
                    If pl.Player.DBID = _player.DBID Then
                        pl.InternalUpdate_SoundEnabled = _player.SoundEnabled
                        pl.InternalUpdate_SoundVolume = _player.SoundVolume
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            LogDebug("Error PlayerThumbnail tmrUpdate: " & ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    Private Sub pbAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbAssignments.Click
        OpenAssignments()
    End Sub
#End Region
End Class
