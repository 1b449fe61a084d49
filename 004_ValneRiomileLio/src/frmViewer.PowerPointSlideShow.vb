' Drives PowerPoint through COM for the viewer form. It tags presentations with a stored filename
' and an aspect-ratio marker, and rescales media-like shapes to the screen width once per
' presentation. It starts the slide show and keeps its window and the overlay forms in front, and
' it passes shapes to a sync-file scan. Most COM calls sit in retry loops of up to 50 attempts,
' where a failure whose message contains RPC_E_SERVERCALL_RETRYLATER does not use up an attempt.
' ResizePowerPointAspectRatio depends on AspectRatioSet and SetAspectRatio sharing the "MILELIO
' ASPECTRATIO" tag, and StartPowerPointSlideShow hands off to BringPowerPointToFront once the show
' window is set up. When resizing or starting the show fails beyond its retries, PowerPoint is
' stopped and started again unless Stopping is set.
Imports Microsoft.Office.Interop

Partial Public Class frmViewer
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes the filename into the presentation's "MILELIO FILENAME" tag, then marks the
    ''' presentation as saved so the tag change does not leave it flagged as modified.
    ''' </summary>
    Private Sub SetiPointPPTFilename(ByVal p As PowerPoint.Presentation, ByVal filename As String)
        Dim loopcount As Integer
        ' Up to 50 attempts. On a busy error the loop counter is lowered, so that attempt is
        ' repeated without being counted.
        For loopcount = 1 To 50
            Try
                For i1 As Integer = 1 To p.Tags.Count
                    If p.Tags.Name(i1) = "MILELIO FILENAME" Then
                        ' When the tag is found, it is removed and the method leaves here, before
                        ' the Add below is reached.
                        p.Tags.Delete("MILELIO FILENAME")
                        Exit Sub
                    End If
                Next
                p.Tags.Add("MILELIO FILENAME", filename)
                ' Setting Saved to msoTrue clears the modified flag that adding the tag would
                ' otherwise raise.
                p.Saved = Microsoft.Office.Core.MsoTriState.msoTrue
                Exit For
            Catch ex As Exception
                ' For a busy-server reply, the counter drops by one and Next brings it back to the
                ' same value, so the retry is free. For example, a RETRYLATER at loopcount 7 sets
                ' it to 6, and the next pass runs as 7 again.
                If ex.Message.Contains("(RPC_E_SERVERCALL_RETRYLATER)") Then
                    loopcount -= 1
                End If
                myLogging.LogDebug("(warning) SetiPointPPTFilename error " & ex.Message)
                ' Only a non-busy failure on the 50th pass reaches this throw, because a
                ' RETRYLATER on that pass has already lowered the counter to 49. The new exception
                ' carries only the message text.
                If loopcount = 50 Then
                    Throw New Exception(ex.Message)
                End If
                ' A short 10 ms pause before the next attempt.
                System.Threading.Thread.Sleep(10)
            End Try
        Next
    End Sub


    ''' <summary>
    ''' Returns the value of the "MILELIO FILENAME" tag, found by scanning tag names one by one.
    ''' Retries follow the same busy-error counting as SetiPointPPTFilename.
    ''' </summary>
    Private Function GetiPointPPTFilename(ByVal p As PowerPoint.Presentation) As String
        Try
            For loopcount As Integer = 1 To 50
                Try
                    For i1 As Integer = 1 To p.Tags.Count
                        If p.Tags.Name(i1) = "MILELIO FILENAME" Then
                            Return (p.Tags.Value(i1))
                        End If
                    Next
                    ' Reached after a full scan finds no tag with that name.
                    Return ("")
                Catch ex As Exception
                    If ex.Message.Contains("(RPC_E_SERVERCALL_RETRYLATER)") Then
                        loopcount -= 1
                    End If
                    myLogging.LogDebug("(warning) GetiPointPPTFilename error " & ex.Message)
                    If loopcount = 50 Then
                        Throw New Exception(ex.Message)
                    End If
                    System.Threading.Thread.Sleep(10)
                End Try
            Next
        Catch ex As Exception
            ' The exception thrown after the 50th failed pass lands here. Callers therefore get an
            ' empty string both for a missing tag and for a lasting COM failure.
            Return ("")
        End Try

    End Function

    ''' <summary>
    ''' Runs once per presentation. The "MILELIO ASPECTRATIO" tag marks it as done, and the tag is
    ''' added only after every shape has been handled.
    ''' </summary>
    Private Sub ResizePowerPointAspectRatio(ByVal p As PowerPoint.Presentation)
        Try

            Dim sh As PowerPoint.Shape

            ' The marker check keeps a presentation from being rescaled twice, since each
            ' SetAspectRatio call on a shape shrinks it again.
            If AspectRatioSet(p) = False Then
                ' HasTitleMaster is an MsoTriState. msoTrue is -1, so CInt gives a nonzero value
                ' that converts to True, while msoFalse (0) converts to False.
                If CInt(p.HasTitleMaster) Then
                    For i2 As Integer = 1 To p.TitleMaster.Shapes.Count
                        sh = p.TitleMaster.Shapes.Item(i2)
                        ' Only charts, pictures, linked pictures, linked or embedded OLE objects,
                        ' media and OLE controls are rescaled. Text boxes, placeholders and drawn
                        ' shapes keep their position and size.
                        If sh.Type = Microsoft.Office.Core.MsoShapeType.msoChart Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoPicture Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoLinkedPicture Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoLinkedOLEObject Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoMedia Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoEmbeddedOLEObject Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoOLEControlObject Then
                            SetAspectRatio(p, sh)
                        End If
                    Next
                End If

                ' Slide and shape collections are one-based, hence the loops from 1 to Count.
                For i1 As Integer = 1 To p.Slides.Count
                    For i2 As Integer = 1 To p.Slides(i1).Shapes.Count
                        sh = p.Slides(i1).Shapes.Item(i2)
                        If sh.Type = Microsoft.Office.Core.MsoShapeType.msoChart Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoPicture Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoLinkedPicture Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoLinkedOLEObject Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoMedia Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoEmbeddedOLEObject Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoOLEControlObject Then
                            SetAspectRatio(p, sh)
                        End If
                    Next
                Next
                ' sh holds the last shape visited, and that reference is released here.
                If sh IsNot Nothing AndAlso runtime.InteropServices.Marshal.IsComObject(sh) Then
                    runtime.InteropServices.Marshal.ReleaseComObject(sh)
                End If
                ' The marker is added last. An exception in the shape loops jumps past this line
                ' and leaves the presentation unmarked, so it is processed again on the next call.
                SetAspectRatio(p)
            End If
        Catch ex As Exception
            ' Recovery runs unless the viewer is stopping: flag the restart, stop PowerPoint,
            ' clear the video layer playlist, start PowerPoint again, and return without
            ' rethrowing. The original message propagates only if this recovery itself throws.
            Try
                myLogging.LogDebug("Restart PowerPoint ResizePowerPointAspectRatio")
                If Stopping = False Then
                    RestartingPowerPointAfterError = True
                    StopPowerPoint()
                    If VideoLayer IsNot Nothing Then
                        VideoLayer.Playlist = Nothing
                    End If
                    StartPowerPoint()
                End If
                Exit Sub
            Catch ex2 As Exception
            End Try
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the presentation's slide show, hides the pointer, stretches the window across monitors
    ''' when needed, unpauses the show, and brings it and the overlay forms to the front.
    ''' LoopUntilStopped is kept in myPowerPointSingleSlideShowMode and copied into the show
    ''' settings.
    ''' </summary>
    Private Sub StartPowerPointSlideShow(ByVal p As PowerPoint.Presentation, ByVal LoopUntilStopped As Boolean)

        Try
            ' Multipliers above 1 later stretch the show window. Values of 1 or less leave the
            ' window at PowerPoint's own size.
            Dim xmultiplier As Double = MonitorsHorizontal()
            Dim ymultiplier As Double = MonitorsVertical()
            ' Outer retry around the whole start sequence. As elsewhere, RETRYLATER failures
            ' repeat without using one of the 50 attempts.
            For retrycounter As Integer = 1 To 50
                Try
                    myLogging.LogDebug("StartPowerPointSlideShow (r " & retrycounter & ") " & p.FullName)
                    myLogging.LogDebug("StartPowerPointSlideShow 1 " & LoopUntilStopped)
                    myPowerPointSingleSlideShowMode = LoopUntilStopped

                    If LoopUntilStopped Then
                        myLogging.LogDebug("StartPowerPointSlideShow 2")
                        Dim sh As PowerPoint.Slide = Nothing
                        ' The setting is written only when its current value differs.
                        If Not p.SlideShowSettings.LoopUntilStopped = True Then p.SlideShowSettings.LoopUntilStopped = True
                        If sh IsNot Nothing AndAlso runtime.InteropServices.Marshal.IsComObject(sh) Then
                            runtime.InteropServices.Marshal.ReleaseComObject(sh)
                        End If
                    Else
                        ' 0 is the False value for this setting.
                        If Not p.SlideShowSettings.LoopUntilStopped = 0 Then p.SlideShowSettings.LoopUntilStopped = 0
                    End If
                    myLogging.LogDebug("StartPowerPointSlideShow 3 a")

                    ' Marked as saved before Run, so the settings changed above do not leave the
                    ' presentation flagged as modified.
                    p.Saved = Microsoft.Office.Core.MsoTriState.msoTrue
                    ' Run starts the show and returns its window. The window steps below are
                    ' skipped when it is Nothing.
                    Dim sw As PowerPoint.SlideShowWindow = p.SlideShowSettings.Run
                    ' Created on first use, then told that a show has started.
                    If PowerPointSpecific Is Nothing Then PowerPointSpecific = New clsPowerPointSpecific
                    myLogging.LogDebug("StartPowerPointSlideShow 3 b")
                    PowerPointSpecific.PowerPointSlideShowStarted()

                    myLogging.LogDebug("StartPowerPointSlideShow 4")

                    Try
                        If _ppTicker IsNot Nothing Then
                            myLogging.LogDebug("ppTicker frmviewer.StartPowerPointSlideShow bringtofront")
                            _ppTicker.BringToFront()
                        End If
                    Catch
                    End Try
                    myLogging.LogDebug("StartPowerPointSlideShow 5")
                    ' DoEvents lets the form process pending messages while PowerPoint brings up
                    ' the show window.
                    Application.DoEvents()
                    'wait until PowerPoint has started
                    myLogging.LogDebug("StartPowerPointSlideShow 6")

                    If Not sw Is Nothing Then

                        ' The view may not be ready right after Run, so hiding the pointer is
                        ' retried with 100 ms pauses. Busy errors again do not count toward the
                        ' 50.
                        For retry As Integer = 1 To 50
                            myLogging.LogDebug("StartPowerPointSlideShow 7a")
                            Application.DoEvents()
                            Try
                                Application.DoEvents()
                                If sw.View.PointerType <> PowerPoint.PpSlideShowPointerType.ppSlideShowPointerAlwaysHidden Then sw.View.PointerType = PowerPoint.PpSlideShowPointerType.ppSlideShowPointerAlwaysHidden
                                myLogging.LogDebug("StartPowerPointSlideShow 7b")
                                Exit For
                            Catch ex As Exception
                                myLogging.LogDebug("StartPowerPointSlideShow catch 1 " & ex.Message)
                                If ex.Message.Contains("(RPC_E_SERVERCALL_RETRYLATER)") Then
                                    retry -= 1
                                End If
                                Application.DoEvents()
                                System.Threading.Thread.Sleep(100)
                                If retry = 50 Then
                                    myLogging.LogDebug("StartPowerPointSlideShow catch 1b " & ex.Message)
                                    Throw New Exception(ex.Message)
                                End If
                            End Try
                        Next
                        myLogging.LogDebug("StartPowerPointSlideShow 7d")
                        ' The window is stretched only when the player's display monitor is 0. For
                        ' example, a 1920 x 1080 window with multipliers 2 and 1 becomes 3840 x
                        ' 1080, placed at (0, 0).
                        If xmultiplier > 1 Or ymultiplier > 1 Then
                            If myPlayer.Player.DisplayMonitor = 0 AndAlso Not sw Is Nothing Then
                                sw.Width = CSng(sw.Width * xmultiplier)
                                sw.Height = CSng(sw.Height * ymultiplier)
                                sw.Left = 0
                                sw.Top = 0
                            End If
                            myLogging.LogDebug("StartPowerPointSlideShow 8")
                        End If
                        ' Activating the window and switching a paused show back to running is
                        ' retried like the pointer step. The activation is skipped when PowerPoint
                        ' reports no show windows.
                        For RetryToSetPointer As Integer = 1 To 50
                            Try
                                If sw IsNot Nothing Then
                                    If myPowerPoint.SlideShowWindows.Count > 0 Then
                                        myLogging.LogDebug("StartPowerPointSlideShow 9")
                                        sw.Activate()
                                        If sw.View.State = PowerPoint.PpSlideShowState.ppSlideShowPaused Then
                                            sw.View.State = PowerPoint.PpSlideShowState.ppSlideShowRunning
                                        End If
                                        myLogging.LogDebug("StartPowerPointSlideShow 10")
                                    End If
                                End If
                                Exit For
                            Catch ex As Exception
                                myLogging.LogDebug("StartPowerPointSlideShow catch 2 " & ex.Message)
                                If ex.Message.Contains("(RPC_E_SERVERCALL_RETRYLATER)") Then
                                    RetryToSetPointer -= 1
                                End If
                                Application.DoEvents()
                                System.Threading.Thread.Sleep(100)
                                If RetryToSetPointer = 50 Then
                                    myLogging.LogDebug("StartPowerPointSlideShow catch 2b " & ex.Message)
                                    Throw New Exception(ex.Message)
                                End If
                            End Try
                        Next
                        Application.DoEvents()
                        ' The PowerPoint process is found by the presentation's file name in its
                        ' window title.
                        BringPowerPointToFront(sw.Presentation.FullName)
                        myLogging.LogDebug("StartPowerPointSlideShow 11")
                    End If
                    ' The window reference is released once all work through it is done. Later
                    ' calls reach the show through myPowerPoint.SlideShowWindows instead.
                    If Not sw Is Nothing AndAlso runtime.InteropServices.Marshal.IsComObject(sw) Then
                        runtime.InteropServices.Marshal.ReleaseComObject(sw)
                    End If

                    Dim s1 As clsLocalDatabase.Schedule = TelevisionLayer.Playlist
                    Dim s2 As clsLocalDatabase.Schedule = TickerLayer.Playlist

                    myLogging.LogDebug("StartPowerPointSlideShow 12")
                    Application.DoEvents()
                    Exit For
                Catch ex As Exception
                    myLogging.LogDebug("(warning) StartPowerPointSlideShow catch 3 " & ex.Message)
                    If ex.Message.Contains("(RPC_E_SERVERCALL_RETRYLATER)") Then
                        retrycounter -= 1
                    End If
                    System.Threading.Thread.Sleep(100)
                    If retrycounter = 50 Then
                        Throw New Exception(ex.Message)
                    End If
                End Try
            Next

        Catch ex As Exception
            ' Same recovery as in ResizePowerPointAspectRatio: restart PowerPoint unless stopping,
            ' and return quietly. The original message is rethrown only when the restart fails.
            Try
                myLogging.LogDebug("Restart PowerPoint StartPowerPointSlideShow " & ex.Message)
                If Stopping = False Then
                    RestartingPowerPointAfterError = True
                    StopPowerPoint()
                    If VideoLayer IsNot Nothing Then
                        VideoLayer.Playlist = Nothing
                    End If
                    StartPowerPoint()
                End If
                Exit Sub
            Catch ex2 As Exception
            End Try
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Puts the PowerPoint window showing the given file in the foreground, activates and unpauses
    ''' the first show window, then raises the _ppTicker, _pptv and _ppmms forms above it. Errors
    ''' are logged rather than passed to the caller.
    ''' </summary>
    Private Sub BringPowerPointToFront(ByVal filename As String)
        Try
            myLogging.LogDebug("BringPowerPointToFront: " & filename)
            Dim isrunning As Boolean = False
            ' Only the file name is matched. For example, "D:\media\news.pptx" gives "news.pptx"
            ' here and "news" below.
            filename = System.IO.Path.GetFileName(filename)
            For Each Proc As Process In Process.GetProcesses
                ' Processes without a main window title are skipped, because the match is made on
                ' that title.
                If Proc.MainWindowTitle.Length > 0 Then
                    If Proc.ProcessName = "POWERPNT" Then
                        myLogging.LogDebug("BringPowerPointToFront. PowerPoint process found. ")
                        Dim filenamenoext As String = IO.Path.GetFileNameWithoutExtension(filename)
                        myLogging.LogDebug(Proc.MainWindowTitle & " *** " & filename & "***" & filenamenoext)
                        isrunning = False
                        ' The title is searched for "[" followed by the name, with or without
                        ' extension, so for news.pptx either "[news.pptx" or "[news" matches.
                        ' Every matching process is brought forward in turn.
                        If Proc.MainWindowTitle.Contains("[" & filename) Then
                            isrunning = True
                        ElseIf Proc.MainWindowTitle.Contains("[" & filenamenoext) Then
                            isrunning = True
                        End If
                        If isrunning Then
                            myLogging.LogDebug("BringPowerPointToFront. Process located. ")
                            Dim PowerPointTitle As String = Nothing
                            Dim handle As Integer = FindWindowString(Nothing, Proc.MainWindowTitle.ToString)
                            ' The main window handle is what goes to SetForegroundWindow. A value
                            ' of 0 means the process has no main window, and the step is skipped.
                            Dim ret As Long = Proc.MainWindowHandle.ToInt32
                            If ret > 0 Then
                                ret = SetForegroundWindow(ret)
                                myLogging.LogDebug("BringPowerPointToFront done")
                                Try
                                    ' The overlays are raised after PowerPoint so they end up on
                                    ' top of the show.
                                    If _ppTicker IsNot Nothing Then
                                        myLogging.LogDebug("ppTicker frmviewer.BringPowerPointToFront2 ")
                                        _ppTicker.BringToFront()
                                    End If
                                    If _pptv IsNot Nothing Then
                                        _pptv.BringToFront()
                                    End If
                                    If _ppmms IsNot Nothing Then
                                        _ppmms.BringToFront()
                                    End If
                                Catch ex As Exception
                                    myLogging.LogDebug("BringPowerPointToFront error 1: " & ex.Message)
                                End Try
                            End If
                        End If
                    End If
                End If
            Next

            Try
                Try
                    ' Activating the first slide show window gets up to 50 tries, 100 ms apart.
                    ' Unlike the other loops, busy errors count here. After the 50th failure an
                    ' error event is written, and the exception goes to the catch just below,
                    ' which logs it.
                    For i As Integer = 1 To 50
                        Try
                            If myPowerPoint IsNot Nothing Then
                                If myPowerPoint.SlideShowWindows.Count > 0 Then
                                    myPowerPoint.SlideShowWindows.Item(1).Activate()
                                    myLogging.LogDebug("BringPowerPointToFront activated")
                                    If myPowerPoint.SlideShowWindows.Item(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowPaused Then
                                        myPowerPoint.SlideShowWindows.Item(1).View.State = PowerPoint.PpSlideShowState.ppSlideShowRunning
                                        myLogging.LogDebug("BringPowerPointToFront activated")
                                    End If
                                End If
                            End If
                            Exit For
                        Catch ex As Exception
                            If i = 50 Then
                                myLogging.LogEvent("Error while activating active slideshow: " & ex.Message, EventLogEntryType.Error)
                                Throw New Exception(ex.Message)
                            End If
                            System.Threading.Thread.Sleep(100)
                        End Try
                    Next
                Catch ex As Exception
                    myLogging.LogDebug("BringPowerPointToFront error 2: " & ex.Message)

                End Try

                ' The overlays are raised again after the activation, which can bring the show
                ' window over them.
                Try
                    If _ppTicker IsNot Nothing Then
                        _ppTicker.BringToFront()
                    End If
                    If _pptv IsNot Nothing Then
                        _pptv.BringToFront()
                    End If
                    If _ppmms IsNot Nothing Then
                        _ppmms.BringToFront()
                    End If
                Catch ex As Exception
                    myLogging.LogDebug("BringPowerPointToFront error 3: " & ex.Message)
                End Try
            Catch
            End Try

            ' A final raise of the overlays, which runs whether or not the steps above failed.
            Try
                If _ppTicker IsNot Nothing Then
                    _ppTicker.BringToFront()
                End If
                If _pptv IsNot Nothing Then
                    _pptv.BringToFront()
                End If
                If _ppmms IsNot Nothing Then
                    _ppmms.BringToFront()
                End If
            Catch ex As Exception
                myLogging.LogDebug("BringPowerPointToFront error 4: " & ex.Message)
            End Try

        Catch ex As Exception
            myLogging.LogDebug("BringPowerPointToFront error 5: " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Adds the marker tag that AspectRatioSet looks for. Errors are ignored.
    ''' </summary>
    Private Sub SetAspectRatio(ByVal p As PowerPoint.Presentation)
        On Error Resume Next
        p.Tags.Add("MILELIO ASPECTRATIO", "1")
    End Sub

    ''' <summary>
    ''' Returns True only when a tag named "MILELIO ASPECTRATIO" is present.
    ''' </summary>
    Private Function AspectRatioSet(ByVal p As PowerPoint.Presentation) As Boolean
        On Error Resume Next
        For i1 As Integer = 1 To p.Tags.Count
            If p.tags.name(i1) = "MILELIO ASPECTRATIO" Then
                Return (True)
            End If
        Next
        Return (False)
    End Function

    ''' <summary>
    ''' Rescales one shape by the ratio r of slide width to ScreenXmax: width becomes width × r, and
    ''' left becomes left × (2 − r). For example, slide width 960 and ScreenXmax 1920 give r = 0.5,
    ''' so a shape at left 100, width 400 moves to left 150, width 200.
    ''' </summary>
    Private Sub SetAspectRatio(ByVal p As PowerPoint.Presentation, ByVal sh As PowerPoint.Shape)
        ' On Error Resume Next moves past any failing statement, so a shape that rejects a change
        ' does not stop the caller's loop.
        On Error Resume Next
        Dim presentation_width As Integer = CInt(p.PageSetup.SlideWidth)
        Dim screenwidth As Integer = ScreenXmax
        Dim imageRatio As Double = presentation_width / screenwidth
        Dim diff As Double = sh.Width * (1 - imageRatio)
        Dim LeftBorder As Double = 0
        ' A width of 0 or less leaves LeftBorder at 0, so the shape keeps its position and size.
        If sh.Width > 0 Then LeftBorder = diff / sh.Width
        sh.Left = CSng(sh.Left + (sh.Left * LeftBorder))
        sh.Width = CSng(sh.Width * (1 - LeftBorder))
    End Sub

    ''' <summary>
    ''' Passes each media and linked-picture shape to ScanForSyncFilesShape, along with its slide.
    ''' This happens only when the player has folder synchronization on and both remote and local
    ''' folder strings are non-empty.
    ''' </summary>
    Private Sub ScanForSyncFiles(ByVal p As PowerPoint.Presentation)
        Try
            'scan for files to sync for screen sharing

            Dim sh As PowerPoint.Shape
            If myPlayer IsNot Nothing Then
                If myPlayer.Player IsNot Nothing Then
                    If myPlayer.Player.FolderSynchronization = True Then
                        If myPlayer.Player.RemoteFolder.Length > 0 And myPlayer.Player.LocalFolder.Length > 0 Then

                            If CInt(p.HasTitleMaster) Then
                                For i2 As Integer = 1 To p.TitleMaster.Shapes.Count
                                    sh = p.TitleMaster.Shapes.Item(i2)
                                    If sh.Type = Microsoft.Office.Core.MsoShapeType.msoMedia Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoLinkedPicture Then
                                        ' A title master shape lies on no slide, so there is none to recreate it on.
                                        ScanForSyncFilesShape(Nothing, sh)
                                    End If
                                Next
                            End If

                            ' Slide shapes are passed with their slide, unlike the title master
                            ' shapes above.
                            For i1 As Integer = 1 To p.Slides.Count
                                For i2 As Integer = 1 To p.Slides(i1).Shapes.Count
                                    sh = p.Slides(i1).Shapes.Item(i2)
                                    If sh.Type = Microsoft.Office.Core.MsoShapeType.msoMedia Or sh.Type = Microsoft.Office.Core.MsoShapeType.msoLinkedPicture Then
                                        ScanForSyncFilesShape(p.Slides(i1), sh)
                                    End If
                                Next
                            Next
                        End If
                    End If
                End If
            End If
            ' Only the last shape reference visited is released.
            If sh IsNot Nothing AndAlso runtime.InteropServices.Marshal.IsComObject(sh) Then
                runtime.InteropServices.Marshal.ReleaseComObject(sh)
            End If
        Catch ex As Exception
            ' While the viewer is stopping, failures here are not logged.
            If Stopping = False Then
                myLogging.LogEvent("Could not scan for synchronization folders. " & ex.Message, EventLogEntryType.Error)
            End If
        End Try
    End Sub
End Class
