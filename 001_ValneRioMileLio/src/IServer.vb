Imports System.Data
Imports System.Drawing

''' <summary>
''' The contract between the server and its clients (players, schedulers, the licence tool). The data
''' types, enums and player commands are nested here, so that Server.X and IServer.X are one type.
''' Every remote member is called through a transparent proxy; clientId is the Guid that Connect returned.
''' </summary>
Public MustInherit Class IServer
    Inherits MarshalByRefObject

#Region "Enums"
    ''' <summary>
    ''' Several names share each value from 1 to 5, so aliases compare equal and the server stores
    ''' only the integer. Turning a value back into text may give any of its aliases. A playlist
    ''' assignment without a type copies its PlaylistType by value, so Video 1 and Audio 2 line up
    ''' across the two enums.
    ''' </summary>
    Public Enum AssignmentType As Integer
        Video = 1 : Playlist = 1 : Videos = 1 : VideoLayer = 1 : Document = 1 : Presentation = 1 : Flash = 1
        asImage = 1 : asVideo = 1 : asSlide = 1 : ePlaylistVideo = 1
        Audio = 2 : AudioLayer = 2 : PowerPoint = 2 : asAudio = 2 : ePlaylistAudio = 2
        Television = 3 : AnalogueInput = 3
        Ticker = 4 : asTicker = 4
        MMS = 5 : StreamingVideo = 5
    End Enum
    ''' <summary>
    ''' GeneralPlaylist 0 has no AssignmentType of the same value, so an assignment typed from such
    ''' a playlist keeps type 0.
    ''' </summary>
    Public Enum PlaylistType As Integer
        GeneralPlaylist = 0
        Video = 1 : ptMedia = 1
        Audio = 2 : Music = 2 : ptCommand = 2
    End Enum
    Public Enum mileLioType As Integer
        Video = 1 : Audio = 2
    End Enum
    ''' <summary>
    ''' Five levels, each with three alias names, run from 100 for P0 to 104 for P4. Television 200
    ''' and Ticker 300 stand apart from them.
    ''' </summary>
    Public Enum PlaylistPriority As Integer
        P0 = 100 : VideoHighest = 100 : VeryHigh = 100
        P1 = 101 : VideoHigher = 101 : High = 101
        P2 = 102 : VideoMiddle = 102 : AboveNormal = 102
        P3 = 103 : VideoLower = 103 : Normal = 103
        P4 = 104 : VideoLowest = 104 : Low = 104
        Television = 200
        Ticker = 300
    End Enum
    ''' <summary>
    ''' File, Files and Playlist all mean 1; the four folder names all mean 2.
    ''' </summary>
    Public Enum PlaylistSelection As Integer
        File = 1 : Files = 1 : Playlist = 1
        Folder = 2 : AllFilesInFolder = 2 : FolderFiles = 2 : Random = 2
    End Enum
    Public Enum Selection As Integer
        ManualSelection = 1
    End Enum
    ''' <summary>
    ''' All and AllFolderFiles are both 2, the default of Playlist.FolderFiles.
    ''' </summary>
    Public Enum PlaylistFolderFiles As Integer
        CurrentFolderFiles = 1
        AllFolderFiles = 2 : All = 2
        NewestFile = 3
    End Enum
    Public Enum FolderFiles As Integer
        SubFoldersAndFiles = 2
    End Enum
    Public Enum PlaylistImageAnimation As Integer
        None = 0 : Fade = 1
    End Enum
    Public Enum Animation As Integer
        None = 0
    End Enum
    Public Enum PlaylistImageAnimationSpeed As Integer
        VerySlow = 1 : Slow = 2 : Normal = 3 : Fast = 4 : VeryFast = 5
    End Enum
    Public Enum TickerLocation As Integer
        Top = 1 : Bottom = 2
    End Enum
    ''' <summary>
    ''' RightLeft and RightToLeft are both 2, the default Direction of a Ticker.
    ''' </summary>
    Public Enum TickerDirection As Integer
        LeftRight = 1 : RightLeft = 2 : RightToLeft = 2
    End Enum
    ''' <summary>
    ''' Chooses how the server works out a ticker's text. Fixed fills the placeholders in Text;
    ''' Database joins DataField from every row of DataObject.
    ''' </summary>
    Public Enum TickerDisplayMode As Integer
        Fixed = 0 : Database = 1
    End Enum
    Public Enum ProgramType As Integer
        ValneRioViewer = 1
    End Enum
    Public Enum ScreenCapture As Integer
        Disabled = 0 : Enabled = 1
    End Enum
    Public Enum TVInput As Integer
        Antenna = 1 : Cable = 2
    End Enum
    Public Enum TVMode As Integer
        FullScreen = 1 : Window = 2
    End Enum
    Public Enum MMSMode As Integer
        mFull = 1 : mView = 2
    End Enum
    Public Enum PlayerSynchronizeSchedule As Integer
        EachMinute = 0 : Each5Minutes = 1 : Each15Minutes = 2 : Each30Minutes = 3 : EachHour = 4 : Each2Hours = 5
        Each3Hours = 6 : Each6Hours = 7 : Each12Hours = 8 : Each24Hours = 9 : AtTime = 10
    End Enum
    Public Enum FTPUploadPlayersMode As Integer
        ManuallyStart = 0 : OnlyOnIdle = 1
    End Enum
