' Manages the viewer form's playback state for each assignment type: stopping a playlist, choosing
' the next playable item, renewing changed local copies, and closing the form when it runs as a
' screen saver. Playlist state is looked up by assignment type through CurrentPlaylist,
' CurrentPlaylistItems and PlaylistItemIndex, next to the per-type layer objects whose Playlist
' and scheduler interval StopPlaylist resets. NextItemObject moves on from the current index and
' wraps to the start when needed. It passes the chosen item through FileModified, and on a wrap it
' may rebuild a folder playlist and restart it through StopPlaylist. PowerPoint slide show events
' hand next-item work to new threads, and the screen saver timer guards itself with static flags.
Imports System.IO

Partial Public Class frmViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Restarts the screen capture timer after a capture has finished. Before restarting, it
    ''' matches the timer's interval to the player's thumbnail interval, which is given in seconds.
    ''' With ThumbnailsInterval 30, the interval becomes 30000 ms. If no timer exists, nothing
    ''' happens. Any exception is swallowed, so a failure leaves the timer stopped.
    ''' </summary>
    Public Sub ScreenCaptureDone()
        Try
            If Not _tmrScreenCapture Is Nothing Then
                ' The interval is only written when it differs from the current value.
                If _tmrScreenCapture.Interval <> myPlayer.ThumbnailsInterval * 1000 Then
                    _tmrScreenCapture.Interval = myPlayer.ThumbnailsInterval * 1000
                End If
                Dim x As clsLogging = myLogging
                _tmrScreenCapture.Start()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub _tmrWatchDog_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrWatchDog.Elapsed
    End Sub



    ''' <summary>
    ''' Passes the ticker text through to the running ticker form. Reading gives an empty string
    ''' when no ticker exists, and writing does nothing in that case.
    ''' </summary>
    Public Property TickerText() As String
        Get
            If _ppTicker Is Nothing Then
                Return ""
            End If
            Return _ppTicker.TickerText
        End Get
        Set(ByVal value As String)
            If Not _ppTicker Is Nothing Then
                _ppTicker.TickerText = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Runs on every screen saver timer tick and closes the form as soon as the mouse has moved or
    ''' a key has been pressed.
    ''' </summary>
    Private Sub _tmrScreenSaver_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrScreenSaver.Elapsed
        ' Static locals keep their values from one tick to the next. The busy flag drops ticks
        ' that arrive while an earlier tick is still running. The closing flag makes every tick
        ' after a close request return at once.
        Static _tmrScreenSaver_Elapsed_busy As Boolean = False
        Static _Closing As Boolean = False
        myLogging.LogDebug("_tmrScreenSaver_Elapsed 1 ")
        Try
            myLogging.LogDebug("_tmrScreenSaver_Elapsed 2 ")
            If _tmrScreenSaver_Elapsed_busy = True Then
                Exit Sub
            End If
            myLogging.LogDebug("_tmrScreenSaver_Elapsed 3 ")
            If _Closing = True Then
                Exit Sub
            End If
            myLogging.LogDebug("_tmrScreenSaver_Elapsed 4 ")
            ' Nothing is checked while the viewer is not running.
            If Running = False Then
                Exit Sub
            End If
            ' Every path out of the checks below clears the busy flag again, including the
            ' exception handler.
            _tmrScreenSaver_Elapsed_busy = True

            myLogging.LogDebug("_tmrScreenSaver_Elapsed 5 ")

            If _MouseLocationSet Then
                myLogging.LogDebug("_tmrScreenSaver_Elapsed 6 ")
                ' The mouse must move more than 10 pixels on either axis from the recorded
                ' location. From a baseline of (100,100), a reading of (108,112) closes the form
                ' because the Y distance is 12. A reading of (109,110) does not.
                If Math.Abs(Control.MousePosition.X - _MouseLocation.X) > 10 OrElse _
                                Math.Abs(Control.MousePosition.Y - _MouseLocation.Y) > 10 Then

                    myLogging.LogDebug("_tmrScreenSaver_Elapsed 7 ")

                    myLogging.LogDebug("Screen saver ended by mouse movement")
                    _Closing = True
                    ' Before closing, the ScreenSaverActive setting is written back as "0" to the
                    ' config file.
                    myLogging.SaveConfigFileSetting(_configfile, "ScreenSaverActive", "0")
                    Me.Close()
                End If
            End If

            ' The keyboard is only polled when the mouse check has not already started a close, so
            ' the setting is saved and Close is called at most once.
            If _Closing = False AndAlso KeyStroke() Then
                myLogging.LogDebug("Screen saver ended by keyboard stroke")
                _Closing = True
                myLogging.SaveConfigFileSetting(_configfile, "ScreenSaverActive", "0")
                Me.Close()
            End If
            _tmrScreenSaver_Elapsed_busy = False
        Catch ex As Exception
            myLogging.LogDebug("_tmrScreenSaver_Elapsed 999 ")
            _tmrScreenSaver_Elapsed_busy = False
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Polls key codes 0 through 127 with GetAsyncKeyState and returns True at the first code whose
    ''' state reads -32767. All other readings move on to the next code. On Error Resume Next means
    ''' a failing call also just moves on rather than raising.
    ''' </summary>
    Public Function KeyStroke() As Boolean
        On Error Resume Next
        Dim lngAnyKey As Integer
        Dim lngReturnValue As Object

        lngAnyKey = 0
        Do
            lngReturnValue = GetAsyncKeyState(lngAnyKey)
            If lngReturnValue = -32767 Then
                KeyStroke = True
                Exit Function
            End If

            lngAnyKey = lngAnyKey + 1
        Loop Until lngAnyKey > 127

        KeyStroke = False
    End Function
    ''' <summary>
    ''' Handles the end of a PowerPoint slide show by advancing the presentation playlist, unless
    ''' the viewer is stopping or PowerPoint is being operated by hand.
    ''' </summary>
    Private Sub myPowerPoint_SlideShowEnd(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation)
        Try
            myLogging.LogDebug("PowerPoint Slideshow ended " & Pres.FullName)

            Try
                ' Setting Saved to True marks the presentation as unchanged. A failure here is
                ' logged and does not stop the advance below.
                If Not Pres Is Nothing Then
                    myLogging.LogDebug("PowerPoint Slideshow ended a")
                    If Pres.Saved = False Then
                        myLogging.LogDebug("PowerPoint Slideshow ended b")
                        Pres.Saved = True
                        myLogging.LogDebug("PowerPoint Slideshow ended c")
                    End If
                End If
            Catch ex As Exception
                myLogging.LogDebug("PowerPoint Slideshow ended save error: " & ex.Message)
            End Try
            If Not myViewer Is Nothing Then
                myLogging.LogDebug("PowerPoint Slideshow ended " & myViewer.Stopping)
            End If
            myLogging.LogDebug("PowerPoint Slideshow ended " & Me.PowerPointManualOperation)
            If Not myViewer Is Nothing Then
                ' The next item is loaded on a new thread, so this event handler returns without
                ' waiting for it. The thread is started and not tracked afterwards.
                If Not myViewer.Stopping And Me.PowerPointManualOperation = False Then

                    myLogging.LogDebug("myPowerPoint_SlideShowEnd 1")
                    Dim NextItem As New NextItemThread

                    NextItem.Parent = Me
                    NextItem.AssignmentType = IServer.AssignmentType.Presentation
                    Dim tNext As New Threading.Thread(AddressOf NextItem.StartThread)
                    tNext.Start()
                    myLogging.LogDebug("myPowerPoint_SlideShowEnd 2")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' On every slide change during automatic play, starts a new thread that receives the slide
    ''' show's current position. The viewer-stopping and manual-operation checks match those used
    ''' when the show ends.
    ''' </summary>
    Private Sub myPowerPoint_SlideShowNextSlide(ByVal Wn As Microsoft.Office.Interop.PowerPoint.SlideShowWindow)
        Try
            myLogging.LogDebug("PowerPoint Slideshow next slide " & Wn.View.CurrentShowPosition)
            If Not myViewer Is Nothing Then
                If Not myViewer.Stopping And Me.PowerPointManualOperation = False Then

                    Dim NextItem As New NextSlideThread

                    NextItem.Parent = Me
                    NextItem.pos = Wn.View.CurrentShowPosition
                    Dim tNext As New Threading.Thread(AddressOf NextItem.StartThread)
                    tNext.Start()

                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stops playback for one assignment type and resets that type's scheduler timer to 3000 ms.
    ''' When ClearPlaylistInfo is True, it also drops the type's playlist so the scheduler has to
    ''' load it again. Afterwards it ends usage logging and, once the video, television, ticker and
    ''' MMS layers all have no playlist, starts the energy monitor timer.
    ''' </summary>
    Public Sub StopPlaylist(ByVal _AssignmentType As ValneRio.MileLio.Server.AssignmentType, ByVal ClearPlaylistInfo As Boolean)
        myLogging.LogDebug("StopPlaylist 1 " & _AssignmentType.ToString)

        Try
            PictureBox1.Visible = False
            PictureBox2.Visible = False
        Catch ex As Exception
        End Try

        Select Case _AssignmentType
            ' For video, every visual player is stopped, open PowerPoint slide shows and
            ' presentations are closed, and the logo is hidden.
            Case Server.AssignmentType.Video
                myLogging.LogDebug("StopPlaylist 4")
                ImageStop()
                myLogging.LogDebug("StopPlaylist 5")
                FlashStop()
                myLogging.LogDebug("StopPlaylist 6")
                VideoStop()
                myLogging.LogDebug("StopPlaylist 7")
                ClosePowerPointSlideShows()
                myLogging.LogDebug("StopPlaylist 8")
                ClosePowerPointPresentations()
                myLogging.LogDebug("StopPlaylist 9")
                PictureBoxLogo.Visible = False
                If ClearPlaylistInfo Then
                    ' The index is set to 0 because NextItemObject returns Nothing for an index of
                    ' 0. Next-item lookups stay empty until playback sets the index again.
                    PlaylistItemIndex(_AssignmentType) = 0
                    myLogging.LogDebug("Set CurrentPlaylist StopPlaylist")
                    CurrentPlaylist(_AssignmentType) = Nothing
                    CurrentPlaylistItems(_AssignmentType) = Nothing
                    VideoLayer.Playlist = Nothing
                    myLogging.LogDebug("StopPlaylist 10")
                End If
                VideoLayer.Scheduler.TimerInterval = 3000
            Case Server.AssignmentType.Audio
                myLogging.LogDebug("StopPlaylist 4")
                AudioStop()
                myLogging.LogDebug("StopPlaylist 7")
                If ClearPlaylistInfo Then
                    PlaylistItemIndex(_AssignmentType) = 0
                    myLogging.LogDebug("Set CurrentPlaylist StopPlaylist")
                    CurrentPlaylist(_AssignmentType) = Nothing
                    CurrentPlaylistItems(_AssignmentType) = Nothing
                    AudioLayer.Playlist = Nothing
                    myLogging.LogDebug("StopPlaylist 10")
                End If
                AudioLayer.Scheduler.TimerInterval = 3000
            Case Server.AssignmentType.Ticker

                myLogging.LogDebug("StopPlaylist 11")
                ' The ticker is only stopped when a ticker thread exists. The ticker reference is
                ' cleared whether or not it was running.
                If Not _tTickerThread Is Nothing Then
                    If Not _ppTicker Is Nothing Then
                        myLogging.LogDebug("ppTicker Ticker stop frmviewer.StopPlaylist")
                        myLogging.LogDebug("StopPlaylist 12")
                        _ppTicker.Stop()
                    End If
                    myLogging.LogDebug("StopPlaylist 13")
                    _ppTicker = Nothing
                End If

                myLogging.LogDebug("StopPlaylist 14")
                If ClearPlaylistInfo Then
                    TickerLayer.Playlist = Nothing
                    myLogging.LogDebug("StopPlaylist 15")
                End If
                TickerLayer.Scheduler.TimerInterval = 3000
            Case Server.AssignmentType.Television

                myLogging.LogDebug("StopPlaylist 16")
                If Not _pptv Is Nothing Then
                    ' On the forms' own thread, as they are started (hiding a form from another thread hangs under Mono).
                    _pptv.Invoke(New frmTV.StopDel(AddressOf _pptv.Stop))
                End If
                myLogging.LogDebug("StopPlaylist 17")
                If ClearPlaylistInfo Then
                    TelevisionLayer.Playlist = Nothing
                    myLogging.LogDebug("StopPlaylist 18")
                End If
                TelevisionLayer.Scheduler.TimerInterval = 3000

            Case Server.AssignmentType.MMS

                myLogging.LogDebug("StopPlaylist 16")
                If Not _ppmms Is Nothing Then
                    ' As with the TV form, Stop is called through Invoke so that it runs on the
                    ' form's own thread.
                    _ppmms.Invoke(New StopDel(AddressOf _ppmms.Stop))
                End If
                myLogging.LogDebug("StopPlaylist 17")
                If ClearPlaylistInfo Then
                    MMSLayer.Playlist = Nothing
                    myLogging.LogDebug("StopPlaylist 18")
                End If
                MMSLayer.Scheduler.TimerInterval = 3000
        End Select

        myLogging.LogDebug("StopPlaylist 19")

        If Not myPlayer Is Nothing Then
            If Not myPlayer.Player Is Nothing Then
                If myPlayer.Player.LogUsage Then
                    myLogging.UsageStop(_AssignmentType)
                End If
            End If
        End If
        ' The non-short-circuit And evaluates every operand. The outer test keeps the inner one
        ' from reading Playlist on a missing layer. The audio layer is not part of this test.
        If Not VideoLayer Is Nothing And Not TelevisionLayer Is Nothing And Not TickerLayer Is Nothing And Not MMSLayer Is Nothing Then
            If VideoLayer.Playlist Is Nothing And TelevisionLayer.Playlist Is Nothing And TickerLayer.Playlist Is Nothing And MMSLayer.Playlist Is Nothing Then
                myLogging.LogDebug("StopPlaylist 2")
                _tmrMonitorEnergy.Start()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the first item whose stored Present flag is set, and logs an error for each missing
    ''' item it passes on the way. Returns Nothing when the list is empty or when no item is
    ''' present. Unlike NextItemObject, it does not check the disk again.
    ''' </summary>
    Private Function FirstPlaylistItem(ByVal _AssignmentType As ValneRio.MileLio.Server.AssignmentType) As clsLocalDatabase.PlaylistItemDetail
        If CurrentPlaylistItems(_AssignmentType).Count > 0 Then
            For Each pl As clsLocalDatabase.PlaylistItemDetail In CurrentPlaylistItems(_AssignmentType)
                If pl.Present = False Then
                    myLogging.LogEvent("Could not locate file " & pl.RemoteFilename, EventLogEntryType.Error)
                End If
                If pl.Present Then
                    Return pl
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Counts items flagged as present while holding a lock on the item collection. An empty
    ''' collection gives 0.
    ''' </summary>
    Private Function PlaylistItemPresentCount(ByVal _AssignmentType As ValneRio.MileLio.Server.AssignmentType) As Double
        PlaylistItemPresentCount = 0
        Dim p As clsLocalDatabase.PlaylistItemDetail
        Dim lock As Collection = CurrentPlaylistItems(_AssignmentType)
        SyncLock lock
            If CurrentPlaylistItems(_AssignmentType).Count > 0 Then
                For Each p In CurrentPlaylistItems(_AssignmentType)
                    If p.Present Then
                        PlaylistItemPresentCount = PlaylistItemPresentCount + 1
                    End If
                Next
            End If
        End SyncLock
    End Function
    ''' <summary>
    ''' Asks for the item after the current index. Returns Nothing while the viewer is stopping or
    ''' when the lookup throws.
    ''' </summary>
    Private Function NextItemObject(ByVal _AssignmentType As ValneRio.MileLio.Server.AssignmentType) As clsLocalDatabase.PlaylistItemDetail
        Try
            If Stopping Then
                Return Nothing
            End If
            Return NextItemObject(_AssignmentType, PlaylistItemIndex(_AssignmentType) + 1)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Collection indexes are 1-based. The search starts at startat and runs to the end of the
    ''' list. If that finds nothing, it wraps to the start. If that also finds nothing, it reuses
    ''' the current item. Only items whose local file exists and that have not expired are accepted.
    ''' Each wrap sets startatoverflow, which triggers the end-of-cycle work further down. Only the
    ''' video and audio layers are resolved here.
    ''' </summary>
    Private Function NextItemObject(ByVal _AssignmentType As ValneRio.MileLio.Server.AssignmentType, ByVal startat As Double) As clsLocalDatabase.PlaylistItemDetail
        Dim MyLayer As frmViewer.clsPlayerLayer
        If PlaylistItemIndex(_AssignmentType) = 0 Then
            Return Nothing
        End If
        Select Case _AssignmentType
            Case Server.AssignmentType.Video
                MyLayer = VideoLayer
            Case Server.AssignmentType.Audio
                MyLayer = AudioLayer
        End Select

        Dim j As Double
        Dim fi As clsLocalDatabase.PlaylistItemDetail
        Dim jp As Double = 0
        Dim startatoverflow As Boolean = False
        Dim fir As clsLocalDatabase.PlaylistItemDetail = Nothing

        If CurrentPlaylistItems(_AssignmentType) Is Nothing Then
            Return Nothing
        End If

        ' The overflow test compares startat with the last item's Sequence, not with the item
        ' count. Take items with sequences 1 to 5 and a current index of 5: startat is 6, which is
        ' greater than 5, so the search restarts at 1 and counts as a wrap.
        Dim lastitem As clsLocalDatabase.PlaylistItemDetail = CurrentPlaylistItems(_AssignmentType)(CurrentPlaylistItems(_AssignmentType).Count)
        j = lastitem.Sequence
        If startat > j Then
            startat = 1
            startatoverflow = True
        End If

        'Pick next video
        For i As Integer = CInt(startat) To CurrentPlaylistItems(_AssignmentType).Count
            If CurrentPlaylistItems(_AssignmentType) Is Nothing Then
                Return Nothing
            End If
            fi = CurrentPlaylistItems(_AssignmentType).Item(i)
            ' Present is refreshed from the disk on every look, so files deleted or restored since
            ' the last pass are taken into account.
            fi.Present = File.Exists(fi.LocalFilename)
            If fi.Present And fi.Expired = False Then
                fir = fi
                Exit For
            End If
            'Try next video in the playlist
        Next

        'Loop to start of playlist
        If fir Is Nothing Then
            ' The wrap-around pass includes startat itself, so with a one-item playlist the same
            ' item can be picked again.
            For i As Integer = 1 To CInt(startat)
                If CurrentPlaylistItems(_AssignmentType) Is Nothing Then
                    Return Nothing
                End If
                fi = CurrentPlaylistItems(_AssignmentType).Item(i)
                fi.Present = File.Exists(fi.LocalFilename)
                If fi.Present And fi.Expired = False Then
                    fir = fi
                    startatoverflow = True
                    Exit For
                End If
                'Try next video in the playlist
            Next
        End If

        If fir Is Nothing Then
            If CurrentPlaylistItems(_AssignmentType) Is Nothing Then
                Return Nothing
            End If

            ' If the index has been reset to 0 in the meantime, the function returns Nothing.
            If PlaylistItemIndex(_AssignmentType) = 0 Then
                Exit Function
            End If

            'Use last video
            fir = CurrentPlaylistItems(_AssignmentType).Item(PlaylistItemIndex(_AssignmentType))
            startatoverflow = True

        End If

        'Next item
        If Not fir Is Nothing Then
            If CurrentPlaylistItems(_AssignmentType) Is Nothing Then
                Return Nothing
            End If
            ' Lets FileModified replace the chosen item's local copy when its source has changed.
            ' Its return value is not used here.
            FileModified(_AssignmentType, CurrentPlaylist(_AssignmentType), fir)
        End If


        ' End-of-cycle work runs only after a wrap. A pending playlist swap takes priority. The
        ' update flags are cleared and Nothing is returned, so nothing is played from the old
        ' list.
        If startatoverflow Then

            If SwapPlayListNeeded(_AssignmentType) Then
                MyLayer.UpdatedPlaylist = False
                MyLayer.UpdatedPlaylistItems = False
                fir = Nothing
            ElseIf myServer.Connected Then
                Try

                    If CurrentPlaylist(_AssignmentType).Selection = IServer.PlaylistSelection.Folder Then
                        ' A folder playlist is only compared while the scheduler is not
                        ' downloading. The rebuilt list is compared with the layer's items: a
                        ' different count, a missing remote name or a different LastModified
                        ' forces a restart. Three current items against three rebuilt ones where
                        ' one timestamp differs gives a restart.
                        If MyLayer.Scheduler.Downloading = False Then

                            Dim RestartNeeded As Boolean = False
                            Dim fl As Collection = MyLayer.Scheduler.BuildPlaylistItems(_AssignmentType, CurrentPlaylist(_AssignmentType))
                            If MyLayer.PlaylistItems.Count <> fl.Count Then
                                RestartNeeded = True
                            Else

                                For jp = 1 To fl.Count
                                    Dim fi1 As clsLocalDatabase.PlaylistItemDetail = MyLayer.PlaylistItems(jp)
                                    Dim present As Boolean = False
                                    For j = 1 To fl.Count
                                        Dim fi2 As clsLocalDatabase.PlaylistItemDetail = fl(j)
                                        If fi1.RemoteFilename = fi2.RemoteFilename Then
                                            present = True
                                            If fi1.LastModified <> fi2.LastModified Then
                                                myLogging.LogDebug("Folder content changed. RestartNeeded 2 " & fi1.RemoteFilename & " " & CStr(fi1.LastModified) & " " & CStr(fi2.LastModified))
                                                RestartNeeded = True
                                            End If
                                            Exit For
                                        End If
                                    Next
                                    If present = False Then
                                        myLogging.LogDebug("Folder content changed. RestartNeeded 3 " & fi1.RemoteFilename)
                                        RestartNeeded = True
                                    End If
                                Next
                            End If

                            If RestartNeeded = True Then
                                myLogging.LogEvent("Folder content changed. Restarting playlist. ", EventLogEntryType.Information)
                                StopPlaylist(_AssignmentType, True)
                                'Force rebuild playlist and download again new files
                                MyLayer.Scheduler.TimerInterval = 10
                                Return fir
                            End If

                        End If
                    End If

                    ' The items are passed through RandomizePlaylistItems for the next cycle. Any
                    ' failure in this block is swallowed and the chosen item is still returned.
                    CurrentPlaylistItems(_AssignmentType) = myLocalDatabase.RandomizePlaylistItems(CurrentPlaylist(_AssignmentType), CurrentPlaylistItems(_AssignmentType))
                Catch ex As Exception
                End Try
            End If
        End If

        Return fir

    End Function

    ''' <summary>
    ''' Reports whether the video or audio layer has flagged a changed playlist or changed playlist
    ''' items. Every other type gives False. Return Nothing from a Boolean function also gives
    ''' False.
    ''' </summary>
    Private Function SwapPlayListNeeded(ByVal _AssignmentType As ValneRio.MileLio.Server.AssignmentType) As Boolean
        Dim MyLayer As frmViewer.clsPlayerLayer
        Select Case _AssignmentType
            Case Server.AssignmentType.Video
                MyLayer = VideoLayer
            Case Server.AssignmentType.Audio
                MyLayer = AudioLayer
            Case Else
                Return False
        End Select
        If MyLayer.UpdatedPlaylist Or MyLayer.UpdatedPlaylistItems Then
            Return True
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True only after a fresh local copy has been made and the item has been moved to it.
    ''' This happens only when the server is connected, the item exists and the playlist copies
    ''' files locally. The source file's last write time must also differ from the item's recorded
    ''' LastModified. The new copy gets a new file name under the playlist ID.
    ''' </summary>
    Private Function FileModified(ByVal _AssignmentType As ValneRio.MileLio.Server.AssignmentType, CurrentPlaylist As clsLocalDatabase.Schedule, NextItemObject As clsLocalDatabase.PlaylistItemDetail) As Boolean
        'Return True if file has been modified
        Try

            If myServer.Connected = False Then
                Return False
            End If

            If NextItemObject Is Nothing Then
                Return False
            End If
            ' Without CopyLocal the item plays from the server's file itself: there is no copy to
            ' renew.
            If Not CurrentPlaylist.CopyLocal Then Return False
            ' Seeding f with the item's own LastModified means that if the server query fails with
            ' a socket error, the times compare equal and no copy is made.
            Dim f As New ValneRio.MileLio.IOFileInfo
            f.LastWriteTimeUTC = NextItemObject.LastModified
            If myIO.FileInCache(NextItemObject.RemoteFilename) = False Then
                ' An item that is not in the cache and has an HTTP remote name is left unchanged.
                If NextItemObject.RemoteFilename.ToUpper.StartsWith("HTTP://") Then
                    Exit Function
                End If
                'Get creation time at client
                If myServer.Connected Then
                    Try
                        f = _server.FileInfo(myServer._clientid, NextItemObject.RemoteFilename)

                    Catch ex As System.Net.Sockets.SocketException
                    End Try

                    Dim fi As New FileInfo(NextItemObject.LocalFilename)

                    If Not f Is Nothing Then
                        If f.LastWriteTimeUTC <> NextItemObject.LastModified Then
                            'Copy file
                            Dim plin As New clsLocalDatabase.PlaylistItemDetail

                            Dim localfilename_old As String = NextItemObject.LocalFilename
                            Dim localfilename As String = plin.NewFilename(CurrentPlaylist.PlaylistID, IO.Path.GetExtension(NextItemObject.RemoteFilename))

                            ' The copy goes to the new name, so the old file keeps playing
                            ' undisturbed until the item is moved over. The item is only updated
                            ' when the new file actually exists afterwards.
                            myIO.CopyFile(_AssignmentType, CurrentPlaylist.CopyLocal, f, localfilename, -1, -1)

                            NextItemObject.Present = File.Exists(localfilename)
                            If NextItemObject.Present Then
                                NextItemObject.LocalFilename = localfilename
                                NextItemObject.LastModified = f.LastWriteTimeUTC
                                Try
                                    'Delete old file
                                    If File.Exists(localfilename_old) Then
                                        Try
                                            ' Only after the item points at the new copy is the
                                            ' old file deleted. A failed delete is logged as
                                            ' information, and the function still returns True.
                                            File.Delete(localfilename_old)
                                        Catch ex As Exception
                                            myLogging.LogEvent("Failed to delete updated file " & localfilename_old & ". Will be executed later on automatically. " & ex.Message, System.Diagnostics.EventLogEntryType.Information)
                                        End Try

                                    End If
                                Catch ex As Exception
                                End Try
                                Return True
                            End If
                        End If
                    End If
                End If
                Exit Function
            End If
            ' Cached files are checked against the cache's own last write time and copied from the
            ' cache, overwriting any file at the new name. The previous local file is left in
            ' place on this path.
            f = myIO.FileInfo(myIO.CachedFile(NextItemObject.RemoteFilename))
            If Not f Is Nothing Then
                If f.LastWriteTimeUTC <> NextItemObject.LastModified Then
                    Dim plin As New clsLocalDatabase.PlaylistItemDetail

                    Dim localfilename As String = plin.NewFilename(CurrentPlaylist.PlaylistID, IO.Path.GetExtension(NextItemObject.RemoteFilename))

                    File.Copy(myIO.CachedFile(NextItemObject.RemoteFilename), localfilename, True)
                    NextItemObject.Present = File.Exists(localfilename)
                    If NextItemObject.Present Then
                        NextItemObject.LocalFilename = localfilename
                        NextItemObject.LastModified = f.LastWriteTimeUTC
                        Return True
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any error is logged with the remote name and reported as not modified.
            myLogging.LogEvent("Failed to check if file " & NextItemObject.RemoteFilename & " is modified. " & ex.Message, System.Diagnostics.EventLogEntryType.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the video layer holds exactly one playlist item, the presentation
    ''' list holds exactly one PowerPoint-type item, and the given item's local file matches an
    ''' entry in the presentation list. For example, one video-layer item and a presentation list
    ''' containing just that PowerPoint file gives True. A second PowerPoint item, or more than one
    ''' video-layer item, gives False.
    ''' </summary>
    Private Function PowerPointLoopUntilStopped(ByVal item As clsLocalDatabase.PlaylistItemDetail) As Boolean

        If Not VideoLayer Is Nothing Then
            If Not VideoLayer.PlaylistItems Is Nothing Then
                Dim pl As Double = VideoLayer.PlaylistItems.Count
                If pl > 1 Then
                    Return False
                End If
                If Not CurrentPlaylistItems(IServer.AssignmentType.Presentation) Is Nothing Then
                    If CurrentPlaylistItems(IServer.AssignmentType.Presentation).Count > 0 Then
                        Dim len As Double
                        For Each pItemtmp2 As clsLocalDatabase.PlaylistItemDetail In CurrentPlaylistItems(IServer.AssignmentType.Presentation)
                            If pItemtmp2.PlayerType = clsLocalDatabase.PlaylistItemDetail.ePlayerType.PowerPoint Then
                                len = len + 1
                                If len > 1 Then
                                    Return False
                                End If
                            End If
                        Next
                        ' If the video layer has no items, pl is 0 and the function falls through
                        ' to False.
                        If pl = 1 And len = 1 Then
                            For Each pItemtmp2 As clsLocalDatabase.PlaylistItemDetail In CurrentPlaylistItems(IServer.AssignmentType.Presentation)
                                If item.LocalFilename = pItemtmp2.LocalFilename Then
                                    Return True
                                End If
                            Next
                        End If
                    End If
                End If

            End If
        End If

        Return False
    End Function

End Class
