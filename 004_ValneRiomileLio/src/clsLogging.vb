' Provides the program's logging and usage tracking. It reads and writes appSettings keys in an
' XML config file, writes Windows event log entries, appends lines to a per-day log file under the
' user's application data folder, and reports messages and usage intervals to the server
' connection. LogEvent hands each message to a background thread, which writes it to the event log
' (except Information entries), to the daily file through LogDebug, and to the server when
' connected. Usage is tracked per assignment type in UsageInfo: UsageStart closes any open
' interval and opens a new one, and UsageStop closes and clears it. A one-minute timer splits
' intervals that have been open longer than fifteen minutes. Closed intervals are sent to the
' server on low-priority background threads, but only when the player has usage logging turned on.
Imports ValneRio.MileLio.Common
Imports System.Windows.Forms

Public Class clsLogging
    Public ConfigFileName As String
    ''' <summary>
    ''' Prefix of every daily log file name; LogDebug also matches it, lower-cased, to find old
    ''' files to delete, so changing it leaves files with the old prefix in place for good.
    ''' </summary>
    Private Const LogfileName As String = "Logfile "


    ''' <summary>
    ''' Writes a minimal file with an empty appSettings section only when the file is absent, so an
    ''' existing file is never overwritten; both the getter and the setter call it first so there is
    ''' always a document to load.
    ''' </summary>
    Private Sub CreateConfigFile(ByVal ConfigurationFile As String)

        If System.IO.File.Exists(ConfigurationFile) = False Then

            ' File does not exist, create new template configuration file
            Dim ConfigOut As New System.IO.StreamWriter(System.IO.File.Open(ConfigurationFile, IO.FileMode.Create))

            ConfigOut.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            ConfigOut.WriteLine("<configuration>")
            ConfigOut.WriteLine("  <appSettings>")
            ConfigOut.WriteLine("    <!--   User application and configured property settings go here.-->")
            ConfigOut.WriteLine("    <!--   Example: <add key=""settingName"" value=""settingValue""/> -->")
            ConfigOut.WriteLine("  </appSettings>")
            ConfigOut.WriteLine("</configuration>")

            ConfigOut.Close()

        End If

    End Sub

    Public Function GetConfigFileSetting(ByVal ConfigurationFile As String, ByVal key As String) As String

        GetConfigFileSetting = Nothing

        ' Load the xml file
        Dim config As New Xml.XmlDocument
        If System.IO.File.Exists(ConfigurationFile) = False Then CreateConfigFile(ConfigurationFile)
        ' Up to 100 load attempts, each preceded by a random sleep of 101 to 200 ms (Int(100 *
        ' Rnd()) gives 0 to 99), so processes contending for the file spread their retries out; a
        ' failure on the 100th attempt is rethrown, after about 20 seconds of waiting at worst.
        For lp = 1 To 100
            Try
                System.Threading.Thread.Sleep(100 + Int(100 * Rnd()) + 1)
                config.Load(ConfigurationFile)
            Catch ex As Exception
                If lp = 100 Then Throw ex
                Continue For
            End Try
            ' Reached only after a successful load, which ends the retry loop.
            Exit For
        Next

        ' Find the element
        Dim tmp As Xml.XmlNode = config.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")

        ' Return the element if found, Nothing otherwise
        If Not tmp Is Nothing Then
            ' Takes the first add element whose key attribute equals key exactly and returns its
            ' value attribute; when no element matches, the result is Nothing.
            Return tmp.Attributes.GetNamedItem("value").Value
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Loads the file with the same retry scheme as GetConfigFileSetting, then updates or appends
    ''' an add element and writes the whole document back.
    ''' </summary>
    Public Sub SaveConfigFileSetting(ByVal ConfigurationFile As String, ByVal key As String, ByVal value As String)


        ' Load the xml file
        Dim config As New Xml.XmlDocument
        If System.IO.File.Exists(ConfigurationFile) = False Then CreateConfigFile(ConfigurationFile)
        For lp = 1 To 100
            Try
                System.Threading.Thread.Sleep(100 + Int(100 * Rnd()) + 1)
                config.Load(ConfigurationFile)
            Catch ex As Exception
                If lp = 100 Then Throw ex
                Continue For
            End Try
            Exit For
        Next

        ' Find the node
        Dim tmp As Xml.XmlElement = config.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")

        ' If found alter the value, create and save if not found
        If Not tmp Is Nothing Then
            ' An existing key keeps its position in the file; only its value attribute changes.
            tmp.Attributes.GetNamedItem("value").Value = value
        Else
            ' New keys are appended at the end of appSettings, in the same shape that
            ' GetConfigFileSetting's XPath looks for.
            tmp = config.CreateElement("add")
            tmp.SetAttribute("key", key)
            tmp.SetAttribute("value", value)
            Dim x As System.Xml.XmlNode = config.DocumentElement.SelectSingleNode("/configuration/appSettings")
            If Not x Is Nothing Then
                x.AppendChild(tmp)
            Else
                ' A file without appSettings gets one created under the configuration root; if
                ' that root is missing too, x is Nothing and the failure is rethrown as "Could not
                ' set value" with the original as the inner exception.
                Try
                    x = config.DocumentElement.SelectSingleNode("/configuration")
                    x.AppendChild(config.CreateElement("appSettings"))
                    x = config.DocumentElement.SelectSingleNode("/configuration/appSettings")
                    x.AppendChild(tmp)
                Catch ex As Exception
                    Throw New Exception("Could not set value", ex)
                End Try
            End If
        End If
        ' Up to ten save attempts with 100 ms between them; if all ten fail, the loop ends without
        ' raising an error, so the caller is not told that nothing was written.
        For lp = 1 To 10
            Try
                config.Save(ConfigurationFile)
            Catch ex As Exception
                System.Threading.Thread.Sleep(100)
                Continue For
            End Try
            Exit For
        Next

    End Sub

    ''' <summary>
    ''' Returns True when the entry was written and False on any exception, which is swallowed; the
    ''' attribute makes the debugger step over this method.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Function WriteToEventLog(ByVal Entry As String, _
                                   ByVal AppName As String, _
                                   ByVal EventType As _
                                   System.Diagnostics.EventLogEntryType, _
                                   ByVal LogName As String) As Boolean

        Dim Log As New EventLog()
        ' A Static local in an instance method persists per clsLogging instance, so the source
        ' check below runs only on the first call for each instance.
        Static OK_To_Write As Boolean = False

        Try
            If OK_To_Write = False Then
                OK_To_Write = True
                'Create the event source if it does not exist yet.
                If EventLog.SourceExists(AppName) = False Then

                    ' A newly created source is bound to LogName, and that log is set to overwrite
                    ' entries as needed when full; an existing source keeps the log and policy it
                    ' already has.
                    EventLog.CreateEventSource(AppName, LogName)
                    Log.Source = AppName
                    Log.ModifyOverflowPolicy(OverflowAction.OverwriteAsNeeded, 7)
                End If
            End If

            Log.Source = AppName
            'Write the entry to the event log.
            Log.WriteEntry(Entry, EventType)
            WriteToEventLog = True
        Catch ex As Exception
            WriteToEventLog = False
        Finally
            ' In Finally so the EventLog is released on both success and failure.
            Log.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Per-user folder built from ccProgramCompany and ccProgramName; it ends in a backslash so
    ''' LogFile can append a file name directly.
    ''' </summary>
    Function LogFolder() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & ccProgramCompany & "\" & ccProgramName & "\"
    End Function

    Function LogFile() As String
        ' The date is read on every call and month and day are zero-padded, so names sort by date
        ' as plain strings and a new file starts with the first line after midnight.
        Return LogFolder() & LogfileName & Now.Year & Format(Now.Month, "00") & Format(Now.Day, "00") & ".log"
    End Function

    ''' <summary>
    ''' Echoes the message to the console, then appends it with a timestamp to today's file, and
    ''' about once a day deletes log files older than 15 days; every error is swallowed, so callers
    ''' never see an exception from logging.
    ''' </summary>
    Public Sub LogDebug(ByRef LogMsg As String)
        Try
            Console.WriteLine(Now & vbTab & LogMsg)
        Catch
        End Try

        Try
            ' Static so the folder is resolved and created only on the first call for each
            ' instance.
            Static DebugFolder As String = ""

            Dim lFile As String = LogFile()

            ' Starts at the time of the first call, so the cleanup below runs on that first call
            ' and then at most once every 24 hours.
            Static ExpiryDate As Date = Now

            If Len(DebugFolder) = 0 Then
                DebugFolder = LogFolder()
                ' Create Debug Folder
                If System.IO.Directory.Exists(DebugFolder) = False Then System.IO.Directory.CreateDirectory(DebugFolder)
            End If

            ' Write Debug information to file
            ' Opened, appended and closed for each line with shared access, so the date rollover
            ' takes effect on the next line. One logging thread at a time, each with its own free
            ' file number.
            SyncLock GetType(clsLogging)
                Dim intFile As Integer = FreeFile()
                FileOpen(intFile, LogFile(), OpenMode.Append, , OpenShare.Shared)
                PrintLine(intFile, Now & vbTab & LogMsg)
                FileClose(intFile)
            End SyncLock

            ' Again only once per day
            If ExpiryDate < Now Then
                ExpiryDate = Now.AddDays(1)

                Dim Expired As Date = Now.AddDays(-15)

                ' The cutoff is the prefix plus the zero-padded yyyymmdd of 15 days ago,
                ' lower-cased; a file from an earlier day compares lower as a string and is
                ' deleted, while the cutoff day and later days are kept.
                Dim ExpiredFileName As String = LogfileName & Expired.Year & Format(Expired.Month, "00") & Format(Expired.Day, "00")
                ExpiredFileName = ExpiredFileName.ToLower

                ' Remove all datafiles that are older than the datafile with expirationdate
                Dim FileList() As String = System.IO.Directory.GetFiles(DebugFolder)
                For Each strFile In FileList
                    ' The extension is removed and the name lower-cased so the comparison matches
                    ' the lower-cased cutoff; files not starting with the prefix are never
                    ' touched.
                    Dim FileName As String = System.IO.Path.GetFileNameWithoutExtension(strFile.ToString.ToLower)

                    Console.WriteLine(FileName)
                    If FileName.StartsWith(LogfileName.ToLower) Then
                        If FileName < ExpiredFileName Then
                            System.IO.File.Delete(strFile)
                        End If
                    End If
                Next

            End If

        Catch
            ' Cannot debug
        End Try

    End Sub

    ''' <summary>
    ''' Returns at once; the writes happen later on a background thread, which is ended if the
    ''' process exits first.
    ''' </summary>
    Public Sub LogEvent(ByVal Msg As String, ByVal EventType As System.Diagnostics.EventLogEntryType)
        Dim myLogEvent As New LogEventThread()

        myLogEvent.Parent = Me
        myLogEvent.Msg = Msg
        myLogEvent.EventType = EventType

        Dim TaskThread As New System.Threading.Thread(AddressOf myLogEvent.Start)
        TaskThread.IsBackground = True
        TaskThread.Priority = Threading.ThreadPriority.Normal
        TaskThread.Start()
    End Sub

    ''' <summary>
    ''' Carries one message to its own thread; each destination is tried in a separate Try, so a
    ''' failure in one still lets the others run.
    ''' </summary>
    Private Class LogEventThread
        Public Parent As clsLogging
        Public Msg As String
        Public EventType As System.Diagnostics.EventLogEntryType

        Public Sub Start()

            Try
                ' Information messages skip the Windows event log but still reach the log file and
                ' the server.
                If EventType <> EventLogEntryType.Information Then Parent.WriteToEventLog(Msg, ccProgramName, EventType, ccEventLogName)
            Catch ex As Exception
            End Try

            Try
                Parent.LogDebug(Msg)
            Catch ex As Exception
            End Try

            Try
                ' The server is told only when myServer exists and reports itself connected.
                If myServer IsNot Nothing Then
                    If myServer.Connected = True Then
                        myServer.LogPlayerMessage(EventType, Msg)
                    End If
                End If
            Catch ex As Exception
            End Try

        End Sub
    End Class

    ''' <summary>
    ''' Ticks every 60000 ms from New onward to split long open usage intervals.
    ''' </summary>
    Private WithEvents _tmrUsage As New Timers.Timer
    Friend Class cUsageInfo
        Friend Playlist As String
        Friend Item As String
        Friend Start As DateTime
        Friend [Stop] As DateTime
    End Class
    ''' <summary>
    ''' One slot per AssignmentType value, indexed by the enum's numeric value and filled lazily by
    ''' UsageStart.
    ''' </summary>
    Friend UsageInfo(5) As cUsageInfo
    ''' <summary>
    ''' Age, in minutes, after which the timer closes an open interval and reopens it.
    ''' </summary>
    Private Const _tmrFlushInterval As Double = 15 ' minutes
    Public Sub New()
        With _tmrUsage
            .AutoReset = True
            .Interval = 60000
            .Enabled = True
            .Start()
        End With

    End Sub
    Public Sub UsageStart(ByVal Playlist As String, ByVal Type As ValneRio.MileLio.Server.AssignmentType, ByVal Item As String)
        ' UTC, to match the Date.UtcNow used by UsageStop and the timer.
        Dim dtStart As DateTime = Date.UtcNow

        ' A fresh cUsageInfo has default dates rather than the sentinel date, so the close-out
        ' check below is false for it and nothing is signalled.
        If UsageInfo(Type) Is Nothing Then UsageInfo(Type) = New cUsageInfo

        With UsageInfo(Type)
            ' An interval is open while Start is set and Stop still holds the sentinel; it is
            ' closed at the same instant the new one starts, so back-to-back items leave no gap.
            If .Start <> New Date(2000, 1, 1) And .Stop = New Date(2000, 1, 1) Then
                .Stop = dtStart
                SignalUsage(.Playlist, Type, .Item, .Start, .Stop)
            End If

            .Playlist = Playlist
            .Item = Item
            .Start = dtStart
            ' Setting Stop back to the sentinel marks the new interval as open.
            .Stop = New Date(2000, 1, 1)

        End With
    End Sub
    ''' <summary>
    ''' Closes and signals any open interval for Type, then clears the slot; the timer then skips it
    ''' because Playlist and Item are empty.
    ''' </summary>
    Public Sub UsageStop(ByVal Type As ValneRio.MileLio.Server.AssignmentType)
        If UsageInfo(Type) IsNot Nothing Then
            With UsageInfo(Type)
                If .Start <> New Date(2000, 1, 1) And .Stop = New Date(2000, 1, 1) Then
                    .Stop = Date.UtcNow
                    SignalUsage(.Playlist, Type, .Item, .Start, .Stop)
                End If

                .Playlist = ""
                .Item = ""
                .Start = New Date(2000, 1, 1)
                .Stop = New Date(2000, 1, 1)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Forwards the interval only when a player exists and has LogUsage set; otherwise the interval
    ''' is dropped.
    ''' </summary>
    Private Sub SignalUsage(ByVal Playlist As String, ByVal Type As ValneRio.MileLio.Server.AssignmentType, ByVal Item As String, ByVal Start As Date, ByVal [Stop] As Date)

        If myPlayer IsNot Nothing AndAlso myPlayer.Player IsNot Nothing Then
            If myPlayer.Player.LogUsage Then
                Dim oSignalUsageThread As New SignalUsageThread
                oSignalUsageThread.Playlist = Playlist
                oSignalUsageThread.Type = Type
                oSignalUsageThread.Item = Item
                oSignalUsageThread.Start = Start
                oSignalUsageThread.Stop = [Stop]
                Dim TaskThread As New System.Threading.Thread(AddressOf oSignalUsageThread.Run)
                TaskThread.IsBackground = True
                ' A background thread at lowest priority, so the caller never waits on the server
                ' call.
                TaskThread.Priority = Threading.ThreadPriority.Lowest
                TaskThread.Start()
            End If
        End If
    End Sub
    Private Class SignalUsageThread
        ''' <summary>
        ''' Set when the helper is built, on the calling thread, so the report carries the player
        ''' name from signalling time.
        ''' </summary>
        Public player As Object = myPlayer.PlayerName
        Public Playlist As String
        Public Type As ValneRio.MileLio.Server.AssignmentType
        Public Item As String
        Public Start As Date
        Public [Stop] As Date

        Public Sub Run()
            Try
                If myServer IsNot Nothing AndAlso myServer.Connected Then
                    _server.UsageLog(myServer._clientid, player, Playlist, Type, Item, Start, [Stop])
                End If
            Catch ex As Exception
            End Try

        End Sub
    End Class
    ''' <summary>
    ''' An item started at 10:00 and still open is caught at the 10:16 tick, since 10:15 is already
    ''' past; UsageStart then signals 10:00 to about 10:16 and reopens it from then with the same
    ''' playlist and item.
    ''' </summary>
    Private Sub _tmrUsage_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmrUsage.Elapsed
        Try

            For lp As Integer = 1 To 5
                If UsageInfo(lp) IsNot Nothing Then
                    With UsageInfo(lp)
                        If .Playlist <> "" And .Item <> "" Then
                            If .Stop = New Date(2000, 1, 1) Then
                                Dim TimeSpan As Date = .Start
                                TimeSpan = TimeSpan.AddMinutes(_tmrFlushInterval)
                                If TimeSpan < Date.UtcNow Then
                                    ' lp is passed as the AssignmentType, so a slot number and its
                                    ' enum value must stay equal.
                                    UsageStart(.Playlist, lp, .Item)
                                End If
                            End If
                        End If
                    End With
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub


End Class
