Imports System.Data
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Runtime.Remoting
Imports ValneRio.MileLio.Notifications

''' <summary>
''' The remoting singleton published at "Connect" by MileLioServer. It keeps its data in one DataSet,
''' saved as XML with its schema (data.xml) in the folder of the licence database, and queues every
''' change as a notification for the connected clients: pushed to active ones, polled by passive ones.
''' </summary>
Public NotInheritable Class Server
    Inherits IServer

    ''' <summary>
    ''' The folder name used under CommonApplicationData and the company folder when the program's
    ''' own folder lacks site.xml or database.mdb.
    ''' </summary>
    Private Const ccLicenseProgramName As String = "mileLio Enterprise edition"
    ''' <summary>
    ''' Each type here becomes a table named after the class, with one column per public property. A
    ''' property added to one of these classes gains its column on the next start. A renamed
    ''' property starts empty, while its old column stays in data.xml.
    ''' </summary>
    Private Shared ReadOnly DataTypes() As Type = {GetType(Player), GetType(Group), GetType(GroupPlayer), GetType(Playlist), GetType(PlaylistItem), GetType(Ticker), GetType(Assignment)}

    ''' <summary>
    ''' One monitor guards the sessions, their queues and the DataSet. SyncLock is re-entrant, so
    ''' helpers such as Find, Send or Enqueue can take it again while a public method already holds
    ''' it.
    ''' </summary>
    Private _lock As New Object
    Private _folder As String
    Private _db As New DataSet("mileLio")
    ''' <summary>
    ''' Keyed by the session Guid as text, which is also what Touch looks up from clientId.ToString.
    ''' </summary>
    Private _sessions As New Hashtable
    Private _tmr As System.Threading.Timer
    Private _IsDemo, _IsLicensed As Boolean
    ''' <summary>
    ''' With no licence read, both flags stay False, so LicenseValid is False whatever this date is.
    ''' </summary>
    Private _EndDate As Date = Today
    Private _MaxSchedulers, _MaxPlayers As Double
    ''' <summary>
    ''' The last text worked out for each ticker DBID. A ticker with no entry compares as an empty
    ''' string.
    ''' </summary>
    Private _tickerTexts As New Hashtable
    ''' <summary>
    ''' The time each ticker was last worked out. A ticker with no entry converts to the earliest
    ''' Date, so it is refreshed on the first tick.
    ''' </summary>
    Private _tickerRefreshed As New Hashtable

    ''' <summary>
    ''' Queue is replaced rather than cleared when taken, so a batch already handed to Push or
    ''' GetNotifications is never changed afterwards. Signal wakes the Push worker of an active
    ''' session.
    ''' </summary>
    Private Class Session
        Public ID As Guid
        Public ComputerName As String
        Public IsPlayer As Boolean
        Public Active As Boolean
        Public Client As Object
        ''' <summary>
        ''' Starts at creation, so a session that never calls IsAlive is still dropped once the dead
        ''' time has passed.
        ''' </summary>
        Public LastAlive As Date = Now
        Public Queue As New ArrayList
        Public Signal As New AutoResetEvent(False)
        Public Closed As Boolean
    End Class

    Public Sub New()
        _folder = DataFolder()
        If Not Directory.Exists(_folder) Then Directory.CreateDirectory(_folder)
        ' data.xml carries its own schema, so column types come back as Save wrote them. Missing
        ' tables and columns are added only after this read, so files written before a property
        ' existed load unchanged.
        If File.Exists(DataFile) Then _db.ReadXml(DataFile)
        For Each t As Type In DataTypes
            If Not _db.Tables.Contains(t.Name) Then _db.Tables.Add(t.Name)
            For Each p As PropertyInfo In t.GetProperties
                If Not _db.Tables(t.Name).Columns.Contains(p.Name) Then _db.Tables(t.Name).Columns.Add(p.Name, ColumnType(p))
            Next
        Next
        ' Setting rows are added positionally, so Name must stay the first column and Value the
        ' second.
        If Not _db.Tables.Contains("Setting") Then _db.Tables.Add("Setting").Columns.Add("Name", GetType(String)) : _db.Tables("Setting").Columns.Add("Value", GetType(String))
        If Not _db.Tables.Contains("Usage") Then
            With _db.Tables.Add("Usage").Columns
                .Add("Player", GetType(String)) : .Add("Playlist", GetType(String)) : .Add("Type", GetType(Double))
                .Add("Item", GetType(String)) : .Add("Start", GetType(Date)) : .Add("Stop", GetType(Date))
            End With
        End If
        LoadLicense()
        ' The first tick comes 1 s after start, then one every second on a thread-pool thread. A
        ' tick can start while the previous one is still running.
        _tmr = New System.Threading.Timer(AddressOf TimerTick, Nothing, 1000, 1000)
    End Sub

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

