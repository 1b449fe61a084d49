Namespace Notifications

    ''' <summary>
    ''' The Action of each record notice. A renamed group member arrives as eaDelete of the old
    ''' membership followed by eaAdd of the new one, never as eaChange.
    ''' </summary>
    Public Enum EventAction As Integer
        eaAdd = 0
        eaChange = 1
        eaDelete = 2
    End Enum

    ' The notices the server queues for its clients, by value, in the ArrayList of a notification batch.

    <Serializable()> Public Class tAssignment
        ''' <summary>
        ''' Each record notice carries a full copy of the record: after the change for add and
        ''' change, and as stored before removal for delete.
        ''' </summary>
        Public Property Action As EventAction
        Public Property Assignment As IServer.Assignment
    End Class

    <Serializable()> Public Class tPlayer
        Public Property Action As EventAction
        Public Property Player As IServer.Player
    End Class

    <Serializable()> Public Class tGroup
        Public Property Action As EventAction
        Public Property Group As IServer.Group
    End Class

    <Serializable()> Public Class tGroupPlayer
        Public Property Action As EventAction
        Public Property GroupPlayer As IServer.GroupPlayer
    End Class

    <Serializable()> Public Class tPlaylist
        Public Property Action As EventAction
        Public Property Playlist As IServer.Playlist
    End Class

    <Serializable()> Public Class tPlaylistItem
        Public Property Action As EventAction
        Public Property PlaylistItem As IServer.PlaylistItem
    End Class

    <Serializable()> Public Class tTicker
        Public Property Action As EventAction
        Public Property Ticker As IServer.Ticker
    End Class

    <Serializable()> Public Class tTextMessage
        Public Property Action As EventAction
        Public Property TextMessage As IServer.TextMessage
    End Class

    <Serializable()> Public Class tTextMessageAssignment
        Public Property Action As EventAction
        Public Property TextMessageAssignment As IServer.TextMessageAssignment
    End Class

    <Serializable()> Public Class tLogServerMessage
        ''' <summary>
        ''' The server's Log sends this to every session, players and schedulers alike.
        ''' </summary>
        Public Property EventType As EventLogEntryType
        Public Property Message As String
    End Class

    <Serializable()> Public Class tLogPlayerMessage
        Public Property EventType As EventLogEntryType
        Public Property Player As String
        Public Property Message As String
    End Class

    <Serializable()> Public Class tServerSettingEvent
        Public Property Name As String
        ''' <summary>
        ''' Declared Object, but SaveSetting fills it with the saved string.
        ''' </summary>
        Public Property Value As Object
    End Class

    ''' <summary>ID is the player's DBID.</summary>
    <Serializable()> Public Class tIsAlive
        ''' <summary>
        ''' The server sets ID through late binding on whichever of tIsAlive, tPlayerConnected or
        ''' tPlayerDisconnected it holds, so all three must keep a property named ID.
        ''' </summary>
        Public Property ID As Double
    End Class

    <Serializable()> Public Class tPlayerConnected
        Public Property ID As Double
    End Class

    <Serializable()> Public Class tPlayerDisconnected
        Public Property ID As Double
    End Class

    <Serializable()> Public Class tTickerTextChanged
        ''' <summary>
        ''' ID is the ticker's DBID as a number. Text is the whole new text, not a difference from
        ''' the old one.
        ''' </summary>
        Public Property ID As Double
        Public Property Text As String
    End Class

    <Serializable()> Public Class tPlayerPlaylistInfo
        ''' <summary>
        ''' The record as the player sent it with UpdatePlaylistInfo, not reread from the server's
        ''' data.
        ''' </summary>
        Public Property Player As IServer.Player
        Public Property CurrentPlaylistName As String
        Public Property CurrentPlaylistFileName As String
        Public Property CurrentPlaylistSequence As String
        Public Property NextPlaylistName As String
        Public Property NextPlaylistAt As Date
    End Class

    ''' <summary>Thumbnail is a BinaryFormatter-serialised Bitmap.</summary>
    <Serializable()> Public Class tPlayerThumbnail
        Public Property Player As IServer.Player
        Public Property Thumbnail As Byte()
    End Class

    ''' <summary>Time is UTC.</summary>
    <Serializable()> Public Class tSetSystemTime
        Public Property Time As DateTime
    End Class

    <Serializable()> Public Class tPutFile
        Public Property FileName As String
        ''' <summary>
        ''' The whole file content in one array, sent only to the named player.
        ''' </summary>
        Public Property File As Byte()
    End Class

End Namespace
