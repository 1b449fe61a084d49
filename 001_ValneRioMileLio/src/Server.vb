Imports ValneRio.MileLio.Notifications

''' <summary>The remoting singleton published at "Connect" by MileLioServer.</summary>
Public NotInheritable Class Server
    Inherits IServer

    Public Overrides Function Connect(ByVal domain As String, ByVal computerName As String, ByVal activeConnection As Boolean, ByVal client As Object, ByVal authentication As String, ByVal extraParameters As Hashtable) As Guid
        Throw New NotImplementedException()
    End Function
    Public Overrides Sub Disconnect(ByVal clientId As Object)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub IsAlive(ByVal clientId As Object)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Function GetNotifications(ByVal clientId As Object) As ArrayList
        Throw New NotImplementedException()
    End Function
    Public Overrides ReadOnly Property SystemTime() As Date
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public Overrides Function TestConnectPlayer(ByVal domain As String, ByVal authentication As String) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Overrides Function IsDemo(ByVal clientId As Object) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Overrides Function IsLicensed(ByVal clientId As Object) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Overrides Function EndDate(ByVal clientId As Object) As Date
        Throw New NotImplementedException()
    End Function
    Public Overrides Function MaxSchedulers(ByVal clientId As Object) As Double
        Throw New NotImplementedException()
    End Function
    Public Overrides Function MaxPlayers(ByVal clientId As Object) As Double
        Throw New NotImplementedException()
    End Function
    Public Overrides Function GetSetting(ByVal clientId As Object, ByVal name As String) As String
        Throw New NotImplementedException()
    End Function
    Public Overrides Sub SaveSetting(ByVal clientId As Object, ByVal name As String, ByVal value As String)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Function Players(ByVal clientId As Object) As Collection
        Throw New NotImplementedException()
    End Function
    Public Overrides Function Groups(ByVal clientId As Object) As Collection
        Throw New NotImplementedException()
    End Function
    Public Overrides Function GroupPlayers(ByVal clientId As Object, ByVal groupId As Double) As Collection
        Throw New NotImplementedException()
    End Function
    Public Overrides Function Playlists(ByVal clientId As Object) As Collection
        Throw New NotImplementedException()
    End Function
    Public Overrides Function PlaylistItems(ByVal clientId As Object, ByVal playlistId As Double, ByVal flag As Boolean) As Collection
        Throw New NotImplementedException()
    End Function
    Public Overrides Function Tickers(ByVal clientId As Object) As Collection
        Throw New NotImplementedException()
    End Function
    Public Overrides Function Assignments(ByVal clientId As Object) As Collection
        Throw New NotImplementedException()
    End Function
    Public Overrides Function Assignments(ByVal clientId As Object, ByVal playerId As Double, ByVal flag As Boolean) As Collection
        Throw New NotImplementedException()
    End Function
    Public Overrides Sub AddPlayer(ByVal clientId As Object, ByVal value As Player)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub EditPlayer(ByVal clientId As Object, ByVal value As Player)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub DeletePlayer(ByVal clientId As Object, ByVal value As Player)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub AddGroup(ByVal clientId As Object, ByVal value As Group)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub EditGroup(ByVal clientId As Object, ByVal value As Group)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub DeleteGroup(ByVal clientId As Object, ByVal value As Group)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub SaveGroupPlayers(ByVal clientId As Object, ByVal group As Group, ByVal playerNames As Collection)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub AddPlaylist(ByVal clientId As Object, ByVal value As Playlist)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub EditPlaylist(ByVal clientId As Object, ByVal value As Playlist)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub DeletePlaylist(ByVal clientId As Object, ByVal value As Playlist)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub SavePlaylistItems(ByVal clientId As Object, ByVal playlist As Playlist, ByVal items As Collection)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub AddTicker(ByVal clientId As Object, ByVal value As Ticker)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub EditTicker(ByVal clientId As Object, ByVal value As Ticker)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub DeleteTicker(ByVal clientId As Object, ByVal value As Ticker)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub AddAssignment(ByVal clientId As Object, ByVal value As Assignment)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub SaveAssignments(ByVal clientId As Object, ByVal groupId As Double, ByVal playerId As Double, ByVal assignments As Collection)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Function GetUsage(ByVal clientId As Object, ByVal players() As String, ByVal types() As Double, ByVal dateFrom As Date, ByVal dateTo As Date) As DataTable
        Throw New NotImplementedException()
    End Function
    Public Overrides Sub UsageLog(ByVal clientId As Object, ByVal player As String, ByVal playlist As String, ByVal type As AssignmentType, ByVal item As String, ByVal start As Date, ByVal [stop] As Date)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub SendMail(ByVal clientId As Object, ByVal fromAddress As String, ByVal toAddress As String, ByVal ccAddress As String, ByVal smtpServer As String, ByVal subject As String, ByVal body As String, ByVal port As Integer, ByVal requiresAuthentication As Boolean, ByVal userName As String, ByVal password As String, ByVal ssl As Boolean, ByVal throwOnError As Boolean)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub RebootPlayer(ByVal clientId As Object, ByVal playerName As String)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub ShutdownPlayer(ByVal clientId As Object, ByVal playerName As String)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub RestartPlayer(ByVal clientId As Object, ByVal playerName As String)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub StartViewer(ByVal clientId As Object, ByVal playerName As String)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub StopViewer(ByVal clientId As Object, ByVal playerName As String)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub SynchronizeFolder(ByVal clientId As Object, ByVal playerName As String)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub PutFile(ByVal clientId As Object, ByVal playerName As String, ByVal fileName As String, ByVal file() As Byte)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Function FileInfo(ByVal clientId As Object, ByVal fileName As String) As IOFileInfo
        Throw New NotImplementedException()
    End Function
    Public Overrides Function FolderInfo(ByVal clientId As Object, ByVal folder As String, ByVal includeSubFolders As Boolean) As IODirectoryInfo
        Throw New NotImplementedException()
    End Function
    Public Overrides Function GetFile(ByVal clientId As Object, ByVal fileName As String, ByVal start As Integer, ByVal length As Integer) As Byte()
        Throw New NotImplementedException()
    End Function
    Public Overrides Sub UpdatePlaylistInfo(ByVal clientId As Object, ByVal player As Player, ByVal currentPlaylist As String, ByVal currentFileName As String, ByVal currentSequence As String, ByVal reserved As Double, ByVal nextPlaylist As String, ByVal nextPlaylistAt As Date)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Function TickerText(ByVal clientId As Object, ByVal tickerId As Double) As String
        Throw New NotImplementedException()
    End Function
    Public Overrides Sub LogPlayerMessage(ByVal clientId As Object, ByVal eventType As EventLogEntryType, ByVal message As String)
        Throw New NotImplementedException()
    End Sub
    Public Overrides Sub PlayerThumbnail(ByVal clientId As Object, ByVal thumbnail() As Byte)
        Throw New NotImplementedException()
    End Sub
End Class
