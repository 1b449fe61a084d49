''' <summary>
''' The player's callback object (004's Hoster derives from it). The server passes it notification batches
''' through Notify; the callbacks below are what the Hoster's own Notifications dispatch reaches.
''' </summary>
Public MustInherit Class PlayerApplication
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Returning Nothing gives this object an unlimited remoting lease. The proxy the server keeps
    ''' for pushing notices therefore does not expire, however long the client stays idle.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    ''' <summary>Runs in the client: hands the batch to the Hoster's own Notifications(ArrayList).</summary>
    Public Sub Notify(ByVal al As ArrayList)
        ' CallByName finds "Notifications" on the runtime type when it is called. A derived class
        ' must declare a public method of that name taking one ArrayList, and a missing one fails
        ' only when the first batch arrives. An exception from here goes back to the server's push
        ' worker: remoting or socket failures drop the session, and anything else is only written
        ' to the event log.
        CallByName(Me, "Notifications", CallType.Method, al)
    End Sub

    ''' <summary>
    ''' The server keys a player session to the computerName argument of Connect, not to this
    ''' property.
    ''' </summary>
    Public MustOverride ReadOnly Property PlayerName() As String
    ''' <summary>
    ''' Each callback is an empty Overridable, so a derived class overrides only what it handles and
    ''' the rest do nothing. The player's variant takes only the text, without the event type a log
    ''' notice carries.
    ''' </summary>
    Public Overridable Sub LogServerMessage(ByVal s As String)
    End Sub
    Public Overridable Sub SetSystemTime(ByVal value As DateTime)
    End Sub
    Public Overridable Sub ServerSetting(ByVal name As String, ByVal value As Object)
    End Sub
    Public Overridable Sub PlayerAdded(ByVal value As IServer.Player)
    End Sub
    Public Overridable Sub PlayerChanged(ByVal value As IServer.Player)
    End Sub
    Public Overridable Sub PlayerDeleted(ByVal value As IServer.Player)
    End Sub
    Public Overridable Sub GroupAdded(ByVal value As IServer.Group)
    End Sub
    Public Overridable Sub GroupChanged(ByVal value As IServer.Group)
    End Sub
    Public Overridable Sub GroupDeleted(ByVal value As IServer.Group)
    End Sub
    Public Overridable Sub GroupPlayerAdded(ByVal value As IServer.GroupPlayer)
    End Sub
    Public Overridable Sub GroupPlayerDeleted(ByVal value As IServer.GroupPlayer)
    End Sub
    Public Overridable Sub PlaylistAdded(ByVal value As IServer.Playlist)
    End Sub
    Public Overridable Sub PlaylistChanged(ByVal value As IServer.Playlist)
    End Sub
    Public Overridable Sub PlaylistDeleted(ByVal value As IServer.Playlist)
    End Sub
    Public Overridable Sub PlaylistItemAdded(ByVal value As IServer.PlaylistItem)
    End Sub
    Public Overridable Sub PlaylistItemChanged(ByVal value As IServer.PlaylistItem)
    End Sub
    Public Overridable Sub PlaylistItemDeleted(ByVal value As IServer.PlaylistItem)
    End Sub
    Public Overridable Sub TickerAdded(ByVal value As IServer.Ticker)
    End Sub
    Public Overridable Sub TickerChanged(ByVal value As IServer.Ticker)
    End Sub
    Public Overridable Sub TickerDeleted(ByVal value As IServer.Ticker)
    End Sub
    ''' <summary>
    ''' tickerid is the ticker's DBID as a number. The server sends text changes to player sessions
    ''' only, when its timer finds that a ticker's worked-out text differs from the last one.
    ''' </summary>
    Public Overridable Sub TickerTextChanged(ByVal tickerid As Double, ByVal text As String)
    End Sub
    Public Overridable Sub TextMessageAdded(ByVal value As IServer.TextMessage)
    End Sub
    Public Overridable Sub TextMessageChanged(ByVal value As IServer.TextMessage)
    End Sub
    Public Overridable Sub TextMessageDeleted(ByVal value As IServer.TextMessage)
    End Sub
    Public Overridable Sub TextMessageAssignmentAdded(ByVal value As IServer.TextMessageAssignment)
    End Sub
    Public Overridable Sub TextMessageAssignmentChanged(ByVal value As IServer.TextMessageAssignment)
    End Sub
    Public Overridable Sub TextMessageAssignmentDeleted(ByVal value As IServer.TextMessageAssignment)
    End Sub
    Public Overridable Sub AssignmentAdded(ByVal value As IServer.Assignment)
    End Sub
    Public Overridable Sub AssignmentChanged(ByVal value As IServer.Assignment)
    End Sub
    Public Overridable Sub AssignmentDeleted(ByVal value As IServer.Assignment)
    End Sub
    ''' <summary>
    ''' The server queues its player commands only to player sessions whose computer name matches
    ''' the one given, ignoring case. It raises an error to the sender when no such session is
    ''' connected.
    ''' </summary>
    Public Overridable Sub Reboot()
    End Sub
    Public Overridable Sub Shutdown()
    End Sub
    Public Overridable Sub Logoff()
    End Sub
    Public Overridable Sub Restart()
    End Sub
    Public Overridable Sub Start()
    End Sub
    Public Overridable Sub [Stop]()
    End Sub
    Public Overridable Sub StartViewer()
    End Sub
    Public Overridable Sub StopViewer()
    End Sub
    Public Overridable Sub SynchronizeNow()
    End Sub
    Public Overridable Sub [Exit]()
    End Sub
    ''' <summary>
    ''' file holds the whole content in one array. The server's PutFile puts it unchanged into a
    ''' single notice, so it is not split into pieces as GetFile reads are.
    ''' </summary>
    Public Overridable Sub PutFile(ByVal name As String, ByVal file() As Byte)
    End Sub
