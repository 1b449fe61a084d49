Imports ValneRio.MileLio.Server
Imports System.Threading
Imports System.Timers
Imports WMPLib

Partial Public Class frmViewer
    Inherits System.Windows.Forms.Form

    Private Sub frmViewer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' log
        myLogging.LogDebug("FormClosing 1")

        [Stop]()
    End Sub

    Private Sub frmPlayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '' log
        myLogging.LogDebug("frmplayer_load initiated")

        'try to attach the logo image
        Try
            Dim LogoPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            LogoPath = System.IO.Path.GetDirectoryName(LogoPath) & "\icon.png"
            If System.IO.File.Exists(LogoPath) = True Then
                Me.PictureBoxLogo.Image = Image.FromFile(LogoPath)
            End If
            Me.PictureBoxLogo.BackColor = Color.Transparent
            ' A Transparent back colour paints the parent's background. With PictureBox1 as
            ' parent, the logo shows PictureBox1 behind it rather than the form.
            Me.PictureBoxLogo.Parent = Me.PictureBox1 'set logo image parent
        Catch ex As Exception
            Me.PictureBoxLogo.Image = Nothing
        End Try

        'this has to occur before any forms are created elsewise the app wont be set as the main wf app... possibly moved to program.vb
        Try
            ' Unhandled exceptions on Windows Forms threads go to this handler. Timer threads do
            ' not raise this event.
            Dim myHandler As New ThreadExceptionHandler

            'start watching for exceptions
            AddHandler Application.ThreadException, _
             New Threading.ThreadExceptionEventHandler(AddressOf myHandler.Application_ThreadException)

            'try first to set it as text rather than process name
            Me.Text = ccProgramName

            'set the icon
            Dim iconpath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            iconpath = System.IO.Path.GetDirectoryName(iconpath) & "\icon.ico"
            If System.IO.File.Exists(iconpath) = True Then
                Me.Icon = New Drawing.Icon(iconpath)
            End If

            'stop invoke errors
            CheckForIllegalCrossThreadCalls = False

            ' Appending "" turns a Nothing setting into "", so the default company name applies.
            Dim _companyname As String = myLogging.GetConfigFileSetting(_configfile, "Company") & ""
            If _companyname = "" Then _companyname = ccProgramCompany
            lblCompanyName.Text = "© " & _companyname
            'show company name
            ProgressBar1.Visible = True
            lblCompanyName.Visible = True
            ProgressBar1.BringToFront()
            lblCompanyName.BringToFront()

            Me.Refresh()


        Catch ex As Exception
            myLogging.LogEvent("Error loading viewer " & ex.Message, EventLogEntryType.Information)
        End Try

    End Sub


    ''' <summary>
    ''' form starting - sets up player form based on server co-ords
    ''' </summary>
    ''' <remarks></remarks>
    Sub Start()
        'resets flags etc when we are starting the config to start running to put the player in an initiation state

        Try

            Me.Visible = True
            Me.Refresh()


            Running = True
            'log
            myLogging.LogEvent("Loading viewer", EventLogEntryType.Information)

            ' On a machine with this name the taskbar is never hidden.
            If Not My.Computer.Name.ToLower = "devstation" Then
                If Not myPlayer Is Nothing And Not myPlayer.Player Is Nothing Then
                    'hide the taskbar if that next monitor
                    If myPlayer.Player.DisplayMonitor = 0 Then
                        ' The taskbar is hidden for monitor 0, and for monitor 1 only when there
                        ' is a single screen.
                        myUI.HideTaskbar()
                    ElseIf myPlayer.Player.DisplayMonitor = 1 And System.Windows.Forms.Screen.AllScreens.Count = 1 Then 'hide it if there is only one monitor
                        myUI.HideTaskbar()
                    End If
                End If
            End If

            'sound
            If myPlayer.Player IsNot Nothing Then
                myLogging.LogDebug("SoundEnabled")
                myPlayer.SoundEnabled(myPlayer.Player.SoundEnabled)
                If myPlayer.Player.SoundEnabled Then
                    myLogging.LogDebug("SoundVolume")
                    myPlayer.SoundVolume(myPlayer.Player.SoundVolume)
                End If

                'Set display background
                'color back
                Me.BackColor = myPlayer.Player.BackColor

                'switch forecolor based on color chosed
                Select Case Me.BackColor
                    ' Color equality also compares the colour's name. Only these named colours get
                    ' black text, and the same ARGB value from elsewhere falls to the Else branch.
                    Case Color.White, Color.WhiteSmoke, Color.Gray, Color.LightGray
                        Me.lblCompanyName.ForeColor = Color.Black
                    Case Else
                        Me.lblCompanyName.ForeColor = Color.White
                End Select
            End If

            'set stopping false
            Stopping = False

            'varibale for tracking powerpoint players
            myPowerpointRunning = False
            myPowerPoint = Nothing
            myLogging.LogDebug("myPowerPoint = Nothing 1")

            'setup timers, bind context menu, pass on logging objects
            Me.SetTimers()
            ' TopMost is set and then cleared, with DoEvents between, to pull the window in front
            ' without leaving it always on top.
            Me.Activate()
            Me.TopMost = True
            System.Windows.Forms.Application.DoEvents()
            Me.BringToFront()
            System.Windows.Forms.Application.DoEvents()
            Me.TopMost = False

            'startup UI components
            FormUIStartup()

            'move mouse
            MoveMouse()


            'set background image (if availble)
            Try
                Dim BackgroundPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
                BackgroundPath = System.IO.Path.GetDirectoryName(BackgroundPath) & "\background.png"
                If System.IO.File.Exists(BackgroundPath) = True Then
                    ' When the background file exists, both picture boxes are hidden so the form's
                    ' own background image shows through.
                    Me.BackColor = Nothing
                    Me.BackgroundImage = Image.FromFile(BackgroundPath)
                    Me.PictureBox1.Visible = False
                    Me.PictureBox2.Visible = False

                End If

            Catch ex As Exception
                Me.PictureBoxLogo.Image = Nothing
            End Try


        Catch ex As Exception
            myLogging.LogEvent("Error starting viewer " & ex.Message, EventLogEntryType.Information)
            Running = False
        End Try

    End Sub

    ''' <summary>
    ''' UI form components
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FormUIStartup()

        'get the UI in the right order
        'most importantly, first player form should be at the front
        On Error Resume Next

        ' On Error Resume Next lets a failing UI step be skipped without stopping layer creation
        ' below.
        Me.BringToFront()
        Me.Refresh()
        ' If this runs on the UI thread, the sleep blocks it. The splash with the company name
        ' and progress bar stays shown meanwhile.
        Thread.Sleep(3000)

        ':: wait for server connection which loads the config
        Do While Not myServer.Connected = True And Not Stopping
            ' This waits with no timeout, so no layers are created until the server connects or
            ' the viewer is stopped. The form's messages are handled each second meanwhile, so it
            ' keeps painting and answering, and a stop can reach it.
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(1000)
        Loop
        If Stopping Then Exit Sub

        'hide logo etc
        Me.lblCompanyName.Visible = False
        Me.ProgressBar1.Visible = False
        Me.Refresh()

        'Set focus on Windows platform player (other player events occur here also)
        Me.Activate()
        Me.BringToFront()
        System.Windows.Forms.Application.DoEvents()
        Me.TopMost = True
        System.Windows.Forms.Application.DoEvents()
        Me.BringToFront()
        System.Windows.Forms.Application.DoEvents()
        SetForegroundWindow(Me.Handle)
        System.Windows.Forms.Application.DoEvents()
        Me.TopMost = False

        'create each of the playerlayers (one for each type)
        VideoLayer = New clsPlayerLayer(AssignmentType.Video)
        ' The layers are created only after the server connection has loaded the configuration.
        AudioLayer = New clsPlayerLayer(AssignmentType.Audio)
        TelevisionLayer = New clsPlayerLayer(AssignmentType.Television)
        TickerLayer = New clsPlayerLayer(AssignmentType.Ticker)
        'message layer created for messages (layers not needed as this has no playlist!)
        MMSLayer = New clsPlayerLayer(AssignmentType.MMS)

    End Sub

    Sub StopFromRemote()
        'calls stop processes from a remote call in "runstopper" thread (so that we return the local thread whilst stop occurs ont eh other thread)
        Dim MyDelegate As New StopDel(AddressOf StopDelPowerPoint)
        ' The flag is raised before the delegate starts, because StopDelPowerPoint clears it when
        ' it finishes. Raising it after BeginInvoke could let a fast stop clear it first, and the
        ' wait loop below would then never end.
        stopclosedoitrunnning = True


        ' On .NET Framework, BeginInvoke on a delegate runs StopDelPowerPoint on a thread-pool
        ' thread. The caller is still held until that work clears the flag.
        MyDelegate.BeginInvoke(Nothing, Nothing)

        ' This polls every 100 ms with no timeout. It ends only when StopDelPowerPoint or Stop
        ' reaches its last line, and On Error Resume Next in both lets each one reach it even
        ' after a failing step.
        Do While stopclosedoitrunnning = True
            Thread.Sleep(100)
        Loop
        myLogging.LogDebug("Stopping viewer cc")
    End Sub

    ''' <summary>
    ''' Stop is called from FormClosing. On Error Resume Next lets every later teardown step run
    ''' even when an earlier one fails.
    ''' </summary>
    Sub [Stop]()
        On Error Resume Next
        ' maybe called from a difference thread so thread safe

        'tells us to stop
        Stopping = True

        'reset mouseset
        _MouseLocationSet = False
        ResetCursor()

        'unhide the taskbar
        myUI.ShowTaskbar()

        'LOG
        myLogging.LogDebug("Stop ")

        'destroy layers 
        If Not VideoLayer Is Nothing Then
            ' Only this first layer logs the stop event, so the log shows Stopping viewer only
            ' when a video layer existed.
            myLogging.LogEvent("Stopping viewer", EventLogEntryType.Information)
            VideoLayer.Dispose()
            VideoLayer = Nothing
        End If

        If Not AudioLayer Is Nothing Then
            AudioLayer.Dispose()
            AudioLayer = Nothing
        End If

        If Not MMSLayer Is Nothing Then
            MMSLayer.Dispose()
            MMSLayer = Nothing
        End If


        If Not TelevisionLayer Is Nothing Then
            TelevisionLayer.Dispose()
            TelevisionLayer = Nothing
        End If

        If Not TickerLayer Is Nothing Then
            TickerLayer.Dispose()
            TickerLayer = Nothing
        End If


        'log usage
        If myPlayer IsNot Nothing Then
            If myPlayer.Player IsNot Nothing Then
                If myPlayer.Player.LogUsage = True Then
                    myLogging.UsageStop(AssignmentType.Video)
                    myLogging.UsageStop(AssignmentType.Audio)
                    myLogging.UsageStop(AssignmentType.Ticker)
                    myLogging.UsageStop(AssignmentType.Television)
                    myLogging.UsageStop(AssignmentType.MMS)
                End If
            End If
        End If

        ' Each timer is disposed and set to Nothing, so a second Stop or StopDelPowerPoint skips
        ' it.
        If _tmrWatchDog IsNot Nothing Then
            _tmrWatchDog.Stop()
            _tmrWatchDog.Dispose()
            _tmrWatchDog = Nothing
        End If

        If _tmrFlashWatch IsNot Nothing Then
            _tmrFlashWatch.Stop()
            _tmrFlashWatch.Dispose()
            _tmrFlashWatch = Nothing
        End If


        If _tmrScreenCapture IsNot Nothing Then
            _tmrScreenCapture.Stop()
            _tmrScreenCapture.Dispose()
            _tmrScreenCapture = Nothing
        End If

        If _tmrScreenSaver IsNot Nothing Then
            _tmrScreenSaver.Stop()
            _tmrScreenSaver.Dispose()
            _tmrScreenSaver = Nothing
        End If


        If _tmrMoveMouse IsNot Nothing Then
            _tmrMoveMouse.Stop()
            _tmrMoveMouse.Dispose()
            _tmrMoveMouse = Nothing
        End If

        If _tmrImageSwitch IsNot Nothing Then
            _tmrImageSwitch.Stop()
            _tmrImageSwitch.Dispose()
            _tmrImageSwitch = Nothing
        End If
        If _tmrDataPointErrors IsNot Nothing Then
            _tmrDataPointErrors.Stop()
            _tmrDataPointErrors.Dispose()
            _tmrDataPointErrors = Nothing
        End If

        'close the ppt layer classes
        StopPowerPoint()



        'close powerpoint TV, ticker and MMS if running here
        ' (forms are hidden on their own thread: from another one that hangs under Mono)
        If Not _pptv Is Nothing Then
            _pptv.Invoke(New frmTV.StopDel(AddressOf _pptv.Stop))
        End If
        If Not _ppTicker Is Nothing Then
            _ppTicker.Stop()
        End If
        If Not _ppmms Is Nothing Then
            _ppmms.Invoke(New StopDel(AddressOf _ppmms.Stop))
        End If

        'UI have this functions within stop

        If myPlayer.TaskbarWasHidden = True Then myUI.ShowTaskbar()

        If myPlayer.ScreenSaverMode = False Then
            'Turn on the screen saver
            myUI.DisableNormalScreenSaver(False)
        End If

        'stop the image object server
        ImageStop()

        FlashStop()

        VideoStop()

        'stop sound
        AudioStop()

        If _ppmms IsNot Nothing Then
            _ppmms.Invoke(New StopDel(AddressOf _ppmms.Stop))
        End If

        Running = False

        Invoke(New MethodInvoker(AddressOf Hide))

        ResetCursor()

        stopclosedoitrunnning = False
    End Sub

    ''' <summary>
    ''' This mirrors the teardown in Stop but leaves out cursor, taskbar and visibility changes. It
    ''' runs on the thread started by StopFromRemote.
    ''' </summary>
    Sub StopDelPowerPoint()
        On Error Resume Next
        ' maybe called from a difference thread so thread safe

        'tells us to stop
        Stopping = True

        'reset mouseset
        _MouseLocationSet = False

        'destroy layers 
        If Not VideoLayer Is Nothing Then
            VideoLayer.Dispose()
            VideoLayer = Nothing
        End If

        If Not AudioLayer Is Nothing Then
            AudioLayer.Dispose()
            AudioLayer = Nothing
        End If

        If Not MMSLayer Is Nothing Then
            MMSLayer.Dispose()
            MMSLayer = Nothing
        End If


        If Not TelevisionLayer Is Nothing Then
            TelevisionLayer.Dispose()
            TelevisionLayer = Nothing
        End If

        If Not TickerLayer Is Nothing Then
            TickerLayer.Dispose()
            TickerLayer = Nothing
        End If
        'LOG
        myLogging.LogDebug("Stop 2")


        'log usage
        If myPlayer IsNot Nothing Then
            If myPlayer.Player IsNot Nothing Then
                If myPlayer.Player.LogUsage = True Then
                    myLogging.UsageStop(AssignmentType.Video)
                    myLogging.UsageStop(AssignmentType.Audio)
                    myLogging.UsageStop(AssignmentType.Ticker)
                    myLogging.UsageStop(AssignmentType.Television)
                    myLogging.UsageStop(AssignmentType.MMS)
                End If
            End If
        End If
        myLogging.LogDebug("Stop 3")
        If Not _tmrWatchDog Is Nothing Then
            _tmrWatchDog.Stop()
            _tmrWatchDog.Dispose()
            _tmrWatchDog = Nothing
        End If

        If Not _tmrFlashWatch Is Nothing Then
            _tmrFlashWatch.Stop()
            _tmrFlashWatch.Dispose()
            _tmrFlashWatch = Nothing
        End If

        If Not _tmrScreenCapture Is Nothing Then
            _tmrScreenCapture.Stop()
            _tmrScreenCapture.Dispose()
            _tmrScreenCapture = Nothing
        End If

        If Not _tmrScreenSaver Is Nothing Then
            _tmrScreenSaver.Stop()
            _tmrScreenSaver.Dispose()
            _tmrScreenSaver = Nothing
        End If


        If Not _tmrMoveMouse Is Nothing Then
            _tmrMoveMouse.Stop()
            _tmrMoveMouse.Dispose()
            _tmrMoveMouse = Nothing
        End If

        If Not _tmrImageSwitch Is Nothing Then
            _tmrImageSwitch.Stop()
            _tmrImageSwitch.Dispose()
            _tmrImageSwitch = Nothing
        End If
        If Not _tmrDataPointErrors Is Nothing Then
            _tmrDataPointErrors.Stop()
            _tmrDataPointErrors.Dispose()
            _tmrDataPointErrors = Nothing
        End If

        myLogging.LogDebug("Stopping viewer b")

        myLogging.LogDebug("StopDelPowerPoint")

        'close opsn ppt files from the open collection (marks closed as well)
        ClosePowerPointSlideShows()
        ' Slideshows are closed before their presentations, and only then is the PowerPoint layer
        ' stopped.
        ClosePowerPointPresentations()
        StopPowerPoint()

        stopclosedoitrunnning = False
        myLogging.LogDebug("Stopping viewer b done")

    End Sub

    ''' <summary>
    ''' For example, a form at (0, 0) sized 1920 by 1080 puts the cursor at (960, 540). Odd sizes are
    ''' halved to a Double and converted on assignment to the Point.
    ''' </summary>
    Private Sub ResetCursor()
        'reset the cursor position to the middle of the screen
        Dim targetPoint As New Point(Me.Left + Me.Width / 2, Me.Top + Me.Height / 2)
        Cursor.Position = targetPoint
    End Sub

    Private Sub SetTimers()
        'configures and starts any timers
        _tmrStop = New System.Timers.Timer()
        With _tmrStop
            .AutoReset = False
            .Interval = 100
            .Enabled = False
        End With


        ' AutoReset = False makes this a one-shot 30-second timer. It fires once per Start.
        _tmrWatchDog = New System.Timers.Timer()
        With _tmrWatchDog
            .AutoReset = False
            .Interval = 30000 '30 secs
            .Enabled = True
            .Start()
        End With

        ' This is a one-shot 1-second timer. Each later thumbnail needs the timer started again.
        _tmrScreenCapture = New System.Timers.Timer()
        With _tmrScreenCapture
            .AutoReset = False
            .Interval = 1000
            .Enabled = True
            .Start()
        End With

        _tmrMoveMouse = New System.Timers.Timer()
        With _tmrMoveMouse
            .AutoReset = True
            .Interval = 60000
            .Enabled = True
            .Start()
        End With

        ' This timer is created with Enabled = True and then stopped, so it leaves this method
        ' disabled. Its Elapsed handler runs only if something starts it later.
        _tmrMonitorEnergy = New System.Timers.Timer()
        With _tmrMonitorEnergy
            .AutoReset = True
            .Interval = 50000
            .Enabled = True
            .Stop()
        End With

        _tmrScreenSaver = New System.Timers.Timer()
        With _tmrScreenSaver
            .AutoReset = True
            .Interval = 100
            myLogging.LogDebug("ScreenSaverMode=" & myPlayer.ScreenSaverMode.ToString)
            ' This timer runs every 100 ms, but only when screen saver mode is on. Otherwise it is
            ' created disabled.
            .Enabled = myPlayer.ScreenSaverMode
            If .Enabled = True Then .Start()
        End With

        _tmrImageSwitch = New System.Timers.Timer()
        With _tmrImageSwitch
            .AutoReset = False
            .Interval = 10000
            .Enabled = False
        End With

        'timer to ensure flash players stopped (watchdog)
        _tmrFlashWatch = New System.Timers.Timer()
        With _tmrFlashWatch
            .AutoReset = False
            .Interval = 25
            .Enabled = False
        End With

        _tmrDataPointErrors = New System.Timers.Timer()
        With _tmrDataPointErrors
            .AutoReset = True
            .Interval = 5000
            ' Setting Enabled = True starts this timer without a Start call. It repeats every 5
            ' seconds.
            .Enabled = True
        End With

    End Sub

    Private Sub SetFormSize()
        On Error Resume Next
        ' Get the screen which parent form is using

        Dim FormScreen As System.Windows.Forms.Screen
        For Each FormScreen In System.Windows.Forms.Screen.AllScreens
            With FormScreen
                ' This builds the union of all screen bounds. ScreenXmax and ScreenYmax end as the
                ' right and bottom edges, and the form Width and Height below subtract the left and
                ' top edges from them when no monitor is chosen.
                If .Bounds.Left < ScreenXmin Then ScreenXmin = .Bounds.Left
                If .Bounds.Top < ScreenYmin Then ScreenYmin = .Bounds.Top
                If .Bounds.Right > ScreenXmax Then ScreenXmax = .Bounds.Right
                If .Bounds.Bottom > ScreenYmax Then ScreenYmax = .Bounds.Bottom

            End With
        Next

        If Not myPlayer.Player Is Nothing Then
            'as we have access to it, reset based on the chosen monitor
            Select Case myPlayer.Player.DisplayMonitor
                Case 1

                    ' Monitors are numbered by their order in AllScreens. If the chosen number is
                    ' higher than the screen count, the union of all screens from above is kept.
                    Dim monitorcount As Double = 0.0
                    Dim MonitorScreen As System.Windows.Forms.Screen
                    For Each MonitorScreen In System.Windows.Forms.Screen.AllScreens
                        monitorcount += 1
                        'get monitor 1
                        If monitorcount = 1 Then
                            ScreenXmin = MonitorScreen.Bounds.Left
                            ScreenYmin = MonitorScreen.Bounds.Top
                            ' For a chosen monitor, ScreenXmax and ScreenYmax hold width and
                            ' height, not right and bottom edges. For example, Left 1920 and Right
                            ' 3840 give ScreenXmin 1920 and ScreenXmax 1920.
                            ScreenXmax = MonitorScreen.Bounds.Right - MonitorScreen.Bounds.Left
                            ScreenYmax = MonitorScreen.Bounds.Bottom - MonitorScreen.Bounds.Top
                        End If

                    Next
                Case 2

                    Dim monitorcount As Double = 0.0
                    Dim MonitorScreen As System.Windows.Forms.Screen
                    For Each MonitorScreen In System.Windows.Forms.Screen.AllScreens
                        monitorcount += 1
                        'get monitor 2
                        If monitorcount = 2 Then
                            ScreenXmin = MonitorScreen.Bounds.Left
                            ScreenYmin = MonitorScreen.Bounds.Top
                            ScreenXmax = MonitorScreen.Bounds.Right - MonitorScreen.Bounds.Left
                            ScreenYmax = MonitorScreen.Bounds.Bottom - MonitorScreen.Bounds.Top
                        End If

                    Next
            End Select


        End If

        If myPlayer.Player.DisplayMonitor = 2 Then 'it specifies custom monitor
            Dim _winTop As String = myLogging.GetConfigFileSetting(_configfile, "WindowTop") & ""
            ' The string is converted implicitly on assignment. Under On Error Resume Next, a
            ' value that cannot be converted leaves the earlier coordinate in place.
            If Not _winTop = "" Then ScreenYmin = _winTop
            Dim _winLeft As String = myLogging.GetConfigFileSetting(_configfile, "WindowLeft") & ""
            If Not _winLeft = "" Then ScreenXmin = _winLeft
            Dim _winWidth As String = myLogging.GetConfigFileSetting(_configfile, "WindowWidth") & ""
            If Not _winWidth = "" Then ScreenXmax = _winWidth
            Dim _winHeight As String = myLogging.GetConfigFileSetting(_configfile, "WindowHeight") & ""
            If Not _winHeight = "" Then ScreenYmax = _winHeight
        End If

        'set size
        Me.Left = ScreenXmin
        Me.Top = ScreenYmin
        Me.Width = ScreenXmax
        Me.Height = ScreenYmax
        If myPlayer.Player Is Nothing OrElse (myPlayer.Player.DisplayMonitor <> 1 And myPlayer.Player.DisplayMonitor <> 2) Then
            Me.Width = ScreenXmax - ScreenXmin
            Me.Height = ScreenYmax - ScreenYmin
        End If

        'Set video layer size
        wmvideo.Left = 0
        wmvideo.Top = 0
        wmvideo.Width = Me.Width
        wmvideo.Height = Me.Height
        wmvideo.Visible = False

        'Set flash layer size
        Flash.Left = 0
        Flash.Top = 0
        Flash.Width = Me.Width
        Flash.Height = Me.Height

        PictureBox1.Left = 0
        PictureBox1.Top = 0
        PictureBox1.Width = Me.Width
        PictureBox1.Height = Me.Height

        PictureBox2.Left = 0
        PictureBox2.Top = 0
        PictureBox2.Width = Me.Width
        PictureBox2.Height = Me.Height


        'set the size and position of the logo
        PictureBoxLogo.Left = 40
        PictureBoxLogo.Top = 40
        PictureBoxLogo.Width = ScreenXmax
        PictureBoxLogo.Height = ScreenYmax

        'set size for powerpoint media slidehows (TV and MMS)


        If _pptv Is Nothing Then
        _pptv = New frmTV
        _pptv.Left = 0
        _pptv.Top = 0
        _pptv.Width = 0
        _pptv.Height = 0
        _pptv.BackColor = Color.Black
        _pptv.ShowIcon = False
        _pptv.Icon = Me.Icon
        _pptv.Text = Me.Text
        _pptv.ShowInTaskbar = False ' no - taskbar is hidden from view but powerpoints playerwindow detaches and moves to the front (because of the parenting maybe) 
        'don't show toa allow powerpoint to start slideshow to set it's position - tv cmd show should then resize it when set
        _pptv.ContextMenuStrip = Me.ContextMenuStrip1
        _pptv.Pptv1.ContextMenuStrip = Me.ContextMenuStrip1
        ' Show creates the window, and it is hidden straight away at zero size. The slideshow can
        ' then position itself before the TV command resizes it.
        _pptv.Show()
        _pptv.Visible = False
        End If


        If _ppmms Is Nothing Then
        _ppmms = New frmMMS
        _ppmms.Left = 0
        _ppmms.Top = 0
        _ppmms.Width = 0
        _ppmms.Height = 0
        _ppmms.BackColor = Color.Black
        _ppmms.ShowIcon = False
        _ppmms.Icon = Me.Icon
        _ppmms.Text = Me.Text
        _ppmms.ShowInTaskbar = False ' no - taskbar is hidden from view but powerpoints playerwindow detaches and moves to the front (because of the parenting maybe) 
        'don't show toa allow powerpoint to start slideshow to set it's position - tv cmd show should then resize it when set
        _ppmms.ContextMenuStrip = Me.ContextMenuStrip1
        _ppmms.Show()
        _ppmms.Visible = False
        End If

        MoveMouse()

        Me.BringToFront()

    End Sub

