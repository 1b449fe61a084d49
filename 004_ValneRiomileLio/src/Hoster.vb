' Receives batches of server notifications and routes each item, by its runtime type, to a
' handler. Each handler does one of three things: it updates the local database collections, it
' flags the running viewer's layers, or it starts a worker thread that reboots, shuts down, logs
' off, restarts or stops the software. Database handlers replace entries keyed by DBID by removing
' and then adding them, and most then shorten the viewer schedulers' timer interval. The handlers
' share module-level state (myViewer, myPlayer, myLogging, myLocalDatabase, myServer,
' mySynchronization, myUI) that may be Nothing, so nearly every step is null-checked. Many
' handlers do nothing when myLogging is Nothing.
Imports System.Threading
Imports ValneRio.MileLio.IServer
Imports ValneRio.MileLio.Notifications
Imports ValneRio.MileLio.Server


''' <summary>
''' Supplies the host-side overrides of PlayerApplication. The only field this class itself declares
''' is _Name, so that is the only state of its own that serialization carries.
''' </summary>
<Serializable()> _
Public Class Hoster
    Inherits PlayerApplication

#Region "Declarations"
    ''' <summary>
    ''' Filled once in the constructor, so a later rename of the machine is not seen by this
    ''' instance.
    ''' </summary>
    Private _Name As String
#End Region

