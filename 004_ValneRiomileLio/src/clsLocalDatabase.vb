' Keeps a local XML copy of the player's scheduling data and works out which playlist, audio,
' television, ticker or MMS assignment applies now and which comes next. The collection properties
' take server objects keyed by DBID; SaveLocalDb copies the player, groups, group players,
' playlists, items and assignments into DataSet tables and writes them with schema, and
' LoadLocalDb reads that file back, rebuilding it when it is missing or unreadable. For
' scheduling, GetPlaylists picks the assignments for this player, GeneratePlaylistRecords expands
' them into dated intervals, GenerateScheduleRecords feeds them by priority into a
' minute-by-minute TimeLine, and GetPlaylist selects a merged interval and fills a Schedule.
' RefreshPlaylists caches current and next results per assignment type and reports changes to the
' server. Each collection is also the object its readers and writers lock with SyncLock.
Option Strict Off
Option Explicit On
Imports System.Xml

Public Class clsLocalDatabase


    ''' <summary>
    ''' In-memory mirror of the XML file; its tables are the ones built by CreateLocalDb or
    ''' recreated from the schema stored in the file.
    ''' </summary>
    Dim _localdb As DataSet
    ''' <summary>
    ''' Full path of the XML file; empty until the first load or save fills in the default.
    ''' </summary>
    Dim _localfile As String
    ''' <summary>
    ''' Collections are replaced as a whole by the property setters and are keyed by DBID; they are
    ''' the live data the scheduling code reads.
    ''' </summary>
    Dim _groups As Collection
    Dim _groupplayers As Collection
    Dim _playlists As Collection
    Dim _playlistitems As Collection
    Dim _tickers As Collection
    Dim _textmessages As Collection
    Dim _textmessageassignments As Collection
    Dim _assignments As Collection
    ''' <summary>
    ''' Cache of the current Schedule per assignment type, indexed by the AssignmentType value, so
    ''' the six slots take values 0 to 5.
    ''' </summary>
    Dim _CurrPlaylist(5) As Schedule
    ''' <summary>
    ''' Cache of the next Schedule per assignment type, filled alongside _CurrPlaylist by
    ''' RefreshPlaylists.
    ''' </summary>
    Dim _NextPlaylist(5) As Schedule
    ''' <summary>
    ''' Passed to the server together with the playlist names in UpdateServerPlaylistInfo.
    ''' </summary>
    Dim _CurrentFileName As String
    Dim _CurrentSequence As Double
    ''' <summary>
    ''' Last current/next text reported to the server. The text built in RefreshPlaylists always
    ''' contains a line feed, so it never equals this empty start value and the first refresh always
    ''' reports.
    ''' </summary>
    Dim _PlaylistInfoSent As String = ""

    ''' <summary>
    ''' Loading in the constructor means the XML file exists, created if needed, as soon as the
    ''' object does.
    ''' </summary>
    Sub New()
        Call LoadLocalDb()
    End Sub

    ''' <summary>
    ''' Reads the XML file into _localdb, creating the file with empty tables first when it does not
    ''' exist, and starting over from a fresh file when reading fails.
    ''' </summary>
    Public Sub LoadLocalDb()


        Try

            ' GetDirectoryName of the per-user application data folder gives its parent folder, so
            ' the file sits one level above that folder and is named after the program name
            ' constant.
            If _localfile = "" Then
                _localfile = IO.Path.GetDirectoryName(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData) & "\" & modProductInfo.ccProgramName & ".xml"
            End If

            If _localdb Is Nothing Then
                _localdb = New DataSet
            End If

            ' A new file gets its tables and schema from CreateLocalDb, so the ReadXml below
            ' always has a schema to read.
            If IO.File.Exists(_localfile) = False Then
                Call CreateLocalDb()
            End If

            ' An unreadable file is discarded: it is deleted, the DataSet is replaced so no
            ' half-read tables remain, and an empty file is written and read again. A failure on
            ' this second read goes to the outer handler.
            Try
                _localdb.ReadXml(_localfile)
            Catch
                If IO.File.Exists(_localfile) Then
                    IO.File.Delete(_localfile)
                End If
                _localdb = New DataSet

                Call CreateLocalDb()
                _localdb.ReadXml(_localfile)

            End Try

        Catch ex As Exception
            ' Rethrown as a plain Exception that carries only the message, so callers see neither
            ' the original exception type nor its stack trace.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the XML file from the in-memory collections: each table is emptied and then
    ''' refilled from its collection, and the whole DataSet is written with its schema. Tickers and
    ''' text messages are not part of the file.
    ''' </summary>
    Public Sub SaveLocalDb()

        Dim dr As DataRow
        Dim i As Integer
        Dim dtbls As DataTable
        Dim dtbl As DataTable


        ' Same default path as in LoadLocalDb, so saving works even when no load has set the path.
        If _localfile = "" Then
            _localfile = IO.Path.GetDirectoryName(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData) & "\" & modProductInfo.ccProgramName & ".xml"
        End If

        If _localdb Is Nothing Then
            _localdb = New DataSet
        End If

        If IO.File.Exists(_localfile) = False Then
            Call CreateLocalDb()
        End If

        ' Reading the file makes sure the named tables exist in _localdb before they are looked
        ' up; any rows this adds are deleted below before the refill.
        _localdb.ReadXml(_localfile)

        'Clear Database

        dtbl = _localdb.Tables("Player")
        ' Rows are deleted from the last index down so that the indexes still to be visited are
        ' not shifted by the deletions.
        For i = dtbl.Rows.Count - 1 To 0 Step -1
            dtbl.Rows(i).Delete()
        Next
        ' AcceptChanges commits the deletions, which removes the rows from the table so that only
        ' the rows added next remain.
        If dtbl.GetChanges IsNot Nothing Then
            dtbl.AcceptChanges()
        End If

        '
        ' Clone player
        '
        If myPlayer.Player IsNot Nothing Then
            dr = dtbl.NewRow()
            ' CopyPlayerInfo fills the new row's ID and Name columns; the row only joins the table
            ' at Rows.Add.
            Call CopyPlayerInfo(myPlayer.Player, dr)
            dtbl.Rows.Add(dr)
            dtbl.AcceptChanges()
        End If

        dtbl = Nothing


        '
        ' Clone groups
        '

        dtbls = _localdb.Tables("Groups")

        For i = dtbls.Rows.Count - 1 To 0 Step -1
            dtbls.Rows(i).Delete()
        Next

        If dtbls.GetChanges IsNot Nothing Then
            dtbls.AcceptChanges()
        End If


        ' Locking the collection keeps the setters and the scheduling code from changing it while
        ' its items are copied into rows.
        SyncLock (_groups)
            If _groups Is Nothing = False Then
                Dim g As Server.Group
                For Each g In _groups
                    dr = dtbls.NewRow
                    Call CopyGroupInfo(g, dr)
                    dtbls.Rows.Add(dr)
                Next
                ' Committing once after the loop marks all new rows as unchanged in a single step.
                dtbls.AcceptChanges()
            End If
        End SyncLock

        dtbls = Nothing

        '
        ' Clone device group players
        '


        dtbls = _localdb.Tables("GroupPlayers")

        For i = dtbls.Rows.Count - 1 To 0 Step -1
            dtbls.Rows(i).Delete()
        Next

        If dtbls.GetChanges IsNot Nothing Then
            dtbls.AcceptChanges()
        End If


        ' Group membership rows store group and player names, matching how GetPlaylists pairs
        ' groups with this player by name.
        SyncLock (_groupplayers)
            If _groupplayers Is Nothing = False Then
                Dim g As Server.GroupPlayer
                For Each g In _groupplayers
                    dr = dtbls.NewRow
                    Call CopyGroupPlayerInfo(g, dr)
                    dtbls.Rows.Add(dr)
                Next
                dtbls.AcceptChanges()
            End If
        End SyncLock
        dtbls = Nothing

        'Clone playlists
        '
        dtbls = _localdb.Tables("Playlists")

        For i = dtbls.Rows.Count - 1 To 0 Step -1
            dtbls.Rows(i).Delete()
        Next

        If dtbls.GetChanges IsNot Nothing Then
            dtbls.AcceptChanges()
        End If


        ' Playlist rows keep ID, name, type, selection and folder-files settings only; other
        ' playlist settings are not written to the file.
        SyncLock (_playlists)
            If _playlists Is Nothing = False Then
                Dim p As Server.Playlist
                For Each p In _playlists
                    dr = dtbls.NewRow
                    Call CopyPlaylistInfo(p, dr)
                    dtbls.Rows.Add(dr)
                Next
                dtbls.AcceptChanges()
            End If
        End SyncLock
        dtbls = Nothing

        'Clone playlist items
        '
        dtbls = _localdb.Tables("PlaylistItems")

        For i = dtbls.Rows.Count - 1 To 0 Step -1
            dtbls.Rows(i).Delete()
        Next

        If dtbls.GetChanges IsNot Nothing Then
            dtbls.AcceptChanges()
        End If


        ' Playlist item rows link to their playlist through the PlaylistID column.
        SyncLock (_playlistitems)
            If _playlistitems Is Nothing = False Then
                Dim p As Server.PlaylistItem
                For Each p In _playlistitems
                    dr = dtbls.NewRow
                    Call CopyPlaylistItemInfo(p, dr)
                    dtbls.Rows.Add(dr)
                Next
                dtbls.AcceptChanges()
            End If
        End SyncLock
        dtbls = Nothing

        'Clone assignments
        dtbls = _localdb.Tables("Assignments")

        For i = dtbls.Rows.Count - 1 To 0 Step -1
            dtbls.Rows(i).Delete()
        Next

        If dtbls.GetChanges IsNot Nothing Then
            dtbls.AcceptChanges()
        End If


        ' Assignment rows carry the date range, time-of-day range and the seven weekday flags used
        ' by GeneratePlaylistRecords.
        SyncLock (_assignments)
            If _assignments Is Nothing = False Then
                Dim a As Server.Assignment
                For Each a In _assignments
                    dr = dtbls.NewRow
                    Call CopyAssignmentInfo(a, dr)
                    dtbls.Rows.Add(dr)
                Next
                dtbls.AcceptChanges()
            End If
        End SyncLock
        dtbls = Nothing

        ' WriteSchema stores the column types with the data, so a later ReadXml restores Double,
        ' Date and Boolean columns instead of reading every value as text.
        _localdb.WriteXml(_localfile, XmlWriteMode.WriteSchema)


    End Sub

    ''' <summary>
    ''' Builds the six empty tables in _localdb and writes them out. _localdb must already exist and
    ''' must not hold tables with these names, since adding a table whose name is taken throws.
    ''' </summary>
    Private Sub CreateLocalDb()
        Dim dt As DataTable

        'player
        Dim dtbl_player As New System.Data.DataTable("Player")
        With dtbl_player
            .Columns.Add("ID", GetType(Double))
            .Columns.Add("Name", GetType(String))
        End With
        _localdb.Tables.Add(dtbl_player)

        'device groups
        Dim dtbl_groups As New System.Data.DataTable("Groups")
        With dtbl_groups
            .Columns.Add("ID", GetType(Double))
            .Columns.Add("Name", GetType(String))
        End With
        _localdb.Tables.Add(dtbl_groups)

        'device group players
        dt = New DataTable("GroupPlayers")
        With dt
            .Columns.Add("ID", GetType(Double))
            .Columns.Add("Group", GetType(String))
            .Columns.Add("Player", GetType(String))
        End With
        _localdb.Tables.Add(dt)

        'playlists
        Dim dtbl_playlists As New System.Data.DataTable("Playlists")
        With dtbl_playlists
            .Columns.Add("ID", GetType(Double))
            .Columns.Add("Name", GetType(String))
            ' Type, Selection and FolderFiles hold the numeric values of the playlist settings
            ' copied by CopyPlaylistInfo.
            .Columns.Add("Type", GetType(Double))
            .Columns.Add("Selection", GetType(Double))
            .Columns.Add("FolderFiles", GetType(Double))
        End With
        _localdb.Tables.Add(dtbl_playlists)

        'playlist items
        Dim dtbl_playlistitems As New System.Data.DataTable("PlaylistItems")
        With dtbl_playlistitems
            .Columns.Add("ID", GetType(Double))
            .Columns.Add("PlaylistID", GetType(Double))
            .Columns.Add("Sequence", GetType(Double))
            .Columns.Add("Folder", GetType(String))
            .Columns.Add("Filename", GetType(String))
        End With
        _localdb.Tables.Add(dtbl_playlistitems)

        'assignments
        Dim dtbl_assignments As New System.Data.DataTable("Assignments")
        With dtbl_assignments
            .Columns.Add("ID", GetType(Double))
            .Columns.Add("Group", GetType(String))
            .Columns.Add("Player", GetType(String))
            .Columns.Add("Playlist", GetType(String))
            .Columns.Add("Priority", GetType(Double))
            .Columns.Add("DateFrom", GetType(Date))
            .Columns.Add("DateTo", GetType(Date))
            .Columns.Add("TimeFrom", GetType(Date))
            .Columns.Add("TimeTo", GetType(Date))
            .Columns.Add("Mondays", GetType(Boolean))
            .Columns.Add("Tuesdays", GetType(Boolean))
            .Columns.Add("Wednesdays", GetType(Boolean))
            .Columns.Add("Thursdays", GetType(Boolean))
            .Columns.Add("Fridays", GetType(Boolean))
            .Columns.Add("Saturdays", GetType(Boolean))
            .Columns.Add("Sundays", GetType(Boolean))
        End With
        _localdb.Tables.Add(dtbl_assignments)

        'finalize db
        _localdb.WriteXml(_localfile, XmlWriteMode.WriteSchema)

    End Sub

    ''' <summary>
    ''' Result of a schedule lookup. GetPlaylist sets the priority and time range for every type,
    ''' then only the fields for the given Type: playlist settings for playlist and audio, TV or MMS
    ''' placement from the assignment, or ticker styling from the ticker.
    ''' </summary>
    Public Class Schedule
        Public AssignmentID As Double
        Public PlaylistID As Double
        Public TickerID As Double
        Public Name As String
        Public Type As Server.AssignmentType 'used for assignment type
        Public Priority As Server.PlaylistPriority
        Public TimeFrom As Date
        Public TimeTo As Date
        Public CopyLocal As Boolean
        Public Randomize As Boolean
        Public AdvanceTime As Double
        Public Animation As Server.PlaylistImageAnimation
        Public AnimationSpeed As Server.PlaylistImageAnimationSpeed
        Public Selection As Server.PlaylistSelection
        Public FolderFiles As Server.PlaylistFolderFiles
        Public TVMode As Server.TVMode
        Public TVLeft As Double
        Public TVTop As Double
        Public TVWidth As Double
        Public TVHeight As Double
        Public TVChannel As Double
        Public MMSMode As Server.MMSMode
        Public MMSLeft As Double
        Public MMSTop As Double
        Public MMSWidth As Double
        Public MMSHeight As Double
        Public MMSChannel As String
        Public TickerText As String
        Public TickerBackColor As System.Drawing.Color
        Public TickerFontColor As System.Drawing.Color
        Public TickerFont As String
        Public TickerLocation As Server.TickerLocation
        Public TickerSize As Double
        Public TickerSpeed As Double
        Public TickerDirection As Server.TickerDirection

        Sub New()
        End Sub

        ''' <summary>
        ''' Joins name, priority and both times with spaces, giving a one-line text form of the
        ''' entry.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name & " " & Priority.ToString & " " & TimeFrom.ToString & " " & TimeTo.ToString
        End Function
    End Class

    ''' <summary>
    ''' Minute-by-minute map of one assignment type. sl maps a Date slot to "ID" &amp; line feed
    ''' &amp; "Priority"; the value "0" &amp; line feed &amp; "0" marks the minute just after an
    ''' item ends. MinEntry and MaxEntry start at today's midnight and only widen.
    ''' </summary>
    Public Class TimeLine
        Public sl As New SortedList
        Public MinEntry As Date = Today
        Public MaxEntry As Date = Today
        Sub New()
        End Sub

        ''' <summary>
        ''' The first item to claim a minute keeps it, so the order of calls decides precedence.
        ''' Example with now at 10:30: A from 10:00 to 10:20 fills 10:00 to 10:20 and puts an end
        ''' marker at 10:21; B from 10:10 to 10:40 then skips 10:10 to 10:20, replaces the 10:21
        ''' marker, fills up to 10:40 and marks 10:41.
        ''' </summary>
        Public Sub AddItem(ByVal ID As String, ByVal Priority As Double, ByVal TimeFrom As Date, ByVal TimeTo As Date)
            ' Only the window from 75 minutes before now to 15 minutes after now is kept. For
            ' example, at 12:00 an item running 08:00 to 18:00 is stored as 10:45 to 12:15.
            ' Now is taken at the whole minute, so clamped items fall on the same minute slots as
            ' each other and as items starting on the minute.
            Dim NowMinute As Date = Now
            NowMinute = NowMinute.AddTicks(-(NowMinute.Ticks Mod TimeSpan.TicksPerMinute))
            If TimeFrom < NowMinute.AddMinutes(-75) Then
                TimeFrom = NowMinute.AddMinutes(-75)
            End If
            If TimeTo > NowMinute.AddMinutes(15) Then
                TimeTo = NowMinute.AddMinutes(15)
            End If
            ' Slots are matched by exact Date key, so two items share a slot only when their
            ' starts differ by whole minutes.
            Dim t As Date = TimeFrom
            Do While t <= TimeTo
                ' An end marker is removed so the current item can take the minute; slots that
                ' hold a real item are left untouched.
                If sl.Contains(t) Then
                    If sl.Item(t) = 0 & Chr(10) & 0 Then
                        sl.Remove(t)
                    End If
                End If
                If sl.Contains(t) = False Then
                    ' Both ends are inclusive, so an item ending at 10:20 also takes the 10:20
                    ' slot; ToDataTable adds that minute back when it builds the end time.
                    sl.Add(t, ID & Chr(10) & Priority)
                ElseIf sl.Item(t) = "0 & Chr(10) & 0" Then
                    sl.Remove(t)
                    sl.Add(t, ID & Chr(10) & Priority)
                End If

                t = t.AddMinutes(1)

            Loop

            ' After the loop t is the first minute past TimeTo. The marker goes in only if that
            ' minute is free, so an item already there keeps it and its own marker closes the run
            ' later.
            If sl.Contains(t) = False Then
                sl.Add(t, 0 & Chr(10) & 0)
            End If

            ' MinEntry moves earlier than midnight only when an item is clamped into the previous
            ' day, for example when now is 00:30 and the window starts at 23:15.
            If TimeFrom < MinEntry Then
                MinEntry = TimeFrom
            End If

            If TimeTo > MaxEntry Then
                MaxEntry = TimeTo
            End If
        End Sub

        ''' <summary>
        ''' Turns the minute slots into intervals. SortedList enumerates the Date keys in order, and
        ''' each run of consecutive slots with the same ID becomes one row, from the first slot to
        ''' the last slot plus one minute; runs whose ID is "0" produce no row. Runs are split on ID
        ''' only, so each row takes the priority of its run's first slot.
        ''' </summary>
        Public Function ToDataTable(ByVal type As Server.AssignmentType) As DataTable
            Dim dt As New DataTable
            Dim NewRecord As DataRow
            Dim oldID As String
            Dim oldPriority As String
            Dim newPriority As String
            Dim oldTimeFrom As Date
            Dim oldTimeTo As Date
            Dim DictionaryEnum As System.Collections.IDictionaryEnumerator

            With dt
                ' The ID column name depends on the type and must match what GetPlaylist reads:
                ' Playlist for playlist and audio, Ticker for tickers, AssignmentID for television
                ' and MMS.
                Select Case type
                    Case Server.AssignmentType.Playlist
                        .Columns.Add("Playlist", GetType(String))
                    Case Server.AssignmentType.Audio
                        .Columns.Add("Playlist", GetType(String))
                    Case Server.AssignmentType.Television
                        .Columns.Add("AssignmentID", GetType(Double))
                    Case Server.AssignmentType.Ticker
                        .Columns.Add("Ticker", GetType(String))
                    Case Server.AssignmentType.MMS
                        .Columns.Add("AssignmentID", GetType(String))
                End Select

                .Columns.Add("Priority", GetType(Double))
                .Columns.Add("TimeFrom", GetType(Date))
                .Columns.Add("TimeTo", GetType(Date))

            End With

            ' With no slots the table has its columns but no rows, which GetPlaylist treats as
            ' having nothing scheduled.
            If sl.Count > 0 Then
                DictionaryEnum = sl.GetEnumerator

                ' The first slot opens the first run; its start and end both begin at that key.
                DictionaryEnum.MoveNext()
                oldTimeFrom = DictionaryEnum.Key
                oldTimeTo = oldTimeFrom
                oldPriority = DictionaryEnum.Value
                oldID = oldPriority.Split(Chr(10))(0)
                While DictionaryEnum.MoveNext
                    newPriority = DictionaryEnum.Value
                    newPriority = newPriority.Split(Chr(10))(0)
                    ' A change of ID ends the current run. With the TimeLine example, the switch
                    ' at 10:21 writes A from 10:00 to 10:21, and the marker at 10:41 writes B from
                    ' 10:21 to 10:41.
                    If oldID <> newPriority Then
                        If oldID <> "0" Then
                            NewRecord = dt.NewRow()
                            Select Case type
                                Case Server.AssignmentType.Playlist
                                    NewRecord("Playlist") = oldPriority.Split(Chr(10))(0)
                                Case Server.AssignmentType.Audio
                                    NewRecord("Playlist") = oldPriority.Split(Chr(10))(0)
                                Case Server.AssignmentType.Television
                                    NewRecord("AssignmentID") = oldPriority.Split(Chr(10))(0)
                                Case Server.AssignmentType.Ticker
                                    NewRecord("Ticker") = oldPriority.Split(Chr(10))(0)
                                Case Server.AssignmentType.MMS
                                    NewRecord("AssignmentID") = oldPriority.Split(Chr(10))(0)
                            End Select

                            NewRecord("Priority") = oldPriority.Split(Chr(10))(1)
                            NewRecord("TimeFrom") = oldTimeFrom
                            ' DataRow looks up column names without regard to case when no exact
                            ' match exists, so "timeto" reaches the TimeTo column.
                            NewRecord("timeto") = oldTimeTo.AddMinutes(1)

                            dt.Rows.Add(NewRecord)

                            If AdvancedLogging() And type = Server.AssignmentType.Playlist Then
                                myLogging.LogDebug("jorn add 1 " + oldTimeTo.ToString)
                            End If

                        End If
                        ' The slot that broke the run opens the next one, marker runs included, so
                        ' a later real item starts from its own first slot.
                        oldTimeFrom = DictionaryEnum.Key
                        oldTimeTo = oldTimeFrom

                        If AdvancedLogging() And type = Server.AssignmentType.Playlist Then
                            myLogging.LogDebug("jorn 2 " + oldTimeTo.ToString)
                        End If

                        oldPriority = DictionaryEnum.Value
                        oldID = oldPriority.Split(Chr(10))(0)
                    End If

                    ' Every slot, whether it continues the run or starts a new one, becomes the
                    ' run's latest end.
                    oldTimeTo = DictionaryEnum.Key
                    If AdvancedLogging() And type = Server.AssignmentType.Playlist Then
                        myLogging.LogDebug("jorn 3 " + oldTimeTo.ToString)
                    End If
                End While

                ' Closes the last run when the final slot holds a real item; a run ending on a
                ' marker has already been written and is not repeated.
                If oldPriority <> "0" & Chr(10) & "0" Then
                    NewRecord = dt.NewRow()

                    Select Case type
                        Case Server.AssignmentType.Playlist
                            NewRecord("Playlist") = oldPriority.Split(Chr(10))(0)
                        Case Server.AssignmentType.Audio
                            NewRecord("Playlist") = oldPriority.Split(Chr(10))(0)
                        Case Server.AssignmentType.Television
                            NewRecord("AssignmentID") = oldPriority.Split(Chr(10))(0)
                        Case Server.AssignmentType.Ticker
                            NewRecord("Ticker") = oldPriority.Split(Chr(10))(0)
                        Case Server.AssignmentType.MMS
                            NewRecord("AssignmentID") = oldPriority.Split(Chr(10))(0)
                    End Select

                    NewRecord("Priority") = oldPriority.Split(Chr(10))(1)
                    NewRecord("TimeFrom") = oldTimeFrom
                    NewRecord("TimeTo") = oldTimeTo.AddMinutes(1)
                    If AdvancedLogging() And type = Server.AssignmentType.Playlist Then
                        myLogging.LogDebug("jorn 1 " + NewRecord("TimeTo").ToString)
                    End If
                    dt.Rows.Add(NewRecord)

                    If AdvancedLogging() And type = Server.AssignmentType.Playlist Then
                        myLogging.LogDebug("jorn add 2 " + oldTimeTo.ToString)
                    End If

                End If

            End If

            Return dt
        End Function

    End Class

    ''' <summary>
    ''' File details of one playlist item. PlayerType is derived from the remote file's extension
    ''' each time RemoteFilename is set, using the AssignmentType in effect at that moment, so
    ''' AssignmentType must be assigned first.
    ''' </summary>
    Public Class PlaylistItemDetail
        Public Enum ePlayerType
            PowerPoint = 1
            Image
            Video
            Flash
            Audio
            Unknown
        End Enum

        ''' <summary>
        ''' Stays Unknown until RemoteFilename is set.
        ''' </summary>
        Public PlayerType As ePlayerType = ePlayerType.Unknown
        Public AssignmentType As ValneRio.mileLio.Server.AssignmentType
        Private _RemoteFilename As String
        Private _LocalFilename As String
        Public Sequence As Double
        Public Present As Boolean
        Public Loaded As Boolean
        Public Cached As Boolean
        Public LastModified As Date
        Public Expiration As Date

        Sub New()
        End Sub

        ''' <summary>
        ''' True once Expiration lies before the current time; an Expiration never set keeps the
        ''' default Date, which is already past, so such an item counts as expired.
        ''' </summary>
        Public Function Expired() As Boolean
            Return Expiration < Now
        End Function

        Property RemoteFilename() As String
            Get
                Return _RemoteFilename
            End Get
            Set(ByVal Value As String)
                _RemoteFilename = Value
                ' Setting RemoteFilename re-derives PlayerType, while setting LocalFilename leaves
                ' it unchanged.
                PlayerType = GetPlayerType(AssignmentType, Value)
            End Set
        End Property

        Property LocalFilename() As String
            Get
                Return _LocalFilename
            End Get
            Set(ByVal Value As String)
                _LocalFilename = Value
            End Set
        End Property

        ''' <summary>
        ''' Maps the lower-cased extension to a player type, with the assignment type choosing which
        ''' list applies. An audio assignment only knows audio extensions, so "clip.avi" there is
        ''' Unknown; in other assignments "song.mp3" is Unknown but "song.mp2" is Video. A name
        ''' without extension is Unknown, and a Nothing filename makes ToLower throw.
        ''' </summary>
        Private Function GetPlayerType(ByVal AssignmentType As Server.AssignmentType, ByVal filename As String) As ePlayerType
            Dim extension As String
            extension = System.IO.Path.GetExtension(filename)

            Select Case AssignmentType
                Case Server.AssignmentType.Audio
                    Select Case extension.ToLower
                        Case ".mp2", ".mp3", ".mp4", ".wav", ".wma"
                            Return ePlayerType.Audio
                    End Select
                Case Else
                    Select Case extension.ToLower
                        Case ".ppt", ".pps", ".pptx", ".ppsx", ".pptm"
                            Return ePlayerType.PowerPoint
                        Case ".bmp", ".jpg", ".gif", ".png"
                            Return ePlayerType.Image
                        Case ".avi", ".wmv", ".mpeg", ".asf", ".wmd", ".mpg", ".divx", ".vob", ".asx", ".wax", ".m3u", ".wvx", ".wmx", ".mid",
                             ".m1v", ".mp2", ".mpa", ".mpe", ".ifo", ".asf", ".wm", ".mov"
                            Return ePlayerType.Video
                        Case ".swf"
                            Return ePlayerType.Flash
                    End Select
            End Select

            Return ePlayerType.Unknown

        End Function

        ''' <summary>
        ''' Builds a random file path under the temp folder, in a subfolder per playlist ID that is
        ''' created when missing. The random name's own extension is dropped and the given one
        ''' appended, so the extension must include its dot; ".pps" in any case becomes ".ppt". On
        ''' an exception the function ends without a Return and the caller gets Nothing.
        ''' </summary>
        Public Function NewFilename(ByVal playlistid As Double, ByVal [extension] As String) As String

            Dim filename As String
            Dim arbitraryName As String
            Dim arbitraryFolder As String

            Try
                'setup folder
                arbitraryFolder = IO.Path.Combine(myIO.TempFolder, ccProgramCompany, CStr(playlistid))
                If IO.Directory.Exists(arbitraryFolder) = False Then
                    IO.Directory.CreateDirectory(arbitraryFolder)
                End If

                'setup file name
                Do
                    ' GetRandomFileName produces a random name without creating any file.
                    arbitraryName = IO.Path.GetRandomFileName()
                Loop While IO.File.Exists(arbitraryName) = True
                arbitraryName = IO.Path.GetFileNameWithoutExtension(arbitraryName)
                Select Case [extension].ToUpper
                    Case ".PPS"
                        [extension] = ".ppt"
                End Select

                ' Built with the system's separator: the image control opens the file by this name as it is.
                filename = IO.Path.Combine(arbitraryFolder, arbitraryName + [extension])
                Return filename
            Catch ex As Exception

            End Try


        End Function

    End Class

    ''' <summary>
    ''' Assigning replaces the collection with a new one keyed by each group's DBID; the Double key
    ''' is turned into text, so DBID 12 becomes key "12". A DBID that appears twice makes Add throw
    ''' partway through. The getter returns the live collection, not a copy.
    ''' </summary>
    Property Groups() As Collection
        Get
            Return _groups
        End Get
        Set(ByVal Collection As Collection)
            Dim g As Server.Group
            _groups = New Collection
            SyncLock (_groups)
                For Each g In Collection
                    _groups.Add(g, g.DBID)
                Next
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Group-player links are read by GetPlaylists to find this player's groups by name.
    ''' </summary>
    Property GroupPlayers() As Collection
        Get
            Return _groupplayers
        End Get
        Set(ByVal Collection As Collection)
            Dim g As Server.GroupPlayer
            _groupplayers = New Collection
            SyncLock (_groupplayers)
                For Each g In Collection
                    _groupplayers.Add(g, g.DBID)
                Next
            End SyncLock
        End Set
    End Property


    ''' <summary>
    ''' Playlists are searched by name in GetPlaylistID and by DBID in GetServerPlaylist and
    ''' UpdateServerPlaylistInfo.
    ''' </summary>
    Property Playlists() As Collection
        Get
            Return _playlists
        End Get
        Set(ByVal Collection As Collection)
            Dim p As Server.Playlist
            _playlists = New Collection
            SyncLock (_playlists)
                For Each p In Collection
                    _playlists.Add(p, p.DBID)
                Next
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Rebuilt and keyed by DBID in the same way as the other collections.
    ''' </summary>
    Property PlaylistItems() As Collection
        Get
            Return _playlistitems
        End Get
        Set(ByVal Collection As Collection)
            Dim pi As Server.PlaylistItem
            _playlistitems = New Collection
            SyncLock (_playlistitems)
                For Each pi In Collection
                    _playlistitems.Add(pi, pi.DBID)
                Next
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Tickers are searched by GetTickerID and GetServerTicker.
    ''' </summary>
    Property Tickers() As Collection
        Get
            Return _tickers
        End Get
        Set(ByVal Collection As Collection)
            Dim t As Server.Ticker
            _tickers = New Collection
            SyncLock (_tickers)
                For Each t In Collection
                    _tickers.Add(t, t.DBID)
                Next
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Keyed by DBID like the other collections; a repeated DBID throws during the copy.
    ''' </summary>
    Property TextMessages() As Collection
        Get
            Return _textmessages
        End Get
        Set(ByVal Collection As Collection)
            Dim tm As Server.TextMessage
            _textmessages = New Collection

            SyncLock (_textmessages)
                For Each tm In Collection
                    _textmessages.Add(tm, tm.DBID)
                Next
            End SyncLock
        End Set
    End Property

    Property TextMessageAssignments() As Collection
        Get
            Return _textmessageassignments
        End Get
        Set(ByVal Collection As Collection)
            Dim tma As Server.TextMessageAssignment
            _textmessageassignments = New Collection

            SyncLock (_textmessageassignments)
                For Each tma In Collection
                    _textmessageassignments.Add(tma, tma.DBID)
                Next
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Assignments are the input to GetPlaylists and the lookup source for GetAssignment.
    ''' </summary>
    Property Assignments() As Collection
        Get
            Return _assignments
        End Get
        Set(ByVal Collection As Collection)
            Dim a As Server.Assignment
            _assignments = New Collection
            SyncLock (_assignments)
                For Each a In Collection
                    _assignments.Add(a, a.DBID)
                Next
            End SyncLock
        End Set
    End Property

#Region "Copy Methods"
    ''' <summary>
    ''' Each Copy method fills the columns that CreateLocalDb defined for its table.
    ''' </summary>
    Private Sub CopyPlayerInfo(ByVal player As Server.Player, ByRef dr As DataRow)
        With player
            dr("ID") = .DBID
            dr("Name") = .Name
        End With
    End Sub

    Private Sub CopyGroupInfo(ByVal group As Server.Group, ByRef dr As DataRow)
        With group
            dr("ID") = .DBID
            dr("Name") = .Name
        End With
    End Sub

    Private Sub CopyGroupPlayerInfo(ByVal groupplayer As Server.GroupPlayer, ByRef dr As DataRow)
        With groupplayer
            dr("ID") = .DBID
            dr("Group") = .Group
            dr("Player") = .Player
        End With
    End Sub

    Private Sub CopyPlaylistInfo(ByVal pl As Server.Playlist, ByRef dr As DataRow)
        With pl
            dr("ID") = .DBID
            dr("Name") = .Name
            dr("Type") = .Type
            dr("Selection") = .Selection
            dr("FolderFiles") = .FolderFiles
        End With
    End Sub

    Private Sub CopyPlaylistItemInfo(ByVal pli As Server.PlaylistItem, ByRef dr As DataRow)
        With pli
            dr("ID") = .DBID
            dr("PlaylistID") = .PlaylistID
            dr("Sequence") = .Sequence
            dr("Folder") = .Folder
            ' "FileName" reaches the Filename column because the lookup falls back to a
            ' case-insensitive match.
            dr("FileName") = .FileName
        End With
    End Sub

    Private Sub CopyAssignmentInfo(ByVal ass As Server.Assignment, ByRef dr As DataRow)
        With ass
            dr("ID") = .DBID
            dr("Group") = .Group
            dr("Player") = .Player
            dr("Playlist") = .Playlist
            dr("Priority") = .Priority
            dr("DateFrom") = .DateFrom
            dr("DateTo") = .DateTo
            ' TimeFrom and TimeTo are time-of-day values, written as text in hours:minutes:seconds
            ' form.
            dr("TimeFrom") = .TimeFrom.ToString
            dr("TimeTo") = .TimeTo.ToString
            dr("Mondays") = .Mondays
            dr("Tuesdays") = .Tuesdays
            dr("Wednesdays") = .Wednesdays
            dr("Thursdays") = .Thursdays
            dr("Fridays") = .Fridays
            dr("Saturdays") = .Saturdays
            dr("Sundays") = .Sundays
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Resolves one interval from the merged schedule for a type. Index 0 selects rows whose
    ''' interval contains the current time; any other index selects rows that start after now.
    ''' Either way rows are sorted by Priority and the first row is used, so "next" is the lowest
    ''' priority value among future rows, not the earliest start. Returns Nothing when no schedule
    ''' could be built or it has no rows.
    ''' </summary>
    Private Function GetPlaylist(ByVal type As Server.AssignmentType, ByVal index As Double) As Schedule
        Dim dt As DataTable
        Dim format As String
        Dim aitem As Server.Assignment

        dt = GetPlaylists(type)
        If dt Is Nothing Then
            Return Nothing
        End If

        Dim p As Schedule = Nothing
        If dt.Rows.Count > 0 Then

            ' The expression parser reads a value wrapped in # as a date literal; the invariant
            ' culture keeps the month/day/year order it expects whatever the machine's culture.
            format = Now.ToString("#MM/dd/yy HH:mm:ss#", System.Globalization.CultureInfo.InvariantCulture)


            Dim rows() As DataRow
            If index = 0 Then

                ' SERVER SEARCH STRING
                rows = dt.Select(format + " >= TimeFrom AND " + format + " <= TimeTo", "Priority")
            Else
                rows = dt.Select("TimeFrom > " + format, "Priority")
                ' Future rows are also taken from the first position once sorted.
                index = 0
            End If


            If rows.Length >= 1 Then

                p = New Schedule
                p.Priority = rows(index)("Priority")
                p.TimeFrom = rows(index)("TimeFrom")
                p.TimeTo = rows(index)("TimeTo")

                If AdvancedLogging() And type = Server.AssignmentType.Playlist Then
                    myLogging.LogDebug("adv getplaylist " & dt.Rows.Count & " " & p.TimeTo.ToShortTimeString)
                End If

                Select Case type
                    Case Server.AssignmentType.Playlist

                        p.Type = Server.AssignmentType.Playlist
                        ' The timeline stores playlist names, so the ID is found by name; with no
                        ' match the ID is 0, GetServerPlaylist finds nothing, and the Schedule
                        ' returns with only name, priority and times.
                        p.PlaylistID = GetPlaylistID(rows(index)("Playlist"))
                        Dim pp As Server.Playlist = GetServerPlaylist(p.PlaylistID)
                        p.Name = rows(index)("Playlist")
                        If pp Is Nothing Then
                            Return p
                        End If
                        p.CopyLocal = pp.CopyLocal
                        p.Randomize = pp.Randomize
                        p.AdvanceTime = pp.AdvanceTime
                        p.Animation = pp.Animation
                        p.AnimationSpeed = pp.AnimationSpeed
                        p.Selection = pp.Selection
                        p.FolderFiles = pp.FolderFiles



                        Return p

                    Case Server.AssignmentType.Audio
                        p.Type = Server.AssignmentType.Audio
                        p.PlaylistID = GetPlaylistID(rows(index)("Playlist"))
                        Dim pp As Server.Playlist = GetServerPlaylist(p.PlaylistID)
                        p.Name = rows(index)("Playlist")

                        If pp Is Nothing Then
                            Return p
                        End If
                        p.CopyLocal = pp.CopyLocal
                        p.Randomize = pp.Randomize
                        p.AdvanceTime = pp.AdvanceTime
                        p.Animation = pp.Animation
                        p.AnimationSpeed = pp.AnimationSpeed
                        p.Selection = pp.Selection
                        p.FolderFiles = pp.FolderFiles

                        Return p


                    Case Server.AssignmentType.Television
                        p.Type = Server.AssignmentType.Television
                        ' The timeline ID for television rows is the assignment's DBID, so the
                        ' placement values come from that assignment.
                        p.AssignmentID = rows(index)("AssignmentID")
                        aitem = GetAssignment(p.AssignmentID)
                        p.Name = "Video channel " & aitem.TVChannel
                        If aitem Is Nothing Then
                            Return p
                        End If
                        p.TVMode = aitem.TVMode
                        p.TVLeft = aitem.TVLeft
                        p.TVTop = aitem.TVTop
                        p.TVWidth = aitem.TVWidth
                        p.TVHeight = aitem.TVHeight
                        p.TVChannel = aitem.TVChannel
                        Return p

                    Case Server.AssignmentType.Ticker

                        p.Type = Server.AssignmentType.Ticker
                        ' Ticker rows carry the ticker name, which leads to the ticker ID and then
                        ' to its styling.
                        p.TickerID = GetTickerID(rows(index)("Ticker"))

                        Dim t As Server.Ticker = GetServerTicker(p.TickerID)
                        aitem = GetAssignment(p.AssignmentID)
                        p.Name = rows(index)("Ticker")

                        If t Is Nothing Then
                            Return p
                        End If
                        ' Ticker text is requested from the server each time; without a server
                        ' object TickerText stays Nothing.
                        If _server Is Nothing = False Then
                            p.TickerText = _server.TickerText(myServer._clientid, p.TickerID)
                        End If
                        p.TickerBackColor = t.BackColor
                        p.TickerFontColor = t.FontColor
                        p.TickerFont = t.Font
                        p.TickerLocation = t.Location
                        p.TickerSize = t.Size
                        p.TickerSpeed = t.Speed
                        p.TickerDirection = t.Direction


                        Return p

                    Case Server.AssignmentType.MMS
                        p.Type = Server.AssignmentType.MMS
                        ' MMS rows also carry the assignment DBID, whose assignment supplies the
                        ' stream placement and channel.
                        p.AssignmentID = rows(index)("AssignmentID")
                        aitem = GetAssignment(p.AssignmentID)
                        p.Name = "Streaming video " & aitem.MMSChannel
                        If aitem Is Nothing Then
                            Return p
                        End If
                        p.MMSMode = aitem.MMSMode
                        p.MMSLeft = aitem.MMSLeft
                        p.MMSTop = aitem.MMSTop
                        p.MMSWidth = aitem.MMSWidth
                        p.MMSHeight = aitem.MMSHeight
                        p.MMSChannel = aitem.MMSChannel

                        Return p


                End Select

            End If

            ' Reached when no row matched (p is still Nothing) or the type has no case above.
            Return p

        End If

        ' An empty schedule table means nothing is scheduled for this type.
        Return Nothing

    End Function

    ''' <summary>
    ''' Builds the merged schedule table for one assignment type. Returns Nothing without a player,
    ''' groups or assignments. An assignment counts when it names this player, compared without
    ''' regard to case, or one of the player's groups, compared exactly, and when its type matches
    ''' and its DateTo is today or later. An assignment matching both ways is added twice, which the
    ''' TimeLine absorbs because the second copy finds its minutes taken.
    ''' </summary>
    Private Function GetPlaylists(ByVal type As Server.AssignmentType) As DataTable

        Dim playerID As Double
        Dim playerName As String
        Dim groupNames As ArrayList
        Dim assignmentTable As Collection
        Dim masterAssignmentTable As DataTable
        Dim timelineData As DataTable
        Dim scheduleLine As TimeLine

        Try
            If myPlayer.Player Is Nothing Then
                Return Nothing
            End If
            If _groups Is Nothing Then
                Return Nothing
            End If
            If _assignments Is Nothing Then
                Return Nothing
            End If

            'save player info
            playerID = myPlayer.Player.DBID
            playerName = myPlayer.Player.Name


            '
            ' Create a list of group names that apply to this player
            '

            groupNames = New ArrayList
            assignmentTable = New Collection

            SyncLock (_groups)

                ' A group applies when a group-player link names both the group and this player;
                ' links to groups missing from _groups are ignored.
                For Each g As Server.Group In _groups

                    SyncLock (_groupplayers)
                        For Each gp As Server.GroupPlayer In _groupplayers
                            If g.Name = gp.Group Then
                                If gp.Player = playerName Then
                                    If groupNames.Contains(gp.Group) = False Then
                                        groupNames.Add(gp.Group)
                                    End If
                                End If
                            End If
                        Next
                    End SyncLock

                Next
            End SyncLock

            scheduleLine = New TimeLine
            assignmentTable = New Collection

            'add all players or groups that apply to this player to the collection
            SyncLock (_assignments)
                For Each a As Server.Assignment In _assignments
                    If a.Player Is Nothing = False Then
                        If a.Player.ToUpper = playerName.ToUpper Then
                            ' An assignment whose DateTo is today still counts; one that ended
                            ' yesterday does not.
                            If a.DateTo >= Today Then
                                If a.Type = type Then
                                    assignmentTable.Add(a)
                                End If
                            End If
                        End If
                    End If
                Next
            End SyncLock

            SyncLock (_assignments)
                For i As Integer = 1 To _assignments.Count
                    Dim a As Server.Assignment = _assignments(i)

                    If groupNames.Contains(a.Group) Then
                        If a.DateTo >= Today Then
                            If a.Type = type Then
                                assignmentTable.Add(a)
                            End If
                        End If
                    End If
                Next
            End SyncLock

            masterAssignmentTable = GeneratePlaylistRecords(assignmentTable)

            ' With no dated rows the timeline stays empty and ToDataTable returns a table without
            ' rows.
            If masterAssignmentTable.Rows.Count > 0 Then
                Call GenerateScheduleRecords(type, masterAssignmentTable, scheduleLine)
            End If

            timelineData = scheduleLine.ToDataTable(type)

            Return timelineData

        Catch ex As Exception
            ' Rethrown with the message only, so callers see a plain Exception.
            Throw New Exception(ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Turns assignments into dated interval rows. An assignment running 00:00:00 to 00:00:00 on
    ''' all seven days becomes one row from DateFrom to the day after DateTo. Any other assignment
    ''' gets one row per matching weekday, from that day's TimeFrom to its TimeTo.
    ''' </summary>
    Private Function GeneratePlaylistRecords(ByVal c As Collection) As DataTable
        Dim dt As New DataTable
        Dim nr As DataRow
        Dim a As Server.Assignment
        Dim isGoodForThisDay As Boolean
        Dim DateFromDay As Date  'date only ( midnight )

        With dt
            .Columns.Add("AssignmentID", GetType(Double))
            .Columns.Add("Group", GetType(String))
            .Columns.Add("Player", GetType(String))
            .Columns.Add("Playlist", GetType(String))
            .Columns.Add("Ticker", GetType(String))
            .Columns.Add("Type", GetType(Double))
            .Columns.Add("Priority", GetType(Double))
            .Columns.Add("TimeFrom", GetType(Date))
            .Columns.Add("TimeTo", GetType(Date))
        End With

        For Each a In c

            If a.TimeFrom.Hours = 0 And a.TimeFrom.Minutes = 0 And a.TimeFrom.Seconds = 0 And a.TimeTo.Hours = 0 And a.TimeTo.Minutes = 0 And a.TimeTo.Seconds = 0 And a.Mondays And a.Tuesdays And a.Wednesdays And a.Thursdays And a.Fridays And a.Saturdays And a.Sundays Then

                nr = dt.NewRow
                nr("AssignmentID") = a.DBID
                nr("Group") = a.Group
                nr("Player") = a.Player
                nr("Playlist") = a.Playlist
                nr("Ticker") = a.Ticker
                nr("Type") = a.Type
                nr("Priority") = a.Priority
                nr("TimeFrom") = a.DateFrom
                nr("TimeTo") = a.DateTo.AddDays(1)

                dt.Rows.Add(nr)
                'do not add records for individual days
                GoTo NextRecord

            End If

            Dim fromday As Date = a.DateFrom
            Dim lastDay As Date = a.DateTo

            ' When a range longer than a day covers the current time, the expansion stops at this
            ' time tomorrow instead of at DateTo.
            If lastDay > fromday.AddDays(1) Then
                If fromday < Now And Now < lastDay Then
                    lastDay = Now.AddDays(1)
                End If
            End If

            DateFromDay = a.DateFrom
            ' Days earlier than three days ago are skipped. Example with now on a Wednesday at
            ' 10:00: the start moves forward to Monday at midnight, the first day not before
            ' Sunday 10:00, and with lastDay at Thursday 10:00 the loop covers Monday to Thursday.
            Do While DateFromDay < Now.AddDays(-3)

                DateFromDay = DateFromDay.AddDays(1)

            Loop

            If AdvancedLogging() And a.Type = ePlaylistItemType.Presentation Then
                myLogging.LogDebug("jorn add A1 " + lastDay.ToString() & " " & c.Count)
            End If
            Do While DateFromDay <= lastDay


                If AdvancedLogging() And a.Type = ePlaylistItemType.Presentation Then
                    myLogging.LogDebug("jorn add A1 " + DateFromDay.ToString() + " " + lastDay.ToString())
                End If

                ' A day qualifies when the assignment's flag for that day of the week is set.
                isGoodForThisDay = False

                If a.Mondays And DateFromDay.DayOfWeek = DayOfWeek.Monday Then
                    isGoodForThisDay = True
                End If
                If a.Tuesdays And DateFromDay.DayOfWeek = DayOfWeek.Tuesday Then
                    isGoodForThisDay = True
                End If
                If a.Wednesdays And DateFromDay.DayOfWeek = DayOfWeek.Wednesday Then
                    isGoodForThisDay = True
                End If
                If a.Thursdays And DateFromDay.DayOfWeek = DayOfWeek.Thursday Then
                    isGoodForThisDay = True
                End If
                If a.Fridays And DateFromDay.DayOfWeek = DayOfWeek.Friday Then
                    isGoodForThisDay = True
                End If
                If a.Saturdays And DateFromDay.DayOfWeek = DayOfWeek.Saturday Then
                    isGoodForThisDay = True
                End If
                If a.Sundays And DateFromDay.DayOfWeek = DayOfWeek.Sunday Then
                    isGoodForThisDay = True
                End If



                If isGoodForThisDay Then

                    nr = dt.NewRow
                    nr("AssignmentID") = a.DBID
                    nr("Group") = a.Group
                    nr("Player") = a.Player
                    nr("Playlist") = a.Playlist
                    nr("Ticker") = a.Ticker
                    nr("Type") = a.Type
                    nr("Priority") = a.Priority
                    ' The day's date text and the time-of-day text are joined, and the Date column
                    ' converts the result back to a Date.
                    nr("TimeFrom") = DateFromDay & " " & a.TimeFrom.ToString
                    nr("TimeTo") = DateFromDay & " " & a.TimeTo.ToString


                    ' An interval with equal start and end, such as 08:00 to 08:00, is stretched
                    ' to end at the same time on the following day, a full 24 hours.
                    If nr("timefrom") = nr("timeto") Then
                        nr("timeto") = DateFromDay.AddDays(1) & " " & a.TimeTo.ToString
                    End If

                    If AdvancedLogging() And a.Type = ePlaylistItemType.Presentation Then
                        myLogging.LogDebug("jorn add A2 " & nr("TimeTo"))
                    End If
                    dt.Rows.Add(nr)

                End If

                DateFromDay = DateFromDay.AddDays(1)

            Loop

' Target of the GoTo that skips the per-day expansion for an all-day, every-day assignment.
NextRecord:
        Next

        Return dt

    End Function

    ''' <summary>
    ''' Feeds the dated rows into the timeline one priority at a time, P0 first. Because the
    ''' TimeLine keeps the first claim on each minute, rows passed earlier take precedence over
    ''' later ones where they overlap. Television and ticker rows are selected by a single priority
    ''' value each.
    ''' </summary>
    Private Sub GenerateScheduleRecords(ByVal type As Server.AssignmentType, ByVal dtRecords As DataTable, ByRef tl As TimeLine)
        Select Case type
            Case Server.AssignmentType.Playlist

                GenerateScheduleRecordsByPriorityPlaylist(dtRecords, Server.PlaylistPriority.P0, tl)
                GenerateScheduleRecordsByPriorityPlaylist(dtRecords, Server.PlaylistPriority.P1, tl)
                GenerateScheduleRecordsByPriorityPlaylist(dtRecords, Server.PlaylistPriority.P2, tl)
                GenerateScheduleRecordsByPriorityPlaylist(dtRecords, Server.PlaylistPriority.P3, tl)
                GenerateScheduleRecordsByPriorityPlaylist(dtRecords, Server.PlaylistPriority.P4, tl)

            Case Server.AssignmentType.Audio

                GenerateScheduleRecordsByPriorityPlaylist(dtRecords, Server.PlaylistPriority.P0, tl)
                GenerateScheduleRecordsByPriorityPlaylist(dtRecords, Server.PlaylistPriority.P1, tl)
                GenerateScheduleRecordsByPriorityPlaylist(dtRecords, Server.PlaylistPriority.P2, tl)
                GenerateScheduleRecordsByPriorityPlaylist(dtRecords, Server.PlaylistPriority.P3, tl)
                GenerateScheduleRecordsByPriorityPlaylist(dtRecords, Server.PlaylistPriority.P4, tl)
            Case Server.AssignmentType.Television

                GenerateScheduleRecordsByPriorityTelevision(dtRecords, Server.PlaylistPriority.Television, tl)

            Case Server.AssignmentType.Ticker

                GenerateScheduleRecordsByPriorityTicker(dtRecords, Server.PlaylistPriority.Ticker, tl)

            Case Server.AssignmentType.MMS

                GenerateScheduleRecordsByPriorityMMS(dtRecords, Server.PlaylistPriority.P0, tl)
                GenerateScheduleRecordsByPriorityMMS(dtRecords, Server.PlaylistPriority.P1, tl)
                GenerateScheduleRecordsByPriorityMMS(dtRecords, Server.PlaylistPriority.P2, tl)
                GenerateScheduleRecordsByPriorityMMS(dtRecords, Server.PlaylistPriority.P3, tl)
                GenerateScheduleRecordsByPriorityMMS(dtRecords, Server.PlaylistPriority.P4, tl)

        End Select
    End Sub

    ''' <summary>
    ''' Selects rows of one priority, ordered by start, so within a priority the earlier-starting
    ''' row claims overlapping minutes. The enum is concatenated as its numeric value, giving a
    ''' filter such as "Priority=1". Playlist rows enter the timeline by playlist name.
    ''' </summary>
    Private Sub GenerateScheduleRecordsByPriorityPlaylist(ByVal dtRecords As DataTable, ByVal Priority As Server.PlaylistPriority, ByRef tl As TimeLine)
        Dim Index As Integer

        Dim rows() As DataRow = dtRecords.Select("Priority=" & Priority, "TimeFrom")
        For Index = 0 To rows.Length - 1
            tl.AddItem(rows(Index)("Playlist"), rows(Index)("Priority"), rows(Index)("TimeFrom"), rows(Index)("TimeTo"))
        Next

    End Sub

    ''' <summary>
    ''' Television rows enter the timeline by assignment DBID, which GetPlaylist reads back from the
    ''' AssignmentID column.
    ''' </summary>
    Private Sub GenerateScheduleRecordsByPriorityTelevision(ByVal dtRecords As DataTable, ByVal Priority As Server.PlaylistPriority, ByRef tl As TimeLine)
        Dim Index As Integer

        Dim rows() As DataRow = dtRecords.Select("Priority=" & Priority, "TimeFrom")
        For Index = 0 To rows.Length - 1
            tl.AddItem(rows(Index)("AssignmentID"), rows(Index)("Priority"), rows(Index)("TimeFrom"), rows(Index)("TimeTo"))
        Next

    End Sub

    ''' <summary>
    ''' MMS rows also enter by assignment DBID.
    ''' </summary>
    Private Sub GenerateScheduleRecordsByPriorityMMS(ByVal dtRecords As DataTable, ByVal Priority As Server.PlaylistPriority, ByRef tl As TimeLine)
        Dim Index As Integer

        Dim rows() As DataRow = dtRecords.Select("Priority=" & Priority, "TimeFrom")
        For Index = 0 To rows.Length - 1
            tl.AddItem(rows(Index)("AssignmentID"), rows(Index)("Priority"), rows(Index)("TimeFrom"), rows(Index)("TimeTo"))
        Next

    End Sub

    ''' <summary>
    ''' Ticker rows enter by ticker name, resolved back to an ID by GetTickerID.
    ''' </summary>
    Private Sub GenerateScheduleRecordsByPriorityTicker(ByVal dtRecords As DataTable, ByVal Priority As Server.PlaylistPriority, ByRef tl As TimeLine)
        Dim Index As Integer

        Dim rows() As DataRow = dtRecords.Select("Priority=" & Priority, "TimeFrom")
        For Index = 0 To rows.Length - 1
            tl.AddItem(rows(Index)("Ticker"), rows(Index)("Priority"), rows(Index)("TimeFrom"), rows(Index)("TimeTo"))
        Next

    End Sub

    ''' <summary>
    ''' Returns the DBID of the first playlist whose name matches exactly, or 0 when none does.
    ''' </summary>
    Private Function GetPlaylistID(ByVal name As String) As Double
        SyncLock (_playlists)
            For Each p As Server.Playlist In _playlists
                If p.Name = name Then
                    Return p.DBID
                End If
            Next
        End SyncLock
        Return 0
    End Function

    ''' <summary>
    ''' Returns the DBID of the first ticker whose name matches exactly, or 0 when none does.
    ''' </summary>
    Private Function GetTickerID(ByVal name As String) As Double
        SyncLock (_tickers)
            For Each t As Server.Ticker In _tickers
                If t.Name = name Then
                    Return t.DBID
                End If
            Next
        End SyncLock
        Return 0

    End Function

    ''' <summary>
    ''' Linear search by DBID; returning from inside SyncLock releases the lock. Nothing when no
    ''' assignment matches.
    ''' </summary>
    Private Function GetAssignment(ByVal id As Double) As Server.Assignment
        SyncLock (_assignments)
            For Each a As Server.Assignment In _assignments
                If a.DBID = id Then
                    Return a
                End If
            Next
        End SyncLock
        GetAssignment = Nothing
    End Function

    ''' <summary>
    ''' Linear search of the playlists by DBID; Nothing when none matches, including for the ID 0
    ''' returned by GetPlaylistID when its name lookup fails.
    ''' </summary>
    Private Function GetServerPlaylist(ByVal ID As Double) As Server.Playlist

        SyncLock (_playlists)
            For Each p As Server.Playlist In _playlists
                If p.DBID = ID Then
                    Return p
                End If
            Next
        End SyncLock

        GetServerPlaylist = Nothing

    End Function

    ''' <summary>
    ''' Linear search of the tickers by DBID; Nothing when none matches.
    ''' </summary>
    Private Function GetServerTicker(ByVal ID As Double) As Server.Ticker

        SyncLock (_tickers)
            For Each t As Server.Ticker In _tickers
                If t.DBID = ID Then
                    Return t
                End If
            Next
        End SyncLock

        GetServerTicker = Nothing

    End Function

    Public Function GetCurrentPlaylist(ByVal type As Server.AssignmentType) As Schedule
        GetCurrentPlaylist = GetPlaylist(type, 0)
    End Function

    ''' <summary>
    ''' Any non-zero index makes GetPlaylist look at future rows.
    ''' </summary>
    Public Function GetNextPlaylist(ByVal type As Server.AssignmentType) As Schedule
        GetNextPlaylist = GetPlaylist(type, 1)
    End Function

    ''' <summary>
    ''' Recomputes and caches the current and next Schedule for one type. Under On Error Resume Next
    ''' a failing lookup skips its assignment, so the previously cached value stays in place.
    ''' </summary>
    Public Sub RefreshPlaylists(ByVal type As Server.AssignmentType)

        On Error Resume Next

        CurrentPlaylist(type) = GetCurrentPlaylist(type)
        NextPlaylist(type) = GetNextPlaylist(type)
        ' The server is told the viewer's current and next playlist when they change.
        If type = Server.AssignmentType.Playlist And Not myViewer Is Nothing Then
            ' The report text is the current name, a line feed, then the next name and its start
            ' time; it changes whenever either entry or the next start time changes.
            Dim info As String = ""
            If Not CurrentPlaylist(type) Is Nothing Then info = CurrentPlaylist(type).Name
            info &= vbLf
            If Not NextPlaylist(type) Is Nothing Then info &= NextPlaylist(type).Name & " " & NextPlaylist(type).TimeFrom
            If info <> _PlaylistInfoSent Then
                _PlaylistInfoSent = info
                UpdateServerPlaylistInfo()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Default indexed property over the cache: the AssignmentType value is the array index, so a
    ''' value above 5 goes past the array's upper bound.
    ''' </summary>
    Default Property CurrentPlaylist(ByVal type As Server.AssignmentType) As Schedule

        Get
            Return _CurrPlaylist(type)
        End Get
        Set(ByVal Value As Schedule)
            _CurrPlaylist(type) = Value
        End Set
    End Property

    Property NextPlaylist(ByVal type As Server.AssignmentType) As Schedule
        Get
            Return _NextPlaylist(type)
        End Get
        Set(ByVal Value As Schedule)
            _NextPlaylist(type) = Value
        End Set
    End Property

    ''' <summary>
    ''' Reports the current and next playlist names and the next start time to the server. Names are
    ''' looked up again by PlaylistID in _playlists instead of taken from the Schedule. The call is
    ''' made only when the server object exists, is connected and a viewer exists, and errors are
    ''' ignored.
    ''' </summary>
    Private Sub UpdateServerPlaylistInfo()

        On Error Resume Next

        If _server Is Nothing Then
            Exit Sub
        End If

        Dim currentName As String = Nothing
        Dim dateTo As Date
        Dim nextName As String = Nothing

        ' Stays the default Date when there is no next playlist or its ID is not found in
        ' _playlists.
        dateTo = Nothing
        If _playlists Is Nothing Then
            Exit Sub
        End If

        SyncLock (_playlists)
            For Each p As Server.Playlist In _playlists
                If _CurrPlaylist(Server.AssignmentType.Playlist) Is Nothing = False Then
                    If p.DBID = _CurrPlaylist(Server.AssignmentType.Playlist).PlaylistID Then
                        currentName = p.Name
                    End If
                End If

                If _NextPlaylist(Server.AssignmentType.Playlist) Is Nothing = False Then
                    If p.DBID = _NextPlaylist(Server.AssignmentType.Playlist).PlaylistID Then
                        nextName = p.Name
                        dateTo = _NextPlaylist(Server.AssignmentType.Playlist).TimeFrom
                    End If
                End If
            Next

            If myServer Is Nothing = False Then
                If myServer.Connected() Then
                    If myViewer Is Nothing = False Then
                        If _server Is Nothing = False Then


                            ' The call is made while _playlists is still locked, so setters and
                            ' readers of the playlists wait until it returns.
                            _server.UpdatePlaylistInfo(myServer._clientid, myPlayer.Player, currentName, _CurrentFileName, _CurrentSequence, 0, nextName, dateTo)

                        End If
                    End If
                End If
            End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Returns the items in shuffled order when the playlist asks for randomizing and its selection
    ''' is the whole playlist, or current or all folder files; otherwise returns the same collection
    ''' unchanged. Nothing is returned when either argument is Nothing.
    ''' </summary>
    Public Function RandomizePlaylistItems(ByVal Playlist As Schedule, ByVal col As Collection) As Collection

        Try

            If Playlist Is Nothing Then
                Return Nothing
            End If

            If col Is Nothing Then
                Return Nothing
            End If

            Dim doRandomize As Boolean

            If Playlist.Randomize Then

                ' Only randomize if the double-clicked folder
                '   files or the selected playlist items are
                '   in the input playlist.

                If Playlist.Selection = Server.PlaylistSelection.Playlist Then
                    doRandomize = True
                ElseIf Playlist.Selection = Server.PlaylistSelection.FolderFiles Then
                    If Playlist.FolderFiles = Server.PlaylistFolderFiles.CurrentFolderFiles Or Playlist.FolderFiles = Server.PlaylistFolderFiles.AllFolderFiles Then
                        doRandomize = True
                    End If

                End If

            End If
            If doRandomize Then

                Dim c As New Collection
                Dim n As Integer = 0
                Dim r As Integer
                Dim p As PlaylistItemDetail

                ' An empty input gives a new empty collection.
                If col.Count = 0 Then
                    Return c

                End If
                ' Items are drawn without replacement: each pass picks a random remaining
                ' position, numbers the item's Sequence 1, 2, 3 in draw order and removes it from
                ' col, so col ends up empty and the returned collection holds the same item
                ' objects.
                Do
                    n = n + 1
                    Randomize()
                    ' Rnd returns a value from 0 up to but not including 1, so the position runs
                    ' from 1 to the count; with 3 items and Rnd of 0.7, Int(2.1) + 1 picks item 3.
                    r = Int(col.Count * Rnd()) + 1
                    p = col(r)
                    p.Sequence = n
                    c.Add(p)
                    col.Remove(r)
                Loop While col.Count <> 0
                Return c
            Else

                Return col
            End If
        Catch ex As Exception

            ' On an exception col is returned as it stands at that point.
            Return col

        End Try


    End Function

End Class