#Region "Image"

    Sub ImageClear()
        Try
            Me.PictureBox1.Image = Nothing
            Me.PictureBox2.Image = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Sub ImageUpdate(ByVal id As Byte, ByVal remotefilename As String, ByVal localfilename As String, ByVal animation As PlaylistImageAnimation, ByVal animationspeed As PlaylistImageAnimationSpeed)
        ' Delegate parameters must be of Friend or Public scope.

        Try
            ' Without WPF the image goes straight into PictureBox1. Image.FromFile keeps the file
            ' open until that image is disposed.
            If Not WithWPF Then
                Dim oldImage As Image = PictureBox1.Image
                PictureBox1.Image = Image.FromFile(localfilename)
                If oldImage IsNot Nothing Then oldImage.Dispose()
            Else

                'refresh before animating the new image
                If animation = PlaylistImageAnimation.None Then
                Else
                    Me.Refresh()
                End If


                Dim bitmapImage As System.Windows.Media.Imaging.BitmapImage = Nothing

                ' Appending "" treats Nothing like an empty name, and bitmapImage stays Nothing.
                If (localfilename & "") = "" Then

                Else

                    ' Uri needs an absolute path here. A relative path throws, and the Catch below
                    ' logs the error.
                    Dim uriSource As New Uri(localfilename)

                    bitmapImage = New System.Windows.Media.Imaging.BitmapImage(uriSource)

                End If

                ' animate the new image and fade out the old
                Select Case animation

                    Case PlaylistImageAnimation.None

                        Dim animDuration As System.Windows.Duration = TimeSpan.FromMilliseconds(0)

                    Case PlaylistImageAnimation.Fade

                        Dim animDuration As System.Windows.Duration
                        ' The fade length is 4000, 3000, 2000, 1000 or 500 ms, from very slow to
                        ' very fast.
                        Select Case animationspeed
                            Case PlaylistImageAnimationSpeed.VerySlow
                                animDuration = TimeSpan.FromMilliseconds(4000)
                            Case PlaylistImageAnimationSpeed.Slow
                                animDuration = TimeSpan.FromMilliseconds(3000)
                            Case PlaylistImageAnimationSpeed.Normal
                                animDuration = TimeSpan.FromMilliseconds(2000)
                            Case PlaylistImageAnimationSpeed.Fast
                                animDuration = TimeSpan.FromMilliseconds(1000)
                            Case PlaylistImageAnimationSpeed.VeryFast
                                animDuration = TimeSpan.FromMilliseconds(500)
                        End Select

                        Dim kk = New System.Windows.Media.Animation.DoubleAnimation(1, 0, animDuration)
                        Dim jj = New System.Windows.Media.Animation.DoubleAnimation(0, 1, animDuration)

                End Select


            End If

        Catch ex As Exception
            myLogging.LogEvent("Failed to update image " & remotefilename & ": " & ex.Message, Diagnostics.EventLogEntryType.Error)
        End Try

    End Sub

    Sub ImageOpacity(ByVal id As Byte, ByVal value As Double)
    End Sub

    Sub ImageAnimation(ByVal id As Byte, ByVal from As Double, ByVal [to] As Double, ByVal duration As System.Windows.Duration)
    End Sub

