' Shows the schedule assignments of one player or one group as bars on a Janus time line and lets
' the user add, open, delete and save them. Assignments are kept in a keyed collection, and each
' one is turned into rows of a DataTable that the time line is bound to; an assignment limited to
' certain weekdays or hours becomes one row per matching day. Audio and streaming priorities are
' shifted up by 50 and 75 while they are in the editor, so that every type falls into its own
' priority band for labels, tooltips and colours, and they are shifted back when the list is read
' for saving. A timer recolours the bars about once a minute so that finished ones turn grey, and
' the toolbar toggles and interval buttons rebuild or rescale the bars.
Imports System.Globalization

Public Class AssignmentEditor

    ''' <summary>
    ''' Set to "P" by the Player setter and to "G" by the Group setter; every dialog opener checks
    ''' it to decide whether the dialog gets the player or the group.
    ''' </summary>
    Private _PorG As String = "P"
    Private _Player As Server.Player
    Private _Group As Server.Group
    Private _Playlists As Collection
    Private _Tickers As Collection
    ''' <summary>
    ''' Assignments keyed by their DBID as a string; the DataTable rows and the time line item tags
    ''' point back into this collection by that same key.
    ''' </summary>
    Private _Assignments As New Collection
    ''' <summary>
    ''' Lookup table of priority value and label that feeds the value list of the time line's
    ''' Priority field.
    ''' </summary>
    Private _dtPriority As DataTable
    ''' <summary>
    ''' Backing table of the time line, with one row per bar; an assignment can own many rows, all
    ''' carrying its DBID.
    ''' </summary>
    Private _dt As DataTable
    ''' <summary>
    ''' Smallest DBID seen so far, never above 0. New assignments take the next lower value, so with
    ''' loaded IDs 12 and 40 the first new one gets -1 and the next -2, and they cannot clash with
    ''' the loaded keys.
    ''' </summary>
    Private minID As Double = 0
    Public _Changed As Boolean
    Public _CanSave As Boolean
    Public _fmain As frmMain
    Public _server As MileLio.IServer

    ''' <summary>
    ''' Builds the tables, binds the time line and starts the refresh timer. The visible range runs
    ''' from 90 days back to three years ahead, opening 24 hours before now.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TimeLine.MinDate = Now.AddDays(-90)
        TimeLine.MaxDate = Now.AddYears(3)
        TimeLine.FirstDate = Now.AddHours(-24)

        _dtPriority = New DataTable
        _dt = New DataTable
        ' Each row pairs a priority number with its label. Audio uses 150 to 154 and streaming
        ' video 175 to 179, which is the scale the rest of the editor works on after the +50 and
        ' +75 shifts.
        _dtPriority.Columns.Add("Priority", GetType(Integer))
        _dtPriority.Columns.Add("Text", GetType(String))
        Dim dtrnew As DataRow = _dtPriority.NewRow
        dtrnew.Item("Priority") = PlaylistPriority.VideoHighest
        dtrnew.Item("Text") = "Video playlist - Highest priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = PlaylistPriority.VideoHigher
        dtrnew.Item("Text") = "Video playlist - Higher priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = PlaylistPriority.VideoMiddle
        dtrnew.Item("Text") = "Video playlist - Medium priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = PlaylistPriority.VideoLower
        dtrnew.Item("Text") = "Video playlist - Lower priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = PlaylistPriority.VideoLowest
        dtrnew.Item("Text") = "Video playlist - Lowest priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = 150
        dtrnew.Item("Text") = "Audio playlist - Highest priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = 151
        dtrnew.Item("Text") = "Audio playlist - Higher priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = 152
        dtrnew.Item("Text") = "Audio playlist - Medium priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = 153
        dtrnew.Item("Text") = "Audio playlist - Lower priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = 154
        dtrnew.Item("Text") = "Audio playlist - Lowest priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = 175
        dtrnew.Item("Text") = "Streaming video - Highest priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = 176
        dtrnew.Item("Text") = "Streaming video - Higher priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = 177
        dtrnew.Item("Text") = "Streaming video - Medium priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = 178
        dtrnew.Item("Text") = "Streaming video - Lower priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = 179
        dtrnew.Item("Text") = "Streaming video - Lowest priority"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = PlaylistPriority.Ticker
        dtrnew.Item("Text") = "Ticker"
        _dtPriority.Rows.Add(dtrnew)
        dtrnew = _dtPriority.NewRow
        dtrnew.Item("Priority") = PlaylistPriority.Television
        dtrnew.Item("Text") = "Video signal"
        _dtPriority.Rows.Add(dtrnew)

        ' These column names are the members the time line is bound to below and the ones
        ' FormatTimeLineItems and the selection code read back, so renaming one means changing
        ' them everywhere.
        _dt.Columns.Add("DBID", GetType(Integer))
        _dt.Columns.Add("DateTimeFrom", GetType(DateTime))
        _dt.Columns.Add("DateTimeTo", GetType(DateTime))
        _dt.Columns.Add("Display", GetType(String))
        _dt.Columns.Add("Playlist", GetType(String))
        _dt.Columns.Add("Ticker", GetType(String))
        _dt.Columns.Add("ToolTip", GetType(String))
        _dt.Columns.Add("Priority", GetType(Integer))

        TimeLine.DataSource = _dt
        TimeLine.StartTimeMember = "DateTimeFrom"
        TimeLine.EndTimeMember = "DateTimeTo"
        TimeLine.TextMember = "Display"
        TimeLine.ToolTipMember = "ToolTip"

        ' Bars are drawn with alpha blending at an alpha of 100, so bars that overlap stay partly
        ' visible.
        TimeLine.ItemsFormatStyle.BackColorAlphaMode = Janus.Windows.TimeLine.AlphaMode.UseAlpha
        TimeLine.ItemsFormatStyle.Alpha = 100

        ' Gives the Priority field a value list built from the priority table, so items compare
        ' and group by the numeric priority while the table's label goes with each value.
        Dim f As Janus.Windows.TimeLine.TimeLineField = TimeLine.Fields("Priority")
        f.HasValueList = True
        With f.ValueList
            Dim c As New Collection
            c.Add(PlaylistPriority.VideoHighest)
            c.Add(PlaylistPriority.VideoHigher)
            c.Add(PlaylistPriority.VideoMiddle)
            c.Add(PlaylistPriority.VideoLower)
            c.Add(PlaylistPriority.VideoLowest)
            c.Add(150)
            c.Add(151)
            c.Add(152)
            c.Add(153)
            c.Add(154)
            c.Add(175)
            c.Add(176)
            c.Add(177)
            c.Add(178)
            c.Add(179)
            .PopulateValueList(c, "Priority")
            .PopulateValueList(_dtPriority.DefaultView, "Priority", "Text")
        End With
        f.CompareTarget = Janus.Windows.TimeLine.FieldCompareTarget.Value
        f.DefaultGroupInterval = Janus.Windows.TimeLine.GroupInterval.Value

        ' The first tick comes after 5 seconds; from then on the tick handler aligns later ticks
        ' to the next whole minute.
        TimerRefresh.Interval = 5000
        TimerRefresh.Enabled = True

        ' Sets the button states with nothing selected and formats any items that are already
        ' there.
        SetControls()
        FormatTimeLineItems()
    End Sub

    ''' <summary>
    ''' Switches the editor to group mode and puts the group name in the caption; reading Name means
    ''' a value must be given.
    ''' </summary>
    Public Property Group() As Server.Group
        Get
            Return _Group
        End Get
        Set(ByVal Value As Server.Group)
            _PorG = "G"
            _Group = Value
            Me.Text = Value.Name & " playlists"
        End Set
    End Property

    ''' <summary>
    ''' Switches the editor to player mode and puts the player name in the caption; reading Name
    ''' means a value must be given.
    ''' </summary>
    Public Property Player() As Server.Player
        Get
            Return _Player
        End Get
        Set(ByVal value As Server.Player)
            _PorG = "P"
            _Player = value
            Me.Text = value.Name & " playlists"
        End Set
    End Property

    ''' <summary>
    ''' Full playlist list from the caller; the dialog openers filter it by playlist type before
    ''' handing it to a dialog.
    ''' </summary>
    Public Property Playlists() As Collection
        Get
            Return _Playlists
        End Get
        Set(ByVal Value As Collection)
            _Playlists = Value
        End Set
    End Property

    ''' <summary>
    ''' Ticker list that is passed as is to the ticker dialogs.
    ''' </summary>
    Public Property Tickers() As Collection
        Get
            Return _Tickers
        End Get
        Set(ByVal Value As Collection)
            _Tickers = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading this lowers audio priorities by 50 and streaming priorities by 75 in place, for
    ''' example an audio assignment at 152 in the editor becomes 102, and then returns the editor's
    ''' own collection. Each read lowers them again, so every read has to be followed by setting the
    ''' list back, as the save handler does.
    ''' </summary>
    Public Property Assignments() As Collection
        Get
            For Each a As Server.Assignment In _Assignments
                If a.Type = AssignmentType.Audio Then
                    a.Priority = a.Priority - 50
                ElseIf a.Type = AssignmentType.MMS Then
                    a.Priority = a.Priority - 75
                End If
            Next
            Return _Assignments
        End Get
        Set(ByVal Value As Collection)
            ' A non-empty value is appended to the current collection rather than replacing it,
            ' raising audio by 50 and streaming by 75, drawing each one and tracking the lowest
            ' DBID. Passing Nothing only swaps in an empty collection, so setting Nothing and then
            ' a list replaces the contents.
            If Not Value Is Nothing Then
                For Each a As Server.Assignment In Value
                    If a.Type = AssignmentType.Audio Then
                        a.Priority = a.Priority + 50
                    ElseIf a.Type = AssignmentType.MMS Then
                        a.Priority = a.Priority + 75
                    End If
                    ' The key is the DBID as a string; a DBID already in the collection makes Add
                    ' throw and stops the loop part way.
                    _Assignments.Add(a, a.DBID)
                    TimeLineRedraw(a, False)

                    If a.DBID < minID Then minID = a.DBID
                Next
            Else
                _Assignments = New Collection
            End If
            FormatTimeLineItems()
        End Set
    End Property

    ''' <summary>
    ''' Marks the editor as having unsaved edits; the save button is enabled only when saving is
    ''' allowed, and this setter never disables it again.
    ''' </summary>
    Public Property Changed() As Boolean
        Get
            Return _Changed
        End Get
        Set(ByVal value As Boolean)
            _Changed = value
            If _Changed And _CanSave Then
                SaveToolStripButton.Enabled = True
            End If
        End Set
    End Property


    ''' <summary>
    ''' Rebuilds the bars of one assignment: it first deletes every row whose DBID matches, then,
    ''' unless the assignment is being deleted, adds new rows. If both times are midnight and all
    ''' seven weekdays are set, one row covers the whole date range; otherwise one row is added for
    ''' each matching weekday.
    ''' </summary>
    Private Sub TimeLineRedraw(ByVal ass As Server.Assignment, ByVal Deleted As Boolean)
        For Each t As Janus.Windows.TimeLine.TimeLineItem In TimeLine.Items
            Dim r As DataRow
            Dim v As DataRowView
            v = t.DataRow
            r = v.Row
            ' Matching on DBID rather than on the clicked item removes all of the assignment's
            ' daily bars at once.
            If r("DBID") = ass.DBID Then
                r.Delete()
            End If
        Next
        If Not Deleted Then
            ' Whole-day, every-day case: the end is moved one day later so the bar covers the last
            ' day as well, for example 1 to 3 March becomes a bar from 1 March 00:00 to 4 March
            ' 00:00.
            If ass.TimeFrom = New TimeSpan(0, 0, 0) And ass.TimeTo = New TimeSpan(0, 0, 0) And ass.Mondays And ass.Tuesdays And ass.Wednesdays And ass.Thursdays And ass.Fridays And ass.Saturdays And ass.Sundays Then
                Dim dr As DataRow
                dr = _dt.NewRow
                dr("DBID") = ass.DBID
                dr("DateTimeFrom") = ass.DateFrom
                dr("DateTimeTo") = ass.DateTo.AddDays(1)
                ' The label is picked by the priority band: video and audio show the playlist
                ' name, the 175 to 179 band shows the streaming channel, the video signal shows
                ' the channel name and a ticker shows its ticker. A priority outside all bands
                ' leaves the label empty.
                Select Case ass.Priority
                    Case PlaylistPriority.VideoHighest, PlaylistPriority.VideoLower, PlaylistPriority.VideoLowest, PlaylistPriority.VideoMiddle, PlaylistPriority.VideoHigher
                        dr("Display") = ass.Playlist
                    Case 150, 151, 152, 153, 154
                        dr("Display") = ass.Playlist
                    Case 175, 176, 177, 178, 179
                        dr("Display") = ass.MMSChannel
                    Case PlaylistPriority.Television
                        dr("Display") = TVChannelName(ass.TVChannel)
                    Case PlaylistPriority.Ticker
                        dr("Display") = ass.Ticker
                End Select
                dr("Priority") = ass.Priority
                dr("ToolTip") = SetToolTip(ass)
                ' Rows are only added when the toolbar toggle for this assignment type is checked;
                ' the toggle handlers redraw every assignment, so unchecking one hides its bars
                ' and checking it brings them back.
                Dim included As Boolean
                Select Case ass.Type
                    Case AssignmentType.Video
                        included = ToolStripButtonVideoIncluded.Checked
                    Case AssignmentType.Audio
                        included = ToolStripButtonAudioIncluded.Checked
                    Case AssignmentType.MMS
                        included = ToolStripButtonMMSIncluded.Checked
                    Case AssignmentType.Television
                        included = ToolStripButtonVideoSignalIncluded.Checked
                    Case AssignmentType.Ticker
                        included = ToolStripButtonTickersIncluded.Checked
                End Select
                If included Then _dt.Rows.Add(dr)
            Else
                Dim dfrom As Date
                Dim dto As Date
                dfrom = ass.DateFrom
                Dim dayFrom As Date
                Dim dayTo As Date
                dayFrom = ass.DateFrom
                dayTo = ass.DateTo
                If dfrom < TimeLine.FirstDate Then dfrom = TimeLine.FirstDate.Date
                ' The daily expansion stops at one day past the time line's last visible date,
                ' which is why the date-change handlers redraw every assignment when the visible
                ' range moves.
                If dayTo > TimeLine.LastDate.AddDays(1) Then dayTo = TimeLine.LastDate.AddDays(1)
                ' Walks day by day through the range. For example an assignment from Monday the
                ' 1st to Wednesday the 3rd on Mondays and Wednesdays, from 08:00 to 12:00, gives
                ' two bars: the 1st and the 3rd, each from 08:00 to 12:00.
                Do While dayFrom <= dayTo
                    dfrom = dayFrom
                    If (dfrom.DayOfWeek = DayOfWeek.Monday And ass.Mondays) Or _
                        (dfrom.DayOfWeek = DayOfWeek.Tuesday And ass.Tuesdays) Or _
                        (dfrom.DayOfWeek = DayOfWeek.Wednesday And ass.Wednesdays) Or _
                        (dfrom.DayOfWeek = DayOfWeek.Thursday And ass.Thursdays) Or _
                        (dfrom.DayOfWeek = DayOfWeek.Friday And ass.Fridays) Or _
                        (dfrom.DayOfWeek = DayOfWeek.Saturday And ass.Saturdays) Or _
                        (dfrom.DayOfWeek = DayOfWeek.Sunday And ass.Sundays) Then

                        ' The start is the day plus TimeFrom and the end the same day plus TimeTo,
                        ' each built from hours, minutes and seconds, so any days part of the
                        ' TimeSpan is left out.
                        dfrom = dfrom.AddHours(ass.TimeFrom.Hours)
                        dfrom = dfrom.AddMinutes(ass.TimeFrom.Minutes)
                        dfrom = dfrom.AddSeconds(ass.TimeFrom.Seconds)
                        dto = dayFrom
                        dto = dto.AddHours(ass.TimeTo.Hours)
                        dto = dto.AddMinutes(ass.TimeTo.Minutes)
                        dto = dto.AddSeconds(ass.TimeTo.Seconds)
                        ' Equal start and end times mean a full 24 hours, so the end moves to the
                        ' next day; for example 06:00 to 06:00 becomes 06:00 until 06:00 the next
                        ' day.
                        If dfrom = dto Then
                            dto = dto.AddDays(1)
                        End If
                        Dim dr As DataRow
                        dr = _dt.NewRow
                        dr("DBID") = ass.DBID
                        dr("DateTimeFrom") = dfrom
                        dr("DateTimeTo") = dto
                        Select Case ass.Priority
                            Case PlaylistPriority.VideoHighest, PlaylistPriority.VideoLower, PlaylistPriority.VideoLowest, PlaylistPriority.VideoMiddle, PlaylistPriority.VideoHigher
                                dr("Display") = ass.Playlist
                            Case 150, 151, 152, 153, 154
                                dr("Display") = ass.Playlist
                            Case 175, 176, 177, 178, 179
                                dr("Display") = ass.MMSChannel
                            Case PlaylistPriority.Television
                                dr("Display") = TVChannelName(ass.TVChannel)
                            Case PlaylistPriority.Ticker
                                dr("Display") = ass.Ticker
                        End Select
                        dr("Priority") = ass.Priority
                        dr("ToolTip") = SetToolTip(ass)
                        Dim included As Boolean
                        Select Case ass.Type
                            Case AssignmentType.Video
                                included = ToolStripButtonVideoIncluded.Checked
                            Case AssignmentType.Audio
                                included = ToolStripButtonAudioIncluded.Checked
                            Case AssignmentType.MMS
                                included = ToolStripButtonMMSIncluded.Checked
                            Case AssignmentType.Television
                                included = ToolStripButtonVideoSignalIncluded.Checked
                            Case AssignmentType.Ticker
                                included = ToolStripButtonTickersIncluded.Checked
                        End Select
                        If included Then _dt.Rows.Add(dr)
                    End If
                    dayFrom = dayFrom.AddDays(1)
                Loop
            End If
        End If
        FormatTimeLineItems()
    End Sub

    ''' <summary>
    ''' Builds a label such as "Ch 5", and when the shared channel table has a non-empty name under
    ''' the four-digit key "0005", appends it trimmed in brackets, giving "Ch 5 (News)".
    ''' </summary>
    Private Function TVChannelName(ByVal value As Double) As String
        Dim s As String = "Ch " & value
        Dim channelKey As String = Format(value, "0000")
        If _TelevisionChannels.Contains(channelKey) Then
            If _TelevisionChannels(channelKey) <> "" Then
                s = s & " (" & Trim(_TelevisionChannels(channelKey)) & ")"
            End If
        End If
        Return s
    End Function

    ''' <summary>
    ''' Colours each bar by its priority: the five steps of each band run red, orange, green,
    ''' yellow-green and yellow, the video signal is black and a ticker is blue. Any bar that has
    ''' already ended is light grey. It also copies the row's DBID into the item's Tag and the row's
    ''' tooltip into the item.
    ''' </summary>
    Private Sub FormatTimeLineItems()
        For Each ti As Janus.Windows.TimeLine.TimeLineItem In TimeLine.Items
            Dim dr As DataRow
            Dim v As DataRowView
            v = ti.DataRow
            dr = v.Row
            ' The stored integer is cast to the priority enum, so the audio and streaming cases
            ' still match on their plain numbers 150 to 179.
            Dim p As PlaylistPriority = dr("Priority")
            Dim c As Color = Color.LightGray
            Select Case p
                Case PlaylistPriority.VideoHighest
                    ' A bar counts as current up to and including its end time; after that it
                    ' turns grey, and the timer handler calls this every minute so bars change
                    ' colour as time passes.
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Red
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case PlaylistPriority.VideoHigher
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Orange
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case PlaylistPriority.VideoMiddle
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Green
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case PlaylistPriority.VideoLower
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.YellowGreen
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case PlaylistPriority.VideoLowest
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Yellow
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If

                Case 150
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Red
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case 151
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Orange
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case 152
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Green
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case 153
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.YellowGreen
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case 154
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Yellow
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If

                Case 175
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Red
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case 176
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Orange
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case 177
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Green
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case 178
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.YellowGreen
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case 179
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Yellow
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If

                Case PlaylistPriority.Television
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Black
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
                Case PlaylistPriority.Ticker
                    If Now <= ti.EndTime Then
                        ti.ItemBarFomatStyle.BackColor = Color.Blue
                    Else
                        ti.ItemBarFomatStyle.BackColor = c
                    End If
            End Select
            ' The Tag is what the item-removed handler and the selection code use to find the
            ' assignment again.
            ti.Tag = dr("DBID")
            Dim s As String = ""
            s = dr("Playlist") & " "
            ti.ToolTipText = dr("Tooltip")
        Next
    End Sub
    Private Sub NewToolStripButton_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewToolStripButton.ButtonClick
        OpenNewVideoPlaylistAssignment()
    End Sub

    Private Sub TimeLine_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeLine.DoubleClick
        OpenCurrentAssignment()
    End Sub

    ''' <summary>
    ''' Opens the playlist dialog with only the video playlists. On OK the new assignment is typed
    ''' as video, gets the next negative DBID, is added under that key and drawn, and the editor is
    ''' marked as changed.
    ''' </summary>
    Private Sub OpenNewVideoPlaylistAssignment()
        Dim f As PlaylistAssignment = New PlaylistAssignment()
        If _PorG = "P" Then
            f.Player = _Player
        Else
            f.Group = _Group
        End If
        ' Reading Playlists assumes the caller has set it; the loop needs a collection to walk.
        Dim ip As Collection = Me.Playlists
        Dim c As Collection
        c = New Collection
        For Each p As Server.Playlist In ip
            If (p.Type) = PlaylistType.Video Then
                c.Add(p)
            End If
        Next
        f.Playlists = c
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim a As Server.Assignment = f.Assignment
            a.Type = AssignmentType.Video
            minID -= 1
            a.DBID = minID
            _Assignments.Add(a, a.DBID)
            TimeLineRedraw(a, False)
            SetControls()
            Changed = True
        End If
    End Sub

    ''' <summary>
    ''' Same as the video opener but lists only audio playlists and raises the priority by 50, so
    ''' the new assignment lands in the 150 to 154 band used for drawing and is lowered again when
    ''' the list is read for saving.
    ''' </summary>
    Private Sub OpenNewAudioPlaylistAssignment()
        Dim f As PlaylistAssignment = New PlaylistAssignment()
        If _PorG = "P" Then
            f.Player = _Player
        Else
            f.Group = _Group
        End If
        Dim ip As Collection = Me.Playlists
        Dim c As Collection
        c = New Collection
        For Each p As Server.Playlist In ip
            If (p.Type) = PlaylistType.Audio Then
                c.Add(p)
            End If
        Next
        f.Playlists = c
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim a As Server.Assignment = f.Assignment
            a.Type = AssignmentType.Audio
            a.Priority = a.Priority + 50
            minID -= 1
            a.DBID = minID
            _Assignments.Add(a, a.DBID)
            TimeLineRedraw(a, False)
            SetControls()
            Changed = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the video signal dialog. The assignment it returns is stored with a new negative DBID
    ''' without any priority shift, and its type is left as the dialog set it.
    ''' </summary>
    Private Sub OpenNewTelevisionAssignment()
        Dim f As VideoSignalAssignment = New VideoSignalAssignment()
        If _PorG = "P" Then
            f.Player = _Player
        Else
            f.Group = _Group
        End If
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim a As Server.Assignment = f.Assignment
            minID -= 1
            a.DBID = minID
            _Assignments.Add(a, a.DBID)
            TimeLineRedraw(a, False)
            SetControls()
            Changed = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the streaming dialog and raises the returned priority by 75 into the 175 to 179 band
    ''' before storing it under a new negative DBID.
    ''' </summary>
    Private Sub OpenNewMMSAssignment()
        Dim f As MMSAssignment = New MMSAssignment()
        If _PorG = "P" Then
            f.Player = _Player
        Else
            f.Group = _Group
        End If
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim a As Server.Assignment = f.Assignment
            a.Priority = a.Priority + 75
            minID -= 1
            a.DBID = minID
            _Assignments.Add(a, a.DBID)
            TimeLineRedraw(a, False)
            SetControls()
            Changed = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the assignment behind the first selected bar in the dialog for its type. The row's
    ''' DBID, turned into a string, is the key into the collection; on OK the entry under that key
    ''' is replaced with the dialog's result and the bars are rebuilt.
    ''' </summary>
    Private Sub OpenCurrentAssignment()
        If TimeLine.SelectedItems.Count > 0 Then
            If TypeOf TimeLine.SelectedItems(0) Is Janus.Windows.TimeLine.TimeLineItem Then
                Dim v As Janus.Windows.TimeLine.TimeLineItem = TimeLine.SelectedItems(0)
                Dim dr As DataRow
                Dim dv As DataRowView = v.DataRow
                If dv.Row Is Nothing Then Return
                dr = dv.Row
                Dim i As Server.Assignment = _Assignments.Item(CStr(dr("dbid")))
                Select Case i.Type
                    ' Video and audio share the playlist dialog; the inner Select Case narrows the
                    ' playlists to the same type as the assignment being edited.
                    Case AssignmentType.Video, AssignmentType.Audio 'Videoteksten
                        Dim f As PlaylistAssignment = New PlaylistAssignment()
                        If _PorG = "P" Then
                            f.Player = _Player
                        Else
                            f.Group = _Group
                        End If
                        Dim ip As Collection = Me.Playlists
                        Dim c As Collection
                        c = New Collection
                        For Each p As Server.Playlist In ip
                            Select Case i.Type
                                Case AssignmentType.Video
                                    If (p.Type) = PlaylistType.Video Then
                                        c.Add(p)
                                    End If
                                Case AssignmentType.Audio
                                    If (p.Type) = PlaylistType.Audio Then
                                        c.Add(p)
                                    End If
                            End Select
                        Next
                        f.Playlists = c
                        f.Assignment = i
                        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Dim a As Server.Assignment = f.Assignment
                            If a.Type = AssignmentType.Audio Then
                                a.Priority = a.Priority + 50
                            End If

                            ' Removing and adding again puts the edited object under the same key,
                            ' and redrawing then replaces every bar with that DBID.
                            _Assignments.Remove(a.DBID)
                            _Assignments.Add(a, a.DBID)
                            TimeLineRedraw(a, False)
                            Changed = True
                        End If
                    Case AssignmentType.MMS
                        Dim f As MMSAssignment = New MMSAssignment()
                        If _PorG = "P" Then
                            f.Player = _Player
                        Else
                            f.Group = _Group
                        End If
                        f.Assignment = i
                        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Dim a As Server.Assignment = f.Assignment
                            a.Priority = a.Priority + 75
                            _Assignments.Remove(a.DBID)
                            _Assignments.Add(a, a.DBID)
                            TimeLineRedraw(a, False)
                            Changed = True
                        End If
                    Case AssignmentType.Television 'Televisie
                        Dim f As VideoSignalAssignment = New VideoSignalAssignment()
                        If _PorG = "P" Then
                            f.Player = _Player
                        Else
                            f.Group = _Group
                        End If
                        f.Assignment = i
                        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Dim a As Server.Assignment = f.Assignment
                            _Assignments.Remove(a.DBID)
                            _Assignments.Add(a, a.DBID)
                            TimeLineRedraw(a, False)
                            Changed = True
                        End If
                    Case AssignmentType.Ticker 'Ticker
                        Dim f As TickerAssignment = New TickerAssignment()
                        If _PorG = "P" Then
                            f.Player = _Player
                        Else
                            f.Group = _Group
                        End If
                        f.Tickers = Me.Tickers
                        f.Assignment = i
                        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Dim a As Server.Assignment = f.Assignment
                            _Assignments.Remove(a.DBID)
                            _Assignments.Add(a, a.DBID)
                            TimeLineRedraw(a, False)
                            Changed = True
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the assignment behind the first selected bar after a confirmation. The assignment is
    ''' found by walking the collection by position and comparing DBIDs, so the position i is also
    ''' what is removed.
    ''' </summary>
    Private Sub DeleteCurrentAssignment()
        If TimeLine.SelectedItems.Count > 0 Then
            If TypeOf TimeLine.SelectedItems(0) Is Janus.Windows.TimeLine.TimeLineItem Then
                Dim v As Janus.Windows.TimeLine.TimeLineItem = TimeLine.SelectedItems(0)
                Dim dr As DataRow
                Dim dv As DataRowView = v.DataRow
                If dv Is Nothing Then Return
                If dv.Row Is Nothing Then Return
                dr = dv.Row
                For i As Integer = 1 To _Assignments.Count
                    Dim a As Server.Assignment = _Assignments.Item(i)
                    If a.DBID = dr("dbid") Then
                        ' The placeholders are filled by type, for example a ticker named News
                        ' gives "Are you sure to delete ticker News?".
                        Dim s As String = "Are you sure to delete %1 %2?"
                        Select Case a.Type
                            Case AssignmentType.Video, AssignmentType.Audio
                                s = s.Replace("%1", "playlist")
                                s = s.Replace("%2", a.Playlist)
                            Case AssignmentType.Television 'Televisie
                                s = s.Replace("%1", "video signal")
                                s = s.Replace("%2", TVChannelName(a.TVChannel))
                            Case AssignmentType.MMS 'MMS
                                s = s.Replace("%1", "streaming video")
                                s = s.Replace("%2", a.MMSChannel)
                            Case AssignmentType.Television
                                s = s.Replace("%1", "video signal")
                                s = s.Replace("%2", a.TVChannel)
                            Case AssignmentType.Ticker
                                s = s.Replace("%1", "ticker")
                                s = s.Replace("%2", a.Ticker)
                        End Select


                        Select Case MsgBox(s, MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, ccProgramName)
                            Case MsgBoxResult.Yes
                                ' Removes by position, deletes the clicked row and then redraws
                                ' with Deleted set, which removes the assignment's other daily
                                ' bars as well.
                                _Assignments.Remove(i)
                                dr.Delete()

                                Changed = True
                                TimeLineRedraw(a, True)
                                TimeLine.SelectedItems.Clear()
                            Case MsgBoxResult.Cancel
                                SetControls()
                                Return
                        End Select
                        SetControls()
                        ' Returning here stops the walk after the first match; the collection has
                        ' just changed, so the loop must not go on.
                        Return
                    End If
                Next
            End If
        End If
    End Sub


    Private Sub OpenToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenToolStripButton.Click
        OpenCurrentAssignment()
    End Sub



    ''' <summary>
    ''' Cancelling every drag keeps bars from being moved on the time line; dates and times change
    ''' only through the dialogs.
    ''' </summary>
    Private Sub TimeLine_ItemDrag(ByVal sender As Object, ByVal e As Janus.Windows.TimeLine.ItemDragEventArgs) Handles TimeLine.ItemDrag
        e.Cancel = True
    End Sub


    ''' <summary>
    ''' Runs when the time line removes an item: the item's Tag gives the key, the assignment is
    ''' dropped from the collection, and its remaining bars are deleted.
    ''' </summary>
    Private Sub TimeLine_ItemRemoved(ByVal sender As Object, ByVal e As Janus.Windows.TimeLine.ItemEventArgs) Handles TimeLine.ItemRemoved
        Dim a As Server.Assignment = _Assignments.Item(CStr(e.Item.Tag))
        If _Assignments.Contains(a.DBID) Then
            _Assignments.Remove(a.DBID)
        End If
        TimeLineRedraw(a, True)
        SetControls()
    End Sub


    ''' <summary>
    ''' Bars are only created up to the visible range, so moving the first visible date rebuilds
    ''' every assignment.
    ''' </summary>
    Private Sub TimeLine_FirstDateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TimeLine.FirstDateChanged
        For Each a As Server.Assignment In _Assignments
            TimeLineRedraw(a, False)
        Next
    End Sub

    ''' <summary>
    ''' Moving the last visible date changes where the daily expansion stops, so every assignment is
    ''' rebuilt.
    ''' </summary>
    Private Sub TimeLine_LastDateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TimeLine.LastDateChanged
        For Each a As Server.Assignment In _Assignments
            TimeLineRedraw(a, False)
        Next
    End Sub

    Private Sub TimeLine_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TimeLine.MouseClick
        If e.Button = MouseButtons.Right Then
            MsgBox(e.GetType.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Each mouse press replaces the selection with the item under the pointer, or with nothing
    ''' when the press is not on an item, and then updates the buttons.
    ''' </summary>
    Private Sub TimeLine_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TimeLine.MouseDown
        TimeLine.SelectedItems.Clear()
        Dim c As Janus.Windows.TimeLine.TimeLineArea = TimeLine.HitTest
        If c = Janus.Windows.TimeLine.TimeLineArea.Items Then
            Dim i As Janus.Windows.TimeLine.TimeLineItem = TimeLine.GetItemAt()
            If Not i Is Nothing Then
                TimeLine.SelectedItems.Add(i)
            End If
        End If
        SetControls()
    End Sub

    ''' <summary>
    ''' With exactly one selected entry that is a time line item, the item is marked as selected;
    ''' the buttons are refreshed either way.
    ''' </summary>
    Private Sub TimeLine_SelectedItemsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TimeLine.SelectedItemsChanged
        If Not TimeLine.SelectedItems Is Nothing Then
            If TimeLine.SelectedItems.Count = 1 Then
                Dim selectedDBID As Double
                Dim selectedItemDBID As Double
                Dim ti As Janus.Windows.TimeLine.TimeLineItem
                If TypeOf TimeLine.SelectedItems(0) Is Janus.Windows.TimeLine.TimeLineItem Then
                    selectedDBID = TimeLine.SelectedItems(0).Item.Tag
                    TimeLine.SelectedItems(0).Item.Selected = True
                ElseIf TimeLine.SelectedItems.Count > 0 AndAlso TypeOf TimeLine.SelectedItems(0) Is Janus.Windows.TimeLine.TimeLineItem Then
                    selectedItemDBID = TimeLine.SelectedItems(0).Item.Tag
                    For Each ti In TimeLine.Items
                        If ti.Tag IsNot Nothing Then
                            If ti.Tag = selectedItemDBID Then
                                ti.Selected = True
                            End If
                        End If
                    Next
                End If
            End If
        End If
        SetControls()
    End Sub

    ''' <summary>
    ''' Open and Delete, on both the toolbar and the menu, are enabled only when the first selected
    ''' entry is a time line item, which is what the open and delete routines expect.
    ''' </summary>
    Private Sub SetControls()
        AddVideoPlaylistToolStripMenuItem.Enabled = True

        OpenToolStripButton.Enabled = TimeLine.SelectedItems.Count > 0 AndAlso TypeOf TimeLine.SelectedItems(0) Is Janus.Windows.TimeLine.TimeLineItem
        DeleteToolStripButton.Enabled = TimeLine.SelectedItems.Count > 0 AndAlso TypeOf TimeLine.SelectedItems(0) Is Janus.Windows.TimeLine.TimeLineItem

        OpenToolStripMenuItem.Enabled = TimeLine.SelectedItems.Count > 0 AndAlso TypeOf TimeLine.SelectedItems(0) Is Janus.Windows.TimeLine.TimeLineItem
        DeleteToolStripMenuItem.Enabled = TimeLine.SelectedItems.Count > 0 AndAlso TypeOf TimeLine.SelectedItems(0) Is Janus.Windows.TimeLine.TimeLineItem
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenCurrentAssignment()
    End Sub


    Private Sub AddVideoPlaylistToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddVideoPlaylistToolStripMenuItem.Click
        OpenNewVideoPlaylistAssignment()
    End Sub

    Private Sub AddAudioPlaylistToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddAudioPlaylistToolStripMenuItem.Click
        OpenNewAudioPlaylistAssignment()
    End Sub

    Private Sub AddMMSToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddMMSToolStripMenuItem.Click
        OpenNewMMSAssignment()
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteCurrentAssignment()
    End Sub

    ''' <summary>
    ''' Recolours the bars whenever the window is activated, so bars that ended while it was in the
    ''' background turn grey at once.
    ''' </summary>
    Private Sub AssignmentEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        FormatTimeLineItems()
    End Sub

    ''' <summary>
    ''' The Delete key deletes the selected assignment, using the same confirmation as the toolbar.
    ''' </summary>
    Private Sub AssignmentEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                If TimeLine.SelectedItems.Count > 0 Then
                    DeleteCurrentAssignment()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' On Error Resume Next lets the form finish loading even if the icon file cannot be read or a
    ''' stored setting is rejected; each failing line is skipped.
    ''' </summary>
    Private Sub AssignmentEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' The icon is looked up as icon.ico next to the running assembly and is only loaded when
        ' that file exists.
        Dim s As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        s = System.IO.Path.GetDirectoryName(s) & "\icon.ico"
        If IO.File.Exists(s) Then
            Me.Icon = New Icon(s)
        End If
        ' Restores the interval, zoom and type toggles from the shared settings, so the time line
        ' opens the way it was last left.
        Me.TimeLineBottomTierInterval = _AssignmentInterval
        Me.TimeLineIntervalSize = _AssignmentIntervalSize
        ToolStripButtonVideoIncluded.Checked = _AssignmentVideoIncluded
        ToolStripButtonAudioIncluded.Checked = _AssignmentAudioIncluded
        ToolStripButtonTickersIncluded.Checked = _AssignmentTickersIncluded
        ToolStripButtonVideoSignalIncluded.Checked = _AssignmentVideoSignalIncluded

    End Sub

    Private Sub SaveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripButton.Click
        ' The server gets the priorities on its own scale (the Assignments getter lowers audio
        ' and streaming ones in place); the editor keeps its display scale afterwards.
        Dim list As Collection = Nothing
        Try
            ' Nothing is sent without a server. A player sends 0 as group ID with its own ID, and
            ' a group sends its ID with 0 as player ID; the player is checked first.
            If Not _server Is Nothing Then
                list = Assignments
                If Not _Player Is Nothing Then
                    _server.SaveAssignments(_clientid, 0, _Player.DBID, list)
                ElseIf Not _Group Is Nothing Then
                    _server.SaveAssignments(_clientid, _Group.DBID, 0, list)
                End If
                ' The save button is disabled only when the call does not throw; after an error it
                ' stays enabled so the user can try again.
                SaveToolStripButton.Enabled = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        Finally
            ' Setting Nothing first empties the collection and setting the list back then raises
            ' the priorities to the display scale and redraws them; without that reset the setter
            ' would add the same keys a second time.
            If list IsNot Nothing Then Assignments = Nothing : Assignments = list
        End Try
    End Sub

    Private Sub DeleteToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripButton.Click
        DeleteCurrentAssignment()
    End Sub

    ''' <summary>
    ''' Builds a tooltip of up to four lines: the name chosen by priority band, the date range, the
    ''' time range unless both times are midnight, and the weekdays unless all seven are set.
    ''' </summary>
    Private Function SetToolTip(ByVal ass As Server.Assignment) As String
        Dim s As String = ""
        Select Case ass.Priority
            Case PlaylistPriority.VideoHighest, PlaylistPriority.VideoLower, PlaylistPriority.VideoLowest, PlaylistPriority.VideoMiddle, PlaylistPriority.VideoHigher
                s = ass.Playlist & vbCrLf
            Case 150, 151, 152, 153, 154
                s = ass.Playlist & vbCrLf
            Case 175, 176, 177, 178, 179
                s = ass.MMSChannel & vbCrLf
            Case PlaylistPriority.Ticker
                s = ass.Ticker & vbCrLf
            Case PlaylistPriority.Television
                s = TVChannelName(ass.TVChannel) & vbCrLf
        End Select

        s &= ass.DateFrom & " " & ass.DateTo & vbCrLf

        If ass.TimeFrom = New TimeSpan(0, 0, 0) And ass.TimeTo = New TimeSpan(0, 0, 0) Then
        Else
            s &= ass.TimeFrom.ToString & " " & ass.TimeTo.ToString & vbCrLf
        End If
        If Not (ass.Mondays And ass.Tuesdays And ass.Wednesdays And ass.Thursdays And ass.Fridays And ass.Saturdays And ass.Sundays) Then
            s &= "on "
            Dim ss As String = ""
            ' Days are listed from Monday when the system's week starts on Monday and from Sunday
            ' otherwise, as in the assignment dialogs. With a Monday start, Mondays and Fridays
            ' give "on" followed by the names of Monday and Friday, in that order.
            If DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = DayOfWeek.Monday Then
                If ass.Mondays Then ss &= WeekdayName(1, , FirstDayOfWeek.System) & ", "
                If ass.Tuesdays Then ss &= WeekdayName(2, , FirstDayOfWeek.System) & ", "
                If ass.Wednesdays Then ss &= WeekdayName(3, , FirstDayOfWeek.System) & ", "
                If ass.Thursdays Then ss &= WeekdayName(4, , FirstDayOfWeek.System) & ", "
                If ass.Fridays Then ss &= WeekdayName(5, , FirstDayOfWeek.System) & ", "
                If ass.Saturdays Then ss &= WeekdayName(6, , FirstDayOfWeek.System) & ", "
                If ass.Sundays Then ss &= WeekdayName(7, , FirstDayOfWeek.System) & ", "
            Else
                If ass.Sundays Then ss &= WeekdayName(1, , FirstDayOfWeek.Sunday) & ", "
                If ass.Mondays Then ss &= WeekdayName(2, , FirstDayOfWeek.Sunday) & ", "
                If ass.Tuesdays Then ss &= WeekdayName(3, , FirstDayOfWeek.Sunday) & ", "
                If ass.Wednesdays Then ss &= WeekdayName(4, , FirstDayOfWeek.Sunday) & ", "
                If ass.Thursdays Then ss &= WeekdayName(5, , FirstDayOfWeek.Sunday) & ", "
                If ass.Fridays Then ss &= WeekdayName(6, , FirstDayOfWeek.Sunday) & ", "
                If ass.Saturdays Then ss &= WeekdayName(7, , FirstDayOfWeek.Sunday) & ", "
            End If
            ' Every listed day is followed by ", ", so the last separator is cut off.
            If ss.EndsWith(", ") Then ss = ss.Substring(0, Len(ss) - 2)
            s &= ss
        End If
        Return s
    End Function

    ''' <summary>
    ''' A double click steps to the next finer scale: month, week, day, hour, minute. Minute has no
    ''' branch, so the finest scale stays where it is.
    ''' </summary>
    Private Sub ToolStripSplitButtonInterval_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripSplitButtonInterval.DoubleClick
        If ToolStripSplitButtonIntervalMonth.Checked Then
            Me.TimeLineBottomTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Week
        ElseIf ToolStripSplitButtonIntervalWeek.Checked Then
            Me.TimeLineBottomTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Day
        ElseIf ToolStripSplitButtonIntervalDay.Checked Then
            Me.TimeLineBottomTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Hour
        ElseIf ToolStripSplitButtonIntervalHour.Checked Then
            Me.TimeLineBottomTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Minute
        End If
    End Sub

    ''' <summary>
    ''' The clicked item's text, in lower case, picks the scale; the result is also written to the
    ''' shared setting that the load handler restores.
    ''' </summary>
    Private Sub ToolStripSplitButtonInterval_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripSplitButtonInterval.DropDownItemClicked
        Select Case e.ClickedItem.ToString.ToLower
            Case "month"
                Me.TimeLineBottomTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Month
            Case "week"
                Me.TimeLineBottomTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Week
            Case "day"
                Me.TimeLineBottomTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Day
            Case "hour"
                Me.TimeLineBottomTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Hour
            Case "minute"
                Me.TimeLineBottomTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Minute
        End Select
        AssignmentInterval = TimeLine.BottomTier.Interval
    End Sub

    ''' <summary>
    ''' A double click moves to the next larger size in the list 50, 75, 100, 125, 150, 175, 200,
    ''' 250, 500 and wraps from 500 back to 50.
    ''' </summary>
    Private Sub ToolStripSplitButtonIntervalSize_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripSplitButtonIntervalSize.DoubleClick
        If ToolStripSplitButtonIntervalSize50.Checked Then

            Me.TimeLineIntervalSize = 75


        ElseIf ToolStripSplitButtonIntervalSize75.Checked Then
            Me.TimeLineIntervalSize = 100
        ElseIf ToolStripSplitButtonIntervalSize100.Checked Then
            Me.TimeLineIntervalSize = 125
        ElseIf ToolStripSplitButtonIntervalSize125.Checked Then
            Me.TimeLineIntervalSize = 150
        ElseIf ToolStripSplitButtonIntervalSize150.Checked Then
            Me.TimeLineIntervalSize = 175
        ElseIf ToolStripSplitButtonIntervalSize175.Checked Then
            Me.TimeLineIntervalSize = 200
        ElseIf ToolStripSplitButtonIntervalSize200.Checked Then
            Me.TimeLineIntervalSize = 250
        ElseIf ToolStripSplitButtonIntervalSize250.Checked Then
            Me.TimeLineIntervalSize = 500
        ElseIf ToolStripSplitButtonIntervalSize500.Checked Then
            Me.TimeLineIntervalSize = 50
        End If
    End Sub

    Private Sub ToolStripSplitButtonIntervalSize_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripSplitButtonIntervalSize.DropDownItemClicked
        ' The item's text is converted implicitly to an Integer, for example "125"; text that is
        ' not a number makes this line throw.
        Me.TimeLineIntervalSize = e.ClickedItem.ToString
        AssignmentIntervalSize = Me.TimeLineIntervalSize
    End Sub

    ''' <summary>
    ''' Setting the bottom tier also sets the middle tier one step coarser, with minute under hour,
    ''' hour under day, day under week, week under month and month under year, checks the matching
    ''' menu item and shows the scale name on the split button.
    ''' </summary>
    Private Property TimeLineBottomTierInterval() As Janus.Windows.TimeLine.TimeLineInterval
        Get
            Return TimeLine.BottomTier.Interval
        End Get
        Set(ByVal Value As Janus.Windows.TimeLine.TimeLineInterval)
            ToolStripSplitButtonIntervalMonth.Checked = False
            ToolStripSplitButtonIntervalWeek.Checked = False
            ToolStripSplitButtonIntervalDay.Checked = False
            ToolStripSplitButtonIntervalHour.Checked = False
            ToolStripSplitButtonIntervalMinute.Checked = False
            ' The middle tier is reset to month first, so a value outside the five cases is left
            ' with month above it and no item checked.
            TimeLineMiddleTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Month
            TimeLine.BottomTier.Interval = Value
            Select Case TimeLine.BottomTier.Interval
                Case Janus.Windows.TimeLine.TimeLineInterval.Month
                    TimeLineMiddleTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Year
                    ToolStripSplitButtonIntervalMonth.Checked = True
                    ToolStripSplitButtonInterval.Text = "Month"
                Case Janus.Windows.TimeLine.TimeLineInterval.Week
                    TimeLineMiddleTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Month
                    ToolStripSplitButtonIntervalWeek.Checked = True
                    ToolStripSplitButtonInterval.Text = "Week"
                Case Janus.Windows.TimeLine.TimeLineInterval.Day
                    TimeLineMiddleTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Week
                    ToolStripSplitButtonIntervalDay.Checked = True
                    ToolStripSplitButtonInterval.Text = "Day"
                Case Janus.Windows.TimeLine.TimeLineInterval.Hour
                    TimeLineMiddleTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Day
                    ToolStripSplitButtonIntervalHour.Checked = True
                    ToolStripSplitButtonInterval.Text = "Hour"
                Case Janus.Windows.TimeLine.TimeLineInterval.Minute
                    TimeLineMiddleTierInterval = Janus.Windows.TimeLine.TimeLineInterval.Hour
                    ToolStripSplitButtonIntervalMinute.Checked = True
                    ToolStripSplitButtonInterval.Text = "Minute"
            End Select


        End Set
    End Property

    Private Property TimeLineMiddleTierInterval() As Janus.Windows.TimeLine.TimeLineInterval
        Get
            Return TimeLine.MiddleTier.Interval
        End Get
        Set(ByVal Value As Janus.Windows.TimeLine.TimeLineInterval)
            TimeLine.MiddleTier.Interval = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the time line's interval width, shows it on the split button and checks the menu item
    ''' with the same number; a size outside the nine listed values leaves every item unchecked.
    ''' </summary>
    Private Property TimeLineIntervalSize() As Integer
        Get
            Return TimeLine.IntervalSize
        End Get
        Set(ByVal Value As Integer)
            ToolStripSplitButtonIntervalSize50.Checked = False
            ToolStripSplitButtonIntervalSize75.Checked = False
            ToolStripSplitButtonIntervalSize100.Checked = False
            ToolStripSplitButtonIntervalSize125.Checked = False
            ToolStripSplitButtonIntervalSize150.Checked = False
            ToolStripSplitButtonIntervalSize175.Checked = False
            ToolStripSplitButtonIntervalSize200.Checked = False
            ToolStripSplitButtonIntervalSize250.Checked = False
            ToolStripSplitButtonIntervalSize500.Checked = False

            TimeLine.IntervalSize = Value

            ToolStripSplitButtonIntervalSize.Text = TimeLine.IntervalSize
            Select Case TimeLine.IntervalSize
                Case 50
                    ToolStripSplitButtonIntervalSize50.Checked = True
                Case 75
                    ToolStripSplitButtonIntervalSize75.Checked = True
                Case 100
                    ToolStripSplitButtonIntervalSize100.Checked = True
                Case 125
                    ToolStripSplitButtonIntervalSize125.Checked = True
                Case 150
                    ToolStripSplitButtonIntervalSize150.Checked = True
                Case 175
                    ToolStripSplitButtonIntervalSize175.Checked = True
                Case 200
                    ToolStripSplitButtonIntervalSize200.Checked = True
                Case 250
                    ToolStripSplitButtonIntervalSize250.Checked = True
                Case 500
                    ToolStripSplitButtonIntervalSize500.Checked = True
            End Select
        End Set
    End Property


    Private Sub NewPlaylistToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewVideoPlaylistToolStripMenuItem.Click
        OpenNewVideoPlaylistAssignment()
    End Sub

    Private Sub NewAudioToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewAudioPlaylistToolStripMenuItem.Click
        OpenNewAudioPlaylistAssignment()
    End Sub

    Private Sub NewTelevisionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewTelevisionToolStripMenuItem.Click
        OpenNewTelevisionAssignment()
    End Sub

    Private Sub AddTelevisionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddVideoSignalToolStripMenuItem.Click
        OpenNewTelevisionAssignment()
    End Sub

    Private Sub AddTickerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddTickerToolStripMenuItem.Click
        OpenNewTickerAssignment()
    End Sub

    ''' <summary>
    ''' Opens the ticker dialog with the ticker list and stores the result under a new negative DBID
    ''' without a priority shift.
    ''' </summary>
    Private Sub OpenNewTickerAssignment()
        Dim f As TickerAssignment = New TickerAssignment()
        If _PorG = "P" Then
            f.Player = _Player
        Else
            f.Group = _Group
        End If
        f.Tickers = Me.Tickers
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim a As Server.Assignment = f.Assignment
            minID -= 1
            a.DBID = minID
            _Assignments.Add(a, a.DBID)
            TimeLineRedraw(a, False)
            SetControls()
            Changed = True
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer while recolouring, so ticks cannot overlap, and swallows errors so the
    ''' Finally part always runs. It then sets the next tick to the next whole minute: at
    ''' 10:15:42.300 the wait is (60 - 42) * 1000 - 300 = 17700 ms.
    ''' </summary>
    Private Sub TimerRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRefresh.Tick
        Try
            TimerRefresh.Stop()
            FormatTimeLineItems()
        Catch ex As Exception

        Finally
            Dim t As Date = Now
            Dim i As Double = 60 - t.Second
            i = i * 1000 'miliseconds
            i = i - t.Millisecond
            ' Guard that keeps the interval from going negative; a negative value would make the
            ' interval assignment throw.
            If i < 0 Then i = 1000
            TimerRefresh.Interval = i
            TimerRefresh.Start()
        End Try

    End Sub
    Private Sub NewTickerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewTickerToolStripMenuItem.Click
        OpenNewTickerAssignment()
    End Sub

    Private Sub btnDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAll.Click
        DeleteAllAssignments()
    End Sub

    ''' <summary>
    ''' Deletes every bar and every assignment after one confirmation and marks the editor as
    ''' changed, so the next save sends an empty list.
    ''' </summary>
    Private Sub DeleteAllAssignments()
        If TimeLine.Items.Count > 0 Then
            Dim s As String = "Are you sure to delete all assignments?"
            Select Case MsgBox(s, MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, ccProgramName)
                Case MsgBoxResult.Yes
                    TimeLine.Items.Clear()
                    ' the list that is saved goes with the bars
                    _Assignments.Clear()
                    Changed = True
                Case MsgBoxResult.Cancel
                    SetControls()
                    Return
            End Select
            SetControls()
        End If
    End Sub



    ''' <summary>
    ''' Redraws every assignment so that its bars follow the video toggle; TimeLineRedraw reads the
    ''' toggle state for each row it adds.
    ''' </summary>
    Private Sub ToolStripButtonVideoIncluded_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonVideoIncluded.Click
        For Each a As Server.Assignment In _Assignments
            TimeLineRedraw(a, False)
        Next
    End Sub

    ''' <summary>
    ''' Redraws every assignment so that audio bars follow the audio toggle.
    ''' </summary>
    Private Sub ToolStripButtonAudioIncluded_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAudioIncluded.Click
        For Each a As Server.Assignment In _Assignments
            TimeLineRedraw(a, False)
        Next
    End Sub

    ''' <summary>
    ''' Redraws every assignment so that ticker bars follow the ticker toggle.
    ''' </summary>
    Private Sub ToolStripButtonTickersIncluded_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonTickersIncluded.Click
        For Each a As Server.Assignment In _Assignments
            TimeLineRedraw(a, False)
        Next
    End Sub

    ''' <summary>
    ''' Redraws every assignment so that video signal bars follow their toggle.
    ''' </summary>
    Private Sub ToolStripButtonVideoSignalIncluded_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonVideoSignalIncluded.Click
        For Each a As Server.Assignment In _Assignments
            TimeLineRedraw(a, False)
        Next
    End Sub

    ''' <summary>
    ''' Redraws every assignment so that streaming bars follow the streaming toggle.
    ''' </summary>
    Private Sub ToolStripButtonMMSIncluded_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMMSIncluded.Click
        For Each a As Server.Assignment In _Assignments
            TimeLineRedraw(a, False)
        Next
    End Sub

    Private Sub NewMMSToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewMMSToolStripMenuItem.Click
        OpenNewMMSAssignment()
    End Sub

End Class
