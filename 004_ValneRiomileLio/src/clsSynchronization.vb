' Keeps a local folder mirrored from a server folder on a schedule taken from the player settings.
' A one-second timer compares the clock with NextSynchronization. When a run is due, the timer
' creates a clsSyncFolders and starts it on a BackgroundWorker, and that worker's end event clears
' the instance and computes the next due time. The nested class walks the server tree recursively,
' creates missing local folders, deletes local folders and files the server lacks, and downloads
' new or changed files in chunks while keeping the server timestamps. A non-null _syncfolders is
' the only marker of a running pass, and the timer thread, the completion handler and StopTimer
' all share it.
Imports System
Imports System.IO
Imports System.IO.File
Imports System.ComponentModel
Imports System.Threading

Public Class clsSynchronization
    ''' <summary>
    ''' The far-future value means no run is due, because Now never reaches it. It stays until
    ''' CalculateNextSynchronization sets a real time, and it is also written back whenever
    ''' synchronization is switched off.
    ''' </summary>
    Public NextSynchronization As DateTime = #12/31/9999#
    ''' <summary>
    ''' Non-null exactly while a pass is running. It is declared WithEvents so that FolderSyncEnd
    ''' below can clear it and reschedule.
    ''' </summary>
    Public WithEvents _syncfolders As clsSyncFolders
    Private WithEvents _tmrRun As Timers.Timer

    ''' <summary>
    ''' Computes the next due time from the player's schedule by truncating the current time to a
    ''' boundary and stepping to the next one. It then applies two overrides: a past result becomes
    ''' one hour ahead, and a missing local folder makes the run due at once.
    ''' </summary>
    Public Sub CalculateNextSynchronization()
        Dim NextSync As DateTime

        ' Any failing statement is skipped rather than thrown, so the method can finish with
        ' NextSynchronization holding whatever was last assigned.
        On Error Resume Next

        ' The old value is kept only so that the log line at the end is written when the time
        ' actually changes.
        NextSync = NextSynchronization

        ' With no player loaded, the previous due time is left as it was.
        If myPlayer.Player Is Nothing = True Then Exit Sub

        If myPlayer.Player.FolderSynchronization = False Then
            NextSynchronization = #12/31/9999#
            Exit Sub
        End If

        Dim schedule As ValneRio.MileLio.Server.PlayerSynchronizeSchedule = myPlayer.Player.SynchronizeSchedule
        Dim Test As DateTime = Now()

        ' These two steps cut the time down to a whole minute. For example, 10:37:42.500 becomes
        ' 10:37:00.
        Test = Test.AddMilliseconds(-1 * Test.Millisecond)
        Test = Test.AddSeconds(-1 * Test.Second)

        Select Case schedule
            Case MileLio.Server.PlayerSynchronizeSchedule.EachMinute
                NextSynchronization = Test.AddMinutes(1)
            Case MileLio.Server.PlayerSynchronizeSchedule.Each5Minutes
                ' This steps to the next multiple of five minutes. At 10:37, 37 Mod 5 is 2, so 3
                ' minutes are added, giving 10:40. At 10:35 it adds 5, giving 10:40, so the result
                ' is always in the future.
                NextSynchronization = Test.AddMinutes(-1 * (Test.Minute Mod 5) + 5)
            Case MileLio.Server.PlayerSynchronizeSchedule.Each15Minutes
                NextSynchronization = Test.AddMinutes(-1 * (Test.Minute Mod 15) + 15)
            Case MileLio.Server.PlayerSynchronizeSchedule.Each30Minutes
                NextSynchronization = Test.AddMinutes(-1 * (Test.Minute Mod 30) + 30)
            Case MileLio.Server.PlayerSynchronizeSchedule.EachHour
                Test = Test.AddMinutes(-1 * Test.Minute)
                NextSynchronization = Test.AddHours(1)
            Case MileLio.Server.PlayerSynchronizeSchedule.Each2Hours
                Test = Test.AddMinutes(-1 * Test.Minute)
                ' The minutes are cleared first, then it steps to the next even hour. At 13:37 the
                ' time becomes 13:00, 13 Mod 2 is 1, so 1 hour is added, giving 14:00.
                NextSynchronization = Test.AddHours(-1 * (Test.Hour Mod 2) + 2)
            Case MileLio.Server.PlayerSynchronizeSchedule.Each3Hours
                Test = Test.AddMinutes(-1 * Test.Minute)
                NextSynchronization = Test.AddHours(-1 * (Test.Hour Mod 3) + 3)
            Case MileLio.Server.PlayerSynchronizeSchedule.Each6Hours
                Test = Test.AddMinutes(-1 * Test.Minute)
                NextSynchronization = Test.AddHours(-1 * (Test.Hour Mod 6) + 6)
            Case MileLio.Server.PlayerSynchronizeSchedule.Each12Hours
                Test = Test.AddMinutes(-1 * Test.Minute)
                NextSynchronization = Test.AddHours(-1 * (Test.Hour Mod 12) + 12)
            Case MileLio.Server.PlayerSynchronizeSchedule.Each24Hours
                Test = Test.AddMinutes(-1 * Test.Minute)
                ' The hour Mod 24 equals the hour itself, so this always lands on the next
                ' midnight. From 13:00, 11 hours are added.
                NextSynchronization = Test.AddHours(-1 * (Test.Hour Mod 24) + 24)
            Case MileLio.Server.PlayerSynchronizeSchedule.AtTime
                Test = Test.AddMinutes(-1 * Test.Minute)
                Test = Test.AddHours(-1 * Test.Hour)
                ' SynchronizeAt is added as seconds after midnight today. A value of 7200 gives
                ' 02:00.
                NextSynchronization = Test.AddSeconds(myPlayer.Player.SynchronizeAt)
                ' If today's time has already passed, the run moves to the same time tomorrow.
                If Me.NextSynchronization <= Now() Then NextSynchronization = NextSynchronization.AddDays(1)
        End Select

        ' This catches any schedule value not handled above, for which NextSynchronization still
        ' holds the sentinel or an older past time.
        If NextSynchronization <= Now() Then NextSynchronization = Now.AddMinutes(60)
        ' A missing local folder makes the run due immediately, so the folder gets created by the
        ' next pass.
        If Directory.Exists(myPlayer.Player.LocalFolder) = False Then NextSynchronization = Now()

        ' The times are compared as formatted strings, so a change below the displayed precision
        ' is not logged.
        If NextSynchronization.ToString <> NextSync.ToString Then myLogging.LogEvent("Next synchronization of the server folders at " & NextSynchronization, EventLogEntryType.Information)
    End Sub

    ''' <summary>
    ''' Starts a background pass only when none is running and the player has synchronization
    ''' enabled with both folders non-empty. Otherwise it does nothing, and the caller learns the
    ''' outcome from SynchronizationRunning.
    ''' </summary>
    Public Sub SynchronizeFolder()
        Try
            If Me._syncfolders Is Nothing = True Then
                If myPlayer.Player Is Nothing = False AndAlso _
                    myPlayer.Player.FolderSynchronization = True AndAlso _
                    (myPlayer.Player.RemoteFolder.Length > 0 And _
                    myPlayer.Player.LocalFolder.Length > 0) Then

                    _syncfolders = New clsSyncFolders()

                    ' The server connection is taken from _server. The nested class leaves the
                    ' pass without doing anything if it is Nothing.
                    _syncfolders.ShareServer = _server
                    _syncfolders.ServerSyncFolder = myPlayer.Player.RemoteFolder
                    _syncfolders.LocalSyncFolder = myPlayer.Player.LocalFolder

                    _syncfolders.Start()
                End If
            End If

        Catch ex As Exception
            ' Only the message is passed on. The timer handler catches it and restarts polling.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Running means an instance exists. It is cleared only by the FolderSyncEnd handler, so this
    ''' stays True until the worker has completed, even after Abort.
    ''' </summary>
    Public Function SynchronizationRunning() As Boolean
        If Me._syncfolders Is Nothing = True Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Polls once per second. Each call creates a new timer, and the Elapsed handler stops and
    ''' restarts it around its work.
    ''' </summary>
    Public Sub StartTimer()
        _tmrRun = New Timers.Timer

        With _tmrRun
            .AutoReset = True
            .Interval = 1000
            .Enabled = True
        End With

    End Sub

    Public Sub StopTimer()
        ' Errors are ignored so the steps still run if the timer was never started or was already
        ' disposed.
        On Error Resume Next

        _tmrRun.Stop()
        _tmrRun.Dispose()
        _tmrRun = Nothing

        If SynchronizationRunning() = True Then
            ' Abort only sets a flag that SynchronizeFile checks before each download attempt. The
            ' worker keeps walking folders until it finishes, and then raises FolderSyncEnd.
            _syncfolders.Abort()
        End If

    End Sub

    ''' <summary>
    ''' Checks once per tick whether a run is due and starts one. When no run could be started, it
    ''' reschedules at once.
    ''' </summary>
    Private Sub _tmrRun_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrRun.Elapsed
        Try
            ' Stopping the timer while a tick is handled keeps a slow start or reschedule from
            ' overlapping with the next tick.
            _tmrRun.Stop()

            If Now >= NextSynchronization Then
                ' The sentinel is set right before starting so the run is not started again every
                ' second. It stays until CalculateNextSynchronization runs again, which
                ' FolderSyncEnd triggers, or which runs here at once when no run is active.
                NextSynchronization = #12/31/9999#
                SynchronizeFolder()
                If SynchronizationRunning() = False Then
                    CalculateNextSynchronization()
                    ' A missing local folder makes the run due at once. With no run possible that
                    ' would repeat every second, so it waits an hour, as a past time does.
                    If NextSynchronization <= Now Then NextSynchronization = Now.AddMinutes(60)
                End If
            End If
        Catch ex As Exception

        Finally
            ' Restarting in Finally keeps polling alive even when starting a run threw.
            _tmrRun.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Raised from the worker's completion. Clearing the instance allows the next run to start, and
    ''' the recalculation replaces the sentinel that the timer set.
    ''' </summary>
    Private Sub _syncfolders_FolderSyncEnd() Handles _syncfolders.FolderSyncEnd
        On Error Resume Next

        _syncfolders = Nothing

        CalculateNextSynchronization()
    End Sub

    ''' <summary>
    ''' Performs one synchronization pass on a BackgroundWorker. The caller sets ShareServer and
    ''' both folder properties before Start. The server root is copied into the local root folder by
    ''' folder.
    ''' </summary>
    Class clsSyncFolders
        Private WithEvents BackgroundWorker1 As New BackgroundWorker
        Private _server As Server
        Private _from As String = ""
        Private _to As String = ""
        ''' <summary>
        ''' Set by Abort and never reset, so an aborted instance downloads nothing more. A new pass
        ''' uses a new instance.
        ''' </summary>
        Private _aborted As Boolean = False
        Private _player As Server.Player

        ''' <summary>
        ''' Every retry loop in this class makes up to 3 attempts, with a 100 ms pause between them,
        ''' and rethrows the last error.
        ''' </summary>
        Private MaxRetries As Integer = 3
        Private RetrySleep As Integer = 100

        ''' <summary>
        ''' FolderSyncBegin is raised after the worker has been queued. FolderSyncEnd is raised when
        ''' the worker completes, whatever the outcome.
        ''' </summary>
        Public Event FolderSyncBegin()
        Public Event FolderSyncEnd()

        Public Sub New()

        End Sub

        Public Sub Abort()
            _aborted = True
        End Sub

        Public Property ShareServer() As Server
            Get
                Return _server
            End Get
            Set(ByVal value As Server)
                _server = value
            End Set
        End Property

        Public Property ServerSyncFolder() As String
            Get
                Return _from
            End Get
            Set(ByVal value As String)
                _from = value

                ' The trailing separator lets file and folder names be appended directly to _from.
                If _from.EndsWith(Path.DirectorySeparatorChar) = False Then
                    _from = _from & Path.DirectorySeparatorChar
                End If
            End Set
        End Property

        Public Property LocalSyncFolder() As String
            Get
                Return _to
            End Get
            Set(ByVal value As String)
                _to = value

                ' The trailing separator lets names be appended directly to _to, and
                ' IsBelowLocalFolder relies on it.
                If _to.EndsWith(Path.DirectorySeparatorChar) = False Then
                    _to = _to & Path.DirectorySeparatorChar
                End If
            End Set
        End Property

        Public Property Player() As Server.Player
            Get
                Return _player
            End Get
            Set(ByVal value As Server.Player)
                _player = value
            End Set
        End Property

        Public Sub Start()
            Try
                myLogging.LogEvent("Starting file synchronization in background.", EventLogEntryType.Information)
                ' RunWorkerAsync throws if this worker is already busy. The catch below then logs
                ' the error, and no Begin event is raised.
                BackgroundWorker1.RunWorkerAsync()

                RaiseEvent FolderSyncBegin()
            Catch ex As Exception
                myLogging.LogEvent("Failed to start file synchronization: " & ex.Message, EventLogEntryType.Information)
            End Try
        End Sub

        Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
            Try
                myLogging.LogEvent("Synchronizing folder: " & _from, EventLogEntryType.Information)
                ' Starts the recursive walk at the server root with subfolders included. Errors
                ' are logged here and not rethrown, so the completion handler still runs normally.
                SynchronizeFolder(_from, True)
            Catch ex As Exception
                myLogging.LogEvent("File synchronization failed: " & ex.Message, EventLogEntryType.Information)
            End Try
        End Sub

        Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
            Try
                ' The end event is raised before the log line. The outer class clears its
                ' reference in the handler.
                RaiseEvent FolderSyncEnd()
                myLogging.LogEvent("File synchronization done.", EventLogEntryType.Information)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Mirrors one folder level. It makes sure the local folder exists, recurses into each
        ''' server subfolder that resolves below the local root, deletes local subfolders the server
        ''' lacks, and then syncs the files. SubFolderName is relative to both roots; the root level
        ''' uses an empty string.
        ''' </summary>
        Private Sub SynchronizeFolder(ByVal FolderName As String, ByVal IncludeSubFolders As Boolean, Optional ByVal SubFolderName As String = "")
            '// Synchronize local folder with server folder

            If Me.ShareServer Is Nothing = True Then Exit Sub
            ' Without a server or both roots there is nothing to compare, so the pass ends
            ' silently.
            If _from = "" Then Exit Sub
            If _to = "" Then Exit Sub

            Dim d As DirectoryInfo
            Dim s As IODirectoryInfo
            Dim dirServer As IODirectoryInfo
            Dim retry As Integer = 0
            Dim strC As String = ""
            Dim dirClient As DirectoryInfo
            Dim Files As New ArrayList
            Dim FolderToCheck As String
            Dim i As Integer

            Try
                ' Each attempt reruns the whole level, including the recursion into subfolders, if
                ' any earlier step throws.
                For retry = 0 To MaxRetries - 1
                    Try
                        If SubFolderName = "" Then
                            strC = FolderName
                            FolderToCheck = _to
                        Else
                            ' _from ends with a separator, so with _from "\\srv\c\" and
                            ' SubFolderName "A\B", the server path is "\\srv\c\A\B" and the local
                            ' path is _to plus "A\B".
                            strC = FolderName & SubFolderName
                            FolderToCheck = _to & SubFolderName
                        End If
                        ' //Get fileInfo of server dir
                        dirServer = ShareServer.FolderInfo(myServer._clientid, strC, False)

                        ' // Make sure that the client folder exists
                        If Directory.Exists(FolderToCheck) = False Then Directory.CreateDirectory(FolderToCheck)
                        dirClient = New DirectoryInfo(FolderToCheck)

                        ' // Fill arraylist with directories
                        Files.Clear()
                        ' Files starts as every existing local subfolder. Each one also found on
                        ' the server is removed below, so what remains exists only locally.
                        For Each d In dirClient.GetDirectories
                            Files.Add(d.FullName)
                        Next

                        For Each s In dirServer.GetDirectories()
                            If SubFolderName = "" Then
                                If IsBelowLocalFolder(FolderToCheck & s.Name) = False Then Continue For
                            Else
                                ' At the root, FolderToCheck is _to and already ends in a separator. Below
                                ' it, _to & SubFolderName has no trailing separator, so one is
                                ' inserted here and in every path built for a subfolder.
                                If IsBelowLocalFolder(FolderToCheck & Path.DirectorySeparatorChar & s.Name) = False Then Continue For
                            End If

                            If SubFolderName = "" Then
                                ' The match is an exact, case-sensitive comparison of full path
                                ' strings. It depends on _to being written the way
                                ' DirectoryInfo.FullName reports paths.
                                If Files.Contains(FolderToCheck & s.Name) = True Then Files.Remove(FolderToCheck & s.Name)

                                ' Both branches recurse into the subfolder. The flag only chooses
                                ' which value the next level receives, so it alternates by depth
                                ' and does not limit the descent.
                                If IncludeSubFolders = True Then
                                    Try
                                        ' A failing subfolder has already been logged by its own
                                        ' call. It is swallowed here so the sibling folders and
                                        ' this level's files are still processed.
                                        SynchronizeFolder(FolderName, False, s.Name)
                                    Catch ex As Exception

                                    End Try
                                Else
                                    Try
                                        SynchronizeFolder(FolderName, True, s.Name)
                                    Catch ex As Exception

                                    End Try
                                End If
                            Else
                                If Files.Contains(FolderToCheck & Path.DirectorySeparatorChar & s.Name) = True Then Files.Remove(FolderToCheck & Path.DirectorySeparatorChar & s.Name)

                                If IncludeSubFolders = True Then
                                    Try
                                        SynchronizeFolder(FolderName, False, SubFolderName & Path.DirectorySeparatorChar & s.Name)
                                    Catch ex As Exception

                                    End Try
                                Else
                                    Try
                                        SynchronizeFolder(FolderName, True, SubFolderName & Path.DirectorySeparatorChar & s.Name)
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                        Next

                        ' Local subfolders absent on the server are deleted with their contents. A
                        ' failed delete is skipped.
                        If Files.Count > 0 Then
                            For i = 0 To Files.Count - 1
                                Try
                                    DirectoryDelete(CStr(Files(i)))
                                Catch ex As Exception

                                End Try
                            Next
                        End If

                        ' Files are handled after the subfolders, so this level's downloads start
                        ' only when its whole subtree has been processed.
                        SynchronizeFiles(dirServer, SubFolderName)

                        Exit Sub
                    Catch ex As Exception
                        ' Only the last attempt's error escapes, after the 100 ms pauses between
                        ' attempts.
                        If retry = MaxRetries - 1 Then
                            Throw New Exception(ex.Message)
                        Else
                            Thread.Sleep(RetrySleep)
                        End If
                    End Try
                Next

            Catch ex As Exception
                myLogging.LogEvent("Synchronization of folder " & FolderName & SubFolderName & " failed: " & ex.Message, EventLogEntryType.Information)
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Deletes local files the server lacks. It then downloads each server file that is missing
        ''' locally or whose last-write time differs by more than a second, or falls on another
        ''' calendar date.
        ''' </summary>
        Private Sub SynchronizeFiles(ByVal dir As ValneRio.MileLio.IODirectoryInfo, ByVal SubFolderName As String)
            Dim FullFileName As String
            Dim FolderToCheck As String
            Dim i As Integer
            Dim retry As Integer = 0
            Dim d As DirectoryInfo
            Dim f As FileInfo
            Dim s As IOFileInfo

            Try
                For retry = 0 To MaxRetries - 1
                    Try
                        ' The list is rebuilt on each attempt, so a retry starts from the current
                        ' local contents.
                        Dim Files As New ArrayList

                        If SubFolderName = "" Then
                            FolderToCheck = _to
                        Else
                            FolderToCheck = _to & SubFolderName
                        End If

                        d = New DirectoryInfo(FolderToCheck)
                        For Each f In d.GetFiles
                            Files.Add(f.FullName)
                        Next

                        For Each s In dir.GetFiles
                            If SubFolderName = "" Then
                                FullFileName = _to & s.Name
                            Else
                                FullFileName = _to & SubFolderName & Path.DirectorySeparatorChar & s.Name
                            End If

                            ' The same exact path comparison as for folders applies. Local files
                            ' not matched here are deleted below.
                            If Files.Contains(FullFileName) = True Then
                                Files.Remove(FullFileName)
                            End If
                        Next

                        If Files.Count > 0 Then
                            For i = 0 To Files.Count - 1
                                Try
                                    ' The existence check skips entries that are already gone, so
                                    ' they are not logged as deleted.
                                    If File.Exists(CStr(Files(i))) = True Then
                                        FileDelete(CStr(Files(i)))
                                    End If
                                Catch ex As Exception

                                End Try
                            Next
                        End If

                        For Each s In dir.GetFiles
                            If SubFolderName = "" Then
                                FullFileName = _to & s.Name
                            Else
                                FullFileName = _to & SubFolderName & Path.DirectorySeparatorChar & s.Name
                            End If

                            ' Thumbs.db is never downloaded. A local copy survives only when the
                            ' server also lists one. Names that resolve outside the local root are
                            ' skipped.
                            If s.Name.ToUpper <> "THUMBS.DB" AndAlso IsBelowLocalFolder(FullFileName) = True Then
                                If File.Exists(FullFileName) = False Then
                                    Try
                                        SynchronizeFile(s, FullFileName)
                                    Catch ex As Exception

                                    End Try
                                Else
                                    Dim LastWrite As DateTime = File.GetLastWriteTimeUtc(FullFileName)

                                    ' Equal UTC times mean the file is current, and nothing is
                                    ' done.
                                    If s.LastWriteTimeUTC = LastWrite Then
                                    Else
                                        ' A different calendar date always triggers a download.
                                        ' For example, 23:59:59.9 on the server against 00:00:00.3
                                        ' on the next day locally is only 0.4 s apart, but the
                                        ' file is still copied.
                                        If s.LastWriteTimeUTC.Year <> LastWrite.Year Or _
                                            s.LastWriteTimeUTC.Month <> LastWrite.Month Or _
                                            s.LastWriteTimeUTC.Day <> LastWrite.Day Then
                                            Try
                                                SynchronizeFile(s, FullFileName)
                                            Catch ex As Exception

                                            End Try
                                        Else
                                            Dim TimeAtServer As DateTime = s.LastWriteTimeUTC
                                            Dim TimeAtClient As DateTime = LastWrite
                                            Dim Difference As TimeSpan = TimeAtServer.Subtract(TimeAtClient)

                                            ' On the same date, differences of up to one second
                                            ' are tolerated. A server time of 10:00:01.8 against a
                                            ' local time of 10:00:01.0 is 0.8 s and is skipped;
                                            ' 10:00:03 against 10:00:01 is 2 s and is downloaded.
                                            If Math.Abs(Difference.TotalSeconds) > 1 Then
                                                Try
                                                    SynchronizeFile(s, FullFileName)
                                                Catch ex As Exception

                                                End Try
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        Next

                        Exit Sub
                    Catch ex As Exception
                        If retry = MaxRetries - 1 Then
                            Throw New Exception(ex.Message)
                        Else
                            Thread.Sleep(RetrySleep)
                        End If
                    End Try
                Next

            Catch ex As Exception
                myLogging.LogEvent("Synchronization of files in folder " & _to & SubFolderName & " failed: " & ex.Message, EventLogEntryType.Information)
                Throw New Exception(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Replaces the local file with a fresh chunked download from the server. An empty result
        ''' is dropped. Image files are passed to MininizeImageSize, and the server timestamps are
        ''' then stamped on the file so the comparison in SynchronizeFiles sees it as current next
        ''' time.
        ''' </summary>
        Private Sub SynchronizeFile(ByVal f As IOFileInfo, ByVal ClientFileName As String)
            Dim retry As Integer = 0
            Dim nrBytes As Integer = 32768
            Dim Start As Integer = 0
            Dim buff As Byte()
            ' The server timestamps and attributes are read once before any attempt and reused by
            ' every retry.
            Dim CrtDate As DateTime = f.CreationTimeUTC
            Dim LastAccessDate As DateTime = f.LastAccessTimeUTC
            Dim LastWriteDate As DateTime = f.LastWriteTimeUTC
            Dim FileAttr As IO.FileAttributes = f.Attributes
            Dim LogOne As Boolean = False

            Try
                For retry = 0 To MaxRetries - 1
                    Try
                        ' The abort flag is checked before each attempt, so a download already in
                        ' progress finishes.
                        If _aborted = True Then
                            Exit Sub
                        End If

                        ' The flag keeps the log at one line per file across retries.
                        If LogOne = False Then
                            myLogging.LogEvent("Synchronizing file " & f.FullName, EventLogEntryType.Information)
                            LogOne = True
                        End If

                        If File.Exists(ClientFileName) = True Then
                            File.Delete(ClientFileName)
                        End If

                        ' Each attempt writes the whole file again, from offset 0.
                        Start = 0
                        Using f1 As New IO.FileStream(ClientFileName, FileMode.Create, FileAccess.Write)
                            Do
                                ' Each call asks for the next 32768 bytes at offset Start, until
                                ' an empty block is returned. Start grows by the requested size,
                                ' so every block except the last is expected to be full. A
                                ' 70000-byte file is read at 0, 32768 and 65536, and the call at
                                ' 98304 returns nothing.
                                buff = ShareServer.GetFile(myServer._clientid, f.FullName, Start, nrBytes)
                                If buff.Length = 0 Then
                                    f1.Write(buff, 0, 0)
                                Else
                                    f1.Write(buff, 0, buff.Length)
                                    Start = Start + nrBytes
                                End If
                            Loop Until buff.Length = 0
                            f1.Close()
                        End Using

                        Dim clientFile As New FileInfo(ClientFileName)

                        ' A zero-byte result is deleted rather than kept. The next pass then sees
                        ' the file as missing and tries again.
                        If clientFile.Length = 0 Then
                            myLogging.LogEvent("Deleting file: " & ClientFileName & ". File size is 0.", EventLogEntryType.Information)
                            File.Delete(ClientFileName)
                        End If

                        If File.Exists(ClientFileName) = True Then
                            Dim itm As New clsLocalDatabase.PlaylistItemDetail
                            itm.RemoteFilename = ClientFileName

                            ' The detail object is used only to classify the downloaded name.
                            ' Resize failures are ignored, and the file is kept.
                            If itm.PlayerType = clsLocalDatabase.PlaylistItemDetail.ePlayerType.Image Then
                                Try
                                    MininizeImageSize(ClientFileName)
                                Catch ex As Exception
                                    '// eat
                                End Try
                            End If
                            ' The timestamps are set after any resize. Otherwise the resize would
                            ' change the last-write time and cause the file to be downloaded again
                            ' on every pass.
                            File.SetCreationTimeUtc(ClientFileName, CrtDate)
                            File.SetLastAccessTimeUtc(ClientFileName, LastAccessDate)
                            File.SetLastWriteTimeUtc(ClientFileName, LastWriteDate)
                        End If

                        Exit Sub
                    Catch ex As Exception
                        If retry = MaxRetries - 1 Then
                            Throw New Exception(ex.Message)
                        Else
                            Thread.Sleep(RetrySleep)
                        End If
                    End Try
                Next

            Catch ex As Exception
                myLogging.LogEvent("Synchronization of file " & _to & ClientFileName & " failed: " & ex.Message, EventLogEntryType.Information)
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Applied to every server-supplied folder and file name before it is used locally, so that
        ''' content is only created inside the local root.
        ''' </summary>
        Private Function IsBelowLocalFolder(ByVal LocalPath As String) As Boolean
            Try
                Dim basePath As String = Path.GetFullPath(_to)
                Dim fullPath As String = Path.GetFullPath(LocalPath)

                ' The trailing separator on _to stays in basePath, so "C:\Content2\x" does not
                ' count as below "C:\Content\". The length test rejects the root itself. A name
                ' like "..\Other" resolves outside the root and fails the test. Any path
                ' GetFullPath cannot parse also returns False.
                Return fullPath.Length > basePath.Length AndAlso fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deletes the folder and everything in it, with the class's retries. The caller ignores a
        ''' final failure.
        ''' </summary>
        Private Sub DirectoryDelete(ByVal DirectoryName As String)
            Dim retry As Integer = 0

            Try
                For retry = 0 To MaxRetries - 1
                    Try
                        Directory.Delete(DirectoryName, True)
                        Exit Sub
                    Catch ex As Exception
                        If retry = MaxRetries - 1 Then
                            Throw New Exception(ex.Message)
                        Else
                            Thread.Sleep(RetrySleep)
                        End If
                    End Try
                Next
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        Private Sub FileDelete(ByVal FileName As String)
            Dim retry As Integer = 0

            Try
                For retry = 0 To MaxRetries - 1
                    Try
                        ' The deletion is logged before the attempt, once per try, so the line
                        ' also appears when the delete later fails.
                        myLogging.LogEvent("File " & FileName & " deleted.", EventLogEntryType.Information)
                        File.Delete(FileName)
                        Exit Sub
                    Catch ex As Exception
                        If retry = MaxRetries - 1 Then
                            Throw New Exception(ex.Message)
                        Else
                            Thread.Sleep(RetrySleep)
                        End If
                    End Try
                Next
            Catch ex As Exception
                myLogging.LogEvent("Deletion of file " & FileName & " failed: " & ex.Message, EventLogEntryType.Information)
                Throw New Exception(ex.Message)
            End Try
        End Sub
    End Class
End Class
