Imports System.Threading
Imports ValneRio.MileLio.Server

Partial Public Class frmViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts a schedule on its layer, called by the layer's scheduler. For video and audio the
    ''' scheduler has already set CurrentPlaylist and CurrentPlaylistItems, and the first ready item
    ''' plays. Every layer is started on the viewer's thread, where its forms live; the ticker
    ''' then runs in its own dialog on its own STA thread.
    ''' </summary>
    Public Sub StartPlaylist(ByVal _AssignmentType As AssignmentType, ByVal Schedule As clsLocalDatabase.Schedule)
        Try
            If InvokeRequired Then
                Invoke(New StartPlaylistDel(AddressOf StartPlaylist), _AssignmentType, Schedule)
                Exit Sub
            End If
            If Stopping Then Exit Sub
            myLogging.LogEvent("Starting playlist " & Schedule.Name, EventLogEntryType.Information)

            ' Content is coming, so the monitor must not be switched off (again).
            If _tmrMonitorEnergy IsNot Nothing AndAlso _tmrMonitorEnergy.Enabled Then
                _tmrMonitorEnergy.Stop()
                myUI.TurnMonitorOn()
            End If

            Select Case _AssignmentType
                Case AssignmentType.Video, AssignmentType.Audio
                    Dim item As clsLocalDatabase.PlaylistItemDetail = FirstPlaylistItem(_AssignmentType)
                    If item IsNot Nothing Then StartPlaylistItem(_AssignmentType, item, PowerPointLoopUntilStopped(item))
                Case AssignmentType.Ticker
                    Dim ticker As New clsTicker
                    ticker.Parent = Me
                    ticker.Schedule = Schedule
                    _ppTicker = ticker
                    ' Start blocks in ShowDialog until the ticker is stopped.
                    _tTickerThread = New Thread(AddressOf ticker.StartThread)
                    _tTickerThread.SetApartmentState(ApartmentState.STA)
                    _tTickerThread.IsBackground = True
                    _tTickerThread.Start()
                Case AssignmentType.Television
                    _pptv.Invoke(New frmTV.StartDel(AddressOf _pptv.Start), Schedule)
                Case AssignmentType.MMS
                    If _ppmms.IsDifferent(Schedule) Then _ppmms.Invoke(New MMSStartDel(AddressOf _ppmms.MMSStart), Schedule)
            End Select

            ' Video and audio items log their own usage as each one starts.
            If _AssignmentType <> AssignmentType.Video And _AssignmentType <> AssignmentType.Audio Then
                If myPlayer.Player IsNot Nothing AndAlso myPlayer.Player.LogUsage Then myLogging.UsageStart(Schedule.Name, _AssignmentType, Schedule.Name)
            End If
        Catch ex As Exception
            myLogging.LogEvent("Failed to start playlist " & Schedule.Name & ": " & ex.Message, EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the viewer when set, as for any modal form; from another thread (the commands, the
    ''' tray) it is set on the viewer's own thread, as closing a form from elsewhere hangs under Mono.
    ''' </summary>
    Public Shadows Property DialogResult() As DialogResult
        Get
            Return MyBase.DialogResult
        End Get
        Set(ByVal value As DialogResult)
            If InvokeRequired Then
                Invoke(New DialogResultDel(AddressOf SetDialogResult), value)
            Else
                MyBase.DialogResult = value
            End If
        End Set
    End Property

    Private Sub SetDialogResult(ByVal value As DialogResult)
        DialogResult = value
    End Sub

    ''' <summary>
    ''' Puts the mouse pointer in the bottom right corner of the viewer, out of the content, and
    ''' remembers where it is, so screen saver mode only ends on a move made by someone else.
    ''' </summary>
    Private Sub MoveMouse()
        On Error Resume Next
        Cursor.Position = New Point(Me.Left + Me.Width - 1, Me.Top + Me.Height - 1)
        _MouseLocation = Control.MousePosition
        _MouseLocationSet = True
    End Sub

    ''' <summary>
    ''' Starts PowerPoint for the presentations of the video layer, with its start-up dialog off.
    ''' </summary>
    Public Sub StartPowerPointDoit()
        Try
            myLogging.LogDebug("StartPowerPointDoit")
            myPowerPoint = CreateObject("PowerPoint.Application")
            PowerPointSpecific.ShowStartupDialog(myPowerPoint) = False
            myPowerpointRunning = True
        Catch ex As Exception
            myLogging.LogEvent("Could not launch Microsoft PowerPoint: " & ex.Message, EventLogEntryType.Error)
        Finally
            startpowerpointdoitrunnning = False
        End Try
    End Sub

    ''' <summary>
    ''' Ends PowerPoint. After an error (RestartingPowerPointAfterError) the instance is not asked to
    ''' quit, as it may no longer answer; it is only let go, and the caller starts a new one.
    ''' </summary>
    Public Sub StopPowerPointDoIt()
        Try
            myLogging.LogDebug("StopPowerPointDoIt " & RestartingPowerPointAfterError)
            If PowerPointSpecific IsNot Nothing Then PowerPointSpecific.PowerPointSlideShowStopped()
            If myPowerPoint IsNot Nothing Then
                If Not RestartingPowerPointAfterError Then myPowerPoint.Quit()
                If Runtime.InteropServices.Marshal.IsComObject(myPowerPoint) Then Runtime.InteropServices.Marshal.ReleaseComObject(myPowerPoint)
            End If
        Catch ex As Exception
            myLogging.LogDebug("Error StopPowerPointDoIt: " & ex.Message)
        Finally
            myPowerPoint = Nothing
            myLogging.LogDebug("myPowerPoint = Nothing 2")
            myPowerpointRunning = False
            RestartingPowerPointAfterError = False
        End Try
    End Sub

    ''' <summary>
    ''' How many primary screens wide the desktop is: 2 for two monitors side by side. The slide
    ''' show window is stretched by it to span them all.
    ''' </summary>
    Private Function MonitorsHorizontal() As Double
        Return SystemInformation.VirtualScreen.Width / Screen.PrimaryScreen.Bounds.Width
    End Function

    ''' <summary>
    ''' How many primary screens high the desktop is.
    ''' </summary>
    Private Function MonitorsVertical() As Double
        Return SystemInformation.VirtualScreen.Height / Screen.PrimaryScreen.Bounds.Height
    End Function

    Partial Public Class clsTicker

        ''' <summary>
        ''' Start on the ticker's own thread. An exception there is logged, as one on a thread
        ''' would end the process.
        ''' </summary>
        Public Sub StartThread()
            Try
                Start()
            Catch ex As Exception
                myLogging.LogEvent("Failed to show ticker " & Schedule.Name & ": " & ex.Message, EventLogEntryType.Error)
            End Try
        End Sub

    End Class

    Partial Public Class clsScheduler

        ''' <summary>
        ''' One round of this layer's schedule: the current and next schedule are worked out from
        ''' the local database. A new schedule replaces the one playing, a schedule that has ended
        ''' is stopped, and a schedule that goes on gets its new end time and settings (ticker
        ''' look, video-signal window, streaming-video channel). Then the timer is armed for the
        ''' next round in 5 seconds; callers shorten that (TimerInterval) to react sooner.
        ''' </summary>
        Private Sub _tmrPlaylists_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrPlaylists.Elapsed
            Static busy As Boolean = False
            If busy Then Exit Sub
            busy = True
            Try
                If myViewer Is Nothing OrElse myViewer.Stopping Then Exit Try
                Dim Layer As clsPlayerLayer = Nothing
                Select Case _AssignmentType
                    Case AssignmentType.Video : Layer = myViewer.VideoLayer
                    Case AssignmentType.Audio : Layer = myViewer.AudioLayer
                    Case AssignmentType.Television : Layer = myViewer.TelevisionLayer
                    Case AssignmentType.Ticker : Layer = myViewer.TickerLayer
                    Case AssignmentType.MMS : Layer = myViewer.MMSLayer
                End Select
                If Layer Is Nothing Then Exit Try

                myLocalDatabase.RefreshPlaylists(_AssignmentType)
                Dim Current As clsLocalDatabase.Schedule = myLocalDatabase.CurrentPlaylist(_AssignmentType)
                Layer.NextPlaylist = myLocalDatabase.NextPlaylist(_AssignmentType)

                If Current Is Nothing Then
                    If Layer.Playlist IsNot Nothing Then
                        myLogging.LogEvent("Playlist " & Layer.Playlist.Name & " ended.", EventLogEntryType.Information)
                        StopPlaylist(_AssignmentType)
                    End If
                ElseIf Layer.Playlist Is Nothing Then
                    StartPlaylist(_AssignmentType, Current)
                ElseIf Layer.Playlist.PlaylistID <> Current.PlaylistID Or Layer.Playlist.TickerID <> Current.TickerID Or Layer.Playlist.AssignmentID <> Current.AssignmentID Or Layer.Playlist.Name <> Current.Name Then
                    myLogging.LogEvent("Playlist " & Layer.Playlist.Name & " is replaced by " & Current.Name & ".", EventLogEntryType.Information)
                    StopPlaylist(_AssignmentType)
                    StartPlaylist(_AssignmentType, Current)
                Else
                    ' The schedule's end lies at most a quarter of an hour ahead (the span the
                    ' local database looks at), so a schedule that goes on is extended here.
                    Layer.Playlist.TimeTo = Current.TimeTo
                    Select Case _AssignmentType
                        Case AssignmentType.Ticker
                            Layer.Playlist = Current
                            If myViewer._ppTicker IsNot Nothing Then
                                myViewer._ppTicker.Schedule = Current
                                myViewer._ppTicker.ResetProperties()
                            End If
                        Case AssignmentType.Television
                            Layer.Playlist = Current
                            myViewer._pptv.Invoke(New frmTV.PlaylistDel(AddressOf myViewer._pptv.Playlist), Current)
                        Case AssignmentType.MMS
                            Layer.Playlist = Current
                            If myViewer._ppmms.IsDifferent(Current) Then myViewer.StartPlaylist(_AssignmentType, Current)
                    End Select
                End If
            Catch ex As Exception
                myLogging.LogDebug("Error scheduling " & _AssignmentType.ToString & ": " & ex.Message)
            Finally
                busy = False
                Try
                    If _tmrPlaylists IsNot Nothing Then
                        _tmrPlaylists.Interval = 5000
                        _tmrPlaylists.Start()
                    End If
                Catch
                End Try
            End Try
        End Sub

    End Class

End Class