#Region "Device notifications"

    Public Sub New()
        ' Environment.MachineName is the local NetBIOS computer name, and PlayerName returns it
        ' unchanged.
        _Name = System.Environment.MachineName
    End Sub


    ''' <summary>
    ''' Walks the list in index order and handles each element on the calling thread. A Nothing or
    ''' empty list returns without doing anything. Control actions only start threads, so this
    ''' method returns before a reboot or restart has finished.
    ''' </summary>
    Public Sub Notifications(ByVal al As ArrayList)
        Try
            If Not al Is Nothing Then
                If al.Count > 0 Then
                    Dim i As Integer
                    For i = 0 To al.Count - 1
                        ' Select Case True tests each Case expression from top to bottom, and the
                        ' first one that is True wins. If one notification type derives from
                        ' another, the order of the Cases decides which handler runs.
                        Select Case True
                            Case TypeOf al(i) Is tAssignment
                                ' Only eaAdd, eaChange and eaDelete have handlers; any other
                                ' Action value leaves the Select without effect.
                                With CType(al(i), tAssignment) : Select Case .Action
                                    Case EventAction.eaAdd : AssignmentAdded(.Assignment)
                                    Case EventAction.eaChange : AssignmentChanged(.Assignment)
                                    Case EventAction.eaDelete : AssignmentDeleted(.Assignment)
                                End Select : End With
                            Case TypeOf al(i) Is tLogServerMessage
                                With CType(al(i), tLogServerMessage) : LogServerMessage(.Message) : End With
                            ' Types marked players only or server only still get their own Case so
                            ' that they are silently ignored here and are not reported by Case
                            ' Else as unhandled.
                            Case TypeOf al(i) Is tLogPlayerMessage 'players only
                            Case TypeOf al(i) Is tServerSettingEvent
                                With CType(al(i), tServerSettingEvent) : ServerSetting(.Name, .Value) : End With
                            Case TypeOf al(i) Is tIsAlive 'server only
                            Case TypeOf al(i) Is tPlayer
                                ' A player notification can replace the local player record and
                                ' restart the viewer; see PlayerChanged.
                                With CType(al(i), tPlayer) : Select Case .Action
                                    Case EventAction.eaAdd : PlayerAdded(.Player)
                                    Case EventAction.eaChange : PlayerChanged(.Player)
                                    Case EventAction.eaDelete : PlayerChanged(.Player)
                                End Select : End With
                            Case TypeOf al(i) Is tGroup
                                With CType(al(i), tGroup) : Select Case .Action
                                    Case EventAction.eaAdd : GroupAdded(.Group)
                                    Case EventAction.eaChange : GroupChanged(.Group)
                                    Case EventAction.eaDelete : GroupDeleted(.Group)
                                End Select : End With
                            Case TypeOf al(i) Is tGroupPlayer
                                With CType(al(i), tGroupPlayer) : Select Case .Action
                                    Case EventAction.eaAdd : GroupPlayerAdded(.GroupPlayer)
                                    ' eaChange on a group-player link is matched but ignored, so
                                    ' only adds and deletes change GroupPlayers.
                                    Case EventAction.eaChange :
                                    Case EventAction.eaDelete : GroupPlayerDeleted(.GroupPlayer)
                                End Select : End With
                            Case TypeOf al(i) Is tPlaylist
                                With CType(al(i), tPlaylist) : Select Case .Action
                                    Case EventAction.eaAdd : PlaylistAdded(.Playlist)
                                    Case EventAction.eaChange : PlaylistChanged(.Playlist)
                                    Case EventAction.eaDelete : PlaylistDeleted(.Playlist)
                                End Select : End With
                            Case TypeOf al(i) Is tPlaylistItem
                                With CType(al(i), tPlaylistItem) : Select Case .Action
                                    Case EventAction.eaAdd : PlaylistItemAdded(.PlaylistItem)
                                    Case EventAction.eaChange : PlaylistItemChanged(.PlaylistItem)
                                    Case EventAction.eaDelete : PlaylistItemDeleted(.PlaylistItem)
                                End Select : End With
                            Case TypeOf al(i) Is tPlayerPlaylistInfo 'server only
                            Case TypeOf al(i) Is tTicker
                                With CType(al(i), tTicker) : Select Case .Action
                                    Case EventAction.eaAdd : TickerAdded(.Ticker)
                                    Case EventAction.eaChange : TickerChanged(.Ticker)
                                    Case EventAction.eaDelete : TickerDeleted(.Ticker)
                                End Select : End With
                            Case TypeOf al(i) Is tTickerTextChanged
                                ' Ticker text goes straight to the live ticker layer and is never
                                ' written to myLocalDatabase.
                                With CType(al(i), tTickerTextChanged) : TickerTextChanged(.ID, .text) : End With
                            Case TypeOf al(i) Is tTextMessage
                                With CType(al(i), tTextMessage) : Select Case .Action
                                    Case EventAction.eaAdd : TextMessageAdded(.TextMessage)
                                    Case EventAction.eaChange : TextMessageChanged(.TextMessage)
                                    Case EventAction.eaDelete : TextMessageDeleted(.TextMessage)
                                End Select : End With
                            Case TypeOf al(i) Is tTextMessageAssignment
                                With CType(al(i), tTextMessageAssignment) : Select Case .Action
                                    Case EventAction.eaAdd : TextMessageAssignmentAdded(.TextMessageAssignment)
                                    Case EventAction.eaChange : TextMessageAssignmentChanged(.TextMessageAssignment)
                                    Case EventAction.eaDelete : TextMessageAssignmentDeleted(.TextMessageAssignment)
                                End Select : End With
                            Case TypeOf al(i) Is tPlayerThumbnail 'server only
                            Case TypeOf al(i) Is tAssignment
                                With CType(al(i), tAssignment) : Select Case .Action
                                    Case EventAction.eaAdd : AssignmentAdded(.Assignment)
                                    Case EventAction.eaChange : AssignmentChanged(.Assignment)
                                    Case EventAction.eaDelete : AssignmentDeleted(.Assignment)
                                End Select : End With

                            ' These control messages carry nothing that is read here; the cast
                            ' inside With only matches the type. Each one maps to a method that
                            ' starts a background thread.
                            Case TypeOf al(i) Is Server.tLogoffPlayer : With CType(al(i), Server.tLogoffPlayer) : Logoff() : End With
                            Case TypeOf al(i) Is Server.tRebootPlayer : With CType(al(i), Server.tRebootPlayer) : Reboot() : End With
                            Case TypeOf al(i) Is Server.tRestartPlayer : With CType(al(i), Server.tRestartPlayer) : Restart() : End With
                            Case TypeOf al(i) Is Server.tShutdownPlayer : With CType(al(i), Server.tShutdownPlayer) : Shutdown() : End With
                            Case TypeOf al(i) Is Server.tStartViewer : With CType(al(i), Server.tStartViewer) : StartViewer() : End With
                            Case TypeOf al(i) Is Server.tStopViewer : With CType(al(i), Server.tStopViewer) : StopViewer() : End With
                            ' The synchronization itself runs on its own thread, so any failure
                            ' there is logged by that thread and never reaches this loop.
                            Case TypeOf al(i) Is Server.tSynchronizeFolder : With CType(al(i), Server.tSynchronizeFolder) : SynchronizeNow() : End With

                            Case TypeOf al(i) Is tSetSystemTime
                                ' Errors in setting the clock are logged by SetsystemTime, so they
                                ' do not end the batch.
                                With CType(al(i), tSetSystemTime) : SetsystemTime(.Time) : End With
                            Case TypeOf al(i) Is tPutFile
                                ' The file name and bytes go to PutFile, which confines the write
                                ' to the Upgrade folder and logs failures instead of throwing.
                                With CType(al(i), tPutFile) : PutFile(.FileName, .File) : End With
                            Case Else
                                If Not myLogging Is Nothing Then
                                    ' TypeName gives the runtime class name, so the log shows
                                    ' exactly which notification type had no Case. Without a
                                    ' logger, the item is dropped silently.
                                    myLogging.LogEvent("Unhandled class received: " & TypeName(al(i)), EventLogEntryType.Error)
                                End If
                        End Select
                    Next
                End If
            End If
        Catch ex As Exception
            ' Any exception from a handler that has no catch of its own ends the loop, so the
            ' remaining items in the batch are skipped. It is rethrown as a plain Exception with
            ' only the message, so callers see neither the original exception type nor its stack
            ' trace.
            Throw New Exception(ex.Message)
        End Try
    End Sub
#End Region

#Region "Local methods"

    ''' <summary>
    ''' Returns the machine name captured by the constructor, not a value from the server's player
    ''' record.
    ''' </summary>
    Public Overrides ReadOnly Property PlayerName() As String
        Get
            On Error Resume Next
            Return _Name
        End Get
    End Property

    ''' <summary>
    ''' Left empty, so server log messages dispatched by Notifications are discarded on a hoster.
    ''' </summary>
    Public Overrides Sub LogServerMessage(ByVal s As String)
    End Sub


    Public Overrides Sub SetsystemTime(ByVal value As DateTime)
        Try
            ' ServerSystemTime does the actual clock change; any exception it raises is caught and
            ' logged here, so the caller's batch continues.
            ServerSystemTime(value)
        Catch ex As Exception
            If Not myLogging Is Nothing Then myLogging.LogEvent("Failed to update system time: " & ex.Message, EventLogEntryType.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Player additions from the server are intentionally ignored here.
    ''' </summary>
    Public Overrides Sub PlayerAdded(ByVal value As IServer.Player)
        'not needed on a hoster
    End Sub


    ''' <summary>
    ''' Applies a server-side change to the locally loaded player. It runs under On Error Resume
    ''' Next, so a failing statement is skipped and the next one runs instead of aborting the
    ''' method.
    ''' </summary>
    Public Overrides Sub PlayerChanged(ByVal value As IServer.Player)
        On Error Resume Next
        'if the application isn't loaded, we can exit right now
        If myPlayer Is Nothing Then Exit Sub
        ' Both the player and the viewer must be loaded; otherwise the change is ignored entirely
        ' and not stored.
        If myViewer Is Nothing Then Exit Sub
        ' Keeps the record from before the replacement so that the ProgramType comparison further
        ' down can detect a transition.
        Dim orig As ValneRio.MileLio.Server.Player = myPlayer.Player
        If Not myPlayer.Player Is Nothing Then
            ' Names are compared after ToLower, so an incoming name of "HALL-A" matches a local
            ' name of "hall-a". A change for any other player leaves everything untouched.
            If myPlayer.PlayerName.ToLower = value.Name.ToLower Then
                ' value must really be a Server.Player at run time. If it is not, CType throws,
                ' the error is skipped, and the old record stays in place while the settings below
                ' are still applied.
                myPlayer.Player = CType(value, ValneRio.MileLio.Server.Player) 'we need a special class
                ' Called right after the replacement, so any schedule it derives from the player
                ' record sees the new one.
                If Not mySynchronization Is Nothing Then mySynchronization.CalculateNextSynchronization()

                'player settings
                myPlayer.SoundEnabled(value.SoundEnabled)
                ' The volume is applied only when sound is enabled. Disabling sound leaves the
                ' previous volume setting in place.
                If value.SoundEnabled Then myPlayer.SoundVolume(value.SoundVolume)
                ' Lets the viewer pick up the new sound settings.
                If Not myViewer Is Nothing Then myViewer.AudioReset()
                ' Persists the new player settings in the registry via
                ' SaveDataPointRegistryEntries.
                myPlayer.SaveDataPointRegistryEntries()

                'set autologon for next logon
                myUI.AutoLogon(value.AutoLogon, value.AutoLogonUsername & "", value.AutoLogonPassword & "")

                ' The viewer is restarted only when the incoming type is ValneRioViewer. For
                ' example, if orig was a different type and the new type is ValneRioViewer, the
                ' running viewer is stopped and a new one is started. If orig was already
                ' ValneRioViewer, nothing happens.
                If value.ProgramType = ProgramType.ValneRioViewer Then 'player
                    If Not myPlayer Is Nothing Then
                        If Not myPlayer.Player Is Nothing Then
                            ' orig cannot be Nothing here, because myPlayer.Player was checked
                            ' before it was overwritten and orig holds that earlier reference.
                            If orig.ProgramType <> ProgramType.ValneRioViewer Then
                                If Not myViewer Is Nothing Then
                                    myLogging.LogDebug("Stopping viewer Playerchanged event")
                                    ' Stop runs synchronously on this thread before StartViewer
                                    ' queues the new viewer on an STA thread.
                                    myViewer.Stop()
                                End If
                                StartViewer()
                            End If
                        End If

                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Matches on DBID rather than on name as PlayerChanged does. When the deleted record is this
    ''' player's, the software is restarted through the RestartThread path.
    ''' </summary>
    Public Overrides Sub PlayerDeleted(ByVal value As IServer.Player)
        On Error Resume Next
        ' Under On Error Resume Next, a Nothing value makes this line fail and execution moves on
        ' to the checks below.
        If Not myLogging Is Nothing Then myLogging.LogDebug("PlayerDeleted event: " & value.DBID & " " & value.Name)
        If Not myPlayer Is Nothing Then
            If Not myPlayer.Player Is Nothing Then
                If myPlayer.Player.DBID = value.DBID Then
                    If Not myLogging Is Nothing Then myLogging.LogEvent("Restarting player", EventLogEntryType.Information)
                    Restart()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs on the worker thread started by Reboot. It closes the viewer, asks Windows for a
    ''' delayed restart, and then exits the application.
    ''' </summary>
    Public Class RebootThread
        Public Sub StartThread()
            Try
                If Not myViewer Is Nothing Then
                    If Not myLogging Is Nothing Then
                        myLogging.LogDebug("Stopping viewer reboot thread")
                        ' Setting DialogResult on a form shown with ShowDialog ends that modal
                        ' loop, which closes the viewer. This step is skipped when either the
                        ' viewer or the logger is Nothing.
                        myViewer.DialogResult = DialogResult.OK
                    End If
                End If

                ' The one-second pause gives the viewer time to close before the OS command is
                ' issued.
                System.Threading.Thread.Sleep(1000)
                ' shutdown /r /t 10 restarts after a ten-second countdown. /c attaches a comment
                ' that Chr(34) quotes wrap so its spaces survive; with ccProgramName = P the
                ' argument becomes /c "P remote reboot".
                System.Diagnostics.Process.Start("Shutdown", "/r /t 10 /c " & Chr(34) & ccProgramName & " remote reboot" & Chr(34))
                System.Threading.Thread.Sleep(1000)
                ' CloseAll runs inside the ten-second countdown, so the application ends itself
                ' before Windows terminates it.
                CloseAll()
            Catch ex As Exception
                ' The error is logged on this worker thread; the caller has already returned, so
                ' nothing reaches Notifications.
                If Not myLogging Is Nothing Then
                    myLogging.LogEvent("Problem while rebooting player: " & ex.Message, EventLogEntryType.Error)
                End If
            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Follows the same sequence as RebootThread but also stops myServer first, and passes /s so
    ''' the machine powers off instead of restarting.
    ''' </summary>
    Public Class ShutdownThread
        Public Sub StartThread()
            Try
                If Not myViewer Is Nothing Then
                    If Not myLogging Is Nothing Then
                        myLogging.LogDebug("Stopping viewer shutdown thread")
                        myViewer.DialogResult = DialogResult.OK
                    End If
                End If

                ' Stopping the server before the OS command is issued means no new notifications
                ' are accepted while the shutdown countdown runs.
                If Not myServer Is Nothing Then myServer.Stop()
                System.Threading.Thread.Sleep(1000)
                ' /s with /t 10 shuts down after ten seconds, with a quoted comment built the same
                ' way as for reboot.
                System.Diagnostics.Process.Start("Shutdown", "/s /t 10 /c " & Chr(34) & ccProgramName & " remote shutdown" & Chr(34))
                System.Threading.Thread.Sleep(1000)
                CloseAll()
            Catch ex As Exception
                If Not myLogging Is Nothing Then
                    myLogging.LogEvent("Problem while shutting down player: " & ex.Message, EventLogEntryType.Error)
                End If
            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Logs off the interactive session after closing the viewer and stopping the server.
    ''' </summary>
    Public Class LogoffThread
        Public Sub StartThread()
            Try
                If Not myViewer Is Nothing Then
                    If Not myLogging Is Nothing Then
                        myLogging.LogDebug("Stopping viewer logoff thread")
                        myViewer.DialogResult = DialogResult.OK
                    End If
                End If

                If Not myServer Is Nothing Then myServer.Stop()
                System.Threading.Thread.Sleep(1000)
                ' shutdown /l is given no delay, unlike /r and /s, so CloseAll runs after the
                ' logoff request has already been issued.
                System.Diagnostics.Process.Start("Shutdown", "/l")
                System.Threading.Thread.Sleep(1000)
                CloseAll()
            Catch ex As Exception
                If Not myLogging Is Nothing Then
                    myLogging.LogEvent("Problem while logging off: " & ex.Message, EventLogEntryType.Error)
                End If
            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Restarts the player software by launching Player.EXE again and closing this instance. It
    ''' exits at once without logging if either the logger or the viewer is Nothing.
    ''' </summary>
    Public Class RestartThread
        Public Sub StartThread()
            Try
                If myLogging Is Nothing Then Exit Sub
                If myViewer Is Nothing Then Exit Sub

                ' The numbered debug entries from 1 to 10 mark how far the restart got, which
                ' shows in the log where it stopped.
                myLogging.LogDebug("RestartThread 1")
                Dim p As New Point(0, 0)
                ' Moves the mouse pointer to the top-left corner of the screen before anything is
                ' closed.
                Cursor.Position = p
                myLogging.LogDebug("RestartThread 2")
                System.Threading.Thread.Sleep(1000)
                myLogging.LogDebug("RestartThread 3")
                If Not myViewer Is Nothing Then
                    myLogging.LogDebug("Stopping viewer restart thread")
                    myViewer.DialogResult = DialogResult.OK
                End If
                myLogging.LogDebug("RestartThread 4")
                ' Stopped before the new process starts, so the old and new instances are not both
                ' running a server at the same time.
                If Not myServer Is Nothing Then myServer.Stop()
                myLogging.LogDebug("RestartThread 5")
                System.Threading.Thread.Sleep(1000)
                myLogging.LogDebug("RestartThread 6")
                Dim sPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
                ' The executable is looked for next to the executing assembly. For example, an
                ' assembly at C:\App\Host.dll gives C:\App\Player.EXE.
                sPath = System.IO.Path.GetDirectoryName(sPath) & "\Player.EXE"
                myLogging.LogDebug("RestartThread 7")
                If System.IO.File.Exists(sPath) Then
                    myLogging.LogDebug("RestartThread 8")
                    System.Diagnostics.Process.Start(sPath)
                    myLogging.LogDebug("RestartThread 9")
                    ' CloseAll is reached only after Process.Start succeeds, so the old instance
                    ' ends only once the new one has been launched.
                    CloseAll()
                    myLogging.LogDebug("RestartThread 10")
                    Exit Sub
                Else
                    ' When the file is missing, the exception is caught below and logged, CloseAll
                    ' is never called, and the current instance keeps running.
                    Throw New Exception("Could not locate and start file " & sPath & ".")
                End If
            Catch ex As Exception
                If Not myLogging Is Nothing Then
                    myLogging.LogEvent("Problem while restarting player software: " & ex.Message, EventLogEntryType.Error)
                End If
            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Does nothing but wait one second; any exception is logged.
    ''' </summary>
    Public Class startThread
        Public Sub StartThread()
            Try
                System.Threading.Thread.Sleep(1000)
            Catch ex As Exception
                If Not myLogging Is Nothing Then
                    myLogging.LogEvent("Problem while starting player software: " & ex.Message, EventLogEntryType.Error)
                End If
            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Stops the viewer if it is running and then closes the application. The viewer is stopped
    ''' only when a logger exists, but CloseAll runs either way.
    ''' </summary>
    Public Class StopThread
        Public Sub StartThread()
            Try
                System.Threading.Thread.Sleep(1000)
                ' AndAlso short-circuits, so Running is read only when myViewer is not Nothing.
                If Not myViewer Is Nothing AndAlso myViewer.Running AndAlso Not myLogging Is Nothing Then
                    myLogging.LogDebug("Stopping viewer stop thread")
                    myViewer.Stop()
                End If
                System.Threading.Thread.Sleep(1000)
                ' The second pause separates the viewer stop from CloseAll.
                CloseAll()
            Catch ex As Exception
                If Not myLogging Is Nothing Then
                    myLogging.LogEvent("Problem while stopping player software: " & ex.Message, EventLogEntryType.Error)
                End If
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Stops the viewer without closing the application. This is the thread started by StopViewer.
    ''' </summary>
    Public Class StopViewerThread
        Public Sub StartThread()
            Try
                If Not myViewer Is Nothing AndAlso Not myLogging Is Nothing Then
                    ' Locks the viewer object so that two stop requests arriving together do not
                    ' call Stop at the same time. SyncLock needs a non-Nothing object, which is
                    ' why the outer check comes first.
                    SyncLock myViewer
                        ' Re-checked inside the lock because myViewer is shared state. A second
                        ' thread that waited for the lock then finds Running False and skips Stop.
                        If Not myViewer Is Nothing AndAlso myViewer.Running Then
                            myLogging.LogDebug("Stopping viewer stopviewer thread")
                            myViewer.Stop()
                        End If
                    End SyncLock
                End If
            Catch ex As Exception
                If Not myLogging Is Nothing Then
                    myLogging.LogEvent("Problem while stopping viewer: " & ex.Message, EventLogEntryType.Error)
                End If
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Runs mySynchronization.SynchronizeFolder off the calling thread. If there is no
    ''' synchronization object, it does nothing.
    ''' </summary>
    Public Class SynchronizeNowThread
        Public Sub StartThread()
            Try
                If Not mySynchronization Is Nothing Then mySynchronization.SynchronizeFolder()
            Catch ex As Exception
                If Not myLogging Is Nothing Then
                    myLogging.LogEvent("Problem while synchronizing folder: " & ex.Message, EventLogEntryType.Error)
                End If
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Needs a logger; without one, the reboot request is ignored entirely. The thread keeps the
    ''' default IsBackground of False, so it keeps the process alive until it finishes.
    ''' </summary>
    Public Overrides Sub Reboot()
        On Error Resume Next
        If Not myLogging Is Nothing Then
            myLogging.LogEvent("Rebooting computer", EventLogEntryType.Information)
            Dim t As Thread
            Dim rt As RebootThread
            rt = New RebootThread()
            t = New Thread(AddressOf rt.StartThread)
            t.Start()
        End If
    End Sub


    ''' <summary>
    ''' Like Reboot, this needs a logger and returns as soon as the ShutdownThread has been started.
    ''' </summary>
    Public Overrides Sub Shutdown()
        On Error Resume Next
        If Not myLogging Is Nothing Then
            myLogging.LogEvent("Shutting down computer", EventLogEntryType.Information)
            Dim t As Thread
            Dim sdt As ShutdownThread
            sdt = New ShutdownThread()
            t = New Thread(AddressOf sdt.StartThread)
            t.Start()
        End If
    End Sub


    ''' <summary>
    ''' Returns at once; the logoff runs on a new LogoffThread, and only when a logger exists.
    ''' </summary>
    Public Overrides Sub Logoff()
        On Error Resume Next
        If Not myLogging Is Nothing Then
            myLogging.LogEvent("Logging off", EventLogEntryType.Information)
            Dim t As Thread
            Dim lot As LogoffThread
            lot = New LogoffThread()
            t = New Thread(AddressOf lot.StartThread)
            t.Start()
        End If
    End Sub


    ''' <summary>
    ''' Used both for remote restart requests and by PlayerDeleted. The actual work happens on
    ''' RestartThread, which also needs a viewer.
    ''' </summary>
    Public Overrides Sub Restart()
        On Error Resume Next
        If Not myLogging Is Nothing Then
            myLogging.LogEvent("Restarting player software", EventLogEntryType.Information)
            Dim t As Thread
            Dim ret As RestartThread
            ret = New RestartThread()
            t = New Thread(AddressOf ret.StartThread)
            t.Start()
        End If
    End Sub


    ''' <summary>
    ''' Logs the start request and then runs startThread, which only waits one second.
    ''' </summary>
    Public Overrides Sub Start()
        On Error Resume Next
        If Not myLogging Is Nothing Then
            myLogging.LogEvent("Starting player software", EventLogEntryType.Information)
            Dim t As Thread
            Dim ret As startThread
            ret = New startThread()
            t = New Thread(AddressOf ret.StartThread)
            t.Start()
        End If
    End Sub


    ''' <summary>
    ''' Starts StopThread, which stops the viewer and then closes the whole application.
    ''' </summary>
    Public Overrides Sub [Stop]() 'viewer and client
        On Error Resume Next
        If Not myLogging Is Nothing Then
            myLogging.LogEvent("Stopping player software", EventLogEntryType.Information)
            Dim t As Thread
            Dim ret As StopThread
            ret = New StopThread()
            t = New Thread(AddressOf ret.StartThread)
            t.Start()
        End If
    End Sub


    ''' <summary>
    ''' The apartment state must be set before Start. STA is the threading model Windows Forms and
    ''' COM UI components require on the thread that creates them.
    ''' </summary>
    Public Overrides Sub StartViewer()
        On Error Resume Next
        If Not myLogging Is Nothing Then
            myLogging.LogDebug("Starting viewer by event")
            Dim ret As StartViewerThread
            ret = New StartViewerThread
            Dim t As Thread = New Thread(New ThreadStart(AddressOf ret.StartThread))
            t.ApartmentState = ApartmentState.STA
            t.Start()
        End If
    End Sub


    ''' <summary>
    ''' Unlike StartViewer, no apartment state is set, so the thread uses the default; it only calls
    ''' Stop under a lock.
    ''' </summary>
    Public Overrides Sub StopViewer()
        On Error Resume Next
        If Not myLogging Is Nothing Then
            myLogging.LogDebug("Stopping viewer by event")
            Dim ret As StopViewerThread
            ret = New StopViewerThread
            Dim t As Thread = New Thread(New ThreadStart(AddressOf ret.StartThread))
            t.Start()
        End If
    End Sub


    ''' <summary>
    ''' Starts SynchronizeNowThread and returns at once, so overlapping requests can run
    ''' synchronizations at the same time.
    ''' </summary>
    Public Overrides Sub SynchronizeNow()
        On Error Resume Next
        If Not myLogging Is Nothing Then
            myLogging.LogEvent("Synchronizing folder", EventLogEntryType.Information)
            Dim t As Thread
            Dim snt As SynchronizeNowThread
            snt = New SynchronizeNowThread()
            t = New Thread(AddressOf snt.StartThread)
            t.Start()
        End If
    End Sub


    ''' <summary>
    ''' Unlike the other control methods, this calls CloseAll directly on the caller's thread, and
    ''' does so even when myLogging is Nothing.
    ''' </summary>
    Public Overrides Sub [Exit]()
        On Error Resume Next
        If Not myLogging Is Nothing Then
            myLogging.LogEvent("Exiting player software", EventLogEntryType.Information)
        End If
        CloseAll()
    End Sub


    ''' <summary>
    ''' Writes a received file under
    ''' AppData\ccProgramCompany[\ccProgramFullGroupName]\ccProgramName\Upgrade; the group segment
    ''' is included only when that constant is not empty. Failures are logged and never thrown, so
    ''' Notifications continues with the next item.
    ''' </summary>
    Public Overrides Sub PutFile(ByVal name As String, ByVal file() As Byte)
        Try
            Dim sFolder As String = ""
            sFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & ccProgramCompany
            If ccProgramFullGroupName <> "" Then sFolder = sFolder & "\" & ccProgramFullGroupName
            sFolder = sFolder & "\" & ccProgramName
            sFolder = sFolder & "\Upgrade"

            If Not IO.Directory.Exists(sFolder) Then IO.Directory.CreateDirectory(sFolder)
            ' The trailing backslash makes the prefix test below match a whole folder name.
            ' Without it, a name of ..\UpgradeX\a.dll would resolve to ...\UpgradeX\a.dll, which
            ' still starts with ...\Upgrade.
            If Not sFolder.EndsWith("\") Then sFolder = sFolder & "\"

            Dim sBase As String = IO.Path.GetFullPath(sFolder)
            ' GetFullPath resolves any .. and . segments in name, so the check works on the real
            ' target. For example, ..\x.exe resolves to the ccProgramName folder and is rejected.
            Dim s As String = IO.Path.GetFullPath(sFolder & name)
            ' The length test rejects a name that resolves to the folder itself, such as "." or an
            ' empty name. The comparison ignores case, as Windows paths do.
            If Not s.StartsWith(sBase, StringComparison.OrdinalIgnoreCase) OrElse s.Length <= sBase.Length Then
                Throw New Exception("File name " & name & " does not resolve to a location inside " & sBase & ".")
            End If
            ' A name such as sub\a.dll is allowed, and its subfolder is created here before
            ' writing.
            If Not IO.Directory.Exists(IO.Path.GetDirectoryName(s)) Then IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(s))
            ' FileMode.Create overwrites an existing file of the same name, so resending a file
            ' replaces it completely.
            Dim writer As IO.FileStream = New IO.FileStream(s, IO.FileMode.Create)
            writer.Write(file, 0, file.Length)
            writer.Close()
            If Not myLogging Is Nothing Then
                myLogging.LogEvent("New file " & name & " written to " & s, EventLogEntryType.Information)
            End If
        Catch ex As Exception
            If Not myLogging Is Nothing Then
                myLogging.LogEvent("put file: " & ex.Message, EventLogEntryType.Error)
            End If
        End Try
    End Sub

#End Region

#Region "Database"

    ''' <summary>
    ''' Removing any entry with the same DBID before adding keeps one entry per key, so an add for a
    ''' known DBID acts as a replace. GroupChanged does the same, so a change for an unknown DBID
    ''' acts as an add.
    ''' </summary>
    Public Overrides Sub GroupAdded(ByVal value As IServer.Group)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.Groups.Contains(value.DBID) Then myLocalDatabase.Groups.Remove(value.DBID)
            myLocalDatabase.Groups.Add(value, value.DBID)
            ' Shortens the viewer schedulers' interval so that group membership changes are
            ' evaluated sooner.
            SpeedUpScheduleProcessing()
        End If
    End Sub
    Public Overrides Sub GroupChanged(ByVal value As IServer.Group)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.Groups.Contains(value.DBID) Then myLocalDatabase.Groups.Remove(value.DBID)
            myLocalDatabase.Groups.Add(value, value.DBID)
            SpeedUpScheduleProcessing()
        End If
    End Sub
    ''' <summary>
    ''' Deleting a DBID that is not present changes nothing, but still speeds up the schedulers.
    ''' </summary>
    Public Overrides Sub GroupDeleted(ByVal value As IServer.Group)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.Groups.Contains(value.DBID) Then myLocalDatabase.Groups.Remove(value.DBID)
            SpeedUpScheduleProcessing()
        End If
    End Sub
    Public Overrides Sub GroupPlayerAdded(ByVal value As IServer.GroupPlayer)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            ' Group-player links follow the same replace-by-DBID rule as groups.
            If myLocalDatabase.GroupPlayers.Contains(value.DBID) Then myLocalDatabase.GroupPlayers.Remove(value.DBID)
            myLocalDatabase.GroupPlayers.Add(value, value.DBID)
            SpeedUpScheduleProcessing()
        End If
    End Sub
    ''' <summary>
    ''' Reached only through eaDelete, because Notifications ignores eaChange for group players.
    ''' </summary>
    Public Overrides Sub GroupPlayerDeleted(ByVal value As IServer.GroupPlayer)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.GroupPlayers.Contains(value.DBID) Then myLocalDatabase.GroupPlayers.Remove(value.DBID)
            SpeedUpScheduleProcessing()
        End If
    End Sub

    ''' <summary>
    ''' Stores the playlist and then flags any viewer layer currently playing it. Nothing in the
    ''' running loop is swapped out immediately.
    ''' </summary>
    Public Overrides Sub PlaylistAdded(ByVal value As IServer.Playlist)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.Playlists.Contains(value.DBID) Then myLocalDatabase.Playlists.Remove(value.DBID)
            myLocalDatabase.Playlists.Add(value, value.DBID)
            'hot update
            SendPlaylistUpdate(value)
            ' value.Name is concatenated directly; under On Error Resume Next, a failure here only
            ' skips the log entry.
            If Not myLogging Is Nothing Then myLogging.LogEvent("Playlist " & value.Name & " added", EventLogEntryType.Information)
            SpeedUpScheduleProcessing()
        End If
    End Sub
    ''' <summary>
    ''' Takes the same path as PlaylistAdded, differing only in the log text.
    ''' </summary>
    Public Overrides Sub PlaylistChanged(ByVal value As IServer.Playlist)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.Playlists.Contains(value.DBID) Then myLocalDatabase.Playlists.Remove(value.DBID)
            myLocalDatabase.Playlists.Add(value, value.DBID)
            'hot update
            SendPlaylistUpdate(value)
            If Not myLogging Is Nothing Then myLogging.LogEvent("Playlist " & value.Name & " updated", EventLogEntryType.Information)
            SpeedUpScheduleProcessing()
        End If
    End Sub
    Public Overrides Sub PlaylistDeleted(ByVal value As IServer.Playlist)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.Playlists.Contains(value.DBID) Then myLocalDatabase.Playlists.Remove(value.DBID)
            ' A deleted playlist that is still active is flagged the same way, so the layer
            ' notices at the end of its current run that its playlist is gone.
            SendPlaylistUpdate(value)
            If Not myLogging Is Nothing Then myLogging.LogEvent("Playlist " & value.Name & " deleted", EventLogEntryType.Information)
            SpeedUpScheduleProcessing()
        End If
    End Sub
    ''' <summary>
    ''' Playlist item handlers flag the layer through the item's parent PlaylistID. Unlike
    ''' playlists, they do not call SpeedUpScheduleProcessing.
    ''' </summary>
    Public Overrides Sub PlaylistItemAdded(ByVal value As IServer.PlayListItem)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.PlaylistItems.Contains(value.DBID) Then myLocalDatabase.PlaylistItems.Remove(value.DBID)
            myLocalDatabase.PlaylistItems.Add(value, value.DBID)
            'hot update
            SendPlaylistItemsUpdate(value)
            If Not myLogging Is Nothing Then myLogging.LogEvent("Playlist item " & value.Sequence & " added", EventLogEntryType.Information)
        End If
    End Sub
    ''' <summary>
    ''' Takes the same path as PlaylistItemAdded, differing only in the log text.
    ''' </summary>
    Public Overrides Sub PlaylistItemChanged(ByVal value As IServer.PlayListItem)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.PlaylistItems.Contains(value.DBID) Then myLocalDatabase.PlaylistItems.Remove(value.DBID)
            myLocalDatabase.PlaylistItems.Add(value, value.DBID)
            'hot update
            SendPlaylistItemsUpdate(value)
            If Not myLogging Is Nothing Then myLogging.LogEvent("Playlist item " & value.Sequence & " updated", EventLogEntryType.Information)
        End If
    End Sub
    ''' <summary>
    ''' The layer is flagged even though the item is already gone from the database.
    ''' </summary>
    Public Overrides Sub PlaylistItemDeleted(ByVal value As IServer.PlayListItem)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.PlaylistItems.Contains(value.DBID) Then myLocalDatabase.PlaylistItems.Remove(value.DBID)
            'hot update
            SendPlaylistItemsUpdate(value)
            If Not myLogging Is Nothing Then myLogging.LogEvent("Playlist item " & value.Sequence & " deleted", EventLogEntryType.Information)
        End If
    End Sub
    ''' <summary>
    ''' Compares each layer's active PlaylistID with the playlist's DBID. Video and audio are
    ''' checked independently, so both can be flagged. The flag only marks the layer; per the log
    ''' text, the layer applies the update at the end of its playlist.
    ''' </summary>
    Private Sub SendPlaylistUpdate(ByVal value As IServer.Playlist)
        On Error Resume Next
        If Not myViewer Is Nothing Then
            If Not myViewer.VideoLayer Is Nothing Then
                If Not myViewer.VideoLayer.Playlist Is Nothing Then
                    If myViewer.VideoLayer.Playlist.PlaylistID = value.DBID Then
                        If Not myLogging Is Nothing Then myLogging.LogEvent("Active playlist was changed. Update will be applied at the end of the playlist.", EventLogEntryType.Information)
                        myViewer.VideoLayer.UpdatedPlaylist = True
                    End If
                End If
            End If
            If Not myViewer.AudioLayer Is Nothing Then
                If Not myViewer.AudioLayer.Playlist Is Nothing Then
                    If myViewer.AudioLayer.Playlist.PlaylistID = value.DBID Then
                        If Not myLogging Is Nothing Then myLogging.LogEvent("Active playlist was changed. Update will be applied at the end of the playlist.", EventLogEntryType.Information)
                        myViewer.AudioLayer.UpdatedPlaylist = True
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The item's PlaylistID is its parent playlist, so any item change to a playlist being played
    ''' sets UpdatedPlaylistItems on that layer.
    ''' </summary>
    Private Sub SendPlaylistItemsUpdate(ByVal value As IServer.PlayListItem)
        On Error Resume Next
        If Not myViewer Is Nothing Then
            If Not myViewer.VideoLayer Is Nothing Then
                If Not myViewer.VideoLayer.Playlist Is Nothing Then
                    If myViewer.VideoLayer.Playlist.PlaylistID = value.PlaylistID Then
                        If Not myLogging Is Nothing Then myLogging.LogEvent("Playlist item of active playlist was changed. Update will be applied at the end of the playlist.", EventLogEntryType.Information)
                        myViewer.VideoLayer.UpdatedPlaylistItems = True
                    End If
                End If
            End If
            If Not myViewer.AudioLayer Is Nothing Then
                If Not myViewer.AudioLayer.Playlist Is Nothing Then
                    If myViewer.AudioLayer.Playlist.PlaylistID = value.PlaylistID Then
                        If Not myLogging Is Nothing Then myLogging.LogEvent("Playlist item of active playlist was changed. Update will be applied at the end of the playlist.", EventLogEntryType.Information)
                        myViewer.AudioLayer.UpdatedPlaylistItems = True
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Ticker definitions are only stored and logged; the viewer picks them up through its own
    ''' schedule.
    ''' </summary>
    Public Overrides Sub TickerAdded(ByVal value As IServer.Ticker)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.Tickers.Contains(value.DBID) Then myLocalDatabase.Tickers.Remove(value.DBID)
            myLocalDatabase.Tickers.Add(value, value.DBID)
            'hot update not needed
            If Not myLogging Is Nothing Then myLogging.LogEvent("Ticker " & value.Name & " added", EventLogEntryType.Information)
        End If
    End Sub
    Public Overrides Sub TickerChanged(ByVal value As IServer.Ticker)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.Tickers.Contains(value.DBID) Then myLocalDatabase.Tickers.Remove(value.DBID)
            myLocalDatabase.Tickers.Add(value, value.DBID)
            'hot update not needed
            If Not myLogging Is Nothing Then myLogging.LogEvent("Ticker " & value.Name & " updated", EventLogEntryType.Information)
        End If
    End Sub
    ''' <summary>
    ''' Deleting a ticker that is not stored only writes the log entry.
    ''' </summary>
    Public Overrides Sub TickerDeleted(ByVal value As IServer.Ticker)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.Tickers.Contains(value.DBID) Then myLocalDatabase.Tickers.Remove(value.DBID)
            'hot update not needed
            If Not myLogging Is Nothing Then myLogging.LogEvent("Ticker " & value.Name & " deleted", EventLogEntryType.Information)
        End If
    End Sub
    ''' <summary>
    ''' Needs both a logger and a viewer. The text is applied only when the ticker layer's active
    ''' TickerID equals tickerid exactly, since it is a Double compared with =.
    ''' </summary>
    Public Overrides Sub TickerTextChanged(ByVal tickerid As Double, ByVal text As String)
        On Error Resume Next
        If myLogging Is Nothing Then Exit Sub
        If myViewer Is Nothing Then Exit Sub
        If Not myViewer Is Nothing Then
            If Not myViewer.TickerLayer Is Nothing Then
                If Not myViewer.TickerLayer.Playlist Is Nothing Then
                    If myViewer.TickerLayer.Playlist.TickerID = tickerid Then
                        ' Skips the assignment and the log entry when the text is unchanged, so
                        ' repeated identical notifications leave no trace.
                        If myViewer.TickerLayer.TickerText <> text Then
                            myLogging.LogEvent("TickerTextChanged " & text, EventLogEntryType.Information)
                            myViewer.TickerLayer.TickerText = text
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Text messages are only stored and logged; there is no viewer flag and no scheduler speed-up.
    ''' </summary>
    Public Overrides Sub TextMessageAdded(ByVal value As IServer.TextMessage)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.TextMessages.Contains(value.DBID) Then myLocalDatabase.TextMessages.Remove(value.DBID)
            myLocalDatabase.TextMessages.Add(value, value.DBID)
            If Not myLogging Is Nothing Then myLogging.LogEvent("TextMessage " & value.Title & " added", EventLogEntryType.Information)
        End If
    End Sub
    Public Overrides Sub TextMessageChanged(ByVal value As IServer.TextMessage)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.TextMessages.Contains(value.DBID) Then myLocalDatabase.TextMessages.Remove(value.DBID)
            myLocalDatabase.TextMessages.Add(value, value.DBID)
            If Not myLogging Is Nothing Then myLogging.LogEvent("TextMessage " & value.Title & " updated", EventLogEntryType.Information)
        End If
    End Sub
    Public Overrides Sub TextMessageDeleted(ByVal value As IServer.TextMessage)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.TextMessages.Contains(value.DBID) Then myLocalDatabase.TextMessages.Remove(value.DBID)
            If Not myLogging Is Nothing Then myLogging.LogEvent("TextMessage " & value.Title & " deleted", EventLogEntryType.Information)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same replace-by-DBID rule. The log line shows the DBID because this record has
    ''' no title.
    ''' </summary>
    Public Overrides Sub TextMessageAssignmentAdded(ByVal value As IServer.TextMessageAssignment)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.TextMessageAssignments.Contains(value.DBID) Then myLocalDatabase.TextMessageAssignments.Remove(value.DBID)
            myLocalDatabase.TextMessageAssignments.Add(value, value.DBID)
            If Not myLogging Is Nothing Then myLogging.LogEvent("TextMessageAssignment " & value.DBID & " added", EventLogEntryType.Information)
        End If
    End Sub
    Public Overrides Sub TextMessageAssignmentChanged(ByVal value As IServer.TextMessageAssignment)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.TextMessageAssignments.Contains(value.DBID) Then myLocalDatabase.TextMessageAssignments.Remove(value.DBID)
            myLocalDatabase.TextMessageAssignments.Add(value, value.DBID)
            If Not myLogging Is Nothing Then myLogging.LogEvent("TextMessageAssignment " & value.DBID & " updated", EventLogEntryType.Information)
        End If
    End Sub
    ''' <summary>
    ''' Removes the assignment if present; the log entry is written either way.
    ''' </summary>
    Public Overrides Sub TextMessageAssignmentDeleted(ByVal value As IServer.TextMessageAssignment)
        On Error Resume Next
        If Not myLocalDatabase Is Nothing Then
            If myLocalDatabase.TextMessageAssignments.Contains(value.DBID) Then myLocalDatabase.TextMessageAssignments.Remove(value.DBID)
            If Not myLogging Is Nothing Then myLogging.LogEvent("TextMessageAssignment " & value.DBID & " deleted", EventLogEntryType.Information)
        End If
    End Sub


    ''' <summary>
    ''' Sets TimerInterval to 100 on the scheduler of each layer that exists. A missing layer or
    ''' scheduler is skipped, and nothing here restores the earlier interval.
    ''' </summary>
    Private Sub SpeedUpScheduleProcessing()
        On Error Resume Next
        If Not myViewer Is Nothing Then
            If Not myViewer.VideoLayer Is Nothing Then
                If Not myViewer.VideoLayer.Scheduler Is Nothing Then myViewer.VideoLayer.Scheduler.TimerInterval = 100
            End If
            If Not myViewer.AudioLayer Is Nothing Then
                If Not myViewer.AudioLayer.Scheduler Is Nothing Then myViewer.AudioLayer.Scheduler.TimerInterval = 100
            End If
            If Not myViewer.TelevisionLayer Is Nothing Then
                If Not myViewer.TelevisionLayer.Scheduler Is Nothing Then myViewer.TelevisionLayer.Scheduler.TimerInterval = 100
            End If
            If Not myViewer.TickerLayer Is Nothing Then
                If Not myViewer.TickerLayer.Scheduler Is Nothing Then myViewer.TickerLayer.Scheduler.TimerInterval = 100
            End If
            If Not myViewer.MMSLayer Is Nothing Then
                If Not myViewer.MMSLayer.Scheduler Is Nothing Then myViewer.MMSLayer.Scheduler.TimerInterval = 100
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires both the database and the logger; without a logger, the assignment is not stored at
    ''' all. It uses Try instead of On Error, so the first failing step ends the method, and the
    ''' error is logged at Information level.
    ''' </summary>
    Public Overrides Sub AssignmentAdded(ByVal value As IServer.Assignment)
        Try
            If Not myLocalDatabase Is Nothing AndAlso Not myLogging Is Nothing Then
                myLogging.LogDebug("Playlist assignment add arrived " & value.DBID)
                If myLocalDatabase.Assignments.Contains(value.DBID) Then myLocalDatabase.Assignments.Remove(value.DBID)
                myLocalDatabase.Assignments.Add(value, value.DBID)
                'reload assignemnt lists in all assignments (for easy access)
                myLocalDatabase.RefreshPlaylists(value.Type)
                ' Types not listed here get no log entry but are still stored and refreshed.
                Select Case value.Type
                    Case AssignmentType.Document : myLogging.LogEvent("Playlist assignment (presentation) " & value.Playlist & " added", EventLogEntryType.Information)
                    Case AssignmentType.Audio : myLogging.LogEvent("Playlist assignment (audio) " & value.Playlist & " added", EventLogEntryType.Information)
                    Case AssignmentType.AnalogueInput : myLogging.LogEvent("Playlist assignment (video signal) " & value.TVChannel & " added", EventLogEntryType.Information)
                    Case AssignmentType.Ticker : myLogging.LogEvent("Playlist assignment (ticker) " & value.Ticker & " added", EventLogEntryType.Information)
                    Case AssignmentType.StreamingVideo : myLogging.LogEvent("Playlist assignment (streaming video) " & value.Ticker & " added", EventLogEntryType.Information)
                End Select
                SpeedUpScheduleProcessing()
            End If
        Catch ex As Exception
            If Not myLogging Is Nothing Then myLogging.LogEvent("Error AssignmentAdded " & ex.Message, EventLogEntryType.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Additionally requires the Assignments collection to exist; otherwise the change is dropped
    ''' without any log entry.
    ''' </summary>
    Public Overrides Sub AssignmentChanged(ByVal value As IServer.Assignment)
        Try
            If Not myLocalDatabase Is Nothing AndAlso Not myLogging Is Nothing Then
                myLogging.LogDebug("Playlist assignment change arrived " & value.DBID)
                If Not myLocalDatabase.Assignments Is Nothing Then
                    If myLocalDatabase.Assignments.Contains(value.DBID) Then myLocalDatabase.Assignments.Remove(value.DBID)
                    myLocalDatabase.Assignments.Add(value, value.DBID)
                    'reload playlist in all assignmentlists (for easy access)
                    myLocalDatabase.RefreshPlaylists(value.Type)
                    'hot update playlist assignment took out, causes more problems
                    Select Case value.Type
                        Case AssignmentType.Document : myLogging.LogEvent("Playlist assignment (presentation) " & value.Playlist & " updated", EventLogEntryType.Information)
                        Case AssignmentType.Audio : myLogging.LogEvent("Playlist assignment (audio) " & value.Playlist & " updated", EventLogEntryType.Information)
                        Case AssignmentType.AnalogueInput : myLogging.LogEvent("Playlist assignment (video signal) " & value.TVChannel & " updated", EventLogEntryType.Information)
                        Case AssignmentType.Ticker : myLogging.LogEvent("Playlist assignment (ticker) " & value.Ticker & " updated", EventLogEntryType.Information)
                        Case AssignmentType.StreamingVideo : myLogging.LogEvent("Playlist assignment (streaming video) " & value.Ticker & " updated", EventLogEntryType.Information)
                    End Select
                    SpeedUpScheduleProcessing()
                End If
            End If
        Catch ex As Exception
            If Not myLogging Is Nothing Then myLogging.LogEvent("Error AssignmentChanged " & ex.Message, EventLogEntryType.Information)
        End Try
    End Sub
    ''' <summary>
    ''' RefreshPlaylists runs after the removal, so the rebuilt lists for that type no longer
    ''' include this assignment.
    ''' </summary>
    Public Overrides Sub AssignmentDeleted(ByVal value As IServer.Assignment)
        Try
            If Not myLocalDatabase Is Nothing AndAlso Not myLogging Is Nothing Then
                myLogging.LogDebug("Playlist assignment deletion arrived " & value.DBID)
                If Not myLocalDatabase.Assignments Is Nothing Then
                    If myLocalDatabase.Assignments.Contains(value.DBID) Then myLocalDatabase.Assignments.Remove(value.DBID)
                    'reload playlist in all assignmentlists (for easy access)
                    myLocalDatabase.RefreshPlaylists(value.Type)
                    Select Case value.Type
                        Case AssignmentType.Document : myLogging.LogEvent("Playlist assignment (presentation) " & value.Playlist & " deleted", EventLogEntryType.Information)
                        Case AssignmentType.Audio : myLogging.LogEvent("Playlist assignment (audio) " & value.Playlist & " deleted", EventLogEntryType.Information)
                        Case AssignmentType.AnalogueInput : myLogging.LogEvent("Playlist assignment (video signal) " & value.TVChannel & " deleted", EventLogEntryType.Information)
                        Case AssignmentType.Ticker : myLogging.LogEvent("Playlist assignment (ticker) " & value.Ticker & " deleted", EventLogEntryType.Information)
                        Case AssignmentType.StreamingVideo : myLogging.LogEvent("Playlist assignment (streaming video) " & value.Ticker & " deleted", EventLogEntryType.Information)
                    End Select
                    SpeedUpScheduleProcessing()
                End If
            End If
        Catch ex As Exception
            If Not myLogging Is Nothing Then myLogging.LogEvent("Error AssignmentDeleted " & ex.Message, EventLogEntryType.Information)
        End Try
    End Sub

    ''' <summary>
    ''' name and value are not read; any setting change makes myServer fetch all server settings
    ''' again.
    ''' </summary>
    Public Overrides Sub ServerSetting(ByVal name As String, ByVal value As Object)
        On Error Resume Next
        If Not myServer Is Nothing Then myServer.GetServerSettings()
    End Sub
#End Region

End Class
