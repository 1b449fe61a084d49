' Drives media playback on the viewer form: it relinks PowerPoint shapes to files under the
' player's local folder, starts, closes and kills PowerPoint, clears PowerPoint resiliency
' registry keys, shows images, controls the Flash control, and queues files into the video and
' audio players. Relinking flows from ScanForSyncFilesShape into the recursive ScanForFile. The
' two PowerPoint close routines retry failing COM calls and, after their last attempt, restart
' through StopPowerPoint and then StartPowerPoint. Shared state includes myPowerPoint, Stopping,
' PowerPointManualOperation, the file-name hashtables and the Flash watch timer, and PictureBox1
' serves as the lock between ImageStart and ImageStop.
Imports System.Threading
Imports System.Threading.Thread
Imports System.IO
Imports ValneRio.MileLio.Server
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Partial Public Class frmViewer
    Inherits System.Windows.Forms.Form
#Region "Datamembers"

    ''' <summary>
    ''' Tries path suffixes of the shape's link source, longest first, and relinks to the first
    ''' local match. For example, "C:\media\clips\a.wmv" loses its drive prefix to become
    ''' "media\clips\a.wmv", and the suffixes "\media\clips\a.wmv", "\clips\a.wmv" and "\a.wmv" are
    ''' tried in that order. Every failure, including a rethrown one from the recreate path, ends in
    ''' the outer Catch and is logged as an error.
    ''' </summary>
    Private Sub ScanForSyncFilesShape(ByVal sl As Microsoft.Office.Interop.PowerPoint.Slide, ByVal sh As Microsoft.Office.Interop.PowerPoint.Shape)
        Try
            ' Appending "" makes a Nothing source compare equal to "", so only shapes with a
            ' non-empty link source are processed.
            If sh.LinkFormat.SourceFullName & "" <> "" Then
                Dim sn As String = sh.LinkFormat.SourceFullName
                Dim spl() As String
                Dim scanpath As String = modVars.myPlayer.Player.LocalFolder
                ' VB strings have no escapes, so this removes each pair of backslashes; a share
                ' path such as "\\host\dir\f" becomes "host\dir\f".
                sn = sn.Replace("\\", "")
                If sn.Length >= 2 Then
                    ' A colon in the second character marks a drive letter, and the first three
                    ' characters, such as "C:\", are dropped.
                    If sn.Substring(1, 1) = ":" Then
                        sn = sn.Substring(3, Len(sn) - 3)
                    End If
                End If

                spl = Split(sn, "\")
                ' Each pass builds the suffix from segment a to the end, so earlier passes hold
                ' more segments and a deeper match is preferred over a bare file name.
                For a As Integer = spl.GetLowerBound(0) To spl.GetUpperBound(0)
                    Dim scanfile As String = ""
                    For b As Integer = a To spl.GetUpperBound(0)
                        scanfile &= "\" & spl(b)
                    Next
                    ' The folder is checked on every pass; if it does not exist, no suffix is
                    ' searched and the link stays unchanged.
                    If Directory.Exists(scanpath) Then
                        Dim ndi As New DirectoryInfo(scanpath)
                        Dim newfn As String = ScanForFile(scanfile, ndi)
                        If Not newfn Is Nothing Then
                            myLogging.LogEvent("Updating linked file from " & sh.LinkFormat.SourceFullName & " to " & newfn, EventLogEntryType.Information)
                            Try
                                ' Assigning the new path relinks the shape in place, and the
                                ' method returns after the first successful update.
                                sh.LinkFormat.SourceFullName = newfn
                                Exit Sub
                            Catch ex As Exception
                                Try
                                    myLogging.LogEvent("Could not update link: " & ex.Message & ". Trying to recreate.", EventLogEntryType.Information)
                                    ' The fallback places a new media object with the old shape's
                                    ' position and size and gives it an effect through
                                    ' PowerPointSpecific. It then deletes the old shape and
                                    ' releases the new COM reference. Returning right after this
                                    ' keeps the loop from touching the deleted shape.
                                    Dim msoSh As Microsoft.Office.Interop.PowerPoint.Shape = sl.Shapes.AddMediaObject(newfn, sh.Left, sh.Top, sh.Width, sh.Height)
                                    PowerPointSpecific.AddEffect(sl, msoSh)
                                    sh.Delete()
                                    If Not msoSh Is Nothing AndAlso Marshal.IsComObject(msoSh) Then
                                        Marshal.ReleaseComObject(msoSh)
                                    End If
                                Catch ex2 As Exception
                                    ' Only the message is rethrown, so the outer Catch logs it
                                    ' together with the original source path.
                                    Throw New Exception(ex2.Message)
                                End Try

                                Exit Sub
                            End Try
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            myLogging.LogEvent("Could not update link " & sh.LinkFormat.SourceFullName & ". " & ex.Message, EventLogEntryType.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Does a depth-first, case-insensitive search in which files in di are checked before its
    ''' subdirectories. It returns the first full name ending with s, or Nothing. Because s begins
    ''' with a backslash, "\a.wmv" matches "...\a.wmv" but not "...\xa.wmv". Errors inside a
    ''' subdirectory are swallowed, so that branch is skipped, while an error listing di itself
    ''' reaches the caller.
    ''' </summary>
    Private Function ScanForFile(ByVal s As String, ByVal di As DirectoryInfo) As String
        For Each fi As FileInfo In di.GetFiles
            Try
                If fi.FullName.ToUpper.EndsWith(s.ToUpper) Then
                    Return fi.FullName
                End If
            Catch ex As Exception

            End Try
        Next
        For Each ndi As DirectoryInfo In di.GetDirectories
            Try
                Dim t As String = ScanForFile(s, ndi)
                If Not t Is Nothing Then
                    myLogging.LogDebug("return t " & t)
                    Return t
                End If
            Catch ex As Exception

            End Try
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Does nothing while Stopping is set or when WithPowerPointViewer is True.
    ''' </summary>
    Private Sub StartPowerPoint()
        If Stopping = True Then Exit Sub
        If WithPowerPointViewer = False Then
            Dim useThread As Boolean = False
            If useThread = True Then
                Dim startpowerpointthread As New Thread(AddressOf Me.StartPowerPointThread)
                startpowerpointthread.IsBackground = True
                ' The worker thread is set to a single-threaded apartment so the COM calls made on
                ' it run in STA, which Office automation objects expect.
                startpowerpointthread.SetApartmentState(System.Threading.ApartmentState.STA)
                startpowerpointthread.Priority = ThreadPriority.Lowest
                startpowerpointthread.Start()
                startpowerpointthread.Join()

                Do Until startpowerpointthread.IsAlive = False
                    Sleep(10)
                Loop
            Else
                ' Runs the start on the calling thread and then logs how many presentations are
                ' open.
                StartPowerPointDoit()
                myLogging.LogDebug("startpowerpoint: " & myPowerPoint.Presentations.Count)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts StartPowerPointDoit asynchronously through the delegate and polls every 100 ms. It
    ''' returns only after startpowerpointdoitrunnning becomes False. The flag is set before
    ''' BeginInvoke, so a quick completion that clears it cannot be overwritten back to True.
    ''' </summary>
    Public Sub StartPowerPointThread()
        Dim d As New StartPowerPointDel(AddressOf StartPowerPointDoit)
        startpowerpointdoitrunnning = True
        d.BeginInvoke(Nothing, Nothing)
        Do While startpowerpointdoitrunnning
            Thread.Sleep(100)
        Loop
    End Sub
    ''' <summary>
    ''' Opens the key read-only under HKEY_CURRENT_USER and disposes it at once; a missing key gives
    ''' False.
    ''' </summary>
    Private Function CurrentUserKeyExists(ByVal path As String) As Boolean
        Using key As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(path)
            Return key IsNot Nothing
        End Using
    End Function
    ''' <summary>
    ''' Removes the DisabledItems subtree under the given Office version's PowerPoint Resiliency
    ''' key. Both the parent key and the child key must exist before the parent is reopened
    ''' writable. Flush commits the deletion, and any failure is only logged at debug level.
    ''' </summary>
    Private Sub DeletePowerPointDisabledSettings(ByVal version As String)
        Try
            If CurrentUserKeyExists("Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency") Then
                If CurrentUserKeyExists("Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency\DisabledItems") Then
                    Using regkey As RegistryKey = _
                       My.Computer.Registry.CurrentUser.OpenSubKey( _
                       "Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency", True)
                        If regkey IsNot Nothing Then
                            regkey.DeleteSubKeyTree("DisabledItems")
                            My.Computer.Registry.CurrentUser.Flush()
                            myLogging.LogDebug("PowerPoint document recovery settings removed.")
                        End If
                    End Using
                End If
            End If
        Catch ex As Exception
            myLogging.LogDebug("Failed to delete document recovery settings " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Does the same as the DisabledItems routine but removes the DocumentRecovery subtree.
    ''' </summary>
    Private Sub DeletePowerPointDocumentRecoverySettings(ByVal version As String)
        Try
            If CurrentUserKeyExists("Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency") Then
                If CurrentUserKeyExists("Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency\DocumentRecovery") Then
                    Using regkey As RegistryKey = _
                       My.Computer.Registry.CurrentUser.OpenSubKey( _
                       "Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency", True)
                        If regkey IsNot Nothing Then
                            regkey.DeleteSubKeyTree("DocumentRecovery")
                            My.Computer.Registry.CurrentUser.Flush()
                            myLogging.LogDebug("PowerPoint document recovery settings removed.")
                        End If
                    End Using
                End If
            End If
        Catch ex As Exception
            myLogging.LogDebug("Failed to delete document recovery settings " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Asks each matching process to close its main window and waits up to five seconds before
    ''' killing it. Per-process errors are ignored so the remaining processes are still handled.
    ''' </summary>
    Public Sub KillPowerPointViewer()
        Try
            For Each p As Diagnostics.Process In System.Diagnostics.Process.GetProcesses
                If p.ProcessName.ToUpper = "PPTVIEW" Or p.ProcessName.ToUpper = "PPTVIEW.EXE" Then
                    Try
                        p.CloseMainWindow()
                        p.WaitForExit(5000)
                        If p.HasExited = False Then
                            p.Kill()
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Public Sub StopPowerPoint()
        Call StopPowerPointDoIt()
    End Sub
    ''' <summary>
    ''' Applies only to the ValneRioViewer program type. Nothing happens unless a process named
    ''' exactly "DW20" is running; in that case every POWERPNT and DW20 process is killed. Name
    ''' comparisons here are case-sensitive, unlike KillPowerPointViewer, and every error is
    ''' swallowed.
    ''' </summary>
    Public Sub KillPowerPoint()
        Try
            If myPlayer.Player Is Nothing Then Exit Sub
            If myPlayer.Player.ProgramType = Server.ProgramType.ValneRioViewer Then
                Dim dw20running As Boolean = False
                Dim p As Diagnostics.Process
                For Each p In System.Diagnostics.Process.GetProcesses
                    If p.ProcessName = "DW20" Then
                        dw20running = True
                        Exit For
                    End If
                Next
                If dw20running = True Then
                    For Each p In System.Diagnostics.Process.GetProcesses
                        If p.ProcessName = "POWERPNT" Then
                            p.Kill()
                        ElseIf p.ProcessName = "DW20" Then
                            p.Kill()
                        End If
                    Next
                    myPowerpointRunning = False
                    ' Clearing the reference makes the close routines, which check myPowerPoint
                    ' for Nothing, skip their COM work.
                    myPowerPoint = Nothing
                    myLogging.LogDebug("myPowerPoint = Nothing 3")

                End If

            End If

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Ends every running slide show while PowerPointManualOperation is True, and the Finally block
    ''' always resets that flag. A pass that throws is retried after 100 ms, up to 600 attempts,
    ''' which is about 60 seconds. The last failure triggers a full PowerPoint restart instead of an
    ''' exception when not Stopping.
    ''' </summary>
    Public Sub ClosePowerPointSlideShows()
        Try
            If myLogging IsNot Nothing Then
                myLogging.LogDebug("ClosePowerPointSlideShows 1x " & (myPowerPoint Is Nothing))
            End If
            PowerPointManualOperation = True
            If PowerPointSpecific IsNot Nothing Then PowerPointSpecific.PowerPointSlideShowStopped()
            If myPowerPoint IsNot Nothing Then
                Dim PresentationCount As Integer
                For t As Integer = 1 To 600
                    Try
                        myLogging.LogDebug("ClosePowerPointSlideShows 1aa ")
                        Dim count As Double = myPowerPoint.Presentations.Count
                        If myLogging IsNot Nothing Then
                            myLogging.LogDebug("ClosePowerPointSlideShows 1a " & count)
                        End If
                        ' Windows are exited from the highest index down, so closing one does not
                        ' shift the indices still to be visited. A failure on a single window is
                        ' logged and does not cause a retry.
                        For PresentationCount = myPowerPoint.SlideShowWindows.Count To 1 Step -1
                            If myLogging IsNot Nothing Then
                                myLogging.LogDebug("ClosePowerPointSlideShows 1b " & count)
                            End If
                            Try
                                If myPowerPoint IsNot Nothing Then
                                    myPowerPoint.SlideShowWindows.Item(PresentationCount).View.Exit()
                                    ' DoEvents pumps the form's message queue between exits so
                                    ' pending window and COM messages are processed.
                                    System.Windows.Forms.Application.DoEvents()
                                End If
                            Catch ex As Exception
                                myLogging.LogDebug("ClosePowerPointSlideShows 5 " & ex.Message)
                            End Try
                        Next
                        ' One complete pass without an exception ends the retry loop.
                        Exit For
                    Catch ex As Exception
                        Thread.Sleep(100)
                        If t = 600 Then
                            Try
                                If myLogging IsNot Nothing Then
                                    myLogging.LogDebug("Restart PowerPoint Playlist 2 " & ex.Message)
                                End If
                                ' The restart sets RestartingPowerPointAfterError, stops
                                ' PowerPoint, clears VideoLayer's playlist and starts PowerPoint
                                ' again. If the restart itself fails, the original error is
                                ' rethrown.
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
                        End If
                        ' A busy-server rejection gives its attempt back, so while PowerPoint
                        ' keeps answering "retry later" the loop keeps waiting without using up
                        ' the 600 attempts.
                        If ex.Message.Contains("(RPC_E_SERVERCALL_RETRYLATER)") Then
                            t -= 1
                        End If
                        If myLogging IsNot Nothing Then myLogging.LogDebug("(warning) ClosePowerPointSlideShows " & t & " " & ex.Message)
                    End Try
                Next
            End If
        Finally
            If myLogging IsNot Nothing Then myLogging.LogDebug("Exit ClosePowerPointSlideShows")
            PowerPointManualOperation = False
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Closes every open presentation with the same 600-attempt retry and restart pattern as
    ''' ClosePowerPointSlideShows. Here a busy-server error counts as a normal attempt, and failures
    ''' on single presentations are ignored silently.
    ''' </summary>
    Public Sub ClosePowerPointPresentations()
        Try
            If myLogging IsNot Nothing Then
                myLogging.LogDebug("ClosePowerPointPresentations 1")
            End If
            If myPowerPoint IsNot Nothing Then
                Dim PresentationCount As Integer
                For t As Integer = 1 To 600
                    Try
                        Dim count As Double = myPowerPoint.Presentations.Count
                        If myLogging IsNot Nothing Then
                            myLogging.LogDebug("ClosePowerPointPresentations 2 " & count)
                        End If
                        For PresentationCount = myPowerPoint.Presentations.Count To 1 Step -1
                            If myLogging IsNot Nothing Then
                                myLogging.LogDebug("ClosePowerPointPresentations 3")
                            End If
                            Try
                                If myPowerPoint IsNot Nothing Then
                                    ' Marking the presentation as saved before Close stops
                                    ' PowerPoint from prompting to save changes, so Close does not
                                    ' block.
                                    myPowerPoint.Presentations.Item(PresentationCount).Saved = Microsoft.Office.Core.MsoTriState.msoTrue
                                    myPowerPoint.Presentations.Item(PresentationCount).Close()
                                End If
                                If myLogging IsNot Nothing Then
                                    myLogging.LogDebug("ClosePowerPointPresentations 4")
                                End If
                                System.Windows.Forms.Application.DoEvents()
                            Catch ex As Exception

                            End Try
                        Next
                        If myLogging IsNot Nothing Then
                            myLogging.LogDebug("ClosePowerPointPresentations 5")
                        End If
                        Exit For
                    Catch ex As Exception
                        Thread.Sleep(100)
                        If t = 600 Then
                            Try
                                If myLogging IsNot Nothing Then
                                    myLogging.LogDebug("Restart PowerPoint Playlist 2 " & ex.Message)
                                End If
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
                        End If
                    End Try

                Next
            End If
        Finally
        End Try
    End Sub


#Region "Multimedia scripts"
    ''' <summary>
    ''' Returns True only when the image's orientation matches the screen's and the image is not
    ''' much smaller than the screen. A square screen counts as portrait, and a square image never
    ''' qualifies because the comparisons are strict. With a 1920×1080 screen, 1700×1000 passes
    ''' (1955 and 1150 are not below the screen), while 1600×900 fails (1840 &lt; 1920). Any
    ''' exception gives False.
    ''' </summary>
    Private Function CanStretchImage(ByVal bm As Image) As Boolean
        Dim canStretch As Boolean = False
        ' This is the 15% slack allowed by the size check: each image dimension times 1.15 must
        ' reach the screen's dimension.
        Dim distributionRangeVariance As Double = 0.15
        Try
            Dim landscape As Boolean
            Dim portrait As Boolean
            landscape = False
            portrait = False
            If My.Computer.Screen.Bounds.Width > My.Computer.Screen.Bounds.Height Then
                landscape = True
            Else
                portrait = True
            End If
            If landscape = True Then
                If bm.Width > bm.Height Then
                    canStretch = True
                End If
            ElseIf portrait = True Then
                If bm.Height > bm.Width Then
                    canStretch = True
                End If
            End If
            ' check if the image is too small to stretch
            If bm.Width * (1 + distributionRangeVariance) < My.Computer.Screen.Bounds.Width Or bm.Height * (1 + distributionRangeVariance) < My.Computer.Screen.Bounds.Height Then
                canStretch = False
            End If
            Return canStretch
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Loads the file, sizes PictureBox1 and swaps in the new image under the PictureBox1 lock
    ''' shared with ImageStop. A stretched image fills the form's size, while Zoom keeps the aspect
    ''' ratio inside the box. A failure is logged with the remote name rather than the local path.
    ''' </summary>
    Public Sub ImageStart(ByVal RemoteFilename As String, ByVal LocalFilename As String, ByVal Animation As Server.PlaylistImageAnimation, ByVal AnimationSpeed As PlaylistImageAnimationSpeed)
        Try
            If PictureBox1.Visible = False Then
                PictureBox1.Visible = True
            End If
            If PictureBox2.Visible = False Then
                PictureBox2.Visible = True
            End If
            Dim img As Image
            ' Image.FromFile keeps the file open until the image is disposed, which is why the
            ' previous image is disposed once it is replaced.
            img = System.Drawing.Image.FromFile(LocalFilename)
            SyncLock PictureBox1
                If CanStretchImage(img) = True Then
                    PictureBox1.Width = Me.Width
                    PictureBox1.Height = Me.Height
                    PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
                Else
                    PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
                End If
                Dim oldImg As Image = PictureBox1.Image
                PictureBox1.Image = img
                ' The previous image is disposed on the form's thread, so never while a paint still
                ' draws it.
                If oldImg IsNot Nothing AndAlso oldImg IsNot img Then BeginInvoke(New MethodInvoker(AddressOf oldImg.Dispose))
                PictureBox1.BringToFront()
            End SyncLock


        Catch ex As Exception
            myLogging.LogEvent("Failed to start image " & RemoteFilename & ": " & ex.Message, EventLogEntryType.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Stops the image switch timer and clears both picture boxes under the same lock as
    ''' ImageStart. PictureBox1's old image is disposed on the form's thread.
    ''' </summary>
    Public Sub ImageStop()
        Try
            If _tmrImageSwitch IsNot Nothing Then _tmrImageSwitch.Stop()
            SyncLock PictureBox1
                Dim oldImg As Image = PictureBox1.Image
                PictureBox1.Image = Nothing
                If oldImg IsNot Nothing Then BeginInvoke(New MethodInvoker(AddressOf oldImg.Dispose))
                PictureBox2.Image = Nothing
            End SyncLock
        Catch ex As Exception
            myLogging.LogDebug("Error on imageStop " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Disables the watch timer first so its handler cannot advance the playlist while the movie is
    ''' unloaded. Setting Movie to "" unloads the movie. Unlike FlashStop, this leaves visibility
    ''' unchanged and does not suppress errors.
    ''' </summary>
    Public Sub FlashClear()
        myLogging.LogDebug("FlashClear")
        If _tmrFlashWatch IsNot Nothing Then
            _tmrFlashWatch.Enabled = False
            _tmrFlashWatch.Stop()
        End If
        Flash.SendToBack()
        Flash.StopPlay()
        Flash.Movie = ""
    End Sub
    ''' <summary>
    ''' Stops the watch timer before swapping the movie, then loads LocalFilename to play once from
    ''' frame 0 with ScaleMode 0, in front of the other controls.
    ''' </summary>
    Public Sub FlashStart(ByVal RemoteFilename As String, ByVal LocalFilename As String, ByVal Cached As Boolean)
        myLogging.LogDebug("FlashStart")
        myLogging.LogDebug("FlashLoad: " & RemoteFilename)
        If _tmrFlashWatch IsNot Nothing Then
            _tmrFlashWatch.Enabled = False
            _tmrFlashWatch.Stop()
        End If
        Flash.Movie = LocalFilename
        Flash.Loop = False
        Flash.ScaleMode = 0
        Flash.FrameNum = 0
        Flash.BringToFront()
        Flash.Play()
        Flash.Visible = True
    End Sub
    Public Sub FlashStop()
        ' On Error Resume Next lets each later step still run when an earlier one fails, so the
        ' control always ends up hidden and stopped as far as possible.
        On Error Resume Next
        myLogging.LogDebug("FlashStop")
        If _tmrFlashWatch IsNot Nothing Then
            _tmrFlashWatch.Enabled = False
            _tmrFlashWatch.Stop()
        End If

        Flash.Visible = False
        Flash.SendToBack()
        Flash.StopPlay()
        Flash.Movie = ""
    End Sub
    ''' <summary>
    ''' This is a System.Timers handler, so it can run on a pool thread. The Static InTime flag
    ''' makes an overlapping tick return at once. When the movie has stopped, the playlist advances
    ''' through NextItem for Flash; while it plays, the timer is started again to check later.
    ''' InTime is reset on both paths and on error.
    ''' </summary>
    Private Sub _tmrFlashWatch_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrFlashWatch.Elapsed
        Static InTime As Boolean = False
        Try
            If Stopping = True Then Exit Sub
            If InTime = True Then Exit Sub
            InTime = True
            If Flash.IsPlaying = False Then
                myLogging.LogDebug("tmrflashwatch not playing ")
                NextItem(AssignmentType.Flash)
            Else
                If _tmrFlashWatch IsNot Nothing Then
                    _tmrFlashWatch.Start()
                End If

            End If
            InTime = False
        Catch ex As Exception
            InTime = False
        End Try

    End Sub
#Region "VIDEO"
    ''' <summary>
    ''' Replaces the name map and installs a fresh, empty playlist, so any queued videos are
    ''' discarded.
    ''' </summary>
    Public Sub VideoClear()
        On Error Resume Next
        _htVideoNameList = New Hashtable()
        Dim wmp As WMPLib.IWMPPlaylist
        wmp = wmvideo.newPlaylist("mileLio video playlist", "")

        wmvideo.currentPlaylist = wmp

    End Sub
    ''' <summary>
    ''' Records each new local file's remote name once and appends the file to the current playlist,
    ''' so items build up until VideoClear or VideoStop. Mute follows SoundEnabled, and the volume
    ''' is set only when sound is enabled. The implicit Double-to-Integer conversion rounds to the
    ''' nearest even number, so 50.5 becomes 50. On Error Resume Next skips any failing step.
    ''' </summary>
    Public Sub VideoStart(ByVal RemoteFilename As String, ByVal LocalFilename As String, ByVal Cached As Boolean)
        On Error Resume Next
        Dim ReplaceVideo As Boolean = False

        myLogging.LogDebug("VideoStart")
        If _htVideoNameList Is Nothing Then
            _htVideoNameList = New Hashtable()
        End If
        ' The Contains check avoids adding a duplicate key, so the first remote name recorded for
        ' a local file is kept.
        If _htVideoNameList.Contains(LocalFilename) = False Then
            _htVideoNameList.Add(LocalFilename, RemoteFilename)
        End If

        Dim wmp As WMPLib.IWMPPlaylist
        wmp = wmvideo.newPlaylist("mileLio video playlist", "")
        myLogging.LogDebug("VideoLoad: " & RemoteFilename)

        wmvideo.currentPlaylist.appendItem(wmvideo.newMedia(LocalFilename))

        myLogging.LogDebug("Video playlist holds " & wmvideo.currentPlaylist.count & " files")

        myViewer.wmvideo.settings.mute = Not myPlayer.Player.SoundEnabled
        If myPlayer.Player.SoundEnabled = True Then
#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' is implicit.
            myViewer.wmvideo.settings.volume = myPlayer.Player.SoundVolume
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' is implicit.
        End If
        wmvideo.Ctlcontrols.play()
        wmvideo.Visible = True
        wmvideo.BringToFront()
        If TelevisionLayer.Playlist IsNot Nothing Then
        End If
        If TickerLayer.Playlist IsNot Nothing Then
        End If
    End Sub
    ''' <summary>
    ''' Hides the player before replacing its playlist with an empty one, and resets the name map.
    ''' </summary>
    Public Sub VideoStop()
        On Error Resume Next
        myLogging.LogDebug("VideoStop")
        _htVideoNameList = New Hashtable()

        Dim wmp As WMPLib.IWMPPlaylist
        wmvideo.Visible = False

        wmp = wmvideo.newPlaylist("mileLio video playlist", "")
        wmvideo.currentPlaylist = wmp
    End Sub

#End Region
#Region "AUDIO"
    ''' <summary>
    ''' Discards queued audio by resetting the name map and installing an empty playlist.
    ''' </summary>
    Public Sub AudioClear()
        On Error Resume Next
        _htAudioNameList = New Hashtable()
        Dim wmp As WMPLib.IWMPPlaylist
        wmp = wmAudio.newPlaylist("mileLio audio playlist", "")
        wmAudio.currentPlaylist = wmp

    End Sub
    ''' <summary>
    ''' Follows the same queueing pattern as VideoStart, but the volume is applied whether or not
    ''' sound is enabled, and the player is kept hidden because it only outputs sound.
    ''' </summary>
    Public Sub AudioStart(ByVal RemoteFilename As String, ByVal LocalFilename As String, ByVal Cached As Boolean)
        On Error Resume Next
        Dim ReplaceVideo As Boolean = False
        myLogging.LogDebug("AudioStart")
        If _htAudioNameList Is Nothing Then
            _htAudioNameList = New Hashtable()
        End If
        If _htAudioNameList.Contains(LocalFilename) = False Then
            _htAudioNameList.Add(LocalFilename, RemoteFilename)
        End If
        Dim wmp As WMPLib.IWMPPlaylist
        wmp = wmAudio.newPlaylist("mileLio audio playlist", "")
        myLogging.LogDebug("AudioLoad: " & RemoteFilename)
        wmAudio.currentPlaylist.appendItem(wmAudio.newMedia(LocalFilename))
        myLogging.LogDebug("Audio playlist holds " & wmAudio.currentPlaylist.count & " files")
#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' is implicit.
        ' The volume is applied to wmAudio and also to _pptv. Mute is applied to wmAudio and also to _ppmms when
        ' it is present.
        myViewer.wmAudio.settings.volume = myPlayer.Player.SoundVolume
        myViewer._pptv.Volume = myPlayer.Player.SoundVolume
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' is implicit.
        myViewer.wmAudio.settings.mute = Not myPlayer.Player.SoundEnabled
        If _ppmms IsNot Nothing Then
            _ppmms.wmMMS.settings.mute = Not myPlayer.Player.SoundEnabled
        End If
        wmAudio.Ctlcontrols.play()
        wmAudio.Visible = False
    End Sub
    ''' <summary>
    ''' Resets the name map, keeps the player hidden and installs an empty playlist, which stops
    ''' queued audio.
    ''' </summary>
    Public Sub AudioStop()
        On Error Resume Next
        myLogging.LogDebug("AudioStop")
        _htAudioNameList = New Hashtable()
        wmAudio.Visible = False
        Dim wmp As WMPLib.IWMPPlaylist
        wmp = wmAudio.newPlaylist("mileLio audio playlist", "")
        wmAudio.currentPlaylist = wmp
    End Sub


#End Region
#End Region


End Class