#End Region

#Region "Data"
    ''' <summary>
    ''' Each public property is one column of the server's Player table, matched by name. A new
    ''' property gains its column on the next server start, while a renamed one starts empty. Name
    ''' links the record to a connected computer: the server matches it, ignoring case, with the
    ''' computerName given to Connect.
    ''' </summary>
    <Serializable()> Public Class Player
        ''' <summary>
        ''' Text here but stored as an Integer column. A value that is not numeric is stored as
        ''' DBNull.
        ''' </summary>
        Public Property DBID As String
        Public Property Name As String
        Public Property Description As String
        Public Property ProgramType As ProgramType = ProgramType.ValneRioViewer
        Public Property HideRecycleBin As Boolean
        Public Property AutoLogon As Boolean
        Public Property AutoLogonUsername As String
        Public Property AutoLogonPassword As String
        Public Property MonitorEnergySaveMode As Boolean
        Public Property MonitorScreenCapture As ScreenCapture
        Public Property DisplayMonitor As Double
        Public Property PowerPointObjectResize As Boolean
        Public Property FolderSynchronization As Boolean
        Public Property SynchronizeSchedule As PlayerSynchronizeSchedule
        Public Property SynchronizeAt As Double
        ''' <summary>
        ''' Properties with an initializer keep that value when the stored column is DBNull, because
        ''' the server skips DBNull columns when it rebuilds a record.
        ''' </summary>
        Public Property RemoteFolder As String = ""
        Public Property LocalFolder As String = ""
        Public Property TVInput As TVInput = TVInput.Antenna
        Public Property FTPUpload As FTPUploadPlayersMode
        Public Property FTPServer As String
        Public Property FTPFolder As String
        Public Property FTPUsername As String
        Public Property FTPPassword As String
        Public Property FTPFilename As String
        Public Property LogUsage As Boolean
        Public Property HomeFolder As String = ""
        Public Property TempFolder As String = ""
        ''' <summary>
        ''' Stored as the integer from Color.ToArgb and rebuilt with Color.FromArgb.
        ''' </summary>
        Public Property BackColor As Color = Color.Black
        Public Property SoundEnabled As Boolean
        Public Property SoundVolume As Double
        Public Property CurrentPlaylist As String
        Public Property CurrentPlaylistFilename As String
        Public Property CurrentPlaylistSequence As String
        Public Property NextPlaylist As String
        Public Property NextPlaylistAt As Date
    End Class

    <Serializable()> Public Class Group
        Public Property DBID As String
        Public Property Name As String
        Public Property Description As String
    End Class

    ''' <summary>Membership of a player in a group, both by name.</summary>
    <Serializable()> Public Class GroupPlayer
        ''' <summary>
        ''' Membership is held only by the two names. Renaming the group or the player rewrites
        ''' these rows, and deleting either removes them.
        ''' </summary>
        Public Property DBID As String
        Public Property Group As String
        Public Property Player As String
    End Class

    <Serializable()> Public Class Playlist
        Public Property DBID As String
        Public Property Name As String
        Public Property Description As String
        Public Property Type As PlaylistType
        Public Property Selection As PlaylistSelection = PlaylistSelection.File
        Public Property FolderFiles As PlaylistFolderFiles = PlaylistFolderFiles.All
        Public Property CopyLocal As Boolean
        Public Property Randomize As Boolean
        Public Property AdvanceTime As Double = 10
        Public Property Animation As PlaylistImageAnimation
        Public Property AnimationSpeed As PlaylistImageAnimationSpeed = PlaylistImageAnimationSpeed.Normal
    End Class

    <Serializable()> Public Class PlaylistItem
        Public Property DBID As String
        ''' <summary>
        ''' The owning playlist's DBID as a number. The server sets it to the target playlist in
        ''' SavePlaylistItems and deletes the item along with that playlist.
        ''' </summary>
        Public Property PlaylistID As Double
        ''' <summary>
        ''' The server returns a playlist's items sorted by this value; items with equal values come
        ''' back in no set order.
        ''' </summary>
        Public Property Sequence As Double
        Public Property Folder As String = ""
        Public Property FileName As String = ""
        Public Property Description As String
        ''' <summary>
        ''' The default is the largest date a DateTime holds.
        ''' </summary>
        Public Property Expiration As Date = #12/31/9999#
    End Class

    <Serializable()> Public Class Ticker
        Public Enum TickerMode As Integer
            ''' <summary>
            ''' The nested enums reuse the outer values; RawText is Fixed, 0. Inside this class
            ''' their names hide IServer's TickerLocation and TickerDirection, which is why Location
            ''' and Direction below name IServer's enums in full.
            ''' </summary>
            RawText = TickerDisplayMode.Fixed
        End Enum
        Public Enum TickerLocation As Integer
            Bottom = IServer.TickerLocation.Bottom
        End Enum
        Public Enum TickerDirection As Integer
            RightToLeft = IServer.TickerDirection.RightToLeft
        End Enum
        Public Property DBID As String
        Public Property Name As String
        Public Property Description As String
        Public Property Mode As TickerDisplayMode
        Public Property Text As String
        Public Property BackColor As Color = Color.Black
        Public Property FontColor As Color = Color.White
        Public Property Font As String
        Public Property Location As IServer.TickerLocation = IServer.TickerLocation.Bottom
        ''' <summary>
        ''' Size defaults to 40 and Speed to 30 when not set or stored as DBNull.
        ''' </summary>
        Public Property Size As Double = 40
        Public Property Speed As Double = 30
        Public Property Direction As IServer.TickerDirection = IServer.TickerDirection.RightLeft
        ''' <summary>
        ''' Database is used as an OLE DB connection string, and DataObject is read as a table name
        ''' with TableDirect.
        ''' </summary>
        Public Property Database As String
        Public Property DataObject As String
        Public Property DataField As String
        Public Property RecordSeparator As String
        ''' <summary>
        ''' Seconds between the server timer's recomputations of the text. A value of 0 or less
        ''' leaves the text to TickerText calls.
        ''' </summary>
        Public Property RefreshRate As Double
    End Class

    <Serializable()> Public Class TextMessage
        Public Property DBID As String
        Public Property Title As String
    End Class

    <Serializable()> Public Class TextMessageAssignment
        Public Property DBID As String
    End Class

    ''' <summary>A schedule entry for a player or a group (by name); a negative DBID marks a new one.</summary>
    <Serializable()> Public Class Assignment
        ''' <summary>
        ''' The server treats a negative, zero or empty value as a new assignment and gives it the
        ''' next free number.
        ''' </summary>
        Public Property DBID As String
        Public Property Group As String = ""
        Public Property Player As String = ""
        Public Property Playlist As String = ""
        Public Property Ticker As String = ""
        ''' <summary>
        ''' Left at 0 on AddAssignment, it is copied from the named playlist's type.
        ''' </summary>
        Public Property Type As AssignmentType
        Public Property Priority As Double
        Public Property DateFrom As Date
        Public Property DateTo As Date
        Public Property TimeFrom As TimeSpan
        Public Property TimeTo As TimeSpan
        Public Property Mondays As Boolean
        Public Property Tuesdays As Boolean
        Public Property Wednesdays As Boolean
        Public Property Thursdays As Boolean
        Public Property Fridays As Boolean
        Public Property Saturdays As Boolean
        Public Property Sundays As Boolean
        Public Property TVChannel As Double
        Public Property TVMode As TVMode = TVMode.FullScreen
        Public Property TVLeft As Double
        Public Property TVTop As Double
        Public Property TVWidth As Double
        Public Property TVHeight As Double
        Public Property MMSChannel As String
        Public Property MMSMode As MMSMode = MMSMode.mFull
        Public Property MMSLeft As Double
        Public Property MMSTop As Double
        Public Property MMSWidth As Double
        Public Property MMSHeight As Double
    End Class
#End Region

#Region "Player commands"
    ''' <summary>
    ''' Empty markers: only the type tells the player what to do. The server sends each one to the
    ''' named player only.
    ''' </summary>
    <Serializable()> Public Class tLogoffPlayer
    End Class
    <Serializable()> Public Class tRebootPlayer
    End Class
    <Serializable()> Public Class tRestartPlayer
    End Class
    <Serializable()> Public Class tShutdownPlayer
    End Class
    <Serializable()> Public Class tStartViewer
    End Class
    <Serializable()> Public Class tStopViewer
    End Class
    <Serializable()> Public Class tSynchronizeFolder
    End Class
#End Region

#Region "Registry helpers"
    ' Callers that import Server use the VB registry functions unqualified; these keep them reaching the registry.
    Public Shared Function GetSetting(ByVal AppName As String, ByVal Section As String, ByVal Key As String, Optional ByVal [Default] As String = "") As String
        ' Interaction is qualified because, inside this class, an unqualified GetSetting with
        ' these arguments would bind to this same shared overload and call itself without end.
        Return Interaction.GetSetting(AppName, Section, Key, [Default])
    End Function
    Public Shared Sub SaveSetting(ByVal AppName As String, ByVal Section As String, ByVal Key As String, ByVal Setting As String)
        ' The same reason as for GetSetting: unqualified, the name would resolve to this class's
        ' own SaveSetting.
        Interaction.SaveSetting(AppName, Section, Key, Setting)
    End Sub
#End Region

#Region "Session"
    ''' <summary>
    ''' client is the caller's callback object. A PlayerApplication makes a player session; anything
    ''' else, Nothing included, makes a scheduler session. With activeConnection and a client,
    ''' notices are pushed; otherwise the caller must poll GetNotifications. authentication is
    ''' compared with the stored string for the session's kind.
    ''' </summary>
    Public MustOverride Function Connect(ByVal domain As String, ByVal computerName As String, ByVal activeConnection As Boolean, ByVal client As Object, ByVal authentication As String, ByVal extraParameters As Hashtable) As Guid
    ''' <summary>
    ''' clientId may be the Guid or its text, since the server looks it up by ToString. An unknown
    ''' id raises "Not connected to the server."
    ''' </summary>
    Public MustOverride Sub Disconnect(ByVal clientId As Object)
    ''' <summary>
    ''' Must come more often than 5 s plus the "Player Dead" setting (10 s by default), or the
    ''' server drops the session.
    ''' </summary>
    Public MustOverride Sub IsAlive(ByVal clientId As Object)
    ''' <summary>
    ''' Returns the queue and leaves it empty. For a pushed session the worker drains the same
    ''' queue, so each notice reaches the client by one path only.
    ''' </summary>
    Public MustOverride Function GetNotifications(ByVal clientId As Object) As ArrayList
    ''' <summary>
    ''' UTC, not the server's local time.
    ''' </summary>
    Public MustOverride ReadOnly Property SystemTime() As Date
    ''' <summary>
    ''' Needs no session. It is True when the player authentication setting is empty or equals the
    ''' given string.
    ''' </summary>
    Public MustOverride Function TestConnectPlayer(ByVal domain As String, ByVal authentication As String) As Boolean