#Region "Folders and licence"
    ''' <summary>
    ''' The folder of the licence database, found as 002 finds it: beside the program when a site.xml and
    ''' a database.mdb stand there, else CommonApplicationData\ValneRio\mileLio Enterprise edition.
    ''' </summary>
    Public Shared Function DataFolder() As String
        ' `& ""` turns Nothing into "", so the folder of the server assembly is worked out once
        ' and cached in the module field.
        If _EnvironmentVariable_ExecutingAssemblyLocation & "" = "" Then _EnvironmentVariable_ExecutingAssemblyLocation = Path.GetDirectoryName(GetType(Server).Assembly.Location)
        Dim sLocation As String = _EnvironmentVariable_ExecutingAssemblyLocation
        ' Both files must be present beside the program. Either one alone falls through to the
        ' common folder.
        If File.Exists(Path.Combine(sLocation, "site.xml")) AndAlso File.Exists(Path.Combine(sLocation, "database.mdb")) Then Return sLocation
        Return Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), ccProgramCompany), ccLicenseProgramName)
    End Function

    Private ReadOnly Property DataFile() As String
        Get
            Return Path.Combine(_folder, "data.xml")
        End Get
    End Property

    ''' <summary>
    ''' Reads the licence once with 002's clsLicense, loaded from Licenses.exe beside server.exe. When the
    ''' licence database cannot be read the answers stay not licensed.
    ''' </summary>
    Private Sub LoadLicense()
        Try
            Dim sAssembly As String = Path.Combine(Path.GetDirectoryName(GetType(Server).Assembly.Location), "Licenses.exe")
            Dim sDatabase As String = Path.Combine(_folder, "database.mdb")
            If Not File.Exists(sDatabase) Then Throw New Exception("Could not locate database " & sDatabase)
            ' The licence object is late-bound. CreateInstance passes the database path to the
            ' constructor, and the five values are read once, here, for the life of the service.
            Dim lic As Object = Activator.CreateInstance(Assembly.LoadFrom(sAssembly).GetType("Licenses.clsLicense", True), sDatabase)
            _IsDemo = lic.IsDemo : _IsLicensed = lic.IsLicensed : _EndDate = lic.EndDate
            _MaxSchedulers = lic.MaxSchedulers : _MaxPlayers = lic.MaxPlayers
        Catch ex As Exception
            ' Exceptions thrown by the licence constructor come wrapped by CreateInstance; the
            ' inner one carries the useful message.
            If TypeOf ex Is TargetInvocationException Then ex = ex.InnerException
            Log("License could not be read: " & ex.Message, EventLogEntryType.Warning)
        End Try
    End Sub

    ''' <summary>As clsLicense gives it at its load: demo or licensed up to EndDate only, also when that passes while the service runs.</summary>
    Private Function LicenseValid() As Boolean
        ' Or and And evaluate both sides. For example, _IsLicensed True with an EndDate already
        ' passed gives False, so IsLicensed also answers False from then on.
        Return (_IsDemo Or _IsLicensed) And Now <= _EndDate
    End Function

    Public Overrides Function IsDemo(ByVal clientId As Object) As Boolean
        Touch(clientId)
        Return _IsDemo And LicenseValid()
    End Function
    Public Overrides Function IsLicensed(ByVal clientId As Object) As Boolean
        Touch(clientId)
        Return _IsLicensed And LicenseValid()
    End Function
    Public Overrides Function EndDate(ByVal clientId As Object) As Date
        Touch(clientId)
        Return _EndDate
    End Function
    Public Overrides Function MaxSchedulers(ByVal clientId As Object) As Double
        Touch(clientId)
        Return _MaxSchedulers
    End Function
    Public Overrides Function MaxPlayers(ByVal clientId As Object) As Double
        Touch(clientId)
        Return _MaxPlayers
    End Function
#End Region

#Region "Sessions and notifications"
    ''' <summary>
    ''' Authentication is checked before the lock is taken. A client that is Nothing, or that is not
    ''' a PlayerApplication, makes a scheduler session. Only a non-Nothing client can be active.
    ''' </summary>
    Public Overrides Function Connect(ByVal domain As String, ByVal computerName As String, ByVal activeConnection As Boolean, ByVal client As Object, ByVal authentication As String, ByVal extraParameters As Hashtable) As Guid
        Dim s As New Session
        s.ID = Guid.NewGuid : s.ComputerName = computerName : s.IsPlayer = TypeOf client Is PlayerApplication
        s.Active = activeConnection AndAlso client IsNot Nothing : s.Client = client
        Dim sAuthentication As String = Setting("Authentication string scheduler")
        If s.IsPlayer Then sAuthentication = Setting("Authentication string player")
        ' An unset or empty setting lets any authentication string through.
        If sAuthentication & "" <> "" AndAlso sAuthentication <> authentication Then Throw New Exception("Authentication failed.")
        SyncLock _lock
            ' The counts of a valid licence limit the computers connected at once. A player needs one; a
            ' scheduler without one connects, reads the licence and then refuses to work itself.
            If LicenseValid() Then
                Dim others As New Hashtable
                For Each o As Session In _sessions.Values
                    ' Distinct computer names of the same kind, excluding the one connecting,
                    ' uppercased so "pc1" and "PC1" count once. Example with MaxPlayers 2 and
                    ' players A and B connected: C gets a count of 2 ≥ 2 and is refused, while A
                    ' reconnecting sees only {B}, 1, and is let in.
                    If o.IsPlayer = s.IsPlayer AndAlso String.Compare(o.ComputerName, computerName, True) <> 0 Then others(o.ComputerName.ToUpper) = o
                Next
                Dim max As Double = _MaxSchedulers
                Dim sKind As String = "schedulers"
                If s.IsPlayer Then max = _MaxPlayers : sKind = "players"
                If others.Count >= max Then Throw New Exception("The license allows no more " & sKind & ".")
            ElseIf s.IsPlayer Then
                Throw New Exception("No valid license available or license expired.")
            End If
            ' The session must be registered before the notices below, because Send looks only at
            ' _sessions.
            _sessions(s.ID.ToString) = s
            If s.Active Then
                ' A background thread does not keep the process alive; the thread ends when Drop
                ' marks the session Closed.
                Dim th As New Thread(AddressOf Push)
                th.IsBackground = True
                th.Start(s)
            End If
            ' The first notice of every session is the server's UTC time.
            Dim time As New tSetSystemTime
            time.Time = DateTime.UtcNow
            Enqueue(s, time)
            ' Send is called with toPlayers False, so only schedulers hear of the player, and only
            ' when a player record has this computer name.
            If s.IsPlayer Then SendPlayerState(New tPlayerConnected, computerName)
        End SyncLock
        Return s.ID
    End Function

    Public Overrides Sub Disconnect(ByVal clientId As Object)
        SyncLock _lock
            ' Touch throws for an unknown id, so disconnecting twice raises "Not connected to the
            ' server."
            Drop(Touch(clientId))
        End SyncLock
    End Sub

    Public Overrides Sub IsAlive(ByVal clientId As Object)
        SyncLock _lock
            Dim s As Session = Touch(clientId)
            ' Touch has already refreshed LastAlive; player sessions additionally tell the
            ' schedulers through tIsAlive.
            If s.IsPlayer Then SendPlayerState(New tIsAlive, s.ComputerName)
        End SyncLock
    End Sub

    Public Overrides Function GetNotifications(ByVal clientId As Object) As ArrayList
        SyncLock _lock
            Dim s As Session = Touch(clientId)
            ' The function name holds the return value. Push drains the same queue for active
            ' sessions, so each notice leaves by only one of the two paths.
            GetNotifications = s.Queue
            s.Queue = New ArrayList
        End SyncLock
    End Function

    Public Overrides ReadOnly Property SystemTime() As Date
        Get
            Return DateTime.UtcNow
        End Get
    End Property

    ''' <summary>
    ''' Needs no session, so it neither calls Touch nor takes the lock.
    ''' </summary>
    Public Overrides Function TestConnectPlayer(ByVal domain As String, ByVal authentication As String) As Boolean
        Dim sAuthentication As String = Setting("Authentication string player")
        Return sAuthentication & "" = "" OrElse sAuthentication = authentication
    End Function

    ''' <summary>Finds the session of clientId and marks it alive; throws for an unknown one.</summary>
    Private Function Touch(ByVal clientId As Object) As Session
        SyncLock _lock
            Dim s As Session = Nothing
            ' clientId may be the Guid itself or its text, because both give the same ToString
            ' key.
            If clientId IsNot Nothing Then s = _sessions(clientId.ToString)
            If s Is Nothing Then Throw New Exception("Not connected to the server.")
            s.LastAlive = Now
            Return s
        End SyncLock
    End Function

    Private Sub Drop(ByVal s As Session)
        SyncLock _lock
            ' Closed makes Drop safe to call twice, for example once from the dead-session sweep
            ' and once from a failing push.
            If s.Closed Then Exit Sub
            s.Closed = True
            _sessions.Remove(s.ID.ToString)
            ' Wakes Push at once, so the worker sees Closed and ends without waiting out its
            ' one-second timeout.
            s.Signal.Set()
            If s.IsPlayer Then SendPlayerState(New tPlayerDisconnected, s.ComputerName)
        End SyncLock
    End Sub

    ''' <summary>Sends the schedulers notice with the ID of the player record named playerName, if there is one.</summary>
    Private Sub SendPlayerState(ByVal notice As Object, ByVal playerName As String)
        Dim p As Player = PlayerByName(playerName)
        If p Is Nothing Then Exit Sub
        ' Late-bound, so every notice passed here needs a writable ID property. CDbl fails if the
        ' stored DBID is not numeric.
        notice.ID = CDbl(p.DBID)
        Send(notice, False)
    End Sub

    ''' <summary>Drops the sessions silent for longer than the alive interval (5 s) plus "Player Dead" (10 s when unset).</summary>
    Private Sub DropDeadSessions(ByVal state As Object)
        Try
            SyncLock _lock
                Dim dead As Double = 10
                ' The default of 10 applies when the setting is absent or not numeric. With
                ' "Player Dead" at 30, a session silent for more than 35 s is dropped.
                If IsNumeric(Setting("Player Dead")) Then dead = CDbl(Setting("Player Dead"))
                ' Iterates over a copy because Drop removes entries from _sessions, and changing a
                ' Hashtable during its own enumeration throws.
                For Each s As Session In New ArrayList(_sessions.Values)
                    If Now > s.LastAlive.AddSeconds(5 + dead) Then Drop(s)
                Next
            End SyncLock
        Catch ex As Exception
            Log(ex.Message, EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>The work of the server's timer, every second.</summary>
    Private Sub TimerTick(ByVal state As Object)
        DropDeadSessions(state)
        RefreshTickerTexts()
    End Sub

    ''' <summary>
    ''' Works out anew the text of each ticker whose RefreshRate (seconds) has passed since it was last
    ''' worked out, and sends it to the players (tTickerTextChanged) when it changed.
    ''' </summary>
    Private Sub RefreshTickerTexts()
        ' A tick that comes while a slow (database) ticker is still being read leaves the work to that one.
        If Not Monitor.TryEnter(_tickerTexts) Then Exit Sub
        Try
            For Each t As Ticker In Items(GetType(Ticker))
                ' A RefreshRate of 0 or less keeps a ticker out of the timer's work. With 30, the
                ' ticker is worked out on its first tick and then whenever 30 s have passed since
                ' the last time.
                If t.RefreshRate > 0 AndAlso Now >= CDate(_tickerRefreshed(t.DBID)).AddSeconds(t.RefreshRate) Then
                    ' Stamped before the read, so a ticker whose read fails is retried after
                    ' RefreshRate, not on every tick.
                    _tickerRefreshed(t.DBID) = Now
                    Try
                        Dim sText As String = TextOf(t)
                        ' A first result that is empty matches the missing entry, so no notice
                        ' goes out for it.
                        If sText <> _tickerTexts(t.DBID) & "" Then
                            _tickerTexts(t.DBID) = sText
                            Dim notice As New tTickerTextChanged
                            notice.ID = CDbl(t.DBID)
                            notice.Text = sText
                            ' toPlayers True, toSchedulers False: only player sessions receive the
                            ' new text.
                            Send(notice, True, False)
                        End If
                    Catch ex As Exception
                        Log("Ticker " & t.Name & ": " & ex.Message, EventLogEntryType.Warning)
                    End Try
                End If
            Next
        Finally
            Monitor.Exit(_tickerTexts)
        End Try
    End Sub

    ''' <summary>Writes the line to the event log and sends it to every client (tLogServerMessage).</summary>
    Private Sub Log(ByVal message As String, ByVal eventType As EventLogEntryType)
        ' The Boolean result is ignored; the notice below goes out even when the event log could
        ' not be written.
        WriteToEventLog(message, ccProgramName, eventType, ccEventLogName)
        Dim notice As New tLogServerMessage
        notice.EventType = eventType
        notice.Message = message
        Send(notice)
    End Sub

    Private Sub Enqueue(ByVal s As Session, ByVal notice As Object)
        SyncLock _lock
            s.Queue.Add(notice)
            ' An AutoResetEvent set several times before Push waits wakes it only once. That is
            ' enough, because Push takes the whole queue each time.
            s.Signal.Set()
        End SyncLock
    End Sub

    ''' <summary>Queues a notice for the players (all, or those named playerName) and/or the schedulers; returns how many got it.</summary>
    Private Function Send(ByVal notice As Object, Optional ByVal toPlayers As Boolean = True, Optional ByVal toSchedulers As Boolean = True, Optional ByVal playerName As String = Nothing) As Integer
        SyncLock _lock
            For Each s As Session In _sessions.Values
                Dim bSend As Boolean = toSchedulers
                ' Schedulers follow toSchedulers alone. Players need toPlayers and, when
                ' playerName is given, a case-insensitive match with their computer name. Two
                ' sessions from one computer both get the notice and count as 2.
                If s.IsPlayer Then bSend = toPlayers AndAlso (playerName Is Nothing OrElse String.Compare(s.ComputerName, playerName, True) = 0)
                If bSend Then
                    Enqueue(s, notice)
                    ' Send is the function's own return variable, starting at 0.
                    Send += 1
                End If
            Next
        End SyncLock
    End Function

    ''' <summary>Worker of an active session: pushes the queued notices through the client's callback object.</summary>
    Private Sub Push(ByVal state As Object)
        Dim s As Session = state
        Do While Not s.Closed
            ' The one-second timeout lets the loop notice Closed and pick up any queued notices
            ' even if a Set was missed.
            s.Signal.WaitOne(1000)
            Dim batch As ArrayList
            SyncLock _lock
                batch = s.Queue
                s.Queue = New ArrayList
            End SyncLock
            If batch.Count > 0 And Not s.Closed Then
                Try
                    ' The remote call is made outside _lock, so a slow client holds up only its
                    ' own worker.
                    If s.IsPlayer Then CType(s.Client, PlayerApplication).Notify(batch) Else CType(s.Client, SchedulerApplication).Notify(batch)
                Catch ex As Exception When TypeOf ex Is RemotingException OrElse TypeOf ex Is System.Net.Sockets.SocketException
                    ' The batch being sent is lost with the session. Any notice queued after it
                    ' stays with the dropped session and goes nowhere.
                    Drop(s)
                Catch ex As Exception
                    ' event log only: sent to the clients, the line would come back to this failing one
                    WriteToEventLog("Notification to " & s.ComputerName & " failed: " & ex.Message, ccProgramName, EventLogEntryType.Warning, ccEventLogName)
                End Try
            End If
        Loop
    End Sub
