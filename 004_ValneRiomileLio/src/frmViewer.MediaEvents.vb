' Keeps the viewer's media players in step with playback and settings: it applies sound settings
' to each player, reacts to video and audio error and play-state events, and handles timer,
' PowerPoint and window events. The common path for moving on is a NextItemThread tagged with an
' AssignmentType, started on its own thread, which calls Parent.NextItem for that media type, so
' event handlers return quickly. For video, worker threads look up the current item's display name
' and the next playlist, then report them to the server with UpdatePlaylistInfo. A separate timer
' drains logged data-point errors from a local Access file into the event log in batches of 100.
' Static flags in the timer handlers stop a tick from starting work while an earlier tick on the
' same form is still inside its guarded section.
Imports System.Threading
Imports System.Net.Sockets
Imports AxWMPLib
Imports WMPLib
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.IO

Imports ValneRio.MileLio.Server
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class frmViewer
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Resets the audio vars and the volume properties of the audioplayer
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AudioReset()
        ' With On Error Resume Next, a statement that raises is skipped and the next one runs, so
        ' a failure on one player does not stop the remaining players from being updated.
        On Error Resume Next
        If myViewer IsNot Nothing Then

            ' Mute is always set to the inverse of SoundEnabled, but the volume is written only
            ' when sound is enabled, so turning sound off mutes the player and leaves its last
            ' volume in place.
            myViewer.wmAudio.settings.mute = Not myPlayer.Player.SoundEnabled
            If myPlayer.Player.SoundEnabled Then

                If myViewer.wmAudio IsNot Nothing Then
                    ' If SoundVolume carries a fraction, CInt rounds half to even, so 50.5 becomes
                    ' 50 and 51.5 becomes 52.
                    myViewer.wmAudio.settings.volume = CInt(myPlayer.Player.SoundVolume)
                End If
            End If

            myViewer.wmvideo.settings.mute = Not myPlayer.Player.SoundEnabled

            If myPlayer.Player.SoundEnabled Then
                If myViewer.wmvideo IsNot Nothing Then
                    myViewer.wmvideo.settings.volume = CInt(myPlayer.Player.SoundVolume)
                End If
            End If
            ' The MMS player only gets its mute flag here; it is given no volume.
            If _ppmms IsNot Nothing Then
                If _ppmms.wmMMS IsNot Nothing Then
                    _ppmms.wmMMS.settings.mute = Not myPlayer.Player.SoundEnabled
                End If
            End If
            If myPlayer.Player.SoundEnabled Then
                ' The _pptv player only gets a volume, and only while sound is enabled; it is
                ' never muted here.
                If myViewer._pptv IsNot Nothing Then
                    myViewer._pptv.Volume = CInt(myPlayer.Player.SoundVolume)
                End If
            End If
            If myLogging IsNot Nothing Then myLogging.LogDebug("AudioReset: " & CStr(myPlayer.Player.SoundEnabled))
        End If
    End Sub
    ''' <summary>
    ''' Exiting from the menu goes through the same Stop routine used by the stop timer.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        [Stop]()
    End Sub
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on thread-pool threads, so two ticks can overlap; the
    ''' actual advance is handed to a separate thread running NextItemThread with asImage.
    ''' </summary>
    Private Sub _tmrImageSwitch_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrImageSwitch.Elapsed


        ' A Static local in an instance method keeps its value between calls on the same form. It
        ' is set before the worker is prepared and cleared again before the worker starts, so it
        ' only turns away a tick that arrives during that setup.
        Static _ImageSwitchTickerStarted As Boolean = False
        If modFunctions.AdvancedLogging() Then myLogging.LogDebug("_tmrImageSwitch_Elapsed 1")
        Try
            If modFunctions.AdvancedLogging() Then myLogging.LogDebug("_tmrImageSwitch_Elapsed 2")
            If _ImageSwitchTickerStarted = True Then Return
            If modFunctions.AdvancedLogging() Then myLogging.LogDebug("_tmrImageSwitch_Elapsed 3")
            _ImageSwitchTickerStarted = True
            If modFunctions.AdvancedLogging() Then myLogging.LogDebug("_tmrImageSwitch_Elapsed 4")
            Dim cNextItemthread As New NextItemThread
            cNextItemthread.Parent = Me
            cNextItemthread.AssignmentType = Server.AssignmentType.asImage
            Dim cthread As New Thread(AddressOf cNextItemthread.StartThread)
            If modFunctions.AdvancedLogging() Then myLogging.LogDebug("_tmrImageSwitch_Elapsed 5")
            _ImageSwitchTickerStarted = False
            ' The timer is stopped before the advance begins, so no further image ticks arrive
            ' until something starts the timer again.
            If _tmrImageSwitch IsNot Nothing Then _tmrImageSwitch.Stop()
            cthread.Start()
            If modFunctions.AdvancedLogging() Then myLogging.LogDebug("_tmrImageSwitch_Elapsed 6")
        Catch ex As Exception
            myLogging.LogDebug("_tmrImageSwitch_Elapsed reports error: " + ex.Message)
            ' The flag is cleared on failure as well, otherwise every later tick would return at
            ' the guard.
            _ImageSwitchTickerStarted = False
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' On a video error, the handler logs the first error description, marks the current video item
    ''' as expired and then advances to the next item.
    ''' </summary>
    Private Sub wmvideo_ErrorEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles wmvideo.ErrorEvent
        Dim sErr As String

        Try
            sErr = wmvideo.Error.Item(0).errorDescription
            myLogging.LogEvent("Video player reports error: " + sErr, EventLogEntryType.Error)

            ' Index 1 of CurrentPlaylistItem is used for video (the audio handler uses 2).
            ' Stamping Expiration with a fixed past date marks that item as expired. Any failure
            ' here is swallowed so the advance below still runs.
            Me.CurrentPlaylistItem(1).Expiration = #1/1/2000#

        Catch ex As Exception

        End Try

        Try
            ' The advance runs on a background thread at lowest priority, so the ActiveX event
            ' returns immediately and the thread does not keep the process alive at shutdown.
            Dim cThread As New Thread(AddressOf VideoStateNextItem)
            cThread.IsBackground = True
            cThread.Priority = ThreadPriority.Lowest
            cThread.Start()
        Catch ex As Exception
            'niksen

        End Try
    End Sub
    Private Sub wmvideo_PlayStateChange(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent) Handles wmvideo.PlayStateChange
        Try
            Dim sState As String
            Dim sName As String
            Dim dtExpiration As DateTime
            Dim cThread As Thread
            Try

                'transitioning = speelt af...

                sName = ""
                sState = "(none)"
                ' The state is turned into a name only for the debug log; a value not listed
                ' leaves "(none)".
                Select Case e.newState
                    Case WMPPlayState.wmppsBuffering
                        sState = "Buffering"
                    Case WMPPlayState.wmppsLast
                        sState = "Last"
                    Case WMPPlayState.wmppsMediaEnded
                        sState = "MediaEnded"
                    Case WMPPlayState.wmppsPaused
                        sState = "Paused"
                    Case WMPPlayState.wmppsPlaying
                        sState = "Playing"
                    Case WMPPlayState.wmppsReady
                        sState = "Ready"
                    Case WMPPlayState.wmppsReconnecting
                        sState = "Reconnecting"
                    Case WMPPlayState.wmppsScanForward
                        sState = "ScanForward"
                    Case WMPPlayState.wmppsScanReverse
                        sState = "ScanReverse"
                    Case WMPPlayState.wmppsStopped
                        sState = "Stopped"
                    Case WMPPlayState.wmppsTransitioning
                        sState = "Transitioning"
                    Case WMPPlayState.wmppsUndefined
                        sState = "Undefined"
                    Case WMPPlayState.wmppsWaiting
                        sState = "Waiting"
                    Case Else

                End Select
                myLogging.LogDebug("VideoPlayer: PlayState: " & sState)


                'stateready = niets.
                'statestopped = reset...

                If Not VideoLayer Is Nothing Then
                    If VideoLayer.NextPlaylist Is Nothing Then
                    Else
                        sName = VideoLayer.NextPlaylist.Name
                        dtExpiration = VideoLayer.NextPlaylist.TimeFrom
                    End If
                Else
                End If

                ' Only two states act: Playing starts VideoStatePlaying to report the current
                ' item, and Stopped starts VideoStateNextItem to advance. MediaEnded, Ready and
                ' all other states do nothing here.
                Select Case e.newState
                    Case WMPPlayState.wmppsPlaying
                        cThread = New Thread(AddressOf VideoStatePlaying)
                        cThread.IsBackground = True
                        cThread.Priority = ThreadPriority.Lowest
                        cThread.Start()
                    Case WMPPlayState.wmppsReady
                    Case WMPPlayState.wmppsStopped
                        cThread = New Thread(AddressOf VideoStateNextItem)
                        cThread.IsBackground = True
                        cThread.Priority = ThreadPriority.Lowest
                        cThread.Start()


                    Case WMPPlayState.wmppsBuffering, WMPPlayState.wmppsLast, WMPPlayState.wmppsMediaEnded, WMPPlayState.wmppsPaused, WMPPlayState.wmppsReconnecting, WMPPlayState.wmppsScanForward, WMPPlayState.wmppsScanReverse, WMPPlayState.wmppsTransitioning, WMPPlayState.wmppsUndefined, WMPPlayState.wmppsWaiting
                    Case Else
                End Select


            Catch ex As Exception
                myLogging.LogEvent("Video PlayStateChange error: " & ex.Message, EventLogEntryType.Error)

            End Try

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Runs on a worker thread after playback starts. It resolves the display name of the playing
    ''' media, reads the next playlist, refreshes the player and form, and reports the state to the
    ''' server.
    ''' </summary>
    Private Sub VideoStatePlaying()
        Dim sNextName As String
        Dim dtNextExpiration As DateTime
        Dim sCurrentName As String

        Try
            sNextName = ""
            ' The name is looked up in _htVideoNameList by the media's sourceURL. Any exception,
            ' such as currentMedia not being ready yet, leads to a 10 ms sleep and another try, so
            ' the wait lasts about 500 ms at most. If every attempt fails, sCurrentName stays
            ' Nothing.
            For cntr As Integer = 1 To 50
                Try
                    sCurrentName = CStr(_htVideoNameList.Item(wmvideo.currentMedia.sourceURL))
                    Exit For
                Catch ex As Exception
                    If cntr <= 50 Then Thread.Sleep(10)
                End Try
            Next
            ' When no next playlist exists, sNextName stays empty and dtNextExpiration keeps the
            ' DateTime default.
            If VideoLayer.NextPlaylist Is Nothing Then
            Else
                sNextName = VideoLayer.NextPlaylist.Name
                dtNextExpiration = VideoLayer.NextPlaylist.TimeFrom
            End If

            Try
            Catch ex As Exception

            End Try
            ' Failures when refreshing, focusing or activating are ignored, so they cannot stop
            ' the server report that follows.
            Try
                wmvideo.Refresh()
                wmvideo.Focus()
                Me.Refresh()
                Me.Activate()
            Catch ex As Exception
                'doet niet meteen.
            End Try

            Dim televisionPlaylistItem As clsLocalDatabase.Schedule = TelevisionLayer.Playlist
            Dim tickerPlaylistItem As clsLocalDatabase.Schedule


            tickerPlaylistItem = TickerLayer.Playlist

            ' The report is sent only if a video playlist is current, the server is connected and
            ' the viewer exists. It carries the playlist name, the resolved item name and the next
            ' playlist's name and start time.
            Try
                If CurrentPlaylist(AssignmentType.Video) IsNot Nothing Then
                    If myServer.Connected Then
                        If myViewer IsNot Nothing Then

                            myServer.UpdatePlaylistInfo(myServer._clientid, myPlayer.Player, CurrentPlaylist(AssignmentType.Video).Name, sCurrentName, "", 0, sNextName, dtNextExpiration)
                        End If
                    End If
                End If
            Catch

            End Try

        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Runs on a worker thread when video stops or fails. It resolves the current name with the
    ''' same 50 × 10 ms retry, starts the video advance, then reports to the server.
    ''' </summary>
    Private Sub VideoStateNextItem()
        Dim sNextName As String
        Dim dtNextExpiration As DateTime
        Dim cNextItemthread As NextItemThread
        Dim ePlaylist As WMPLib.IWMPPlaylist
        Dim sCurrentName As String
        Try
            For cntr As Integer = 1 To 50
                Try
                    ' The playlist is read inside the retry so that a failure reading it also
                    ' causes a retry.
                    ePlaylist = wmvideo.currentPlaylist
                    sCurrentName = CStr(_htVideoNameList.Item(wmvideo.currentMedia.sourceURL))
                    Exit For
                Catch ex As Exception
                    If cntr <= 50 Then Thread.Sleep(10)
                End Try
            Next
            sNextName = ""
            If VideoLayer.NextPlaylist Is Nothing Then
            Else
                sNextName = VideoLayer.NextPlaylist.Name
                dtNextExpiration = VideoLayer.NextPlaylist.TimeFrom
            End If

            cNextItemthread = New NextItemThread
            cNextItemthread.Parent = Me
            cNextItemthread.AssignmentType = Server.AssignmentType.asVideo
            Dim cthread As New Thread(AddressOf cNextItemthread.StartThread)


            ' The advance thread is started without waiting, so the report below is built from the
            ' name and next playlist captured before the advance began.
            cthread.Start()

            Try
                If CurrentPlaylist(AssignmentType.Video) IsNot Nothing Then
                    If myServer.Connected Then
                        If myViewer IsNot Nothing Then

                            myServer.UpdatePlaylistInfo(myServer._clientid, myPlayer.Player, CurrentPlaylist(AssignmentType.Video).Name, sCurrentName, "", 0, sNextName, dtNextExpiration)
                        End If
                    End If
                End If
            Catch

            End Try

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Audio counterpart of the video error handler. It uses index 2 of CurrentPlaylistItem and
    ''' advances through AudioStateNextItem.
    ''' </summary>
    Private Sub wmaudio_ErrorEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles wmAudio.ErrorEvent

        Dim sErr As String
        Try
            sErr = wmAudio.Error.Item(0).errorDescription
            myLogging.LogEvent("Audio player reports error: " + sErr, EventLogEntryType.Error)

            Me.CurrentPlaylistItem(2).Expiration = #1/1/2000#

        Catch ex As Exception
            'niksen

        End Try

        Try
            Dim cThread As New Thread(AddressOf AudioStateNextItem)

            cThread.IsBackground = True
            cThread.Priority = ThreadPriority.Lowest
            cThread.Start()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps and logs the new audio state like the video handler. Playing starts AudioStatePlaying,
    ''' Stopped starts AudioStateNextItem, and every other state does nothing.
    ''' </summary>
    Private Sub wmaudio_PlayStateChange(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent) Handles wmAudio.PlayStateChange

        Try
            Dim sState As String
            Dim sName As String
            Dim dtExpiration As DateTime
            Dim cThread As Thread
            Try


                'transitioning = speelt af...

                sName = ""
                sState = "(none)"
                Select Case e.newState
                    Case WMPPlayState.wmppsBuffering
                        sState = "Buffering"
                    Case WMPPlayState.wmppsLast
                        sState = "Last"
                    Case WMPPlayState.wmppsMediaEnded
                        sState = "MediaEnded"
                    Case WMPPlayState.wmppsPaused
                        sState = "Paused"
                    Case WMPPlayState.wmppsPlaying
                        sState = "Playing"
                    Case WMPPlayState.wmppsReady
                        sState = "Ready"
                    Case WMPPlayState.wmppsReconnecting
                        sState = "Reconnecting"
                    Case WMPPlayState.wmppsScanForward
                        sState = "ScanForward"
                    Case WMPPlayState.wmppsScanReverse
                        sState = "ScanReverse"
                    Case WMPPlayState.wmppsStopped
                        sState = "Stopped"
                    Case WMPPlayState.wmppsTransitioning
                        sState = "Transitioning"
                    Case WMPPlayState.wmppsUndefined
                        sState = "Undefined"
                    Case WMPPlayState.wmppsWaiting
                        sState = "Waiting"
                    Case Else

                End Select
                myLogging.LogDebug("AudioPlayer: PlayState: " & sState)


                'stateready = niets.
                'statestopped = reset...

                If Not AudioLayer Is Nothing Then
                    If AudioLayer.NextPlaylist Is Nothing Then
                    Else
                        sName = AudioLayer.NextPlaylist.Name
                        dtExpiration = AudioLayer.NextPlaylist.TimeFrom
                    End If
                Else

                End If

                Select Case e.newState
                    Case WMPPlayState.wmppsPlaying
                        cThread = New Thread(AddressOf AudioStatePlaying)
                        cThread.IsBackground = True
                        cThread.Priority = ThreadPriority.Lowest
                        cThread.Start()
                    Case WMPPlayState.wmppsReady
                    Case WMPPlayState.wmppsStopped
                        cThread = New Thread(AddressOf AudioStateNextItem)
                        cThread.IsBackground = True
                        cThread.Priority = ThreadPriority.Lowest
                        cThread.Start()

                    Case WMPPlayState.wmppsBuffering, WMPPlayState.wmppsLast, WMPPlayState.wmppsMediaEnded, WMPPlayState.wmppsPaused, WMPPlayState.wmppsReconnecting, WMPPlayState.wmppsScanForward, WMPPlayState.wmppsScanReverse, WMPPlayState.wmppsTransitioning, WMPPlayState.wmppsUndefined, WMPPlayState.wmppsWaiting
                    Case Else
                End Select

            Catch ex As Exception
                myLogging.LogEvent("Audio PlayStateChange error: " & ex.Message, EventLogEntryType.Error)

            End Try

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Resolves the current audio name by URL with up to 50 tries 10 ms apart and reads the next
    ''' playlist. Unlike VideoStatePlaying, it makes no server call with these values.
    ''' </summary>
    Private Sub AudioStatePlaying()
        Try
            Dim sNextName As String = ""
            Dim dtNextExpiration As DateTime
            Dim sCurrentName As String
            For cntr As Integer = 1 To 50
                Try
                    sCurrentName = CStr(_htAudioNameList.Item(wmAudio.currentMedia.sourceURL))
                    Exit For
                Catch ex As Exception
                    If cntr <= 50 Then Thread.Sleep(10)
                End Try
            Next
            If AudioLayer.NextPlaylist Is Nothing Then
            Else
                sNextName = AudioLayer.NextPlaylist.Name
                dtNextExpiration = AudioLayer.NextPlaylist.TimeFrom
            End If

            Try
            Catch ex As Exception

            End Try


        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Starts the audio advance after waiting up to about 500 ms for the current media to resolve.
    ''' Unlike the video version, it sends no playlist info to the server.
    ''' </summary>
    Private Sub AudioStateNextItem()
        Try

            Dim sNextName As String
            Dim dtNextExpiration As DateTime
            Dim cNextItemthread As NextItemThread

            Dim ePlaylist As WMPLib.IWMPPlaylist
            Dim sCurrentName As String
            For cntr As Integer = 1 To 50
                Try
                    ePlaylist = wmAudio.currentPlaylist
                    sCurrentName = CStr(_htAudioNameList.Item(wmAudio.currentMedia.sourceURL))
                    Exit For
                Catch ex As Exception
                    If cntr <= 50 Then Thread.Sleep(10)
                End Try
            Next
            sNextName = ""
            If AudioLayer.NextPlaylist Is Nothing Then
            Else
                sNextName = AudioLayer.NextPlaylist.Name
                dtNextExpiration = AudioLayer.NextPlaylist.TimeFrom
            End If

            cNextItemthread = New NextItemThread
            cNextItemthread.Parent = Me
            cNextItemthread.AssignmentType = Server.AssignmentType.asAudio
            Dim cthread As New Thread(AddressOf cNextItemthread.StartThread)

            cthread.Start()

        Catch

        End Try

    End Sub
    ''' <summary>
    ''' Opens an OLE DB connection with the given string, runs text as a plain command, fills a new
    ''' DataTable and names it tablename. Any failure is rethrown as a plain Exception that carries
    ''' only the original message.
    ''' </summary>
    Private Function GetDataText(ByVal connectionstring As String, ByVal tablename As String, ByVal text As String) As DataTable

        Dim da As OleDbDataAdapter

        Dim cnn As New OleDbConnection(connectionstring)


        Dim dt As DataTable


        Try

            'open de database

            cnn.Open()

            'creerer een nieuwe datatable
            dt = New DataTable()
            Dim cmd As OleDbCommand
            cmd = New OleDbCommand
            cmd.CommandType = CommandType.Text
            cmd.CommandText = text
            cmd.Connection = cnn

            da = New OleDbDataAdapter(cmd)


            'vul de data adapter in met de gegevens uit de database
            da.Fill(dt)


            dt.TableName = tablename

            cnn.Close()


            Return dt
        Catch myException As Exception
            Throw New Exception(myException.Message)
        Finally
            If dt IsNot Nothing Then dt.Dispose()
            If da IsNot Nothing Then da.Dispose()
            cnn.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Moves logged data-point errors from a local Access file into the event log, deleting each
    ''' row once it has been logged.
    ''' </summary>
    Private Sub _tmrDataPointErrors_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrDataPointErrors.Elapsed

        ' This per-instance Static flag turns away a tick that arrives while an earlier one is
        ' still running. It is cleared on success and on error.
        Static tmrSleeping As Boolean = False

        Try
            Dim sFileName As String

            'als er de sleeping lock aanstaat, wordt deze methode nooit opgestart.
            'dit komt bij problemen met de sql database.

            If tmrSleeping = True Then Return
            tmrSleeping = True

            ' The error file sits in the current user's application-data folder; if it does not
            ' exist, the tick does nothing but reset the flag.
            sFileName = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\ValneRio\DPRTERR.mdb"
            If File.Exists(sFileName) Then
                Dim sConnString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFileName & ";"

                Using cConn As New OleDbConnection(sConnString)
                    cConn.Open()
                    Dim dt As New DataTable
                    Dim cOleCmd As New OleDbCommand
                    cOleCmd.CommandType = CommandType.Text
                    ' At most 100 rows are handled per tick, so a backlog is drained across ticks:
                    ' 250 rows take three ticks (100, 100, 50).
                    cOleCmd.CommandText = "select top 100 * from tblmessages"

                    cOleCmd.Connection = cConn

                    Dim da As New OleDbDataAdapter(cOleCmd)

                    ' The command builder generates the DELETE that da.Update runs for the rows
                    ' marked as deleted; bracket quoting wraps the table and column names it
                    ' generates.
                    Dim dcb As New OleDbCommandBuilder(da)
                    dcb.QuotePrefix = "["
                    dcb.QuoteSuffix = "]"

                    da.Fill(dt)

                    Dim r As DataRow

                    For Each r In dt.Rows
                        ' The program group name is compared in upper case. Only
                        ' PRESENTATIONCHANNEL changes the message prefix; every other value,
                        ' including the default branch, logs it as a DataPoint error.
                        Select Case modProductInfo.ccProgramGroupName.ToUpper()
                            Case "VALNERIO"
                                myLogging.LogEvent(CStr("DataPoint error: " & r.Item("Message") & " at presentation " & r.Item("Presentation")), EventLogEntryType.Error)
                            Case "PRESENTATIONCHANNEL"
                                myLogging.LogEvent(CStr("Presentation database error: " & r.Item("Message") & " at presentation " & r.Item("Presentation")), EventLogEntryType.Error)
                            Case Else
                                myLogging.LogEvent(CStr("DataPoint error: " & r.Item("Message") & " at presentation " & r.Item("Presentation")), EventLogEntryType.Error)

                        End Select

                        ' Rows from Fill are Unchanged, so Delete only marks them as Deleted and
                        ' does not disturb the For Each over Rows; da.Update then removes them
                        ' from the file.
                        r.Delete()
                    Next
                    da.Update(dt)
                    cConn.Close()
                End Using
            End If
            tmrSleeping = False

        Catch ex As Exception
            tmrSleeping = False
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' When a slideshow ends, the slide advance runs on a new thread, and Join blocks this handler
    ''' until NextItem returns.
    ''' </summary>
    Private Sub PowerPointSpecific_SlideShowEnded() Handles PowerPointSpecific.SlideShowEnded
        myLogging.LogDebug("myPowerPoint_SlideShowEnd 1")
        Dim cNextItemthread As New NextItemThread
        cNextItemthread.Parent = Me
        cNextItemthread.AssignmentType = Server.AssignmentType.asSlide
        Dim cthread As New Thread(AddressOf cNextItemthread.StartThread)

        cthread.Start()
        cthread.Join()

        myLogging.LogDebug("myPowerPoint_SlideShowEnd 2")
    End Sub
    Private Sub PowerPointSpecific_SlideShowNextSlide(ByVal Position As Integer) Handles PowerPointSpecific.SlideShowNextSlide
    End Sub
    ''' <summary>
    ''' The form size is set again on every repaint.
    ''' </summary>
    Private Sub frmViewer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        SetFormSize()
    End Sub

    Private Sub _tmrStop_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrStop.Elapsed
        myLogging.LogDebug("_tmrStop_Elapsed 1")
        ' Stop runs before the timer is disabled, so the timer's work happens once and the timer
        ' then stays off until enabled again.
        [Stop]()

        myLogging.LogDebug("_tmrStop_Elapsed 2")

        _tmrStop.Enabled = False
        myLogging.LogDebug("_tmrStop_Elapsed 3")
    End Sub

    ''' <summary>
    ''' Resizing does nothing unless logging exists. When a ticker form is present, the ticker
    ''' playlist is stopped with StopPlaylist(asTicker, True).
    ''' </summary>
    Private Sub frmViewer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If myLogging IsNot Nothing Then
                myLogging.LogDebug("Resize event viewer " & Me.Width & " " & Me.Height)
                If _ppTicker IsNot Nothing Then
                    myLogging.LogEvent("Folder content changed. Restarting playlist. ", EventLogEntryType.Information)
                    StopPlaylist(Server.AssignmentType.asTicker, True)
                End If
            Else
            End If

        Catch ex As Exception
            myLogging.LogEvent("Error when resizing ticker: " & ex.Message, EventLogEntryType.Error)

        End Try
    End Sub
    
    Partial Public Class clsTicker

        Rem Storage for the object
        Private _ppticker As frmTicker
        Rem Parent object
        Public Parent As frmViewer
        Public Schedule As clsLocalDatabase.Schedule
        Dim _text As String
    End Class
    ''' <summary>
    ''' Carries arguments into a worker thread, because a ThreadStart delegate takes none. Parent
    ''' and AssignmentType must be set before the thread starts.
    ''' </summary>
    Public Class NextItemThread
        Public Parent As frmViewer

        Public AssignmentType As Server.AssignmentType
        ''' <summary>
        ''' Checks the global myViewer but calls NextItem on Parent. Exceptions are swallowed
        ''' because an unhandled exception on a worker thread would end the process.
        ''' </summary>
        Public Sub StartThread()
            Try
                If Not myViewer Is Nothing Then
                    If AdvancedLogging() Then myLogging.LogDebug("StartThread nextitemthread")
                    Parent.NextItem(AssignmentType)
                End If
            Catch ex As Exception
                'do nothing
            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Same pattern as NextItemThread, passing pos to Parent.NextSlide on a worker thread.
    ''' </summary>
    Public Class NextSlideThread
        Public Parent As frmViewer

        Public pos As Double
        Public Sub StartThread()
            Try
                If Not myViewer Is Nothing Then
                    Parent.NextSlide(pos)
                End If
            Catch ex As Exception
                'do nothing
            End Try
        End Sub
    End Class
End Class