#End Region

#Region "Licence"
    ''' <summary>
    ''' Each licence answer also marks the session alive. IsDemo and IsLicensed turn False once the
    ''' licence's end date has passed.
    ''' </summary>
    Public MustOverride Function IsDemo(ByVal clientId As Object) As Boolean
    Public MustOverride Function IsLicensed(ByVal clientId As Object) As Boolean
    Public MustOverride Function EndDate(ByVal clientId As Object) As Date
    Public MustOverride Function MaxSchedulers(ByVal clientId As Object) As Double
    Public MustOverride Function MaxPlayers(ByVal clientId As Object) As Double
#End Region

#Region "Settings"
    ''' <summary>
    ''' Settings are name/value strings. Names match ignoring case, and an absent name gives
    ''' Nothing.
    ''' </summary>
    Public MustOverride Function GetSetting(ByVal clientId As Object, ByVal name As String) As String
    Public MustOverride Sub SaveSetting(ByVal clientId As Object, ByVal name As String, ByVal value As String)
#End Region

#Region "Data"
    ''' <summary>
    ''' Each Collection is keyed by the DBID text of its records.
    ''' </summary>
    Public MustOverride Function Players(ByVal clientId As Object) As Collection
    Public MustOverride Function Groups(ByVal clientId As Object) As Collection
    ''' <summary>
    ''' groupId is the group's DBID. Members are found by the group's name, and an unknown id
    ''' throws.
    ''' </summary>
    Public MustOverride Function GroupPlayers(ByVal clientId As Object, ByVal groupId As Double) As Collection
    Public MustOverride Function Playlists(ByVal clientId As Object) As Collection
    Public MustOverride Function PlaylistItems(ByVal clientId As Object, ByVal playlistId As Double, ByVal flag As Boolean) As Collection
    Public MustOverride Function Tickers(ByVal clientId As Object) As Collection
    Public MustOverride Function Assignments(ByVal clientId As Object) As Collection
    Public MustOverride Function Assignments(ByVal clientId As Object, ByVal playerId As Double, ByVal flag As Boolean) As Collection

    Public MustOverride Sub AddPlayer(ByVal clientId As Object, ByVal value As Player)
    Public MustOverride Sub EditPlayer(ByVal clientId As Object, ByVal value As Player)
    Public MustOverride Sub DeletePlayer(ByVal clientId As Object, ByVal value As Player)
    Public MustOverride Sub AddGroup(ByVal clientId As Object, ByVal value As Group)
    Public MustOverride Sub EditGroup(ByVal clientId As Object, ByVal value As Group)
    Public MustOverride Sub DeleteGroup(ByVal clientId As Object, ByVal value As Group)
    ''' <summary>
    ''' The membership becomes exactly playerNames. Names already present keep their rows, new names
    ''' are added and the others deleted, each with a notice.
    ''' </summary>
    Public MustOverride Sub SaveGroupPlayers(ByVal clientId As Object, ByVal group As Group, ByVal playerNames As Collection)
    Public MustOverride Sub AddPlaylist(ByVal clientId As Object, ByVal value As Playlist)
    Public MustOverride Sub EditPlaylist(ByVal clientId As Object, ByVal value As Playlist)
    Public MustOverride Sub DeletePlaylist(ByVal clientId As Object, ByVal value As Playlist)
    ''' <summary>
    ''' Items whose positive DBID is among the playlist's stored items are updated; any other item
    ''' is added; stored items absent from items are deleted.
    ''' </summary>
    Public MustOverride Sub SavePlaylistItems(ByVal clientId As Object, ByVal playlist As Playlist, ByVal items As Collection)
    Public MustOverride Sub AddTicker(ByVal clientId As Object, ByVal value As Ticker)
    Public MustOverride Sub EditTicker(ByVal clientId As Object, ByVal value As Ticker)
    Public MustOverride Sub DeleteTicker(ByVal clientId As Object, ByVal value As Ticker)
    Public MustOverride Sub AddAssignment(ByVal clientId As Object, ByVal value As Assignment)
    ''' <summary>
    ''' Pass 0 for the id that is not meant; a non-zero groupId wins over playerId.
    ''' </summary>
    Public MustOverride Sub SaveAssignments(ByVal clientId As Object, ByVal groupId As Double, ByVal playerId As Double, ByVal assignments As Collection)
