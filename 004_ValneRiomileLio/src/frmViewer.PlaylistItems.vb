' Plays playlist items on the viewer form, one current item per assignment layer, and moves each
' layer on to its next item. StartPlaylistItem stops whatever the layer's current item is playing,
' opens the new item with the player that matches its type, sets its Loaded flag and records its
' 1-based position in PlaylistItemIndex. NextItem is the advance step: it checks that the layer
' still has a playlist, that the stored index is in range and that the playlist has not expired,
' then asks NextItemObject for the next item and passes it to StartPlaylistItem, or stops the
' playlist. NextSlide reacts to slide positions while a PowerPoint slideshow runs in
' single-slideshow mode. When the show comes back round to its first visible slide, NextSlide
' either ends it, stops the playlist, or checks folder content and reorders the items. PowerPoint
' interop calls are retried up to 50 times, 100 ms apart, because the automation server can refuse
' calls for a while.
Imports System.Threading
Imports ValneRio.mileLio.Server
Imports ValneRio.mileLio.clsLocalDatabase
Imports ValneRio.mileLio.modVars

Partial Public Class frmViewer
    Inherits System.Windows.Forms.Form

#Region "Playlist"

    ''' <summary>
    ''' Does nothing if the layer has no current playlist or the form is stopping. An item whose
    ''' Present flag is false is not opened and only ends up with Loaded = False. For a present
    ''' item, PlaylistItemIndex and CurrentPlaylistItem change only when opening succeeds, so a
    ''' failed item leaves the layer pointing at the previous position.
    ''' </summary>
    Private Sub StartPlaylistItem(ByVal _AssignmentType As AssignmentType, ByVal item As PlaylistItemDetail, ByVal LoopUntilStopped As Boolean)
        If (CurrentPlaylist(_AssignmentType) Is Nothing) Then : Exit Sub : End If
        If Stopping Then : Exit Sub : End If
        myLogging.LogDebug("OpenItem " & item.RemoteFilename)
        ' Loaded is cleared first so that any branch which fails or throws leaves the item marked
        ' as not loaded, and the index update at the end is skipped.
        item.Loaded = False
        If (item.Present) Then
            ' The previous item is stopped through the player that matches its own type, not the
            ' new item's type. A PowerPoint item needs both its running slideshows and its open
            ' presentations closed before the next file opens.
            If (Not CurrentPlaylistItem(_AssignmentType) Is Nothing) Then
                Select Case CurrentPlaylistItem(_AssignmentType).PlayerType
                    Case PlaylistItemDetail.ePlayerType.Flash
                        Me.FlashStop()
                    Case PlaylistItemDetail.ePlayerType.Image
                        Me.ImageStop()
                    Case PlaylistItemDetail.ePlayerType.PowerPoint
                        Me.ClosePowerPointSlideShows()
                        Me.ClosePowerPointPresentations()
                    Case PlaylistItemDetail.ePlayerType.Video
                        Me.VideoStop()
                    Case PlaylistItemDetail.ePlayerType.Audio
                        AudioStop()
                End Select
            End If

            ' Single-slideshow mode is cleared for every new item, so NextSlide's wrap-around
            ' handling applies only after other code turns the mode back on.
            myPowerPointSingleSlideShowMode = False

            Select Case item.PlayerType
                Case PlaylistItemDetail.ePlayerType.PowerPoint

                    Try
                        If item.Cached = False Then
                            myLogging.LogEvent("[Video] Starting file " & item.RemoteFilename, EventLogEntryType.Information)
                        Else
                            myLogging.LogEvent("[Video] Starting file " & item.RemoteFilename & " from cache", EventLogEntryType.Information)
                        End If
                    Catch : End Try
                    ' PowerPoint is started on demand the first time a presentation item plays, or
                    ' again after a restart has stopped it.
                    If myPowerpointRunning = False Then : StartPowerPoint() : End If
                    Try
                        ' There are two routes. One uses the clsPowerPointSpecific helper, created
                        ' on first use and kept for later items. The other drives the PowerPoint
                        ' interop object model directly.
                        If WithPowerPointViewer = True Then
                            Try
                                If PowerPointSpecific Is Nothing Then : PowerPointSpecific = New clsPowerPointSpecific : End If

                                ' An exception from starting the show is swallowed here, so the
                                ' item still counts as loaded unless PowerPointSlideShowStarted
                                ' throws.
                                Try
                                    PowerPointSpecific.PowerPointSlideShowStart(item.LocalFilename)
                                Catch
                                End Try
                                PowerPointSpecific.PowerPointSlideShowStarted()
                                item.Loaded = True
                            Catch ex As Exception
                                item.Loaded = False
                                myLogging.LogDebug("Error open presentation: " & ex.Message)
                            End Try
                        Else
                            Dim myPresentation As Microsoft.Office.Interop.PowerPoint.Presentation

                            ' Opening is tried up to 50 times with 100 ms pauses, which is roughly
                            ' five seconds. The three tri-state arguments open the file
                            ' read-write, as a titled file and without a document window. After
                            ' the 50th failure the exception is rethrown to the outer Catch, which
                            ' restarts PowerPoint.
                            For i As Integer = 1 To 50
                                Try
                                    myPresentation = myPowerPoint.Presentations.Open(item.LocalFilename, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse)
                                    Exit For
                                Catch ex As Exception
                                    Thread.Sleep(100)
                                    myLogging.LogDebug("Error open presentation: " & ex.Message)
                                    If i = 50 Then
                                        'restart powerpoint when it seems to be stuck
                                        Throw New System.Exception(ex.Message)
                                    End If
                                End Try
                            Next

                            ' Forces the show to run on timings: no built-in looping (looping is
                            ' decided separately through LoopUntilStopped), speaker mode and
                            ' advance by slide timings. A slide with no automatic advance is
                            ' switched to advance on time. A slide with a zero advance time gets 5
                            ' seconds, so a deck saved with click-to-advance slides still moves on
                            ' by itself. Each property is written only when it differs from the
                            ' wanted value.
                            For i As Integer = 1 To 50
                                Try
                                    If Not myPresentation.SlideShowSettings.LoopUntilStopped = Microsoft.Office.Core.MsoTriState.msoFalse Then : myPresentation.SlideShowSettings.LoopUntilStopped = Microsoft.Office.Core.MsoTriState.msoFalse : End If
                                    If Not myPresentation.SlideShowSettings.ShowType = Microsoft.Office.Interop.PowerPoint.PpSlideShowType.ppShowTypeSpeaker Then : myPresentation.SlideShowSettings.ShowType = Microsoft.Office.Interop.PowerPoint.PpSlideShowType.ppShowTypeSpeaker : End If
                                    If Not myPresentation.SlideShowSettings.AdvanceMode = Microsoft.Office.Interop.PowerPoint.PpSlideShowAdvanceMode.ppSlideShowUseSlideTimings Then : myPresentation.SlideShowSettings.AdvanceMode = Microsoft.Office.Interop.PowerPoint.PpSlideShowAdvanceMode.ppSlideShowUseSlideTimings : End If 'use the slide timings
                                    Dim myPresentationSlide As Microsoft.Office.Interop.PowerPoint.Slide
                                    For y As Integer = 1 To myPresentation.Slides.Count
                                        myPresentationSlide = myPresentation.Slides(y)
                                        If myPresentationSlide.SlideShowTransition.AdvanceOnTime = Microsoft.Office.Core.MsoTriState.msoFalse Then : myPresentationSlide.SlideShowTransition.AdvanceOnTime = Microsoft.Office.Core.MsoTriState.msoTrue : End If
                                        If myPresentationSlide.SlideShowTransition.AdvanceTime = 0 Then : myPresentationSlide.SlideShowTransition.AdvanceTime = 5 : End If
                                    Next
                                    If System.Runtime.InteropServices.Marshal.IsComObject(myPresentationSlide) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(myPresentationSlide)
                                    Exit For
                                Catch ex As Exception
                                    Thread.Sleep(100)
                                    myLogging.LogDebug("Error set settings: " & ex.Message)
                                    If i = 50 Then
                                        'restart powerpoint when it seems to be stuck
                                        Throw New System.Exception(ex.Message)
                                    End If
                                End Try
                            Next

                            myLogging.LogDebug("StartPlaylistItem: Set milelio name ")

                            ' The whole block is repeated on failure, so every step in it runs
                            ' again from the start on each attempt. Saved is set to true after the
                            ' changes above, so PowerPoint treats the presentation as having no
                            ' unsaved edits. The layer's index and current item are set here
                            ' before StartPowerPointSlideShow, so they are already in place once
                            ' the show is running.
                            For i As Integer = 1 To 50
                                Try
                                    SetiPointPPTFilename(myPresentation, item.LocalFilename)
                                    If myPlayer.Player.PowerPointObjectResize Then ResizePowerPointAspectRatio(myPresentation)
                                    ScanForSyncFiles(myPresentation)
                                    item.Loaded = True
                                    myPresentation.Saved = Microsoft.Office.Core.MsoTriState.msoTrue
                                    If item.Loaded Then
                                        ' Looks up the position by matching Sequence in the
                                        ' layer's 1-based collection. The first match wins, and if
                                        ' nothing matches, the index keeps its old value.
                                        For x As Integer = 1 To CurrentPlaylistItems(_AssignmentType).Count
                                            Dim myPlaylistItem As PlaylistItemDetail = CurrentPlaylistItems(_AssignmentType).Item(x)
                                            If myPlaylistItem.Sequence = item.Sequence Then
                                                myLogging.LogDebug("Set PresentationLayerPlaylistItemIndex " & item.Sequence)
                                                PlaylistItemIndex(_AssignmentType) = x 'when next item is called we know what is the next item.
                                                CurrentPlaylistItem(_AssignmentType) = item
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    StartPowerPointSlideShow(myPresentation, LoopUntilStopped)
                                    If System.Runtime.InteropServices.Marshal.IsComObject(myPresentation) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(myPresentation)
                                    Exit For
                                Catch ex As Exception
                                    Thread.Sleep(100)
                                    myLogging.LogDebug("Error set settings 2: " & ex.Message)
                                    If i = 50 Then
                                        'restart powerpoint when it seems to be stuck
                                        Throw New System.Exception(ex.Message)
                                    End If
                                End Try
                            Next
                        End If
                    Catch ex As Exception
                        ' Any failure in either PowerPoint route ends up here. Unless the form is
                        ' stopping, PowerPoint is restarted and the video layer's playlist is
                        ' cleared. The method then returns at once, so usage logging and the index
                        ' update below are skipped. If the restart itself throws, ex2 is swallowed
                        ' and execution falls through to the code below with Loaded still false.
                        item.Loaded = False
                        Try
                            If Me.Stopping = False Then : myLogging.LogEvent("Could not open file " & item.RemoteFilename & ". " & ex.Message, EventLogEntryType.Error) : End If
                        Catch : End Try
                        Try
                            If Me.Stopping = False Then
                                myLogging.LogDebug("Restart PowerPoint OpenItem 3")
                                Me.RestartingPowerPointAfterError = True
                                StopPowerPoint()
                                If Not Me.VideoLayer Is Nothing Then Me.VideoLayer.Playlist = Nothing
                                Me.StartPowerPoint()
                            End If
                            Exit Sub
                        Catch ex2 As Exception
                        End Try

                    End Try

                Case PlaylistItemDetail.ePlayerType.Image
                    Try
                        If item.Cached = False Then
                            myLogging.LogEvent("[Video] Starting file " & item.RemoteFilename, EventLogEntryType.Information)
                        Else
                            myLogging.LogEvent("[Video] Starting file " & item.RemoteFilename & " from cache", EventLogEntryType.Information)
                        End If
                        ' Images use the playlist's animation settings. The switch timer's
                        ' interval is AdvanceTime in seconds times 1000, so an AdvanceTime of 8
                        ' gives an 8000 ms interval before the next image.
                        Me.ImageStart(item.RemoteFilename, item.LocalFilename, CurrentPlaylist(_AssignmentType).Animation, CurrentPlaylist(_AssignmentType).AnimationSpeed)
                        item.Loaded = True
                        If Not Me._tmrImageSwitch Is Nothing AndAlso Not CurrentPlaylist(_AssignmentType) Is Nothing Then
                            'set previously set interval when image was shown
                            _tmrImageSwitch.Interval = (CurrentPlaylist(_AssignmentType).AdvanceTime * 1000)
                            _tmrImageSwitch.Start()
                        End If
                    Catch ex As Exception
                        item.Loaded = False
                        Try
                            If Stopping = False Then : myLogging.LogEvent("Could not open file " & item.RemoteFilename & ". " & ex.Message, EventLogEntryType.Error) : End If
                        Catch : End Try
                    End Try

                Case PlaylistItemDetail.ePlayerType.Video
                    Try
                        Try
                            If item.Cached = False Then
                                myLogging.LogEvent("[Video] Starting file " & item.RemoteFilename, EventLogEntryType.Information)
                            Else
                                myLogging.LogEvent("[Video] Starting file " & item.RemoteFilename & " from cache", EventLogEntryType.Information)
                            End If
                        Catch : End Try
                        ' Video and audio start with the cached flag passed through, and Loaded is
                        ' set only if the start call returns without an exception.
                        Me.VideoStart(item.RemoteFilename, item.LocalFilename, item.Cached)
                        item.Loaded = True
                    Catch ex As Exception
                        item.Loaded = False
                        Try
                            If Stopping = False Then : myLogging.LogEvent("Could not open file " & item.RemoteFilename & ". " & ex.Message, EventLogEntryType.Error) : End If
                        Catch : End Try
                    End Try
                Case PlaylistItemDetail.ePlayerType.Audio
                    Try
                        Try
                            If item.Cached = False Then
                                myLogging.LogEvent("[Audio] Starting file " & item.RemoteFilename, EventLogEntryType.Information)
                            Else
                                myLogging.LogEvent("[Audio] Starting file " & item.RemoteFilename & " from cache", EventLogEntryType.Information)
                            End If
                        Catch : End Try
                        Me.AudioStart(item.RemoteFilename, item.LocalFilename, item.Cached)
                        item.Loaded = True
                    Catch ex As Exception
                        item.Loaded = False
                        Try
                            If Stopping = False Then : myLogging.LogEvent("Could not open file " & item.RemoteFilename & ". " & ex.Message, EventLogEntryType.Error) : End If
                        Catch : End Try
                    End Try
                Case PlaylistItemDetail.ePlayerType.Flash
                    Try
                        Try
                            If item.Cached = False Then
                                myLogging.LogEvent("[Video] Starting file " & item.RemoteFilename, EventLogEntryType.Information)
                            Else
                                myLogging.LogEvent("[Video] Starting file " & item.RemoteFilename & " from cache", EventLogEntryType.Information)
                            End If
                        Catch : End Try
                        ' The Flash watch timer is started only after FlashStart returns, so a
                        ' failed Flash start leaves it untouched.
                        Me.FlashStart(item.RemoteFilename, item.LocalFilename, item.Cached)
                        item.Loaded = True
                        Me._tmrFlashWatch.Start()
                    Catch ex As Exception
                        item.Loaded = False
                        Try
                            If Stopping = False Then : myLogging.LogEvent("Could not open file " & item.RemoteFilename & ". " & ex.Message, EventLogEntryType.Error) : End If
                        Catch : End Try
                    End Try
            End Select
            ' Usage is logged whether or not the item loaded, but only for the video and audio
            ' layers. The playlist name is read through the _CurrentPlaylist field directly.
            If Not myPlayer Is Nothing AndAlso Not myPlayer.Player Is Nothing AndAlso myPlayer.Player.LogUsage = True Then
                Select Case _AssignmentType
                    Case AssignmentType.VideoLayer
                        myLogging.UsageStart(_CurrentPlaylist(AssignmentType.VideoLayer).Name, AssignmentType.VideoLayer, item.RemoteFilename)
                    Case AssignmentType.AudioLayer
                        myLogging.UsageStart(_CurrentPlaylist(AssignmentType.AudioLayer).Name, AssignmentType.AudioLayer, item.RemoteFilename)
                End Select
            End If
            ' Same Sequence lookup as in the PowerPoint route, so for a presentation that loaded,
            ' the index is set a second time to the same position.
            If item.Loaded Then
                For x As Integer = 1 To CurrentPlaylistItems(_AssignmentType).Count
                    Dim myPlaylistItem As PlaylistItemDetail = CurrentPlaylistItems(_AssignmentType).Item(x)
                    If myPlaylistItem.Sequence = item.Sequence Then
                        myLogging.LogDebug("Set PresentationLayerPlaylistItemIndex " & item.Sequence)
                        PlaylistItemIndex(_AssignmentType) = x 'when next item is called we know what is the next item.
                        CurrentPlaylistItem(_AssignmentType) = item
                        Exit For
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends to the end of the layer's collection, so the new item gets the highest 1-based
    ''' position that the Sequence lookups and NextItem's range check go through.
    ''' </summary>
    Public Sub AddPlayListItem(ByVal _AssignmentType As AssignmentType, ByVal item As PlaylistItemDetail)
        Me.CurrentPlaylistItems(_AssignmentType).Add(item)
        If item.Present Then
            If myPowerPointSingleSlideShowMode = True Then 'powerpoint can resume slideshow when presentation has not been closed.
            End If
        End If
    End Sub

    ''' <summary>
    ''' Retrying is true only on the single recursive call made from the Catch, which limits a
    ''' failing advance to two attempts in total.
    ''' </summary>
    Public Sub NextItem(ByVal _AssignmentType As AssignmentType, Optional ByVal Retrying As Boolean = False)
        Dim CurrentItem As PlaylistItemDetail 'next item to be played
        Try
            If Me.Stopping = True Then : Exit Sub : End If
            ' The method cannot log without myLogging, so it returns quietly instead of failing.
            If myLogging Is Nothing Then : Exit Sub : End If

            Dim oldpos As Double = 0
            Dim NewSlideNumber As Double = 0
            Dim newpos As Double = 0
            Dim sMessage As String = ""

            'if currentplaylist ends...,
            If CurrentPlaylist(_AssignmentType) Is Nothing Then
                myLogging.LogDebug("NextItem: CurrentPlaylist is nothing")
                Exit Sub
            End If
            ' An index of 0 means no item has been recorded as loaded for this layer yet, so there
            ' is no position to advance from.
            If PlaylistItemIndex(_AssignmentType) = 0 Then
                'last item in last playlist has been loaded or this is the first playlist item
                Exit Sub
            End If


            ' A stored position past the end stops the playlist. For example, index 5 with only 4
            ' items in the collection stops it.
            If PlaylistItemIndex(_AssignmentType) > CurrentPlaylistItems(_AssignmentType).Count Then
                myLogging.LogDebug("NextItem: PresentationLayerPlaylistItem Index out of range")
                StopPlaylist(_AssignmentType, True)
                Exit Sub
            End If

            Dim myCurrentItem As PlaylistItemDetail = CurrentPlaylistItems(_AssignmentType)(PlaylistItemIndex(_AssignmentType))

            ' A playlist whose TimeTo has passed is stopped here rather than advanced, even if
            ' items remain.
            If CurrentPlaylist(_AssignmentType).TimeTo < Now Then
                myLogging.LogDebug("NextItem: CurrentPlaylist.TimeTo < Now")
                StopPlaylist(_AssignmentType, True)
                Exit Sub
            End If

            If Not Me.Stopping = True Then
                ' A Nothing from NextItemObject is treated as a change to the playlist. The layer
                ' is stopped and its Playlist is cleared, so the layer waits for a playlist to be
                ' supplied again rather than replaying the old one.
                CurrentItem = NextItemObject(_AssignmentType)
                If CurrentItem Is Nothing Then
                    myLogging.LogEvent("Stopping playlist due to playlist modification.", EventLogEntryType.Information)
                    StopPlaylist(_AssignmentType, True)
                    'wait for playlist to be downloaded
                    Select Case _AssignmentType
                        Case AssignmentType.VideoLayer
                            VideoLayer.Playlist = Nothing
                        Case AssignmentType.AudioLayer
                            AudioLayer.Playlist = Nothing
                    End Select
                Else
                    Dim LoopUntilStopped As Boolean
                    ' Looping is decided per item before it starts, and only the PowerPoint route
                    ' of StartPlaylistItem uses it.
                    LoopUntilStopped = PowerPointLoopUntilStopped(CurrentItem)
                    StartPlaylistItem(_AssignmentType, CurrentItem, LoopUntilStopped)

                End If
            End If
        Catch ex As Exception
            myLogging.LogDebug("NextItem error: " & ex.Message)
            ' Any error retries the same layer by calling NextItem again. A failure during that
            ' retry is only logged.
            If Not Me.Stopping = True And Not Retrying Then : NextItem(_AssignmentType, True) : End If
        End Try

    End Sub

    ''' <summary>
    ''' pos is the slide position reported by the running show. Only the first slideshow window of
    ''' PowerPoint is inspected, and nothing happens unless a video layer exists and a show window
    ''' is open.
    ''' </summary>
    Public Sub NextSlide(ByVal pos As Double)
        ' Up to 50 attempts with 100 ms pauses. A failure whose message contains
        ' RPC_E_SERVERCALL_RETRYLATER does not use up an attempt, because the counter is stepped
        ' back.
        For retry = 1 To 50
            Try
                If Not VideoLayer Is Nothing Then
                    If retry > 1 Then
                        myLogging.LogDebug("NextSlide retry " & retry)
                    End If
                    '17-7-2008 added to fix the bug that slide is not switched when slide is hidden
                    If myPowerPoint.SlideShowWindows.Count > 0 Then
                        ' Covers the case where more than one present item is on the video layer,
                        ' or the layer's playlist or its items were updated. Requiring more than
                        ' 0.1 s of elapsed show time keeps the first slide, which is reported
                        ' right at the start, from ending the show straight away.
                        If myPowerPointSingleSlideShowMode = True And (Me.PlaylistItemPresentCount(AssignmentType.VideoLayer) > 1 Or VideoLayer.UpdatedPlaylist Or VideoLayer.UpdatedPlaylistItems) Then
                            If myPowerPoint.SlideShowWindows(1).View.PresentationElapsedTime > 0.1 Then
                                Dim LastSlideNumber As Double = 0
                                Dim myPresentation As Microsoft.Office.Interop.PowerPoint.Presentation
                                myPresentation = myPowerPoint.SlideShowWindows(1).Presentation 'Retrieve the current window playing the slideshow We assume there can be only one running.
                                'Step through all the slides in the presentation we are showing.
                                For i As Integer = 1 To myPresentation.Slides.Count
                                    If myPresentation.Slides(i).SlideShowTransition.Hidden = Microsoft.Office.Core.MsoTriState.msoFalse Then
                                        LastSlideNumber = i
                                        Exit For
                                    End If
                                Next
                                ' On wrap-around, looping is switched off and the presentation is
                                ' flagged as saved, then the show view is exited, which ends the
                                ' presentation on this pass.
                                If pos = LastSlideNumber Then
                                    If Not myPresentation.SlideShowSettings.LoopUntilStopped = Microsoft.Office.Core.MsoTriState.msoFalse Then : myPresentation.SlideShowSettings.LoopUntilStopped = Microsoft.Office.Core.MsoTriState.msoFalse : myPresentation.Saved = Microsoft.Office.Core.MsoTriState.msoTrue : End If
                                    myPowerPoint.SlideShowWindows(1).View.Exit()
                                End If
                                If Not myPresentation Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(myPresentation) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(myPresentation)
                            End If
                        End If

                        ' Covers the single-item case, with a one-second elapsed-time threshold.
                        ' The window count is checked again because the block above may already
                        ' have exited the show.
                        If myPowerPointSingleSlideShowMode = True And Me.PlaylistItemPresentCount(AssignmentType.VideoLayer) = 1 And myPowerPoint.SlideShowWindows.Count > 0 Then
                            If myPowerPoint.SlideShowWindows(1).View.PresentationElapsedTime > 1 Then
                                Dim LastSlideNumber As Double = 0
                                Dim myPresentation As Microsoft.Office.Interop.PowerPoint.Presentation
                                myPresentation = myPowerPoint.SlideShowWindows(1).Presentation 'Retrieve the current window playing the slideshow We assume there can be only one running.


                                'Step through all the slides in the presentation we are showing.
                                For i As Integer = 1 To myPresentation.Slides.Count

                                    If myPresentation.Slides(i).SlideShowTransition.Hidden = Microsoft.Office.Core.MsoTriState.msoFalse Then
                                        LastSlideNumber = i
                                        Exit For
                                    End If

                                Next
                                If pos = LastSlideNumber Then
                                    myLogging.LogDebug("NextSlide step 17")
                                    ' If the playing file was modified, the video layer's playlist
                                    ' is stopped instead of letting the same show go round again.
                                    If FileModified(AssignmentType.VideoLayer, CurrentPlaylist(AssignmentType.VideoLayer), CurrentPlaylistItem(AssignmentType.VideoLayer)) = True Then
                                        If Not myPresentation.SlideShowSettings.LoopUntilStopped = Microsoft.Office.Core.MsoTriState.msoFalse Then : myPresentation.SlideShowSettings.LoopUntilStopped = Microsoft.Office.Core.MsoTriState.msoFalse : myPresentation.Saved = Microsoft.Office.Core.MsoTriState.msoTrue : End If
                                        Me.StopPlaylist(AssignmentType.VideoLayer, True)
                                    Else
                                        Try
                                            ' Only random playlists rebuild their item list, and
                                            ' only while the scheduler is not downloading. That
                                            ' way the comparison is made against complete folder
                                            ' content.
                                            If CurrentPlaylist(AssignmentType.VideoLayer).Selection = PlaylistSelection.Random Then
                                                If VideoLayer.Scheduler.Downloading = False Then
                                                    'playlistitems could have changed. stop presentation and start again.
                                                    Dim myPlaylistItems As Collection
                                                    Dim playlistitemschanged As Boolean = False
                                                    'check new folder content
                                                    myPlaylistItems = VideoLayer.Scheduler.BuildPlaylistItems(AssignmentType.VideoLayer, CurrentPlaylist(AssignmentType.VideoLayer))
                                                    'need to restart playlist
                                                    If VideoLayer.PlaylistItems.Count <> myPlaylistItems.Count Then
                                                        playlistitemschanged = True
                                                    Else
                                                        ' Each current item is looked up by RemoteFilename
                                                        ' in the rebuilt list. A match with a different
                                                        ' LastModified, or no match at all, counts as a
                                                        ' change. For example, a file that was replaced
                                                        ' under the same name changes its LastModified and
                                                        ' triggers a restart.
                                                        For x As Double = 1 To myPlaylistItems.Count
                                                            Dim myPlayerPlaylistItem As PlaylistItemDetail = VideoLayer.PlaylistItems(x)
                                                            Dim found As Boolean = False
                                                            'check if file can be found by filename + datetime stamp
                                                            For y As Double = 1 To myPlaylistItems.Count
                                                                Dim myPlaylistItem As PlaylistItemDetail = myPlaylistItems(y)
                                                                If myPlayerPlaylistItem.RemoteFilename = myPlaylistItem.RemoteFilename Then
                                                                    found = True
                                                                    If Not myPlayerPlaylistItem.LastModified = myPlaylistItem.LastModified Then
                                                                        'filename same but time different
                                                                        myLogging.LogDebug("Folder content changed. RestartNeeded 2 " & myPlayerPlaylistItem.RemoteFilename & " " & myPlayerPlaylistItem.LastModified & " " & myPlaylistItem.LastModified)
                                                                        playlistitemschanged = True
                                                                    End If
                                                                    Exit For
                                                                End If
                                                            Next
                                                            If found = False Then
                                                                'filename does not exists
                                                                myLogging.LogDebug("Folder content changed. RestartNeeded 3 " & myPlayerPlaylistItem.RemoteFilename)
                                                                playlistitemschanged = True
                                                            End If
                                                        Next
                                                    End If
                                                    ' On a change, the playlist is stopped and the
                                                    ' scheduler interval is set to 10. The presentation
                                                    ' reference is released before the early return,
                                                    ' because the release further down would be skipped.
                                                    If playlistitemschanged = True Then
                                                        myLogging.LogEvent("Folder content changed. Restarting playlist. ", EventLogEntryType.Information)
                                                        Me.StopPlaylist(AssignmentType.VideoLayer, True)
                                                        VideoLayer.Scheduler.TimerInterval = 10
                                                        If Not myPresentation Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(myPresentation) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(myPresentation)
                                                        Exit Sub

                                                    End If
                                                End If
                                            End If
                                            ' Reached for every selection type whenever the file
                                            ' was not modified and no restart was triggered. Any
                                            ' exception from the rebuild or the reordering is
                                            ' swallowed, so the running show carries on.
                                            CurrentPlaylistItems(AssignmentType.VideoLayer) = myLocalDatabase.RandomizePlaylistItems(CurrentPlaylist(AssignmentType.VideoLayer), CurrentPlaylistItems(AssignmentType.VideoLayer)) 'place items in random order
                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If
                                If Not myPresentation Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(myPresentation) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(myPresentation)
                            End If
                        End If
                    End If
                End If
                ' A pass that completes without an exception ends the retry loop.
                Exit For
            Catch ex As Exception
                ' After the 50th failed attempt the error is only logged, and the slide position
                ' is left unhandled.
                If retry = 50 Then
                    myLogging.LogDebug("Give up. NextSlide error " & ex.Message)
                Else
                    If ex.Message.Contains("(RPC_E_SERVERCALL_RETRYLATER)") Then
                        retry = retry - 1
                    End If
                    myLogging.LogDebug("(warning) NextSlide error " & ex.Message)
                    Threading.Thread.Sleep(100)
                End If
            End Try
        Next
    End Sub

#End Region

End Class