End Class

''' <summary>
''' The scheduler's callback object (006's Hoster derives from it), reached the same way as PlayerApplication.
''' </summary>
Public MustInherit Class SchedulerApplication
    Inherits MarshalByRefObject

    ''' <summary>
    ''' The same unlimited lease as the player's callback object, for the same reason.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    ''' <summary>Runs in the client: hands the batch to the Hoster's own Notifications(ArrayList).</summary>
    Public Sub Notify(ByVal al As ArrayList)
        ' Resolved by name at run time, as in the player's Notify; a failure is seen by the
        ' server's push worker.
        CallByName(Me, "Notifications", CallType.Method, al)
    End Sub

    ''' <summary>
    ''' Not the key the server uses: sessions are found by the Guid from Connect.
    ''' </summary>
    Public MustOverride ReadOnly Property SchedulerName() As String
    ''' <summary>
    ''' Both arguments come from a tLogServerMessage. The server sends one to every client for each
    ''' line it logs, including licence and mail failures.
    ''' </summary>
    Public Overridable Sub LogServerMessage(ByVal EventType As EventLogEntryType, ByVal s As String)
    End Sub
    ''' <summary>
    ''' name is the computer name the reporting player gave to Connect, not a name it supplies with
    ''' the message.
    ''' </summary>
    Public Overridable Sub LogPlayerMessage(ByVal EventType As EventLogEntryType, ByVal name As String, ByVal s As String)
    End Sub
    Public Overridable Sub SetSystemTime(ByVal value As DateTime)
    End Sub
    Public Overridable Sub ServerSetting(ByVal name As String, ByVal value As Object)
    End Sub
    ''' <summary>
    ''' id is the DBID of the player record whose Name equals the session's computer name, ignoring
    ''' case; with no such record no notice is sent. PlayerIsAlive follows each IsAlive call of a
    ''' player, PlayerConnected its Connect, and PlayerDisconnected its disconnect or its drop as
    ''' dead.
    ''' </summary>
    Public Overridable Sub PlayerIsAlive(ByVal id As Double)
    End Sub
    Public Overridable Sub PlayerConnected(ByVal id As Double)
    End Sub
    Public Overridable Sub PlayerDisconnected(ByVal id As Double)
    End Sub
    ''' <summary>
    ''' Forwarded from the player's UpdatePlaylistInfo. value is the player record as the player
    ''' sent it, not reread by the server.
    ''' </summary>
    Public Overridable Sub PlayerPlaylistInfo(ByVal value As IServer.Player, ByVal CurrentPlaylist As String, ByVal CurrentPlaylistFilename As String, ByVal CurrentPlaylistSequence As String, ByVal NextPlaylist As String, ByVal NextPlaylistAt As Date)
    End Sub
    ''' <summary>
    ''' Thumbnail holds a BinaryFormatter-serialised Bitmap. It arrives only for players whose
    ''' computer name has a player record.
    ''' </summary>
    Public Overridable Sub PlayerThumbnail(ByVal value As IServer.Player, ByVal Thumbnail() As Byte)
    End Sub
    Public Overridable Sub PlayerAdded(ByVal value As IServer.Player)
    End Sub
    Public Overridable Sub PlayerChanged(ByVal value As IServer.Player)
    End Sub
    Public Overridable Sub PlayerDeleted(ByVal value As IServer.Player)
    End Sub
    Public Overridable Sub GroupAdded(ByVal value As IServer.Group)
    End Sub
    Public Overridable Sub GroupChanged(ByVal value As IServer.Group)
    End Sub
    Public Overridable Sub GroupDeleted(ByVal value As IServer.Group)
    End Sub
    Public Overridable Sub GroupPlayerAdded(ByVal value As IServer.GroupPlayer)
    End Sub
    Public Overridable Sub GroupPlayerDeleted(ByVal value As IServer.GroupPlayer)
    End Sub
    Public Overridable Sub PlaylistAdded(ByVal value As IServer.Playlist)
    End Sub
    Public Overridable Sub PlaylistChanged(ByVal value As IServer.Playlist)
    End Sub
    Public Overridable Sub PlaylistDeleted(ByVal value As IServer.Playlist)
    End Sub
    Public Overridable Sub PlaylistItemAdded(ByVal value As IServer.PlaylistItem)
    End Sub
    Public Overridable Sub PlaylistItemChanged(ByVal value As IServer.PlaylistItem)
    End Sub
    Public Overridable Sub PlaylistItemDeleted(ByVal value As IServer.PlaylistItem)
    End Sub
    Public Overridable Sub TickerAdded(ByVal value As IServer.Ticker)
    End Sub
    Public Overridable Sub TickerChanged(ByVal value As IServer.Ticker)
    End Sub
    Public Overridable Sub TickerDeleted(ByVal value As IServer.Ticker)
    End Sub
    Public Overridable Sub TextMessageAdded(ByVal value As IServer.TextMessage)
    End Sub
    Public Overridable Sub TextMessageChanged(ByVal value As IServer.TextMessage)
    End Sub
    Public Overridable Sub TextMessageDeleted(ByVal value As IServer.TextMessage)
    End Sub
    Public Overridable Sub TextMessageAssignmentAdded(ByVal value As IServer.TextMessageAssignment)
    End Sub
    Public Overridable Sub TextMessageAssignmentChanged(ByVal value As IServer.TextMessageAssignment)
    End Sub
    Public Overridable Sub TextMessageAssignmentDeleted(ByVal value As IServer.TextMessageAssignment)
    End Sub
    Public Overridable Sub AssignmentAdded(ByVal value As IServer.Assignment)
    End Sub
    Public Overridable Sub AssignmentChanged(ByVal value As IServer.Assignment)
    End Sub
    Public Overridable Sub AssignmentDeleted(ByVal value As IServer.Assignment)
    End Sub
End Class