#End Region

#Region "Timer Events"

    Private Sub _tmrMonitorEnergy_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrMonitorEnergy.Elapsed
        'monitors display outputs
        'mutex is backstop
        Static _tmrMonitorEnergyMutex As Boolean = False

        'execute
        Try
            ' System.Timers.Timer raises Elapsed on a thread-pool thread, so ticks can overlap.
            ' This static flag skips a tick while an earlier one is still running.
            If _tmrMonitorEnergyMutex = True Then Return
            ' Any missing layer means the player is not started or is stopping, so the tick does
            ' nothing.
            If VideoLayer Is Nothing Then Return
            If TelevisionLayer Is Nothing Then Return
            If TickerLayer Is Nothing Then Return
            If MMSLayer Is Nothing Then Return


            _tmrMonitorEnergyMutex = True

            ' The monitor is switched off only when video, television, ticker and message layers
            ' all have no playlist. The audio layer is not checked, so audio-only content still
            ' lets the output turn off.
            If VideoLayer.Playlist Is Nothing And TelevisionLayer.Playlist Is Nothing And TickerLayer.Playlist Is Nothing And MMSLayer.Playlist Is Nothing Then
                ' nothing assigned - turn monitor output off
                myUI.TurnMonitorOff()

            End If

            _tmrMonitorEnergyMutex = False

        Catch ex As Exception
            ' The flag is cleared here too, so one exception does not block every later tick.
            _tmrMonitorEnergyMutex = False
        Finally
        End Try

    End Sub

    Private Sub _tmrMoveMouse_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrMoveMouse.Elapsed
        'moves the mouse
        'mutex is backstop
        Static _tmrMoveMouseMutex As Boolean = False

        'execute
        Try
            If _tmrMoveMouseMutex = True Then Return

            _tmrMoveMouseMutex = True

            MoveMouse()

            _tmrMoveMouseMutex = False

        Catch ex As Exception
            ' The flag is cleared on failure as well, otherwise mouse moves would stop for good
            ' after one exception.
            _tmrMoveMouseMutex = False
        Finally
        End Try

    End Sub

    Private Sub _tmrScreenCapture_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrScreenCapture.Elapsed
        'sends a thumbnail of the screen when enabled

        Dim _nodescreen As Boolean = False
        Try
            If myServer Is Nothing Then Return
            If myServer.Connected = False Then Return
            If myPlayer.ThumbnailsEnabled = True Then
                myLogging.LogDebug(myServer._clientid)
                myServer.ScreenCapture(myServer._clientid, Me.Handle)
                _nodescreen = True
            End If

        Catch ex As Exception
            myLogging.LogEvent("Failed to generate and send thumbnail: " & ex.Message, Diagnostics.EventLogEntryType.Error)
        Finally
            ' Finally also runs after the early Returns above. So ScreenCaptureDone is called
            ' locally when there is no server, no connection, thumbnails are off, or the capture
            ' throws. It is skipped only once ScreenCapture has been handed the request.
            If _nodescreen = False Then ScreenCaptureDone()
        End Try

    End Sub


#End Region


End Class
