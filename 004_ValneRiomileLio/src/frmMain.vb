' Runs a tray-icon client for a remote viewer server. On load it builds the settings file path,
' removes other running copies of the same executable, reads or asks for connection settings,
' starts the server link, and installs global keyboard hooks. A file watcher on the settings file
' lets another program switch screen-saver mode or open the settings dialog by writing flags. The
' viewer runs on its own STA thread, and the tray menu, the Escape key and the settings flags all
' start or stop it. Most state is shared through module-level objects such as myServer, myPlayer,
' myViewer and myLogging.
Imports Hook
Imports System.IO
Imports System.Threading
Imports System.Reflection

Public Class frmMain
    ''' <summary>
    ''' Declared WithEvents so that fswSettings_Changed can attach through its Handles clause; it is
    ''' created in frmMain_Load.
    ''' </summary>
    Dim WithEvents fswSettings As FileSystemWatcher
    ''' <summary>
    ''' Holds the thread that runs the viewer. CheckStartScreenSaver checks whether it is alive,
    ''' which covers the time before myViewer exists.
    ''' </summary>
    Dim _threadfrm As Thread
    ''' <summary>
    ''' Its KeyDown event feeds globalHooks_KeyDown; hooks are removed again in frmMain_FormClosing.
    ''' </summary>
    Dim WithEvents globalHooks As Hook.Hook

    ''' <summary>
    ''' Cleanup runs in this order: stop the server, remove the hooks, restore the taskbar if the
    ''' player hid it, and pass False to DisableNormalScreenSaver outside screen-saver mode. On
    ''' Error Resume Next lets each later step run even if an earlier one throws.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'checks
        On Error Resume Next
        'stop stream and viewer
        myServer.Stop()
        If globalHooks IsNot Nothing Then globalHooks.RemoveHooks()
        If myPlayer.TaskbarWasHidden Then myUI.ShowTaskBar()
        If Not (myPlayer.ScreenSaverMode) Then myUI.DisableNormalScreenSaver(False)

        'release objects
        NotifyIcon1.Visible = False
        ' The icon is hidden first and then disposed, and both references are cleared, so no later
        ' code reaches a disposed icon through myNotify.
        NotifyIcon1.Dispose()
        NotifyIcon1 = Nothing
        myNotify.Dispose()
        myNotify = Nothing
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any exception during startup is shown in one message box. Steps after the failing one
        ' are skipped, so hooks or the server may not be running.
        Try

            'Thread Exception
            Dim objThreadExceptionhandler As New ThreadExceptionHandler
            ' Exceptions raised on this UI thread by later event handlers go to this handler
            ' instead of the default exception dialog.
            AddHandler Application.ThreadException, AddressOf objThreadExceptionhandler.Application_ThreadException

            Dim iconfilename As String
            Dim TimeOutOnInternet As Boolean = False

            'avoid cross thread exceptions
            Control.CheckForIllegalCrossThreadCalls = False

            'ini file
            _mainform = Me
            ' The form and its window handle are stored in module-level variables, so other code
            ' can reach the main window.
            _mainformhandle = Me.Handle
            ' The path drops the last two folders of the per-user application data path. For
            ' example, ...\Roaming\Company\Product\1.0 becomes
            ' ...\Roaming\Company\ProgramName.xml.
            ' Joined with the system's separator, so the settings watcher below knows the file by its name.
            _configfile = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData)), ccProgramName & ".xml")

            'title
            Me.Text = ccProgramName
            NotifyIcon1.Text = ccProgramName

            'icon
            iconfilename = System.Reflection.Assembly.GetExecutingAssembly.Location
            ' The icon must be a file named icon.ico in the executable's folder. If it is missing,
            ' the form and the tray icon keep their default icons.
            iconfilename = Path.GetDirectoryName(iconfilename) & "\icon.ico"
            If System.IO.File.Exists(iconfilename) = True Then
                Me.Icon = New Icon(iconfilename)
                NotifyIcon1.Icon = Me.Icon
            End If

            'notify icon
            myNotify = NotifyIcon1
            ' The tray icon is stored in myNotify before SetNotifyIconText runs.
            SetNotifyIconText()

            'application
            Application.EnableVisualStyles()

            'kill previous instances
            KillPreviousInstances()

            'DPI code
            myUI.DeleteDPICode()

            'screen saver mode False
            myPlayer.ScreenSaverMode = False


            ' Only the config file's own folder is watched, not subfolders, and only last-write
            ' changes are reported, on this form's thread, as they open the viewer and dialogs.
            fswSettings = New FileSystemWatcher(Path.GetDirectoryName(_configfile))
            ' With Me as the SynchronizingObject, Changed events are marshalled to this form's
            ' thread. This is the form-thread delivery that the comment above relies on.
            fswSettings.SynchronizingObject = Me
            fswSettings.EnableRaisingEvents = True
            fswSettings.IncludeSubdirectories = False
            fswSettings.NotifyFilter = NotifyFilters.LastWrite

            'Connection settings
            ConnectionSettings()

            'start server
            myServer.Start()

            'refresh
            Me.Refresh()

            'bring player to front
            Me.BringToFront()

            'show notify balloontip
            Dim myText As String
            ' Appending "" turns a Nothing result into an empty string. A missing key and "0" are
            ' then treated the same: the balloon has not been shown yet.
            myText = myLogging.GetConfigFileSetting(_configfile, "StartWarningGiven") & ""
            If myText = "" Or myText = "0" Then
                ' The flag is saved before the balloon is shown, so it appears only on the first
                ' start with this settings file.
                myLogging.SaveConfigFileSetting(_configfile, "StartWarningGiven", "1")
                myText = ccProgramName & " started."
                Beep()
                NotifyIcon1.ShowBalloonTip(30000, ccProgramName, myText, ToolTipIcon.Info)
                ' Load is blocked here for five seconds while the balloon is showing.
                Threading.Thread.Sleep(5000)
            End If

            'start hooks
            globalHooks = New Hook.Hook
            ' Hooks are installed near the end of a successful load, so the Escape handler works
            ' only after the server has started.
            globalHooks.InstallHooks()

            ' The taskbar is shown here, after startup.
            myUI.ShowTaskBar()

        Catch ex As Exception
            MsgBox("Start up error: " & ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Tries to create the COM object with the given ProgId on the local machine, since the server
    ''' name is empty. Under On Error Resume Next a failed creation sets Err.Number instead of
    ''' throwing, so a non-zero Err.Number means the component could not be created.
    ''' </summary>
    Function IsComponentInstalled(ByVal ProgId) As Boolean
        On Error Resume Next

        Dim oGp
        oGp = CreateObject(ProgId, "")
        If Err.Number = 0 Then
            IsComponentInstalled = True
        Else
            IsComponentInstalled = False
        End If
        ' Drops the reference to the test object at once.
        oGp = Nothing
    End Function

    ''' <summary>
    ''' Ends other running copies of this same executable file so that only one client talks to the
    ''' server. Every error is swallowed, so startup always continues.
    ''' </summary>
    Private Sub KillPreviousInstances()

        Try
            Dim plist As Process()
            Dim ipos As Integer
            Dim currentp As Process
            Dim otherp As Process

            'go
            If My.Computer.Name.ToLower <> "devstation" Then
                'let's look for the current process
                currentp = Process.GetCurrentProcess
                ' Under a runtime host such as Mono every managed program's main module is the
                ' runtime itself, so the file name cannot tell copies of this program from other
                ' programs: then nothing is killed.
                If Not String.Equals(currentp.MainModule.FileName, System.Reflection.Assembly.GetEntryAssembly.Location, StringComparison.OrdinalIgnoreCase) Then Exit Sub
                ' A process counts as a copy when its main module path equals this process's path
                ' exactly, including case.
                plist = Process.GetProcesses()
                For ipos = 0 To plist.Length - 1
                    otherp = plist(ipos)
                    If currentp.Id <> otherp.Id Then
                        Try
                            ' Reading MainModule of another user's or a system process can throw.
                            ' The inner Try skips that process and moves on to the next one.
                            If currentp.MainModule.FileName = otherp.MainModule.FileName Then
                                myLogging.LogDebug("Process " & otherp.MainModule.FileName & " " & otherp.Id & " found")
                                ' Each copy is first asked to close its main window and given up
                                ' to 10 seconds to exit. It is killed only if it is still running
                                ' after that.
                                If otherp.HasExited = False Then
                                    myLogging.LogDebug("Killing process " & otherp.MainModule.FileName)
                                    'Close the other instance(s)
                                    'for some reason some instances don't want to die, throw an exception
                                    Try
                                        otherp.CloseMainWindow()
                                        myLogging.LogDebug("Killing process A " & otherp.MainModule.FileName)
                                        otherp.WaitForExit(10000)
                                        myLogging.LogDebug("Killing process B " & otherp.MainModule.FileName)
                                    Catch ex As Exception
                                        myLogging.LogDebug("Killing process C " & otherp.MainModule.FileName)
                                    End Try
                                    Try
                                        ' The lettered log lines (A to G) show how far the
                                        ' shutdown got for a process that resists closing.
                                        myLogging.LogDebug("Killing process D " & otherp.MainModule.FileName)
                                        If otherp.HasExited = False Then
                                            myLogging.LogDebug("Killing process E " & otherp.MainModule.FileName)
                                            otherp.Kill()
                                        End If
                                        myLogging.LogDebug("Killing process F " & otherp.MainModule.FileName)
                                    Catch ex As Exception
                                        myLogging.LogDebug("Killing process G " & otherp.MainModule.FileName)
                                    End Try
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loads the connection settings into myServer. The settings dialog opens only when settings
    ''' are missing or the player is in screen-saver mode. Choosing OK in the dialog saves its
    ''' values back to the file.
    ''' </summary>
    Private Sub ConnectionSettings()
        Dim Form2 As New frmSettings
        Dim myText As String

        myServer.ServerComputerName = myLogging.GetConfigFileSetting(_configfile, "ServerComputerName")
        ' The port is read as an integer. A stored value of 0 is replaced by 8000 just below.
        myServer.ServerPortNumber = CInt(myLogging.GetConfigFileSetting(_configfile, "ServerPortNumber"))
        myServer.ServerPublicMachineName = myLogging.GetConfigFileSetting(_configfile, "PublicMachineName") & ""
        myServer.ServerAuthenticationString = myLogging.GetConfigFileSetting(_configfile, "ServerAuthenticationString") & ""

        ' Example: a stored port of "0" becomes 8000, while "9000" stays 9000.
        If myServer.ServerPortNumber = 0 Then myServer.ServerPortNumber = 8000

        myText = myLogging.GetConfigFileSetting(_configfile, "ServerActiveConnection") & ""
        ' "1" or an empty value means an active connection, and "0" means a passive one. Any other
        ' text leaves the property unchanged.
        Select Case myText
            Case "1", "" : myServer.ServerActiveConnection = True
            Case "0" : myServer.ServerActiveConnection = False
        End Select

        ' By this point a port of 0 has already become 8000, so it is an empty computer name that
        ' opens this dialog.
        If myServer.ServerComputerName = "" Or myServer.ServerPortNumber = 0 Then
            Form2.ServerComputerName = myServer.ServerComputerName
            Form2.ServerPortNumber = myServer.ServerPortNumber
            Form2.ServerAuthenticationString = myServer.ServerAuthenticationString
            Form2.ActiveConnection = myServer.ServerActiveConnection
            If myServer.ServerComputerName = "" Or myServer.ServerPortNumber = 0 Then
                If Form2.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    myServer.ServerComputerName = Form2.ServerComputerName
                    myServer.ServerPortNumber = Form2.ServerPortNumber
                    myServer.ServerAuthenticationString = Form2.ServerAuthenticationString
                    myServer.ServerActiveConnection = Form2.ActiveConnection
                    myLogging.SaveConfigFileSetting(_configfile, "ServerComputerName", myServer.ServerComputerName)
                    ' The integer port is converted to text when it is saved.
                    myLogging.SaveConfigFileSetting(_configfile, "ServerPortNumber", myServer.ServerPortNumber)
                    myLogging.SaveConfigFileSetting(_configfile, "ServerAuthenticationString", myServer.ServerAuthenticationString)
                    Select Case myServer.ServerActiveConnection
                        Case True : myLogging.SaveConfigFileSetting(_configfile, "ServerActiveConnection", "1")
                        Case Else : myLogging.SaveConfigFileSetting(_configfile, "ServerActiveConnection", "0")
                    End Select
                End If
            End If
        End If


        ' In screen-saver mode the dialog always opens, even if the first dialog was just shown.
        If myPlayer.ScreenSaverMode = True Then
            Form2.ServerComputerName = myServer.ServerComputerName
            Form2.ServerPortNumber = myServer.ServerPortNumber
            Form2.ServerAuthenticationString = myServer.ServerAuthenticationString
            Form2.ActiveConnection = myServer.ServerActiveConnection
            If Form2.ShowDialog() = DialogResult.OK Then
                myServer.ServerComputerName = Form2.ServerComputerName
                myServer.ServerPortNumber = Form2.ServerPortNumber
                myServer.ServerAuthenticationString = Form2.ServerAuthenticationString
                myServer.ServerActiveConnection = Form2.ActiveConnection
                myLogging.SaveConfigFileSetting(_configfile, "ServerComputerName", myServer.ServerComputerName)
                myLogging.SaveConfigFileSetting(_configfile, "ServerPortNumber", myServer.ServerPortNumber)
                myLogging.SaveConfigFileSetting(_configfile, "ServerAuthenticationString", myServer.ServerAuthenticationString)
                Select Case myServer.ServerActiveConnection
                    Case True : myLogging.SaveConfigFileSetting(_configfile, "ServerActiveConnection", "1")
                    Case Else : myLogging.SaveConfigFileSetting(_configfile, "ServerActiveConnection", "0")
                End Select
            End If
        End If

        SetNotifyIconText()
    End Sub

    ''' <summary>
    ''' Opens the settings dialog with the current values. On OK it saves the new values and stops
    ''' the current server connection. Cancel changes nothing. CheckStartScreenSaver also calls this
    ''' method when the ServerSettings flag is set.
    ''' </summary>
    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.Click
        On Error Resume Next
        Dim Form2 As New frmSettings
        Form2.ServerComputerName = myServer.ServerComputerName
        Form2.ServerPortNumber = myServer.ServerPortNumber
        Form2.ServerAuthenticationString = myServer.ServerAuthenticationString
        Form2.ActiveConnection = myServer.ServerActiveConnection
        If Form2.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            myServer.ServerComputerName = Form2.ServerComputerName
            myServer.ServerPortNumber = Form2.ServerPortNumber
            myServer.ServerAuthenticationString = Form2.ServerAuthenticationString
            myServer.ServerActiveConnection = Form2.ActiveConnection
            myLogging.SaveConfigFileSetting(_configfile, "ServerComputerName", myServer.ServerComputerName)
            myLogging.SaveConfigFileSetting(_configfile, "ServerPortNumber", myServer.ServerPortNumber)
            myLogging.SaveConfigFileSetting(_configfile, "ServerAuthenticationString", myServer.ServerAuthenticationString)
            Select Case myServer.ServerActiveConnection
                Case True : myLogging.SaveConfigFileSetting(_configfile, "ServerActiveConnection", "1")
                Case False : myLogging.SaveConfigFileSetting(_configfile, "ServerActiveConnection", "0")
            End Select
            myLogging.LogDebug("Stopping due to SettingsToolStripMenuItem_Click")
            ' The current connection is stopped so that the new settings take effect.
            myServer.StopServerConnection()
        End If
        SetNotifyIconText()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        On Error Resume Next
        ' If the viewer is shown with ShowDialog, setting its DialogResult ends that dialog before
        ' the main form closes.
        If myViewer IsNot Nothing Then
            myLogging.LogDebug("Stopping viewer ExitToolStripMenuItem_Click ")
            myViewer.DialogResult = DialogResult.OK
        End If
        Me.DialogResult = DialogResult.OK
        ' Closing the form runs frmMain_FormClosing, which stops the server and removes the hooks.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets which menu items are enabled. With no server connection, neither Start nor Stop is
    ''' enabled. When connected with no viewer, only Start is enabled. With a viewer, Start is
    ''' enabled when the viewer is not running and Stop when it is.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        If myServer.Connected = True Then
            If myViewer Is Nothing Then
                StartToolStripMenuItem.Enabled = True
                StopToolStripMenuItem.Enabled = Not (StartToolStripMenuItem.Enabled)
            Else
                StartToolStripMenuItem.Enabled = Not (myViewer.Running)
                StopToolStripMenuItem.Enabled = Not (StartToolStripMenuItem.Enabled)
            End If
        Else
            StartToolStripMenuItem.Enabled = False
            StopToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Refreshes only the tray text, through SetNotifyIconText.
    ''' </summary>
    Sub UpdateNotifyMenu()
        SetNotifyIconText()
    End Sub


    Sub StartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartToolStripMenuItem.Click
        ' The viewer runs on a new thread, kept in _threadfrm so later checks can see whether it
        ' is still alive.
        Me._threadfrm = New Thread(AddressOf StartViewer)
        ' The apartment state must be set before Start; Windows Forms UI on that thread needs STA.
        Me._threadfrm.ApartmentState = ApartmentState.STA
        Me._threadfrm.Start()
        ' Blocks the calling thread for one second.
        Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' Stops the viewer only when it is running and not already stopping, so a second request
    ''' during shutdown does nothing.
    ''' </summary>
    Private Sub StopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopToolStripMenuItem.Click
        If myPlayer IsNot Nothing Then
            myLogging.LogDebug("Stopping viewer StopToolStripMenuItem_Click ")
            If (myViewer IsNot Nothing) Then
                If myViewer.Running = True And myViewer.Stopping = False Then
                    myViewer.Stop()
                End If
            End If
        End If
    End Sub

    Private Sub fswSettings_Changed(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles fswSettings.Changed
        ' The path comparison ignores case. Writes to other files in the watched folder are
        ' ignored, and a match is handled as a file-change trigger.
        If e.FullPath.ToLower = _configfile.ToLower Then CheckStartScreenSaver(True)
    End Sub

    ''' <summary>
    ''' An empty ScreenSaverActive changes nothing. "0" stops the viewer only when triggered by a
    ''' file change. Any other value turns on screen-saver mode and starts the viewer unless it is
    ''' already running or starting.
    ''' </summary>
    Sub CheckStartScreenSaver(ByVal ByFileChanged As Boolean)
        ' Called from fswSettings_Changed with True, after a change to the settings file.
        Dim myText As String
        'start by key
        myText = myLogging.GetConfigFileSetting(_configfile, "ScreenSaverActive") & ""

        ' The viewer counts as started when a viewer object exists or its thread is still alive.
        ' This stops a second start while the thread is still setting the viewer up.
        If myText <> "" Then
            'screen saver mode
            Dim bStartedBefore As Boolean = Not (myViewer Is Nothing) Or (_threadfrm IsNot Nothing AndAlso _threadfrm.IsAlive)

            'the screen saver is disabled, trigger by filechanged
            If myText = "0" Then
                If ByFileChanged = True Then
                    myPlayer.ScreenSaverMode = False
                    If bStartedBefore Then
                        StopToolStripMenuItem_Click(Nothing, Nothing)
                    End If
                End If
            Else
                'the screen saver is enabled
                myPlayer.ScreenSaverMode = True
                If Not (bStartedBefore) Then
                    StartToolStripMenuItem_Click(Nothing, Nothing)
                Else
                    If Not (myViewer Is Nothing) Then
                        ' A viewer that has finished stopping (not running, stopping set) is
                        ' started again. For example, if ScreenSaverActive is "1" and the previous
                        ' viewer has just finished stopping, the viewer restarts.
                        If myViewer.Running = False And myViewer.Stopping = True Then
                            myLogging.LogDebug("CheckStartScreenSaver a5 ")
                            StartToolStripMenuItem_Click(Nothing, Nothing)
                        End If
                    End If
                End If
            End If
        End If

        ' The ServerSettings flag is reset to "0" before the settings dialog opens, so the saves of
        ' the dialog do not open it again. It is read and reset under a lock: Mono raises Changed
        ' twice for one write, and only one of them may open the dialog.
        SyncLock fswSettings
            ' myText is reused here for the ServerSettings flag, so the screen-saver value read
            ' above no longer affects what follows.
            myText = myLogging.GetConfigFileSetting(_configfile, "ServerSettings") & ""
            If myText = "1" Then myLogging.SaveConfigFileSetting(_configfile, "ServerSettings", "0")
        End SyncLock
        ' A missing flag or "0" does nothing; only "1" opens the dialog.
        If myText = "" Then Exit Sub
        If myText = "1" Then
            SettingsToolStripMenuItem_Click(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Only Escape is acted on, and only while the viewer is running and not already stopping.
    ''' StopFromRemote is called before Stop.
    ''' </summary>
    Private Sub globalHooks_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles globalHooks.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Not (myViewer Is Nothing) Then
                If myViewer.Running = True And myViewer.Stopping = False Then
                    myLogging.LogDebug("Stopping viewer ESC pressed ")
                    myViewer.StopFromRemote()
                    myViewer.Stop()
                End If
            End If
        End If
    End Sub

    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub


    ''' <summary>
    ''' Logs each size change with the new width and height. myLogging is checked for Nothing first,
    ''' since the event can fire before it exists.
    ''' </summary>
    Private Sub frmMain_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If myLogging IsNot Nothing Then myLogging.LogDebug("frmMain_SizeChanged " & Width & " " & Height)
    End Sub

End Class
