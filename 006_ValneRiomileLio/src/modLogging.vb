' Stores key/value settings in an XML file shaped like an appSettings section, and writes log text
' to a console, a daily text file and the Windows event log. GetConfigFileSetting and
' SaveConfigFileSetting both create a skeleton file when none exists, then load it with up to 100
' randomly delayed attempts before looking up the add element whose key matches. LogFile names the
' day's file inside LogFolder, built from the company and program names. LogDebug appends each
' message there and, about once a day, deletes log files older than fifteen days, so it must keep
' using LogfileName as the prefix that LogFile writes.
Imports System.Threading
Imports System.Xml
Imports System.IO


Friend Module modLogging
    ''' <summary>
    ''' The trailing space is part of every log file name, giving names like "Logfile YYYYMMDD.log";
    ''' the cleanup in LogDebug matches on this prefix.
    ''' </summary>
    Private Const LogfileName As String = "Logfile "
    Public ConfigFileName As String
    Public Sub debugwrite(ByRef LogMsg As String)

        Exit Sub

        Static TmpFileName As String = ""
        Static TmpSuffix As String = "debug"
        Static TmpPath As String = ".log"

        On Error Resume Next 'continue execution anyways
        If Len(TmpFileName) = 0 Then
            TmpFileName = System.Reflection.Assembly.GetExecutingAssembly.Location
            TmpFileName = System.IO.Path.GetDirectoryName(ConfigFileName) & "\"
        End If
        Dim i As Integer = FreeFile()
        FileOpen(i, TmpFileName & TmpSuffix & TmpPath, OpenMode.Append, OpenAccess.Default, OpenShare.Shared)
        PrintLine(i, Now & vbTab & LogMsg)
        FileClose(i)
    End Sub

    ''' <summary>
    ''' Writes the empty configuration/appSettings skeleton only when the file is absent, so an
    ''' existing file and its settings are never overwritten.
    ''' </summary>
    Private Sub CreateConfigFile(ByVal ConfigurationFile As String)
        If Not System.IO.File.Exists(ConfigurationFile) Then
            Dim stmXML As New IO.StreamWriter(System.IO.File.Open(ConfigurationFile, IO.FileMode.Create))
            stmXML.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            stmXML.WriteLine("<configuration>")
            stmXML.WriteLine("  <appSettings>")
            stmXML.WriteLine("    <!--   User application and configured property settings go here.-->")
            stmXML.WriteLine("    <!--   Example: <add key=""settingName"" value=""settingValue""/> -->")
            stmXML.WriteLine("  </appSettings>")
            stmXML.WriteLine("</configuration>")
            stmXML.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns the value attribute of the first add element whose key matches, or Nothing when no
    ''' element has that key.
    ''' </summary>
    Public Function GetConfigFileSetting(ByVal ConfigurationFile As String, ByVal key As String) As String
        Dim docData As New Xml.XmlDocument
        Dim nodFound As Xml.XmlNode
        ' With no resolver, loading does not fetch external resources such as DTDs named in the
        ' file.
        docData.XmlResolver = Nothing

        If Not System.IO.File.Exists(ConfigurationFile) Then
            CreateConfigFile(ConfigurationFile)
        End If

        ' Each attempt first sleeps 101 to 200 ms (Int(100 * Rnd()) is 0 to 99), so a file held by
        ' another writer is retried for roughly 10 to 20 seconds; a success leaves through Exit
        ' For, and only the 100th failure is rethrown.
        For Count As Integer = 1 To 100
            Try
                System.Threading.Thread.Sleep(100 + Int(100 * Rnd()) + 1)
                docData.Load(ConfigurationFile)
            Catch ex As Exception
                If Count = 100 Then
                    Throw ex
                End If
                Continue For
            End Try
            Exit For
        Next

        nodFound = docData.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")
        If Not nodFound Is Nothing Then
            Return nodFound.Attributes.GetNamedItem("value").Value
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Overwrites the value of the matching add element, or appends a new one, then saves the whole
    ''' document back to the same path.
    ''' </summary>
    Public Sub SaveConfigFileSetting(ByVal ConfigurationFile As String, ByVal key As String, ByVal value As String)
        Dim docData As New Xml.XmlDocument
        Dim nodFound As Xml.XmlElement
        Dim nodAppSection As Xml.XmlNode
        docData.XmlResolver = Nothing

        If Not System.IO.File.Exists(ConfigurationFile) Then
            CreateConfigFile(ConfigurationFile)
        End If

        For Count As Integer = 1 To 100
            Try
                System.Threading.Thread.Sleep(100 + Int(100 * Rnd()) + 1)
                docData.Load(ConfigurationFile)
            Catch ex As Exception
                If Count = 100 Then
                    Throw ex
                End If
                Continue For
            End Try
            Exit For
        Next

        nodFound = CType(docData.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]"), XmlElement)
        If Not nodFound Is Nothing Then
            nodFound.Attributes.GetNamedItem("value").Value = value
        Else
            ' The new element is built first and placed afterwards, because the appSettings
            ' section it belongs in may not exist yet.
            nodFound = docData.CreateElement("add")
            nodFound.SetAttribute("key", key)
            nodFound.SetAttribute("value", value)
            nodAppSection = docData.DocumentElement.SelectSingleNode("/configuration/appSettings")
            If Not nodAppSection Is Nothing Then
                nodAppSection.AppendChild(nodFound)
            Else
                ' If the root is not "configuration", the lookup returns Nothing and AppendChild
                ' throws, which surfaces as "Could not set value" with the original exception
                ' inside.
                Try
                    nodAppSection = docData.DocumentElement.SelectSingleNode("/configuration")
                    nodAppSection.AppendChild(docData.CreateElement("appSettings"))
                    nodAppSection = docData.DocumentElement.SelectSingleNode("/configuration/appSettings")
                    nodAppSection.AppendChild(nodFound)
                Catch e As Exception
                    Throw New System.Exception("Could not set value", e)
                End Try
            End If
        End If

        ' Saving is a single attempt with no retry loop, unlike loading.
        docData.Save(ConfigurationFile)

    End Sub

    ''' <summary>
    ''' Returns True when the entry was written and False when any step throws, for example when
    ''' creating the source fails.
    ''' </summary>
    Public Function WriteToEventLog(ByVal Entry As String, _
    ByVal AppName As String, _
    ByVal EventType As EventLogEntryType, _
    ByVal LogName As String) As Boolean

        Dim objEventLog As New EventLog()

        ' create an event source, specifying the name of a log that
        ' does not currently exist to create a new, custom log
        Static LogBlocked As Boolean = False

        Try

            ' LogBlocked is static, so the source check and creation run only on the first call in
            ' the process, for whatever AppName that call passes; later calls go straight to
            ' writing.
            If Not LogBlocked Then
                LogBlocked = True
                If Not System.Diagnostics.EventLog.SourceExists(AppName) Then
                    System.Diagnostics.EventLog.CreateEventSource(AppName, LogName)
                    objEventLog.Source = AppName
                    objEventLog.ModifyOverflowPolicy(OverflowAction.OverwriteAsNeeded, 7)
                End If
            End If

            ' Set again here because the branch above assigns Source only when it has just created
            ' the source.
            objEventLog.Source = AppName

            ' Write an informational entry to the event log.
            objEventLog.WriteEntry(Entry, EventType)

            Return True

        Catch ex As Exception
            Return False
        Finally
            ' Runs on both the success and failure paths, so the EventLog object is released
            ' before either return value reaches the caller.
            objEventLog.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Result ends with a backslash so that LogFile can append the file name directly.
    ''' </summary>
    Private Function LogFolder() As String
        LogFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & _
        modProductInfo.ccProgramCompany & "\" & modProductInfo.ccProgramName & "\"
    End Function

    Public Function LogFile() As String
        Dim TmpFileName As String = LogFolder()
        ' Month and day are padded to two digits (3 becomes "03"), so comparing the names as text
        ' orders them by date.
        Dim TmpSuffix As String = LogfileName & Now.Year & Format(Now.Month, "00") & Format(Now.Day, "00")
        Dim TmpPath As String = ".log"
        Return TmpFileName & TmpSuffix & TmpPath
    End Function

    Public Sub LogDebug(ByRef LogMsg As String)
        ' A failing console write is ignored so that the message still reaches the file.
        Try
            Console.WriteLine(Now & vbTab & LogMsg)
        Catch
        End Try

        Try
            Static TmpFileName As String = ""

            Dim LogName As String = LogFile()

            ' Static, so it is set once on the first call; that call usually finds Today < Now,
            ' runs the cleanup and moves Today a day ahead, limiting later cleanups to about one
            ' per day.
            Static Today As Date = Now

            ' The folder is resolved and created only on the first call; later calls reuse the
            ' stored path.
            If Len(TmpFileName) = 0 Then
                TmpFileName = LogFolder()
                If Not System.IO.Directory.Exists(TmpFileName) Then
                    IO.Directory.CreateDirectory(TmpFileName)
                End If
            End If

            ' The log location is printed to the console once per process.
            Static FirstTimeWriteFileLocation As Boolean = True

            If FirstTimeWriteFileLocation Then
                FirstTimeWriteFileLocation = False
                Console.WriteLine("Logfile is written to " & LogFile())
            End If

            Dim i As Integer = FreeFile()
            FileOpen(i, LogFile(), OpenMode.Append, OpenAccess.Default, OpenShare.Shared)
            PrintLine(i, Now & vbTab & LogMsg)
            FileClose(i)

            If Today < Now Then
                Today = Now.AddDays(1)

                Dim LastDayToKeepLogAsText As Date = Now.AddDays(-15)

                Dim LogFilenameIfNotToBeDeleted As String
                ' The cutoff name is the name the file from 15 days back would have, lowercased to
                ' match the lowercased names it is compared with.
                LogFilenameIfNotToBeDeleted = LogfileName & LastDayToKeepLogAsText.Year & Format(LastDayToKeepLogAsText.Month, "00") & Format(LastDayToKeepLogAsText.Day, "00")

                LogFilenameIfNotToBeDeleted = LogFilenameIfNotToBeDeleted.ToLower()
                Dim dirs() As String
                dirs = System.IO.Directory.GetFiles(TmpFileName)

                For Each foundfile In dirs
                    Dim FilenameOnly As String = System.IO.Path.GetFileNameWithoutExtension(foundfile.ToString.ToLower)
                    If FilenameOnly.StartsWith(LogfileName.ToLower) Then
                        ' Text comparison works as a date comparison because of the fixed YYYYMMDD
                        ' form: files from before the cutoff day are deleted, while the cutoff day
                        ' and later are kept.
                        If FilenameOnly < LogFilenameIfNotToBeDeleted Then
                            System.IO.File.Delete(foundfile)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            ' Every logging failure stops here, so LogDebug never throws to its caller.
            Console.WriteLine("LogDebug error: " & ex.Message)
        End Try
    End Sub

End Module