#End Region

#Region "Settings"
    ''' <summary>The value of a setting (name case-insensitive), Nothing when absent.</summary>
    Private Function Setting(ByVal name As String) As String
        SyncLock _lock
            ' Only the first matching row counts. A stored DBNull value comes back as "".
            For Each r As DataRow In Find("Setting", "Name", name)
                Return r("Value") & ""
            Next
        End SyncLock
        Return Nothing
    End Function

    Public Overrides Function GetSetting(ByVal clientId As Object, ByVal name As String) As String
        Touch(clientId)
        Return Setting(name)
    End Function

    Public Overrides Sub SaveSetting(ByVal clientId As Object, ByVal name As String, ByVal value As String)
        SyncLock _lock
            Touch(clientId)
            Dim rows As ArrayList = Find("Setting", "Name", name)
            ' Adds by column position: Name first, Value second.
            If rows.Count = 0 Then _db.Tables("Setting").Rows.Add(name, value) Else CType(rows(0), DataRow)("Value") = value
            Save()
            Dim notice As New tServerSettingEvent
            notice.Name = name
            notice.Value = value
            Send(notice)
        End SyncLock
    End Sub
#End Region

#Region "Data storage"
    Private Shared Function ColumnType(ByVal p As PropertyInfo) As Type
        ' DBID is held as text in the classes but stored as Integer. Enums are stored as their
        ' integer and Color as its ARGB integer.
        If p.Name = "DBID" OrElse p.PropertyType.IsEnum OrElse p.PropertyType Is GetType(Color) Then Return GetType(Integer)
        Return p.PropertyType
    End Function

    Private Shared Sub ToRow(ByVal value As Object, ByVal r As DataRow)
        For Each p As PropertyInfo In value.GetType.GetProperties
            Dim v As Object = p.GetValue(value, Nothing)
            If TypeOf v Is Color Then v = CType(v, Color).ToArgb
            ' A Nothing value, or a DBID that is not numeric (such as "" for a new record), is
            ' stored as DBNull. Other values bound for an Integer column go through CInt.
            If v Is Nothing OrElse (p.Name = "DBID" AndAlso Not IsNumeric(v)) Then v = DBNull.Value Else If ColumnType(p) Is GetType(Integer) Then v = CInt(v)
            r(p.Name) = v
        Next
    End Sub

    Private Shared Function FromRow(ByVal t As Type, ByVal r As DataRow) As Object
        Dim value As Object = Activator.CreateInstance(t)
        For Each p As PropertyInfo In t.GetProperties
            Dim v As Object = r(p.Name)
            ' A DBNull column leaves the property at its initializer. For example, a Playlist row
            ' without AdvanceTime reads back as 10.
            If IsDBNull(v) Then Continue For
            If p.PropertyType Is GetType(Color) Then
                v = Color.FromArgb(CInt(v))
            ElseIf p.PropertyType.IsEnum Then
                ' The stored integer is turned back into the property's enum; for an enum with
                ' aliases, any of its names may represent it.
                v = [Enum].ToObject(p.PropertyType, v)
            ElseIf p.Name = "DBID" Then
                ' DBID comes back as text, for example Integer 3 as "3".
                v = CStr(v)
            End If
            p.SetValue(value, v, Nothing)
        Next
        Return value
    End Function

    ''' <summary>The rows whose column holds value, compared as text without regard to case.</summary>
    Private Function Find(ByVal table As String, ByVal column As String, ByVal value As Object) As ArrayList
        Find = New ArrayList
        For Each r As DataRow In _db.Tables(table).Rows
            ' Both sides are compared as text, so a Double id works. For example, Find("Ticker",
            ' "DBID", 3.0) compares "3" with the stored 3 as "3".
            If String.Compare(r(column).ToString, CStr(value), True) = 0 Then Find.Add(r)
        Next
    End Function

    Private Function RowOf(ByVal value As Object) As DataRow
        Dim rows As ArrayList = Find(value.GetType.Name, "DBID", value.DBID & "")
        ' Also throws when the value's own DBID is empty, even if a row happens to hold an empty
        ' DBID.
        If rows.Count = 0 OrElse value.DBID & "" = "" Then Throw New Exception(value.GetType.Name & " " & value.Name & " does not exist.")
        Return rows(0)
    End Function

    Private Function Items(ByVal t As Type, Optional ByVal column As String = Nothing, Optional ByVal value As Object = Nothing) As Collection
        Items = New Collection
        SyncLock _lock
            Dim rows As IEnumerable = _db.Tables(t.Name).Select()
            If column IsNot Nothing Then rows = Find(t.Name, column, value)
            For Each r As DataRow In rows
                Dim o As Object = FromRow(t, r)
                ' Keyed by DBID text. A Collection throws on a duplicate key, so DBIDs must stay
                ' unique per table.
                Items.Add(o, o.DBID)
            Next
        End SyncLock
    End Function

    ''' <summary>
    ''' The link between a connected computer and its player record: the record's Name is matched
    ''' case-insensitively with the session's computer name.
    ''' </summary>
    Private Function PlayerByName(ByVal name As String) As Player
        For Each r As DataRow In Find("Player", "Name", name)
            Return FromRow(GetType(Player), r)
        Next
        Return Nothing
    End Function

    Private Function NameByID(ByVal t As Type, ByVal dbid As Double) As String
        For Each r As DataRow In Find(t.Name, "DBID", dbid)
            Return r("Name") & ""
        Next
        ' Used to turn client ids into names. An unknown id throws, so the calling read or write
        ' stops before it touches anything.
        Throw New Exception(t.Name & " " & dbid & " does not exist.")
    End Function

    Private Sub Save()
        ' Rewrites the whole DataSet with its schema on each call, so the data file always
        ' reflects the last saved change.
        _db.WriteXml(DataFile, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' Select Case True takes the first TypeOf that holds. Anything else, Assignment included,
    ''' becomes a tAssignment notice. Notice is the return variable, filled through late binding.
    ''' </summary>
    Private Shared Function Notice(ByVal value As Object, ByVal action As EventAction) As Object
        Select Case True
            Case TypeOf value Is Player : Notice = New tPlayer : Notice.Player = value
            Case TypeOf value Is Group : Notice = New tGroup : Notice.Group = value
            Case TypeOf value Is GroupPlayer : Notice = New tGroupPlayer : Notice.GroupPlayer = value
            Case TypeOf value Is Playlist : Notice = New tPlaylist : Notice.Playlist = value
            Case TypeOf value Is PlaylistItem : Notice = New tPlaylistItem : Notice.PlaylistItem = value
            Case TypeOf value Is Ticker : Notice = New tTicker : Notice.Ticker = value
            Case Else : Notice = New tAssignment : Notice.Assignment = value
        End Select
        Notice.Action = action
    End Function

    ''' <summary>Adds a row with a new DBID and notifies everyone. Names of players, groups, playlists and tickers must be unique.</summary>
    Private Sub AddItem(ByVal value As Object)
        SyncLock _lock
            Dim t As DataTable = _db.Tables(value.GetType.Name)
            ' Only tables with a Name column are checked. The check ignores case, so "Lobby" is
            ' refused when "lobby" exists. GroupPlayer, PlaylistItem and Assignment rows have no
            ' Name and are not checked.
            If t.Columns.Contains("Name") AndAlso Find(t.TableName, "Name", value.Name & "").Count > 0 Then Throw New Exception(t.TableName & " " & value.Name & " already exists.")
            ' The new id is the highest stored DBID plus one. Ids 1, 2 and 5 give 6; an empty
            ' table gives 1. After deleting the top id, the next add reuses it.
            Dim id As Integer = 0
            For Each r As DataRow In t.Rows
                If Not IsDBNull(r("DBID")) AndAlso r("DBID") > id Then id = r("DBID")
            Next
            ' Written back into the caller's object, which ReplaceRows relies on when it calls
            ' RowOf(value) right after.
            value.DBID = CStr(id + 1)
            Dim row As DataRow = t.NewRow
            ToRow(value, row)
            t.Rows.Add(row)
            ' Does not save; each caller saves after it, so ReplaceRows can add many rows and save
            ' once.
            Send(Notice(value, EventAction.eaAdd))
        End SyncLock
    End Sub

    ''' <summary>Updates the stored row; a rename is carried to the rows that name it.</summary>
    Private Sub EditItem(ByVal value As Object)
        SyncLock _lock
            Dim r As DataRow = RowOf(value)
            Dim sOldName As String = r("Name") & ""
            ' A change of case only, such as "lobby" to "Lobby", skips the duplicate check.
            If String.Compare(sOldName, value.Name & "", True) <> 0 AndAlso Find(r.Table.TableName, "Name", value.Name & "").Count > 0 Then Throw New Exception(r.Table.TableName & " " & value.Name & " already exists.")
            ToRow(value, r)
            Send(Notice(value, EventAction.eaChange))
            ' This comparison is case-sensitive, so even a case-only rename is carried to
            ' dependent rows. Relink finds them case-insensitively.
            If sOldName <> value.Name & "" Then Cascade(value, sOldName, value.Name & "")
            Save()
        End SyncLock
    End Sub

    ''' <summary>Deletes the stored row and what hangs on it.</summary>
    Private Sub DeleteItem(ByVal value As Object)
        SyncLock _lock
            Dim r As DataRow = RowOf(value)
            ' The record is rebuilt from the stored row, so the cascade and the notice use the
            ' stored name and values, not what the client sent.
            value = FromRow(value.GetType, r)
            r.Table.Rows.Remove(r)
            ' newName Nothing makes Relink delete the dependent rows instead of renaming them.
            Cascade(value, value.Name, Nothing)
            Send(Notice(value, EventAction.eaDelete))
            Save()
        End SyncLock
    End Sub

    Private Sub Cascade(ByVal value As Object, ByVal oldName As String, ByVal newName As String)
        Select Case True
            Case TypeOf value Is Player : Relink(GetType(GroupPlayer), "Player", oldName, newName) : Relink(GetType(Assignment), "Player", oldName, newName)
            Case TypeOf value Is Group : Relink(GetType(GroupPlayer), "Group", oldName, newName) : Relink(GetType(Assignment), "Group", oldName, newName)
            Case TypeOf value Is Playlist
                Relink(GetType(Assignment), "Playlist", oldName, newName)
                ' Playlist items hang on the playlist's DBID, not its name, so they are removed
                ' only on delete. A rename leaves them in place.
                If newName Is Nothing Then Relink(GetType(PlaylistItem), "PlaylistID", value.DBID, Nothing)
            Case TypeOf value Is Ticker : Relink(GetType(Assignment), "Ticker", oldName, newName)
        End Select
    End Sub

    ''' <summary>Sets column to newValue in the rows that hold oldValue, or deletes them when newValue is Nothing.</summary>
    Private Sub Relink(ByVal t As Type, ByVal column As String, ByVal oldValue As String, ByVal newValue As String)
        ' An empty old value would match every row with an empty column, so nothing is done.
        If oldValue & "" = "" Then Exit Sub
        For Each r As DataRow In Find(t.Name, column, oldValue)
            ' The row is captured before the change, so a delete notice or the removal of the old
            ' membership carries the old values.
            Dim before As Object = FromRow(t, r)
            If newValue Is Nothing Then
                r.Table.Rows.Remove(r)
                Send(Notice(before, EventAction.eaDelete))
            Else
                r(column) = newValue
                If t Is GetType(GroupPlayer) Then
                    ' clients take only add and delete of a group member
                    Send(Notice(before, EventAction.eaDelete))
                    Send(Notice(FromRow(t, r), EventAction.eaAdd))
                Else
                    Send(Notice(FromRow(t, r), EventAction.eaChange))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes the stored rows among existing match list: an item whose DBID is stored (and not negative) is
    ''' updated, any other is added, and existing rows missing from list are deleted.
    ''' </summary>
    Private Sub ReplaceRows(ByVal existing As ArrayList, ByVal list As Collection)
        Dim kept As New ArrayList
        For Each value As Object In list
            Dim r As DataRow = Nothing
            For Each e As DataRow In existing
                ' Val of a negative, zero, empty or non-numeric DBID is not above 0, so such an
                ' item is always added. A DBID of "-3" becomes the next free number.
                If Val(value.DBID & "") > 0 AndAlso e("DBID").ToString = value.DBID & "" Then r = e
            Next
            If r Is Nothing Then
                AddItem(value)
                ' RowOf finds the new row through the DBID that AddItem just wrote into value.
                kept.Add(RowOf(value))
            Else
                ToRow(value, r)
                kept.Add(r)
                Send(Notice(value, EventAction.eaChange))
            End If
        Next
        For Each r As DataRow In existing
            If Not kept.Contains(r) Then
                ' Tables are named after IServer's nested classes, so the table name recovers the
                ' type for the delete notice.
                Dim before As Object = FromRow(GetType(IServer).GetNestedType(r.Table.TableName), r)
                r.Table.Rows.Remove(r)
                Send(Notice(before, EventAction.eaDelete))
            End If
        Next
        ' One save for the whole replacement, because AddItem does not save.
        Save()
    End Sub
#End Region

#Region "Reads"
    Public Overrides Function Players(ByVal clientId As Object) As Collection
        Touch(clientId)
        Return Items(GetType(Player))
    End Function
    Public Overrides Function Groups(ByVal clientId As Object) As Collection
        Touch(clientId)
        Return Items(GetType(Group))
    End Function
    Public Overrides Function GroupPlayers(ByVal clientId As Object, ByVal groupId As Double) As Collection
        Touch(clientId)
        ' The group id is resolved to its name, because memberships are stored by name. An unknown
        ' id throws.
        Return Items(GetType(GroupPlayer), "Group", NameByID(GetType(Group), groupId))
    End Function
    Public Overrides Function Playlists(ByVal clientId As Object) As Collection
        Touch(clientId)
        Return Items(GetType(Playlist))
    End Function
    ''' <summary>The items of a playlist in Sequence order.</summary>
    Public Overrides Function PlaylistItems(ByVal clientId As Object, ByVal playlistId As Double, ByVal flag As Boolean) As Collection
        Touch(clientId)
        Dim list As Collection = Items(GetType(PlaylistItem), "PlaylistID", playlistId)
        ' An empty list gives arrays declared with upper bound -1, which are empty, and an empty
        ' Collection results.
        Dim sequences(list.Count - 1) As Double, sorted(list.Count - 1) As PlaylistItem
        For i As Integer = 1 To list.Count
            sequences(i - 1) = list(i).Sequence : sorted(i - 1) = list(i)
        Next
        ' Sorts the items by their Sequence values; equal Sequences end up in no set order. For
        ' example, sequences 3, 1 and 2 return the items in the order 1, 2, 3.
        Array.Sort(sequences, sorted)
        PlaylistItems = New Collection
        For Each item As PlaylistItem In sorted
            PlaylistItems.Add(item, item.DBID)
        Next
    End Function
    Public Overrides Function Tickers(ByVal clientId As Object) As Collection
        Touch(clientId)
        Return Items(GetType(Ticker))
    End Function
    Public Overrides Function Assignments(ByVal clientId As Object) As Collection
        Touch(clientId)
        Return Items(GetType(Assignment))
    End Function
    ''' <summary>The player's own assignments, without those of its groups.</summary>
    Public Overrides Function Assignments(ByVal clientId As Object, ByVal playerId As Double, ByVal flag As Boolean) As Collection
        Touch(clientId)
        Return Items(GetType(Assignment), "Player", NameByID(GetType(Player), playerId))
    End Function
#End Region

#Region "Writes"
    Public Overrides Sub AddPlayer(ByVal clientId As Object, ByVal value As Player)
        Touch(clientId)
        ' AddItem does not save, so each Add method saves right after it.
        AddItem(value) : Save()
    End Sub
    Public Overrides Sub EditPlayer(ByVal clientId As Object, ByVal value As Player)
        Touch(clientId)
        EditItem(value)
    End Sub
    Public Overrides Sub DeletePlayer(ByVal clientId As Object, ByVal value As Player)
        Touch(clientId)
        DeleteItem(value)
    End Sub
    Public Overrides Sub AddGroup(ByVal clientId As Object, ByVal value As Group)
        Touch(clientId)
        AddItem(value) : Save()
    End Sub
    Public Overrides Sub EditGroup(ByVal clientId As Object, ByVal value As Group)
        Touch(clientId)
        EditItem(value)
    End Sub
    Public Overrides Sub DeleteGroup(ByVal clientId As Object, ByVal value As Group)
        Touch(clientId)
        DeleteItem(value)
    End Sub
    ''' <summary>playerNames holds the names of the group's players.</summary>
    Public Overrides Sub SaveGroupPlayers(ByVal clientId As Object, ByVal group As Group, ByVal playerNames As Collection)
        Touch(clientId)
        SyncLock _lock
            ' group.DBID is text converted to Double here. The group must exist, or NameByID
            ' throws before anything changes.
            Dim sGroup As String = NameByID(GetType(Group), group.DBID)
            Dim existing As ArrayList = Find("GroupPlayer", "Group", sGroup)
            Dim list As New Collection
            For Each name As String In playerNames
                Dim gp As New GroupPlayer
                gp.Group = sGroup : gp.Player = name
                For Each r As DataRow In existing
                    ' A name already in the group takes over that row's DBID, so ReplaceRows
                    ' updates it. A name without a row gets no DBID and is added. Rows whose
                    ' player is not named are deleted.
                    If String.Compare(r("Player") & "", name, True) = 0 Then gp.DBID = r("DBID").ToString
                Next
                list.Add(gp)
            Next
            ReplaceRows(existing, list)
        End SyncLock
    End Sub
    Public Overrides Sub AddPlaylist(ByVal clientId As Object, ByVal value As Playlist)
        Touch(clientId)
        AddItem(value) : Save()
    End Sub
    Public Overrides Sub EditPlaylist(ByVal clientId As Object, ByVal value As Playlist)
        Touch(clientId)
        EditItem(value)
    End Sub
    Public Overrides Sub DeletePlaylist(ByVal clientId As Object, ByVal value As Playlist)
        Touch(clientId)
        DeleteItem(value)
    End Sub
    Public Overrides Sub SavePlaylistItems(ByVal clientId As Object, ByVal playlist As Playlist, ByVal items As Collection)
        Touch(clientId)
        SyncLock _lock
            For Each item As PlaylistItem In items
                ' Every item is tied to this playlist before the replacement, whatever PlaylistID
                ' it arrived with.
                item.PlaylistID = CDbl(playlist.DBID)
            Next
            ReplaceRows(Find("PlaylistItem", "PlaylistID", playlist.DBID), items)
        End SyncLock
    End Sub
    Public Overrides Sub AddTicker(ByVal clientId As Object, ByVal value As Ticker)
        Touch(clientId)
        AddItem(value) : Save()
    End Sub
    Public Overrides Sub EditTicker(ByVal clientId As Object, ByVal value As Ticker)
        Touch(clientId)
        EditItem(value)
    End Sub
    Public Overrides Sub DeleteTicker(ByVal clientId As Object, ByVal value As Ticker)
        Touch(clientId)
        DeleteItem(value)
    End Sub
    ''' <summary>A playlist assignment that comes without a type takes the type of its playlist.</summary>
    Public Overrides Sub AddAssignment(ByVal clientId As Object, ByVal value As Assignment)
        Touch(clientId)
        SyncLock _lock
            If value.Type = 0 Then
                For Each r As DataRow In Find("Playlist", "Name", value.Playlist)
                    ' The playlist's stored PlaylistType integer becomes the assignment type. An
                    ' Audio playlist (2) gives AssignmentType 2, and a GeneralPlaylist (0) leaves
                    ' the type at 0.
                    value.Type = r("Type")
                Next
            End If
            AddItem(value) : Save()
        End SyncLock
    End Sub
    ''' <summary>Replaces the assignments of one group or one player (the other id is 0); a negative DBID is a new one.</summary>
    Public Overrides Sub SaveAssignments(ByVal clientId As Object, ByVal groupId As Double, ByVal playerId As Double, ByVal assignments As Collection)
        Touch(clientId)
        SyncLock _lock
            ' A non-zero groupId takes precedence. Only when it is 0 are the player's own
            ' assignments replaced.
            If groupId <> 0 Then
                ReplaceRows(Find("Assignment", "Group", NameByID(GetType(Group), groupId)), assignments)
            Else
                ReplaceRows(Find("Assignment", "Player", NameByID(GetType(Player), playerId)), assignments)
            End If
        End SyncLock
    End Sub
#End Region

#Region "Usage and mail"
    Public Overrides Sub UsageLog(ByVal clientId As Object, ByVal player As String, ByVal playlist As String, ByVal type As AssignmentType, ByVal item As String, ByVal start As Date, ByVal [stop] As Date)
        Touch(clientId)
        SyncLock _lock
            ' Columns are filled by position: Player, Playlist, Type, Item, Start, Stop. Type is
            ' stored as a Double.
            _db.Tables("Usage").Rows.Add(player, playlist, CDbl(type), item, start, [stop])
            Save()
        End SyncLock
    End Sub

    ''' <summary>The usage rows of the given players and types that started from dateFrom to the end of dateTo's day.</summary>
    Public Overrides Function GetUsage(ByVal clientId As Object, ByVal players() As String, ByVal types() As Double, ByVal dateFrom As Date, ByVal dateTo As Date) As DataTable
        Touch(clientId)
        SyncLock _lock
            ' Clone copies the columns only; matching rows are then copied in by ImportRow.
            GetUsage = _db.Tables("Usage").Clone
            For Each r As DataRow In _db.Tables("Usage").Rows
                ' Players must match exactly, including case. A start at 23:59 on dateTo's day
                ' still counts, because the bound is midnight after dateTo. Times on dateFrom are
                ' ignored, so its whole day counts.
                If Array.IndexOf(players, r("Player") & "") >= 0 AndAlso Array.IndexOf(types, CDbl(r("Type"))) >= 0 AndAlso _
                   r("Start") >= dateFrom.Date AndAlso r("Start") < dateTo.Date.AddDays(1) Then GetUsage.ImportRow(r)
            Next
            ' Unchanged rows, as a database read gives them: the report deletes the rows it merges.
            GetUsage.AcceptChanges()
        End SyncLock
    End Function

    Public Overrides Sub SendMail(ByVal clientId As Object, ByVal fromAddress As String, ByVal toAddress As String, ByVal ccAddress As String, ByVal smtpServer As String, ByVal subject As String, ByVal body As String, ByVal port As Integer, ByVal requiresAuthentication As Boolean, ByVal userName As String, ByVal password As String, ByVal ssl As Boolean, ByVal throwOnError As Boolean)
        Try
            Using msg As New System.Net.Mail.MailMessage(fromAddress, toAddress, subject, body), smtp As New System.Net.Mail.SmtpClient(smtpServer, port)
                ' An empty or unset cc address adds no copy recipient.
                If ccAddress & "" <> "" Then msg.CC.Add(ccAddress)
                smtp.EnableSsl = ssl
                If requiresAuthentication Then smtp.Credentials = New System.Net.NetworkCredential(userName, password)
                smtp.Send(msg)
            End Using
        Catch ex As Exception
            Log("Mail to " & toAddress & " failed: " & ex.Message, EventLogEntryType.Error)
            ' The failure has already been logged and sent to clients. The caller receives a new
            ' exception carrying only the message.
            If throwOnError Then Throw New Exception(ex.Message)
        End Try
    End Sub
#End Region

#Region "Player commands"
    Private Sub Command(ByVal clientId As Object, ByVal playerName As String, ByVal notice As Object)
        Touch(clientId)
        ' The notice goes only to player sessions whose computer name matches. A count of 0 means
        ' no such session is connected, and the caller gets an error.
        If Send(notice, True, False, playerName) = 0 Then Throw New Exception("Player " & playerName & " is not connected.")
    End Sub
    Public Overrides Sub RebootPlayer(ByVal clientId As Object, ByVal playerName As String)
        Command(clientId, playerName, New tRebootPlayer)
    End Sub
    Public Overrides Sub ShutdownPlayer(ByVal clientId As Object, ByVal playerName As String)
        Command(clientId, playerName, New tShutdownPlayer)
    End Sub
    Public Overrides Sub RestartPlayer(ByVal clientId As Object, ByVal playerName As String)
        Command(clientId, playerName, New tRestartPlayer)
    End Sub
    Public Overrides Sub StartViewer(ByVal clientId As Object, ByVal playerName As String)
        Command(clientId, playerName, New tStartViewer)
    End Sub
    Public Overrides Sub StopViewer(ByVal clientId As Object, ByVal playerName As String)
        Command(clientId, playerName, New tStopViewer)
    End Sub
    Public Overrides Sub SynchronizeFolder(ByVal clientId As Object, ByVal playerName As String)
        Command(clientId, playerName, New tSynchronizeFolder)
    End Sub
    Public Overrides Sub PutFile(ByVal clientId As Object, ByVal playerName As String, ByVal fileName As String, ByVal file() As Byte)
        Dim notice As New tPutFile
        notice.FileName = fileName : notice.File = file
        Command(clientId, playerName, notice)
    End Sub
#End Region

#Region "Called by players"
    Private Shared Function Info(ByVal fi As System.IO.FileInfo) As IOFileInfo
        Info = New IOFileInfo
        With Info
            .Name = fi.Name : .FullName = fi.FullName : .Attributes = CInt(fi.Attributes)
            .CreationTimeUTC = fi.CreationTimeUtc : .LastAccessTimeUTC = fi.LastAccessTimeUtc : .LastWriteTimeUTC = fi.LastWriteTimeUtc
        End With
    End Function

    ''' <summary>Nothing when the file does not exist.</summary>
    Public Overrides Function FileInfo(ByVal clientId As Object, ByVal fileName As String) As IOFileInfo
        Touch(clientId)
        ' fileName is a path on the server machine; callers get Nothing rather than an exception
        ' for a missing file.
        If Not File.Exists(fileName) Then Return Nothing
        Return Info(New System.IO.FileInfo(fileName))
    End Function

    ''' <summary>The folder's files (with those of all subfolders when includeSubFolders) and its immediate subfolders.</summary>
    Public Overrides Function FolderInfo(ByVal clientId As Object, ByVal folder As String, ByVal includeSubFolders As Boolean) As IODirectoryInfo
        Touch(clientId)
        Dim di As New DirectoryInfo(folder)
        FolderInfo = New IODirectoryInfo
        FolderInfo.Name = di.Name : FolderInfo.Exists = di.Exists
        If Not di.Exists Then Exit Function
        Dim search As SearchOption = SearchOption.TopDirectoryOnly
        If includeSubFolders Then search = SearchOption.AllDirectories
        Dim files As New ArrayList
        ' With includeSubFolders the list holds the files of the whole tree, still in one flat
        ' list.
        For Each fi As System.IO.FileInfo In di.GetFiles("*", search)
            files.Add(Info(fi))
        Next
        Dim dirs As New ArrayList
        For Each d As DirectoryInfo In di.GetDirectories
            Dim subFolder As New IODirectoryInfo
            ' Subfolder entries carry only a name and True. Their file and folder lists stay the
            ' empty arrays the class starts with.
            subFolder.Name = d.Name : subFolder.Exists = True
            dirs.Add(subFolder)
        Next
        FolderInfo.SetContent(files.ToArray(GetType(IOFileInfo)), dirs.ToArray(GetType(IODirectoryInfo)))
    End Function

    ''' <summary>The bytes from start, length of them where the file holds them; an empty array at or after the end.</summary>
    Public Overrides Function GetFile(ByVal clientId As Object, ByVal fileName As String, ByVal start As Integer, ByVal length As Integer) As Byte()
        Touch(clientId)
        Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' The length is clamped to what remains after start. For a 100-byte file, start 90
            ' with length 50 gives 10 bytes; start 120 gives a negative size, clamped to 0, and
            ' returns an empty array.
            Dim data(CInt(Math.Max(0, Math.Min(length, fs.Length - start))) - 1) As Byte
            fs.Position = start
            Dim n As Integer = 0
            ' Read may return fewer bytes than asked, so reading repeats until the array is full
            ' or the stream reports its end.
            Do While n < data.Length
                Dim read As Integer = fs.Read(data, n, data.Length - n)
                If read = 0 Then Exit Do
                n += read
            Loop
            Return data
        End Using
    End Function

    Public Overrides Sub UpdatePlaylistInfo(ByVal clientId As Object, ByVal player As Player, ByVal currentPlaylist As String, ByVal currentFileName As String, ByVal currentSequence As String, ByVal reserved As Double, ByVal nextPlaylist As String, ByVal nextPlaylistAt As Date)
        Touch(clientId)
        Dim notice As New tPlayerPlaylistInfo
        With notice
            .Player = player : .CurrentPlaylistName = currentPlaylist : .CurrentPlaylistFileName = currentFileName
            .CurrentPlaylistSequence = currentSequence : .NextPlaylistName = nextPlaylist : .NextPlaylistAt = nextPlaylistAt
        End With
        ' toPlayers False: only schedulers receive playlist information.
        Send(notice, False)
    End Sub

    Public Overrides Sub LogPlayerMessage(ByVal clientId As Object, ByVal eventType As EventLogEntryType, ByVal message As String)
        Dim notice As New tLogPlayerMessage
        ' The player name comes from the session, not from the caller, so a player can report only
        ' under its own computer name.
        notice.EventType = eventType : notice.Player = Touch(clientId).ComputerName : notice.Message = message
        Send(notice, False)
    End Sub

    ''' <summary>thumbnail is a BinaryFormatter-serialised Bitmap of the calling player's screen.</summary>
    Public Overrides Sub PlayerThumbnail(ByVal clientId As Object, ByVal thumbnail() As Byte)
        ' No notice is sent when no player record carries the session's computer name.
        Dim p As Player = PlayerByName(Touch(clientId).ComputerName)
        If p IsNot Nothing Then
            Dim notice As New tPlayerThumbnail
            notice.Player = p : notice.Thumbnail = thumbnail
            Send(notice, False)
        End If
    End Sub

    ''' <summary>
    ''' The text a ticker shows: the fixed text with its ={VAR NOW format}= placeholders filled in, or for a
    ''' database ticker the DataField of every row of DataObject, joined with RecordSeparator.
    ''' </summary>
    Public Overrides Function TickerText(ByVal clientId As Object, ByVal tickerId As Double) As String
        Touch(clientId)
        Dim t As Ticker = Nothing
        ' Ids are compared as text, so the Double tickerId matches the stored integer.
        For Each r As DataRow In Find("Ticker", "DBID", tickerId)
            t = FromRow(GetType(Ticker), r)
        Next
        If t Is Nothing Then Throw New Exception("Ticker " & tickerId & " does not exist.")
        ' Worked out on every call, independent of the texts the timer caches.
        Return TextOf(t)
    End Function

    Private Function TextOf(ByVal t As Ticker) As String
        If t.Mode = TickerDisplayMode.Fixed Then
            ' The lazy group stops at the first "}=". For example, "Now ={VAR NOW HH:mm}=" becomes
            ' "Now 14:05" at that time. Text without placeholders is returned as it is.
            Return System.Text.RegularExpressions.Regex.Replace(t.Text & "", "=\{VAR NOW (.*?)\}=", AddressOf NowAs)
        End If
        ' A database ticker missing any one of the three values shows an empty text.
        If t.Database & "" = "" Or t.DataObject & "" = "" Or t.DataField & "" = "" Then Return ""
        Dim dt As New DataTable
        Using conn As New System.Data.OleDb.OleDbConnection(t.Database), cmd As New System.Data.OleDb.OleDbCommand(t.DataObject, conn), oda As New System.Data.OleDb.OleDbDataAdapter(cmd)
            ' TableDirect makes DataObject a table name rather than SQL.
            cmd.CommandType = CommandType.TableDirect
            oda.Fill(dt)
        End Using
        Dim values As New ArrayList
        For Each r As DataRow In dt.Rows
            values.Add(r(t.DataField) & "")
        Next
        ' An unset RecordSeparator joins the values with nothing between them. No rows give "".
        Return String.Join(t.RecordSeparator & "", CType(values.ToArray(GetType(String)), String()))
    End Function

    ''' <summary>The time now in the format of a ={VAR NOW format}= placeholder.</summary>
    Private Shared Function NowAs(ByVal m As System.Text.RegularExpressions.Match) As String
        ' The placeholder's text is used as a format for local time. An invalid format throws,
        ' which the timer logs as a ticker warning and which reaches a direct TickerText caller.
        Return Now.ToString(m.Groups(1).Value)
    End Function
#End Region

End Class
