Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading

''' <summary>
''' The player's connection to the server (the object behind myServer). Start connects on a timer
''' thread and keeps trying every 5 seconds; once connected it registers a Hoster for the server's
''' notifications, loads this computer's player record and all schedule data into
''' myLocalDatabase, then sends a heartbeat every 5 seconds and, in passive mode, fetches the
''' queued notifications itself. A failed call counts as a lost connection, and the next tick
''' connects again.
''' </summary>
Public Class clsServerConnection

    ' Set by frmMain from the config file (ServerComputerName, ServerPortNumber, PublicMachineName,
    ' ServerAuthenticationString, ServerActiveConnection).
    Public ServerComputerName As String = ""
    Public ServerPortNumber As Integer = 8000
    Public ServerPublicMachineName As String = ""
    Public ServerAuthenticationString As String = ""
    ''' <summary>
    ''' True: the server pushes notifications to the Hoster (normal network). False: the player
    ''' fetches them (over the internet, where the server cannot call back).
    ''' </summary>
    Public ServerActiveConnection As Boolean = True

    ''' <summary>
    ''' The session id the server gave at Connect (a Guid as text); the first argument of every
    ''' server call.
    ''' </summary>
    Public _clientid As Object

    Private _client As Hoster
    Private _connected As Boolean = False
    Private _stopped As Boolean = True
    Private _lasterror As String = ""
    Private _synchronizationstarted As Boolean = False
    Private WithEvents _tmr As Timers.Timer

    Public ReadOnly Property Connected() As Boolean
        Get
            Return _connected
        End Get
    End Property

    ''' <summary>
    ''' Starts connecting; returns at once.
    ''' </summary>
    Public Sub Start()
        _stopped = False
        If _tmr Is Nothing Then
            _tmr = New Timers.Timer
            _tmr.AutoReset = False
        End If
        _tmr.Interval = 100
        _tmr.Start()
    End Sub

    ''' <summary>
    ''' Ends the session for good (program exit, shutdown, restart).
    ''' </summary>
    Public Sub [Stop]()
        _stopped = True
        If _tmr IsNot Nothing Then _tmr.Stop()
        Disconnect()
    End Sub

    ''' <summary>
    ''' Drops the session after the settings changed; the next tick connects with the new ones.
    ''' </summary>
    Public Sub StopServerConnection()
        myLogging.LogDebug("Server connection stopped")
        Disconnect()
    End Sub

    Private Sub Disconnect()
        Dim srv As Server = _server
        Dim wasconnected As Boolean = _connected
        _connected = False
        _server = Nothing
        If wasconnected And srv IsNot Nothing Then
            Try
                srv.Disconnect(_clientid)
            Catch ex As Exception
            End Try
        End If
        SetNotifyIconText()
    End Sub

    Private Sub _tmr_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmr.Elapsed
        Try
            If _stopped Then Exit Sub
            If Not _connected Then
                Connect()
            Else
                _server.IsAlive(_clientid)
                If Not ServerActiveConnection Then
                    Dim al As ArrayList = _server.GetNotifications(_clientid)
                    If al IsNot Nothing AndAlso al.Count > 0 Then _client.Notifications(al)
                End If
            End If
        Catch ex As Exception
            If _connected Then
                myLogging.LogEvent("Connection to server lost: " & ex.Message, EventLogEntryType.Warning)
                Disconnect()
            ElseIf ex.Message <> _lasterror Then
                ' A server that stays away is logged once, not at every attempt.
                myLogging.LogEvent("Failed to connect to server " & ServerComputerName & ":" & ServerPortNumber & ": " & ex.Message, EventLogEntryType.Warning)
            End If
            _lasterror = ex.Message
        Finally
            If Not _stopped AndAlso _tmr IsNot Nothing Then
                _tmr.Interval = 5000
                _tmr.Start()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Registers this player's session and loads its data. The session is ended again when the
    ''' server has no player record named after this computer, so it is not left open.
    ''' </summary>
    Private Sub Connect()
        ' One client channel for the process; port 0 also listens for the server's callbacks,
        ' which pass the Hoster, so the server formatter takes full type filtering.
        If ChannelServices.RegisteredChannels.Length = 0 Then
            Dim props As IDictionary = New Hashtable
            props("name") = ccProgramName
            props("port") = 0
            If ServerPublicMachineName <> "" Then props("machineName") = ServerPublicMachineName
            Dim serverFormatter As New BinaryServerFormatterSinkProvider
            serverFormatter.TypeFilterLevel = TypeFilterLevel.Full
            ChannelServices.RegisterChannel(New TcpChannel(props, New BinaryClientFormatterSinkProvider, serverFormatter), False)
        End If

        Dim srv As Server = CType(Activator.GetObject(GetType(Server), "tcp://" & ServerComputerName & ":" & ServerPortNumber & "/Connect"), Server)
        _client = New Hoster
        ' Kept as text: the viewer also hands it to the log as a String.
        _clientid = srv.Connect("*", myPlayer.PlayerName, ServerActiveConnection, _client, ServerAuthenticationString, New Hashtable).ToString
        Dim player As Server.Player = Nothing
        _server = srv
        Try
            For Each p As Server.Player In srv.Players(_clientid)
                If p.Name IsNot Nothing AndAlso p.Name.ToLower = myPlayer.PlayerName.ToLower Then player = p
            Next
            If player Is Nothing Then Throw New Exception("The server has no player named " & myPlayer.PlayerName & ".")
            myPlayer.Player = player
            LoadData(srv)
        Catch ex As Exception
            _server = Nothing
            Try
                srv.Disconnect(_clientid)
            Catch
            End Try
            Throw
        End Try

        _connected = True
        _lasterror = ""
        myLogging.LogEvent("Connected to server " & ServerComputerName & ":" & ServerPortNumber & " as player " & player.Name & ". Loaded " & myLocalDatabase.Groups.Count & " groups, " & myLocalDatabase.Playlists.Count & " playlists, " & myLocalDatabase.PlaylistItems.Count & " playlist items, " & myLocalDatabase.Tickers.Count & " tickers and " & myLocalDatabase.Assignments.Count & " assignments.", EventLogEntryType.Information)
        SetNotifyIconText()
        GetServerSettings()

        mySynchronization.CalculateNextSynchronization()
        If Not _synchronizationstarted Then
            _synchronizationstarted = True
            mySynchronization.StartTimer()
        End If

        ' Program type 1 is a player that shows content: its viewer runs whenever it is connected.
        If player.ProgramType = Server.ProgramType.ValneRioViewer AndAlso myViewer Is Nothing Then _client.StartViewer()
    End Sub

    ''' <summary>
    ''' Replaces the local collections with the server's. Hoster only applies changes to them, so
    ''' they must be complete, keyed by DBID as Hoster finds them. Text messages have no read method;
    ''' they come by notification only.
    ''' </summary>
    Private Sub LoadData(ByVal srv As Server)
        myLocalDatabase.Groups = srv.Groups(_clientid)
        Dim groupplayers As New Collection
        For Each g As Server.Group In myLocalDatabase.Groups
            For Each gp As Server.GroupPlayer In srv.GroupPlayers(_clientid, CDbl(g.DBID))
                groupplayers.Add(gp, gp.DBID)
            Next
        Next
        myLocalDatabase.GroupPlayers = groupplayers
        myLocalDatabase.Playlists = srv.Playlists(_clientid)
        Dim items As New Collection
        For Each pl As Server.Playlist In myLocalDatabase.Playlists
            For Each pi As Server.PlaylistItem In srv.PlaylistItems(_clientid, CDbl(pl.DBID), False)
                items.Add(pi, pi.DBID)
            Next
        Next
        myLocalDatabase.PlaylistItems = items
        myLocalDatabase.Tickers = srv.Tickers(_clientid)
        myLocalDatabase.Assignments = srv.Assignments(_clientid)
        If myLocalDatabase.TextMessages Is Nothing Then myLocalDatabase.TextMessages = New Collection
        If myLocalDatabase.TextMessageAssignments Is Nothing Then myLocalDatabase.TextMessageAssignments = New Collection
        For t As Integer = Server.AssignmentType.Video To Server.AssignmentType.MMS
            myLocalDatabase.RefreshPlaylists(t)
        Next
    End Sub

    ''' <summary>
    ''' Reads the server's player settings: thumbnails on or off and their interval, and after how
    ''' many seconds the server counts a silent player as dead.
    ''' </summary>
    Public Sub GetServerSettings()
        Try
            If _server Is Nothing Then Exit Sub
            Dim s As String = _server.GetSetting(_clientid, "Player Send Thumbnails Enabled")
            If s IsNot Nothing Then myPlayer.ThumbnailsEnabled = (s <> "0")
            s = _server.GetSetting(_clientid, "Player Send Thumbnails Interval")
            If IsNumeric(s) AndAlso CDbl(s) > 0 Then myPlayer.ThumbnailsInterval = CDbl(s)
            s = _server.GetSetting(_clientid, "Player Dead")
            If IsNumeric(s) AndAlso CDbl(s) > 0 Then myPlayer.ConnectionDeadAfter = CDbl(s)
        Catch ex As Exception
            myLogging.LogEvent("Failed to read server settings: " & ex.Message, EventLogEntryType.Warning)
        End Try
    End Sub

    Public Sub LogPlayerMessage(ByVal EventType As EventLogEntryType, ByVal Message As String)
        If _connected Then _server.LogPlayerMessage(_clientid, EventType, Message)
    End Sub

    Public Sub UpdatePlaylistInfo(ByVal clientid As Object, ByVal player As Server.Player, ByVal currentPlaylist As String, ByVal currentFileName As String, ByVal currentSequence As String, ByVal reserved As Double, ByVal nextPlaylist As String, ByVal nextPlaylistAt As Date)
        If _connected Then _server.UpdatePlaylistInfo(clientid, player, currentPlaylist, currentFileName, currentSequence, reserved, nextPlaylist, nextPlaylistAt)
    End Sub

    ''' <summary>
    ''' Sends a thumbnail of the window hwnd (the viewer) to the server on a worker thread: a
    ''' BinaryFormatter-serialised Bitmap 320 pixels wide. The viewer is told when it is done, so it
    ''' can time the next one.
    ''' </summary>
    Public Sub ScreenCapture(ByVal clientid As Object, ByVal hwnd As IntPtr)
        Dim t As New Thread(AddressOf SendThumbnail)
        t.IsBackground = True
        t.Start(New Object() {clientid, hwnd})
    End Sub

    ''' <summary>state holds the client id and the window handle.</summary>
    Private Sub SendThumbnail(ByVal state As Object)
        Dim clientid As Object = state(0)
        Dim hwnd As IntPtr = state(1)
        Try
            Dim f As Control = Control.FromHandle(hwnd)
            Dim r As Rectangle = Screen.PrimaryScreen.Bounds
            If f IsNot Nothing Then r = f.Bounds
            Using shot As New Bitmap(r.Width, r.Height)
                Using g As Graphics = Graphics.FromImage(shot)
                    g.CopyFromScreen(r.Location, Point.Empty, r.Size)
                End Using
                Using thumb As New Bitmap(shot, 320, Math.Max(1, CInt(r.Height * 320 / r.Width)))
                    Dim ms As New IO.MemoryStream
                    Dim bf As New BinaryFormatter
                    bf.Serialize(ms, thumb)
                    If _connected Then _server.PlayerThumbnail(clientid, ms.ToArray)
                End Using
            End Using
        Catch ex As Exception
            myLogging.LogEvent("Failed to generate and send thumbnail: " & ex.Message, EventLogEntryType.Error)
        Finally
            If myViewer IsNot Nothing Then myViewer.ScreenCaptureDone()
        End Try
    End Sub

End Class
