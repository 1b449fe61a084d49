' Provides the program's logging and settings storage: daily text log files under the user's
' application data folder, Windows event log entries, and key/value pairs in an XML file shaped
' like a .NET appSettings configuration. The settings reader and writer create a skeleton file
' when none exists. They then load it with repeated, randomly delayed attempts, because the file
' may still be locked. LogDebug keeps static state across calls, so the folder is resolved once,
' the log location is announced once, and old log files are pruned at most about once a day.
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Environment
Imports System.Xml
Module modLogging

    ' This routine is used to write a tab delimited file for debugging purposes.
    Public Sub debugwrite(ByRef LogMsg As String)
        Exit Sub
        Static vDirectory As String = ""
        Static ccPrefix As String = "debug"
        Static ccExt As String = ".log"
        On Error Resume Next
        ' vDirectory contains the path information. It gets set on the first run through this sub.
        If Len(vDirectory) = 0 Then
            ' get the path to this assembly
            vDirectory = System.Reflection.Assembly.GetExecutingAssembly().Location
            ' split off the file name
            vDirectory = IO.Path.GetDirectoryName(ConfigFileName) & "\"
        End If

        Dim vFF As Integer
        ' Open file for output.
        vFF = FreeFile()
        FileOpen(vFF, vDirectory & ccPrefix & ccExt, OpenMode.Append, OpenAccess.Default, OpenShare.Shared)
        PrintLine(vFF, Now & Chr(9) & LogMsg)
        FileClose(vFF)
    End Sub

    Public ConfigFileName As String
    ''' <summary>
    ''' Writes an appSettings skeleton with no entries, so that later XPath lookups find the
    ''' /configuration/appSettings path they expect; an existing file is left untouched.
    ''' </summary>
    Private Sub CreateConfigFile(ConfigurationFile As String)
        If Not File.Exists(ConfigurationFile) Then
            Dim SW As New StreamWriter(File.Open(ConfigurationFile, FileMode.Create))

            SW.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            SW.WriteLine("<configuration>")
            SW.WriteLine("  <appSettings>")
            SW.WriteLine("    <!--   User application and configured property settings go here.-->")
            SW.WriteLine("    <!--   Example: <add key=""settingName"" value=""settingValue""/> -->")
            SW.WriteLine("  </appSettings>")
            SW.WriteLine("</configuration>")
            SW.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns the value attribute of the add element whose key attribute equals key, or Nothing
    ''' when there is no such element.
    ''' </summary>
    Public Function GetConfigFileSetting(ConfigurationFile As String, key As String) As String
        Dim doc As New XmlDocument()
        If Not File.Exists(ConfigurationFile) Then
            CreateConfigFile(ConfigurationFile)
        End If
        ' Each attempt first sleeps 101 to 200 ms: Rnd gives at least 0 but less than 1, so
        ' Int(100*Rnd) is 0 to 99, and 101 is added. A failed load retries, the hundredth failure
        ' is rethrown, and a successful load leaves the loop through Exit For.
        For n As Integer = 1 To 100 ' file can still be locked
            Try
                Thread.Sleep(CInt(100.0F + Int(100.0F * Rnd()) + 1))
                doc.Load(ConfigurationFile)
            Catch ex As Exception
                If n = 100 Then
                    Throw ex
                Else
                    Continue For
                End If
            End Try
            Exit For
        Next

        Dim node As XmlNode = doc.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")
        If node IsNot Nothing Then
            Return node.Attributes.GetNamedItem("value").Value
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Loads the file with the same retry loop as GetConfigFileSetting, then updates or adds the
    ''' add element for key and saves the whole document back over the file.
    ''' </summary>
    Public Sub SaveConfigFileSetting(ConfigurationFile As String, key As String, value As String)
        Dim doc As New XmlDocument()
        If Not File.Exists(ConfigurationFile) Then
            CreateConfigFile(ConfigurationFile)
        End If
        For n As Integer = 1 To 100 ' file can still be locked
            Try
                Thread.Sleep(CInt(100.0F + Int(100.0F * Rnd()) + 1))
                doc.Load(ConfigurationFile)
            Catch ex As Exception
                If n = 100 Then
                    Throw ex
                Else
                    Continue For
                End If
            End Try
            Exit For
        Next

        Dim node As XmlElement = doc.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")
        If node IsNot Nothing Then
            node.Attributes.GetNamedItem("value").Value = value
        Else
            ' A new key becomes an add element appended under appSettings. If that section is
            ' missing, it is first created under the configuration root, and any failure there is
            ' wrapped as "Could not set value".
            node = doc.CreateElement("add")
            node.SetAttribute("key", key)
            node.SetAttribute("value", value)
            Dim AddNode As XmlNode = doc.DocumentElement.SelectSingleNode("/configuration/appSettings")
            If AddNode IsNot Nothing Then
                AddNode.AppendChild(node)
            Else
                Try
                    AddNode = doc.DocumentElement.SelectSingleNode("/configuration")
                    AddNode.AppendChild(doc.CreateElement("appSettings"))
                    AddNode = doc.DocumentElement.SelectSingleNode("/configuration/appSettings")
                    AddNode.AppendChild(node)
                Catch ex As Exception
                    Throw New Exception("Could not set value", ex)
                End Try
            End If
        End If
        doc.Save(ConfigurationFile)
    End Sub
    ''' <summary>
    ''' Writes Entry to the Windows event log under the AppName source, returning True when the
    ''' write succeeds and False on any exception.
    ''' </summary>
    Public Function WriteToEventLog(Entry As String, _
         Optional AppName As String = "ValneRio", _
         Optional EventType As EventLogEntryType = EventLogEntryType.Warning, _
         Optional LogName As String = "Application") As Boolean
        Dim objEventLog As New EventLog()

        ' Static, so the source check and creation run only on the first call in the process,
        ' whether or not they succeed.
        Static bDoOnce As Boolean = False

        Try
            '  Register the App as an Event Source.
            If bDoOnce = False Then
                bDoOnce = True
                If EventLog.SourceExists(AppName) = False Then
                    EventLog.CreateEventSource(AppName, LogName)
                    objEventLog.Source = AppName
                    ' The log of a newly created source is set to overwrite entries as needed once
                    ' it is full.
                    objEventLog.ModifyOverflowPolicy(OverflowAction.OverwriteAsNeeded, 7)
                End If
            End If

            '  Log the Entry.
            objEventLog.Source = AppName
            objEventLog.WriteEntry(Entry, EventType)
            Return True

        Catch ex As Exception
            Return False

        Finally
            ' Disposed in Finally, so the EventLog object is released on both the success and the
            ' failure path.
            objEventLog.Dispose()
        End Try
    End Function

    Const LogfileName As String = "Logfile "

    ''' <summary>
    ''' The trailing backslash lets LogFile append a file name directly to this folder.
    ''' </summary>
    Private Function LogFolder() As String
        ' Return a short-term place to store working files.
        Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & _
            ccProgramCompany & "\" & ccProgramName & "\"
    End Function

    ''' <summary>
    ''' Recomputed on every call, so writing moves to a new file when the date changes. Month and
    ''' day are zero-padded (month 3 gives "03"), so names sort in date order.
    ''' </summary>
    Public Function LogFile() As String
        Return LogFolder() & LogfileName & Now.Year & Format(Now.Month, "00") & Format(Now.Day, "00") & ".log"
    End Function

    ' This routine is used to log errors during application development or debugging
    Public Sub LogDebug(ByRef LogMsg As String)
        ' Console output is tried first and its errors ignored, so a console failure does not stop
        ' the file write.
        Try
            Console.WriteLine(Now & vbTab & LogMsg)
        Catch ex As Exception

        End Try
        Try
            ' Statics persist across calls: sDir is resolved and created once, and DeleteDate
            ' starts at the first call's time, so the first pruning check can run soon after.
            Static sDir As String = "", DeleteDate As Date = Now
            Static bFirstRun As Boolean = True
            Dim vFF As Integer
            Dim LogDir As String = LogFile()

            ' Get the folder of existing logfiles
            If Len(sDir) = 0 Then
                sDir = LogFolder()
                If Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)
            End If

            ' Debug-write the message
            If bFirstRun Then
                bFirstRun = False
                Console.WriteLine("Logfile is written to " & LogFile())
            End If

            ' Replace the next three lines with other logging mechanism if desired
            vFF = FreeFile()
            ' Each message opens the file, appends one line and closes it again, so no handle
            ' stays open between calls.
            FileOpen(vFF, LogFile(), OpenMode.Append, OpenAccess.Default, OpenShare.Shared)
            PrintLine(vFF, Now & vbTab & LogMsg)
            FileClose(vFF)

            ' Check if existing logfiles are older than fifteen days, and delete them
            If Date.Compare(DeleteDate, Now) < 0 Then
                DeleteDate = Now.AddDays(1)
                Dim dDate As DateTime = Now.AddDays(-15)
                ' The cutoff is the log name from fifteen days ago; because names are zero-padded
                ' year, month and day, string order matches date order.
                Dim sLogName As String = LogfileName & dDate.Year & Format(dDate.Month, "00") & Format(dDate.Day, "00")
                ' Delete all logfiles earlier
                sLogName = sLogName.ToLower()
                For Each sFile As String In Directory.GetFiles(sDir)
                    Dim sName As String = IO.Path.GetFileNameWithoutExtension(sFile.ToString().ToLower())
                    If sName.StartsWith(LogfileName.ToLower()) Then
                        ' Both names are lowercased before comparing. A file named for the day
                        ' before the cutoff sorts lower and is deleted, while the cutoff day's own
                        ' file is kept, because equal names are not less.
                        If sName < sLogName Then
                            ' Delete it
                            IO.File.Delete(sFile)
                        End If
                    End If
                Next

            End If
        Catch ex As Exception
            ' Any failure in folder creation, writing or pruning is reported on the console
            ' instead of propagating to the caller.
            Console.WriteLine("LogDebug error: " & ex.Message)
        End Try
    End Sub


End Module
