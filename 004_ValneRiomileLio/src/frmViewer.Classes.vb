' Drives three parts of the viewer's playback: a ticker window, per-assignment-type player layers,
' and the scheduler that turns a stored schedule into playable items. A clsPlayerLayer holds the
' playlist and items for one assignment type and builds its own clsScheduler, whose one-shot
' playlist timer starts as soon as it is constructed. For video and PowerPoint schedules,
' clsScheduler.StartPlaylist stores the schedule on the matching layer of myViewer and builds the
' items with BuildPlaylistItems. It then passes them to a CopyFilesThread running on a
' low-priority background thread; ticker, television and MMS schedules go straight to
' myViewer.StartPlaylist. All classes share the global myViewer, myPlayer, myLogging,
' myLocalDatabase and myServer objects, so those must exist before these methods do useful work.
Imports System.IO
Imports ValneRio.MileLio.Server
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Timers
Imports WMPLib


Partial Public Class frmViewer
    Inherits System.Windows.Forms.Form

#Region "Classes"

    Partial Public Class clsTicker

        ''' <summary>
        ''' Creates a new ticker form, places it on the monitor chosen by DisplayMonitor, copies the
        ''' ticker style from Schedule and shows it modally; because ShowDialog blocks, Start
        ''' returns only after the ticker form is closed or disposed.
        ''' </summary>
        Public Sub Start()
            myLogging.LogDebug("ppTicker clsTicker.Start")

            ' A fresh form is created on every call, replacing whatever _ppticker held before.
            _ppticker = New frmTicker

            ' Zero size and TopMost are set before positioning; the real height is taken later
            ' from Ticker1 in PrepareTicker.
            With _ppticker
                .Left = 0
                .Top = 0
                .Width = 0
                .Height = 0
                .TopMost = True
            End With

            ' Counts screens in the order Screen.AllScreens returns them, starting at 1, so the
            ' count identifies the first or second enumerated screen.
            Dim screenCount As Double = 0

            ' DisplayMonitor 1 takes the first enumerated screen and 2 the second; any other value
            ' leaves ScreenXmin, ScreenYmin, ScreenXmax and ScreenYmax as they were.
            Select Case myPlayer.Player.DisplayMonitor
                Case 1

                    For Each sc As Screen In Screen.AllScreens
                        screenCount += 1
                        If screenCount = 1 Then
                            ScreenXmin = sc.Bounds.Left
                            ScreenYmin = sc.Bounds.Top
                            ' Xmax and Ymax hold width and height rather than edges: a screen with
                            ' Bounds Left 1920, Top 0, Right 3840, Bottom 1080 gives ScreenXmin
                            ' 1920, ScreenYmin 0, ScreenXmax 1920, ScreenYmax 1080.
                            ScreenXmax = (sc.Bounds.Right - sc.Bounds.Left)
                            ScreenYmax = (sc.Bounds.Bottom - sc.Bounds.Top)
                        End If
                    Next

                Case 2

                    For Each sc As Screen In Screen.AllScreens
                        screenCount += 1
                        ' With only one screen attached this test never matches, so case 2 keeps
                        ' the previous area values.
                        If screenCount = 2 Then
                            ScreenXmin = sc.Bounds.Left
                            ScreenYmin = sc.Bounds.Top
                            ScreenXmax = (sc.Bounds.Right - sc.Bounds.Left)
                            ScreenYmax = (sc.Bounds.Bottom - sc.Bounds.Top)
                        End If
                    Next

            End Select

            ' On monitor 2, the WindowTop, WindowLeft, WindowWidth and WindowHeight config
            ' settings override the screen bounds one by one; a missing setting leaves its value
            ' unchanged.
            If myPlayer.Player.DisplayMonitor = 2 Then
                Dim p As String
                ' Appending an empty string turns a Nothing result into an empty string, so the
                ' emptiness check covers both.
                p = myLogging.GetConfigFileSetting(_configfile, "WindowTop") & ""
                If p <> "" Then
                    ' The setting is parsed as Double, then rounded by CInt, so "12.6" becomes 13
                    ' and "12.5" becomes 12 because of banker's rounding.
                    ScreenYmin = CInt(CDbl(p))
                End If
                p = myLogging.GetConfigFileSetting(_configfile, "WindowLeft") & ""
                If p <> "" Then
                    ScreenXmin = CInt(CDbl(p))
                End If
                p = myLogging.GetConfigFileSetting(_configfile, "WindowWidth") & ""
                If p <> "" Then
                    ScreenXmax = CInt(CDbl(p))
                End If
                p = myLogging.GetConfigFileSetting(_configfile, "WindowHeight") & ""
                If p <> "" Then
                    ScreenYmax = CInt(CDbl(p))
                End If
            End If

            ' Only Left and Top come from the computed area here; Top is later overwritten by
            ' PrepareTicker.
            With _ppticker
                .Left = ScreenXmin
                .Top = ScreenYmin
                .ShowIcon = False
                .ShowInTaskbar = False
                .Icon = myViewer.Icon
                .Text = myViewer.Text
                ' The ticker form and its control reuse the viewer's context menu, so
                ' right-clicking the ticker shows the same menu as the viewer.
                .ContextMenuStrip = myViewer.ContextMenuStrip1
                .Ticker1.ContextMenuStrip = myViewer.ContextMenuStrip1
                .Ticker1.TickerText = Schedule.TickerText
                .Ticker1.TickerBackground = Schedule.TickerBackColor
                .Ticker1.TickerForeGround = Schedule.TickerFontColor
                .Ticker1.FontFamily = Schedule.TickerFont
                .Ticker1.TickerLocation = Schedule.TickerLocation
                .Ticker1.FontSize = Schedule.TickerSize
                .Ticker1.Speed = Schedule.TickerSpeed
                .Ticker1.Direction = Schedule.TickerDirection
                ' PrepareTicker must run before AnimateTicker: it stops animation and sizes the
                ' form from the control before animation restarts.
                PrepareTicker()
                AnimateTicker()
                .BringToFront()
                ' Modal display blocks this thread until the ticker form is closed, for example
                ' after Stop disposes it.
                .ShowDialog()
            End With

        End Sub
        ''' <summary>
        ''' Re-applies the style settings from Schedule to the running ticker without recreating the
        ''' form; the ticker text is not touched here, and a missing Schedule, form or control makes
        ''' it return silently.
        ''' </summary>
        Public Sub ResetProperties()
            If Schedule Is Nothing Then Exit Sub
            If _ppticker Is Nothing Then Exit Sub

            If _ppticker.Ticker1 Is Nothing Then Exit Sub

            With _ppticker
                .Ticker1.TickerBackground = Schedule.TickerBackColor
                .Ticker1.TickerForeGround = Schedule.TickerFontColor
                .Ticker1.FontFamily = Schedule.TickerFont
                .Ticker1.TickerLocation = Schedule.TickerLocation
                .Ticker1.FontSize = Schedule.TickerSize
                .Ticker1.Speed = Schedule.TickerSpeed
                .Ticker1.Direction = Schedule.TickerDirection
            End With
        End Sub
        ''' <summary>
        ''' Raises the existing ticker form; any exception, such as one from a disposed form, is
        ''' swallowed.
        ''' </summary>
        Public Sub BringToFront()
            Try
                If _ppticker Is Nothing = False Then
                    myLogging.LogDebug("ppTicker clsTicker.bringtofront")
                    _ppticker.BringToFront()
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Hides and disposes the ticker form, which ends the modal ShowDialog in Start; the field
        ''' still refers to the disposed instance until the next Start replaces it.
        ''' </summary>
        Public Sub [Stop]()
            If _ppticker Is Nothing = False Then
                myLogging.LogDebug("ppTicker clsticker.stop")
                With _ppticker
                    .Visible = False
                    .Hide()
                    .Dispose()
                End With
            End If
        End Sub
        ''' <summary>
        ''' Sizes and places the ticker form from its control: animation is switched off first, then
        ''' the form height follows Ticker1 and the form sits against the viewer's bottom edge.
        ''' </summary>
        Private Sub PrepareTicker()
            With _ppticker
                .TopMost = True
                .Ticker1.Animate(False, _ppticker)
                .Height = _ppticker.Ticker1.Height
                ' The ticker's bottom aligns with the viewer's: a viewer Bottom of 1080 and a
                ' ticker height of 60 give Top 1020, replacing the ScreenYmin value set in Start.
                .Top = myViewer.Bottom - _ppticker.Height
                ' The control width follows whatever width the form has at this point.
                .Ticker1.Width = _ppticker.Width
            End With
        End Sub
        ''' <summary>
        ''' Starts the ticker control's animation, passing the form as the second argument.
        ''' </summary>
        Public Sub AnimateTicker()
            With _ppticker
                .Ticker1.Animate(True, _ppticker)
            End With
        End Sub
        ''' <summary>
        ''' Reads and writes the form's own TickerText rather than Ticker1's; using it while
        ''' _ppticker is Nothing raises a NullReferenceException.
        ''' </summary>
        Public Property TickerText() As String
            Get
                Return _ppticker.TickerText
            End Get
            Set(ByVal value As String)
                With _ppticker
                    .TickerText = value
                End With
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Holds the state of one playback layer: its assignment type, the schedule currently assigned,
    ''' that schedule's built items and a scheduler tied to the same type.
    ''' </summary>
    Public Class clsPlayerLayer
        Private _AssignmentType As AssignmentType
        Private _Scheduler As clsScheduler
        Public Playlist As clsLocalDatabase.Schedule
        Public PlaylistItems As Collection
        Public NextPlaylist As clsLocalDatabase.Schedule
        Public UpdatedPlaylist As Boolean
        Public UpdatedPlaylistItems As Boolean
        Private _TickerText As String

        ''' <summary>
        ''' Creating the layer creates its scheduler, whose playlist timer starts immediately with a
        ''' 5000 ms interval.
        ''' </summary>
        Public Sub New(ByVal AssignmentType As AssignmentType)
            _AssignmentType = AssignmentType
            _Scheduler = New clsScheduler(AssignmentType)
        End Sub
        Public Property Scheduler() As clsScheduler
            Get
                Return _Scheduler
            End Get
            Set(ByVal value As clsScheduler)
                _Scheduler = value
            End Set
        End Property

        ''' <summary>
        ''' Activates the first slide show window, using Office's 1-based collection index, only
        ''' when a PowerPoint instance exists, myPowerpointRunning is set and at least one slide
        ''' show window is open.
        ''' </summary>
        Public Sub ActivatePowerPoint()
            If myViewer.myPowerPoint Is Nothing = False Then
                If myPowerpointRunning Then
                    If myViewer.myPowerPoint.SlideShowWindows.Count > 0 Then
                        myViewer.myPowerPoint.SlideShowWindows(1).Activate()
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Only for the ValneRioViewer program type: a first pass looks for a process named DW20,
        ''' and only if one is found does a second pass kill every POWERPNT and DW20 process and
        ''' clear myPowerpointRunning. Any error is swallowed.
        ''' </summary>
        Public Sub KillPowerPoint()
            Try
                If myPlayer.Player Is Nothing Then Exit Sub
                If myPlayer.Player.ProgramType = Server.ProgramType.ValneRioViewer Then
                    Dim Running As Boolean
                    For Each p As Process In Process.GetProcesses
                        If p.ProcessName = "DW20" Then
                            Running = True
                            Exit For
                        End If
                    Next
                    If Running Then
                        For Each p As Process In Process.GetProcesses
                            If p.ProcessName = "POWERPNT" Then
                                p.Kill()
                            ElseIf p.ProcessName = "DW20" Then
                                p.Kill()
                            End If
                        Next
                        myPowerpointRunning = False

                    End If
                End If
            Catch
            End Try
        End Sub
        ''' <summary>
        ''' Disposes the scheduler and clears the reference, so a second call does nothing; errors
        ''' are swallowed.
        ''' </summary>
        Public Sub Dispose()
            Try
                If _Scheduler Is Nothing = False Then
                    _Scheduler.Dispose()
                    _Scheduler = Nothing
                End If
            Catch
            End Try
        End Sub
        ''' <summary>
        ''' Forwards the ticker text to the viewer form; when myViewer is Nothing the getter returns
        ''' Nothing and the setter does nothing.
        ''' </summary>
        Public Property TickerText() As String
            Get
                If myViewer Is Nothing = False Then
                    Return myViewer.TickerText
                End If
            End Get
            Set(ByVal value As String)
                If myViewer Is Nothing = False Then
                    myViewer.TickerText = value
                End If
            End Set
        End Property
    End Class
    Partial Public Class clsScheduler

        ''' <summary>
        ''' Declared WithEvents so Handles clauses can bind to its Elapsed event; AutoReset is
        ''' False, so each Start produces only one tick.
        ''' </summary>
        Private WithEvents _tmrPlaylists As System.Timers.Timer
        Private _AssignmentType As AssignmentType

        ''' <summary>
        ''' Holds the copy thread started by StartPlaylist; starting a new playlist or stopping
        ''' aborts the previous one.
        ''' </summary>
        Private _DownloadThread As Thread
        Private _Downloading As Boolean = False
        Private _StartedSince As DateTime = DateTime.UtcNow

        Public Property Downloading() As Boolean
            Get
                Return _Downloading
            End Get
            Set(ByVal value As Boolean)
                _Downloading = value
            End Set
        End Property
        ''' <summary>
        ''' Starts a one-shot timer of 5000 ms; setting Enabled and calling Start both start the
        ''' timer.
        ''' </summary>
        Public Sub New(ByVal AssignmentType As AssignmentType)
            _AssignmentType = AssignmentType
            _tmrPlaylists = New System.Timers.Timer
            With _tmrPlaylists
                .AutoReset = False
                .Interval = 5000
                .Enabled = True
                .Start()
            End With
        End Sub
        ''' <summary>
        ''' Aborts the copy thread before tearing down the timer, and clears both references so
        ''' repeated calls are harmless; errors are swallowed.
        ''' </summary>
        Public Sub Dispose()
            Try
                If _DownloadThread Is Nothing = False Then
                    _DownloadThread.Abort()
                    _DownloadThread = Nothing
                End If

                If _tmrPlaylists Is Nothing = False Then
                    _tmrPlaylists.Enabled = False
                    _tmrPlaylists.Stop()
                    _tmrPlaylists.Dispose()
                    _tmrPlaylists = Nothing
                End If
            Catch
            End Try
        End Sub
        ''' <summary>
        ''' Interval in milliseconds of the playlist timer; accessing it after Dispose raises a
        ''' NullReferenceException because the timer reference is Nothing.
        ''' </summary>
        Public Property TimerInterval() As Double
            Get
                Return _tmrPlaylists.Interval
            End Get
            Set(ByVal value As Double)
                _tmrPlaylists.Interval = value
            End Set
        End Property
        ''' <summary>
        ''' The parameter named _AssignmentType shadows the field of the same name, so every use
        ''' below refers to the argument. Types other than the five handled cases do nothing.
        ''' </summary>
        Public Sub StartPlaylist(ByVal _AssignmentType As AssignmentType, ByVal Schedule As clsLocalDatabase.Schedule)
            Try
                myLogging.LogDebug("StartPlaylist")
                If myViewer Is Nothing Then
                    Exit Sub
                End If
                ' Videos use VideoLayer and PowerPoint uses AudioLayer; both branches abort any
                ' running copy, build the items and start a new copy thread, while the other types
                ' only set their layer's Playlist and hand off to the viewer.
                Select Case _AssignmentType
                    Case AssignmentType.Videos
                        ' The aborted thread's reference is not cleared here; it is replaced when
                        ' the new thread is created.
                        If _DownloadThread Is Nothing = False Then
                            _DownloadThread.Abort()
                            _Downloading = False
                        End If
                        If myViewer Is Nothing Then Exit Sub
                        If myViewer.VideoLayer Is Nothing Then Exit Sub
                        myViewer.VideoLayer.Playlist = Schedule
                        myLogging.LogDebug("StartPlaylist buildplaylistitems")
                        Dim PlaylistItems As Collection = BuildPlaylistItems(_AssignmentType, Schedule)
                        ' The viewer and layer are checked again after the build, which can query
                        ' the server, before the items are stored.
                        If myViewer Is Nothing Then Exit Sub
                        If myViewer.VideoLayer Is Nothing Then Exit Sub
                        myViewer.VideoLayer.PlaylistItems = PlaylistItems
                        myLogging.LogDebug("StartPlaylist built " & PlaylistItems.Count)
                        ' An empty list is logged and clears the layer's Playlist, but a copy
                        ' thread is still started with the empty collection.
                        If PlaylistItems.Count = 0 Then
                            myLogging.LogEvent("Playlist " & Schedule.Name & " contains no files that can be played back at this time.", EventLogEntryType.Error)
                            myViewer.VideoLayer.Playlist = Nothing
                        End If
                        ' Setting PlaylistItems on the copy job removes expired items from this
                        ' same collection object, so the layer's PlaylistItems loses them too.
                        Dim cft As New CopyFilesThread
                        cft.Parent = Me
                        cft.AssignmentType = _AssignmentType
                        cft.Schedule = Schedule
                        cft.PlaylistItems = PlaylistItems
                        cft.CopyLocal = Schedule.CopyLocal
                        _DownloadThread = New Thread(AddressOf cft.StartThread)
                        ' Lowest priority and background status keep copying from competing with
                        ' playback and from keeping the process alive at exit.
                        _DownloadThread.Priority = ThreadPriority.Lowest
                        _DownloadThread.IsBackground = True
                        _DownloadThread.Start()
                        _Downloading = True

                    Case AssignmentType.PowerPoint
                        If _DownloadThread Is Nothing = False Then
                            _DownloadThread.Abort()
                            _Downloading = False
                        End If
                        If myViewer Is Nothing Then Exit Sub
                        If myViewer.AudioLayer Is Nothing Then Exit Sub
                        myViewer.AudioLayer.Playlist = Schedule
                        Dim PlaylistItems As Collection = BuildPlaylistItems(_AssignmentType, Schedule)
                        If myViewer Is Nothing Then Exit Sub
                        If myViewer.AudioLayer Is Nothing Then Exit Sub
                        myViewer.AudioLayer.PlaylistItems = PlaylistItems
                        If PlaylistItems.Count = 0 Then
                            myLogging.LogEvent("Playlist " & Schedule.Name & " contains no files that can be played back at this time.", EventLogEntryType.Error)
                            myViewer.AudioLayer.Playlist = Nothing
                        End If
                        Dim cft As New CopyFilesThread
                        cft.Parent = Me
                        cft.AssignmentType = _AssignmentType
                        cft.Schedule = Schedule
                        cft.PlaylistItems = PlaylistItems
                        cft.CopyLocal = Schedule.CopyLocal
                        _DownloadThread = New Thread(AddressOf cft.StartThread)
                        _DownloadThread.Priority = ThreadPriority.Lowest
                        _DownloadThread.IsBackground = True
                        _DownloadThread.Start()
                        _Downloading = True
                    ' Ticker, television and MMS schedules need no file copying: the layer records
                    ' the schedule and the viewer starts it directly.
                    Case AssignmentType.Ticker
                        myViewer.TickerLayer.Playlist = Schedule

                        myViewer.StartPlaylist(_AssignmentType, Schedule)
                    Case AssignmentType.Television
                        myViewer.TelevisionLayer.Playlist = Schedule
                        myViewer.StartPlaylist(_AssignmentType, Schedule)
                    Case AssignmentType.MMS
                        myViewer.MMSLayer.Playlist = Schedule
                        myViewer.StartPlaylist(_AssignmentType, Schedule)
                End Select

            Catch ex As Exception
                ' Callers receive a plain Exception with only the original message.
                Throw New Exception(ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Aborts and clears the copy thread, then asks the viewer to stop this type with True as
        ''' the second argument; the parameter again shadows the field.
        ''' </summary>
        Public Sub StopPlaylist(ByVal _AssignmentType As AssignmentType)
            If _DownloadThread Is Nothing = False Then
                _DownloadThread.Abort()
                _DownloadThread = Nothing
                _Downloading = False
            End If

            If myViewer Is Nothing Then Exit Sub
            myViewer.StopPlaylist(_AssignmentType, True)


        End Sub
        ''' <summary>
        ''' Restarts playback of one type with just the given item: the current playback is stopped
        ''' with False, the layer's schedule becomes the current playlist and a one-item collection
        ''' becomes the current items. Errors are only logged.
        ''' </summary>
        Private Sub StartPlaylistFirstFileReady(ByVal _AssignmentType As AssignmentType, ByVal Schedule As clsLocalDatabase.Schedule, ByVal Item As clsLocalDatabase.PlaylistItemDetail)
            Try
                If myViewer Is Nothing Then Exit Sub
                Try
                    ' A failure while stopping is ignored so the restart can still proceed.
                    myViewer.StopPlaylist(_AssignmentType, False)
                Catch ex As Exception
                End Try

                Dim playlistItem As New Collection
                playlistItem.Add(Item)

                Select Case _AssignmentType
                    Case AssignmentType.Videos
                        ' Only Videos and PowerPoint update CurrentPlaylist; for other types the
                        ' viewer keeps its current playlist and only the items change.
                        myViewer.CurrentPlaylist(_AssignmentType) = myViewer.VideoLayer.Playlist

                    Case AssignmentType.PowerPoint
                        myViewer.CurrentPlaylist(_AssignmentType) = myViewer.AudioLayer.Playlist

                End Select
                myLogging.LogDebug("Set CurrentPlaylist StartPlaylistFirstFileReady myViewer.PresentationLayer.Playlist ")
                myViewer.CurrentPlaylistItems(_AssignmentType) = playlistItem
                myViewer.StartPlaylist(_AssignmentType, Schedule)

            Catch ex As Exception
                If myLogging Is Nothing = False Then
                    myLogging.LogDebug("Error StartPlaylistFirstFileReady: " & ex.Message)
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Adds the item to the running playback only when the viewer has a current playlist for
        ''' this type with the same PlaylistID as the schedule; items arriving for a replaced
        ''' playlist are dropped.
        ''' </summary>
        Private Sub StartPlaylistFileReady(ByVal _AssignmentType As AssignmentType, ByVal Schedule As clsLocalDatabase.Schedule, ByVal Item As clsLocalDatabase.PlaylistItemDetail)
            If myViewer Is Nothing = False Then
                If myViewer.CurrentPlaylist(_AssignmentType) Is Nothing = False Then
                    If Schedule.PlaylistID = myViewer.CurrentPlaylist(_AssignmentType).PlaylistID Then
                        myViewer.AddPlayListItem(_AssignmentType, Item)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Builds a Collection of PlaylistItemDetail for the schedule's playlist, and only while
        ''' the server is connected; otherwise the result is empty. Each matching playlist's result
        ''' is passed through RandomizePlaylistItems before it is returned.
        ''' </summary>
        Public Function BuildPlaylistItems(ByVal AssignmentType As AssignmentType, ByVal value As clsLocalDatabase.Schedule) As Collection
            Try
                Dim Items As New Collection
                Dim Item As clsLocalDatabase.PlaylistItemDetail
                For Each _Playlist As Playlist In myLocalDatabase.Playlists
                    If value.PlaylistID = _Playlist.DBID Then
                        ' Cache lookups happen only when folder synchronization is on and both the
                        ' remote and local folder settings are non-empty.
                        Dim willCopy As Boolean = False
                        If myPlayer.Player Is Nothing = False Then
                            If myPlayer.Player.FolderSynchronization Then
                                If myPlayer.Player.RemoteFolder.Length > 0 And myPlayer.Player.LocalFolder.Length > 0 Then
                                    willCopy = True
                                End If
                            End If
                        End If
                        If myServer.Connected Then
                            Select Case _Playlist.Selection
                                Case PlaylistSelection.Files 'Files
                                    For Each _item As PlaylistItem In myLocalDatabase.PlaylistItems
                                        If _item.PlaylistID = _Playlist.DBID Then
                                            Try
                                                Item = New clsLocalDatabase.PlaylistItemDetail
                                                Item.AssignmentType = AssignmentType
                                                Item.RemoteFilename = _item.FileName
                                                If _item.FileName.ToUpper.StartsWith("HTTP://") Then
                                                    Item.LocalFilename = _item.FileName
                                                End If
                                                Item.Expiration = _item.Expiration
                                                ' Without CopyLocal the item plays from its remote
                                                ' path; with CopyLocal the item is only flagged
                                                ' Cached when copying applies and the file is
                                                ' already in the cache.
                                                If _Playlist.CopyLocal = False Then
                                                    Item.LocalFilename = Item.RemoteFilename
                                                Else
                                                    If willCopy Then
                                                        If myIO.FileInCache(Item.RemoteFilename) Then
                                                            Item.Cached = True
                                                        End If
                                                    End If

                                                End If
                                                Item.Sequence = _item.Sequence
                                                ' PlayerType is computed by the detail class; items
                                                ' it reports as Unknown are skipped with a warning
                                                ' instead of being added.
                                                If Item.PlayerType <> clsLocalDatabase.PlaylistItemDetail.ePlayerType.Unknown Then
                                                    Items.Add(Item)
                                                Else
                                                    myLogging.LogEvent("The extension of file " & Item.RemoteFilename & " cannot be handled at this time. Skipping file.", EventLogEntryType.Warning)
                                                End If

                                            Catch ex As Exception
                                                myLogging.LogEvent("Failed to copy file " & Item.RemoteFilename & ": " & ex.Message, EventLogEntryType.Error)
                                            End Try

                                        End If
                                    Next

                                Case PlaylistSelection.Folder 'Folder
                                    Dim newestModified As New DateTime(1900, 1, 1)
                                    ' The sequence counter runs across all folders of the playlist
                                    ' and advances for every file, added or not: folders of 3 and
                                    ' 2 files give sequences 1 to 5.
                                    Dim seq As Double = 0
                                    For Each _item As PlaylistItem In myLocalDatabase.PlaylistItems
                                        If _item.PlaylistID = _Playlist.DBID Then
                                            Dim di As IODirectoryInfo
                                            ' AllFolderFiles asks the server for a recursive
                                            ' listing; the other modes list only the folder
                                            ' itself.
                                            If _Playlist.FolderFiles = PlaylistFolderFiles.AllFolderFiles Then ' alle bestanden inc subfolders
                                                di = _server.FolderInfo(myServer._clientid, _item.Folder, True)
                                            Else
                                                di = _server.FolderInfo(myServer._clientid, _item.Folder, False)
                                            End If
                                            If di.Exists Then
                                                Dim fi As IOFileInfo

                                                For Each fi In di.GetFiles
                                                    seq += 1
                                                    ' CurrentFolderFiles and AllFolderFiles both add
                                                    ' every listed file; they differ only in whether
                                                    ' subfolders were listed.
                                                    If _Playlist.FolderFiles = PlaylistFolderFiles.CurrentFolderFiles Or _Playlist.FolderFiles = PlaylistFolderFiles.AllFolderFiles Then ' bestanden inc subfolders
                                                        Try
                                                            Item = New clsLocalDatabase.PlaylistItemDetail
                                                            Item.AssignmentType = AssignmentType
                                                            Item.RemoteFilename = fi.FullName
                                                            Item.Expiration = _item.Expiration
                                                            If _Playlist.CopyLocal = False Then
                                                                Item.LocalFilename = Item.RemoteFilename
                                                            Else
                                                                If willCopy Then
                                                                    If myIO.FileInCache(Item.RemoteFilename) Then
                                                                        Item.Cached = True
                                                                    End If
                                                                End If
                                                            End If
                                                            Item.Sequence = seq
                                                            Item.LastModified = fi.LastWriteTimeUTC
                                                            If Item.PlayerType <> clsLocalDatabase.PlaylistItemDetail.ePlayerType.Unknown Then
                                                                Items.Add(Item)
                                                            Else
                                                                myLogging.LogEvent("The extension of file " & Item.RemoteFilename & " cannot be handled at this time. Skipping file.", EventLogEntryType.Warning)
                                                            End If

                                                        Catch ex As Exception
                                                            myLogging.LogEvent("Failed to copy file " & Item.RemoteFilename & ": " & ex.Message, EventLogEntryType.Error)
                                                        End Try
                                                    End If
                                                    ' NewestFile keeps at most one item: each file newer
                                                    ' than the newest accepted one replaces Items with a
                                                    ' new collection, and newestModified, shared across
                                                    ' folders, moves forward only when the file's type
                                                    ' is playable.
                                                    If _Playlist.FolderFiles = PlaylistFolderFiles.NewestFile Then ' nieuwste bestand
                                                        Try
                                                            If newestModified < fi.LastWriteTimeUTC Then
                                                                ' Items is replaced before the type check, so a
                                                                ' newer file of unknown type leaves Items empty
                                                                ' until a later file newer than the last accepted
                                                                ' one is found.
                                                                Items = New Collection
                                                                Item = New clsLocalDatabase.PlaylistItemDetail
                                                                Item.AssignmentType = AssignmentType
                                                                Item.RemoteFilename = fi.FullName
                                                                Item.Expiration = _item.Expiration
                                                                If _Playlist.CopyLocal = False Then
                                                                    Item.LocalFilename = Item.RemoteFilename
                                                                Else
                                                                    If willCopy Then
                                                                        If myIO.FileInCache(Item.RemoteFilename) Then
                                                                            Item.Cached = True
                                                                        End If
                                                                    End If
                                                                End If
                                                                Item.Sequence = 1
                                                                Item.LastModified = fi.LastWriteTimeUTC
                                                                If Item.PlayerType <> clsLocalDatabase.PlaylistItemDetail.ePlayerType.Unknown Then
                                                                    Items.Add(Item)
                                                                    newestModified = fi.LastWriteTimeUTC
                                                                Else
                                                                    myLogging.LogEvent("The extension of file " & Item.RemoteFilename & " cannot be handled at this time. Skipping file. ", EventLogEntryType.Warning)
                                                                End If
                                                            End If

                                                        Catch ex As Exception
                                                            myLogging.LogEvent("Failed to copy file " & Item.RemoteFilename & ": " & ex.Message, EventLogEntryType.Error)
                                                        End Try
                                                    End If
                                                Next
                                                ' After each folder, the single newest item gets its
                                                ' local name: the remote path without CopyLocal,
                                                ' otherwise a name from NewFilename built from the
                                                ' playlist DBID and the file extension.
                                                If _Playlist.FolderFiles = PlaylistFolderFiles.NewestFile Then
                                                    If Items.Count > 0 Then
                                                        ' Collection indexes start at 1, so this is the only
                                                        ' item.
                                                        Item = Items(1)
                                                        ' Altijd LOKAAL overschrijven bij deze optie
                                                        If _Playlist.CopyLocal = False Then
                                                            Item.LocalFilename = Item.RemoteFilename
                                                        Else
                                                            Item.LocalFilename = Item.NewFilename(_Playlist.DBID, Path.GetExtension(Item.RemoteFilename))
                                                            ' Here the cache flag is set only when willCopy is
                                                            ' False, the reverse of the condition used for the
                                                            ' other items.
                                                            If willCopy = False Then
                                                                If myIO.FileInCache(Item.RemoteFilename) Then
                                                                    Item.Cached = True
                                                                End If
                                                            End If

                                                        End If
                                                    End If
                                                End If
                                            Else
                                                myLogging.LogEvent("Folder " & _item.Folder & " does not exist on server.", EventLogEntryType.Error)
                                            End If
                                        End If
                                    Next

                            End Select
                        End If
                        ' Randomization runs for each matching playlist, including when the server
                        ' was disconnected and Items is empty.
                        Items = myLocalDatabase.RandomizePlaylistItems(value, Items)
                    End If
                Next

                Return Items
            Catch ex As Exception
                ' Callers again receive a plain Exception carrying only the message.
                Throw New Exception(ex.Message)
            End Try
        End Function

        Partial Public Class CopyFilesThread
            ''' <summary>
            ''' Back-reference to the scheduler that created this copy job.
            ''' </summary>
            Public Parent As clsScheduler
            Public AssignmentType As AssignmentType
            Public Schedule As clsLocalDatabase.Schedule
            Public _PlaylistItems As Collection
            ''' <summary>
            ''' Setting the items stores the given collection and removes its expired entries in
            ''' place, so the caller's collection is changed as well.
            ''' </summary>
            Public Property PlaylistItems() As Collection
                Get
                    Return _PlaylistItems
                End Get
                Set(ByVal value As Collection)
                    _PlaylistItems = value
                    If _PlaylistItems Is Nothing Then
                        myLogging.LogDebug("Set PlaylistItems nothing")
                        Exit Property
                    End If
                    Dim item As clsLocalDatabase.PlaylistItemDetail
                    ' Removal runs from the last index down so deleting an entry does not shift
                    ' the unvisited ones: with 3 items and item 2 expired, t=3 is kept, t=2
                    ' removed and t=1 kept, leaving 2.
                    For t As Integer = _PlaylistItems.Count To 1 Step -1
                        item = PlaylistItems.Item(t)
                        If item.Expired = True Then
                            _PlaylistItems.Remove(t)
                        End If
                    Next
                    ' value is the same collection that was just pruned, so the logged count
                    ' excludes expired items.
                    myLogging.LogDebug("Set PlaylistItems " & value.Count)
                End Set
            End Property
            ''' <summary>
            ''' Copied from Schedule.CopyLocal when StartPlaylist creates the job.
            ''' </summary>
            Public CopyLocal As Boolean
        End Class
    End Class

#End Region


End Class