#End Region

#Region "Usage and mail"
    ''' <summary>
    ''' players must match exactly, including case. Rows from the start of dateFrom's day to the end
    ''' of dateTo's day are returned.
    ''' </summary>
    Public MustOverride Function GetUsage(ByVal clientId As Object, ByVal players() As String, ByVal types() As Double, ByVal dateFrom As Date, ByVal dateTo As Date) As DataTable
    Public MustOverride Sub UsageLog(ByVal clientId As Object, ByVal player As String, ByVal playlist As String, ByVal type As AssignmentType, ByVal item As String, ByVal start As Date, ByVal [stop] As Date)
    Public MustOverride Sub SendMail(ByVal clientId As Object, ByVal fromAddress As String, ByVal toAddress As String, ByVal ccAddress As String, ByVal smtpServer As String, ByVal subject As String, ByVal body As String, ByVal port As Integer, ByVal requiresAuthentication As Boolean, ByVal userName As String, ByVal password As String, ByVal ssl As Boolean, ByVal throwOnError As Boolean)
#End Region

#Region "Player commands"
    Public MustOverride Sub RebootPlayer(ByVal clientId As Object, ByVal playerName As String)
    Public MustOverride Sub ShutdownPlayer(ByVal clientId As Object, ByVal playerName As String)
    Public MustOverride Sub RestartPlayer(ByVal clientId As Object, ByVal playerName As String)
    Public MustOverride Sub StartViewer(ByVal clientId As Object, ByVal playerName As String)
    Public MustOverride Sub StopViewer(ByVal clientId As Object, ByVal playerName As String)
    Public MustOverride Sub SynchronizeFolder(ByVal clientId As Object, ByVal playerName As String)
    ''' <summary>
    ''' The file goes whole, in one notice, to the named player only.
    ''' </summary>
    Public MustOverride Sub PutFile(ByVal clientId As Object, ByVal playerName As String, ByVal fileName As String, ByVal file() As Byte)
#End Region

#Region "Called by players"
    ''' <summary>
    ''' fileName is a path on the server machine. Nothing is returned when the file does not exist.
    ''' </summary>
    Public MustOverride Function FileInfo(ByVal clientId As Object, ByVal fileName As String) As IOFileInfo
    Public MustOverride Function FolderInfo(ByVal clientId As Object, ByVal folder As String, ByVal includeSubFolders As Boolean) As IODirectoryInfo
    ''' <summary>
    ''' A file is read in pieces by advancing start by the number of bytes returned. An empty array
    ''' marks the end.
    ''' </summary>
    Public MustOverride Function GetFile(ByVal clientId As Object, ByVal fileName As String, ByVal start As Integer, ByVal length As Integer) As Byte()
    ''' <summary>
    ''' Forwarded to schedulers only, with the player object unchanged.
    ''' </summary>
    Public MustOverride Sub UpdatePlaylistInfo(ByVal clientId As Object, ByVal player As Player, ByVal currentPlaylist As String, ByVal currentFileName As String, ByVal currentSequence As String, ByVal reserved As Double, ByVal nextPlaylist As String, ByVal nextPlaylistAt As Date)
    ''' <summary>
    ''' Worked out on each call, separately from the timer's cached text.
    ''' </summary>
    Public MustOverride Function TickerText(ByVal clientId As Object, ByVal tickerId As Double) As String
    ''' <summary>
    ''' The server attaches the session's computer name and forwards the message to schedulers only.
    ''' </summary>
    Public MustOverride Sub LogPlayerMessage(ByVal clientId As Object, ByVal eventType As EventLogEntryType, ByVal message As String)
    Public MustOverride Sub PlayerThumbnail(ByVal clientId As Object, ByVal thumbnail() As Byte)
#End Region

End Class
