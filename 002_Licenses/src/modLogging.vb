' Provides helpers for XML appSettings-style configuration files, plain-text log files and Windows
' event log entries. GetConfigFileSetting and SaveConfigFileSetting create a skeleton file when
' none exists, then retry the load with short random pauses so that another process briefly
' holding the file does not fail the call. LogDebug echoes each message to the console and appends
' it to a per-day file whose path comes from LogFolder and LogFile. About once a day it deletes
' log files older than fifteen days. WriteToEventLog registers its event source once per process
' before writing.
Imports System.IO
Imports System.Windows.Forms
Imports System.Threading
Imports System.Xml

Module modLogging
   Public ConfigFileName As String
   Private Const LogfileName As String = "Logfile "
   Public Sub debugwrite(ByRef LogMsg As String)
      Exit Sub
      Static LogFilePath As String = ""
      Static LogfileName As String = "debug"
      Static Extension As String = ".log"
      Dim FreeFileNr As Integer
      ' Error handling: if an error occurs in this function, or in functions 
      '                 called from this function, then this error should be logged

      ' append 1 line to the logfile (of today)
      On Error Resume Next
      ' Don't set build trap in LogDebug, otherwise recursion is invoked

      If Len(LogFilePath) = 0 Then
         LogFilePath = Reflection.Assembly.GetExecutingAssembly.Location
         LogFilePath = Path.GetDirectoryName(ConfigFileName) & "\"
      End If
      FreeFileNr = FreeFile()
      FileOpen(FreeFileNr, LogFilePath & LogfileName & Extension, OpenMode.Append, , OpenShare.Shared)
      PrintLine(FreeFileNr, Now & vbTab & LogMsg)
      FileClose(FreeFileNr)
   End Sub
   ''' <summary>
   ''' Writes a minimal configuration root with an empty appSettings section, and only when the file
   ''' is absent, so existing settings are never overwritten. It throws if the target folder does
   ''' not exist.
   ''' </summary>
   Private Sub CreateConfigFile(ByVal ConfigurationFile As String)
      If Not File.Exists(ConfigurationFile) Then
         Dim m_sw As StreamWriter
         m_sw = New StreamWriter(File.Open(ConfigurationFile, FileMode.Create))
         'write new file
         m_sw.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
         m_sw.WriteLine("<configuration>")
         m_sw.WriteLine("  <appSettings>")
         m_sw.WriteLine("    <!--   User application and configured property settings go here.-->")
         m_sw.WriteLine("    <!--   Example: <add key=""settingName"" value=""settingValue""/> -->")
         m_sw.WriteLine("  </appSettings>")
         m_sw.WriteLine("</configuration>")
         m_sw.Close()
      End If

   End Sub
   ''' <summary>
   ''' Returns the value attribute of the add element whose key matches, or Nothing when no such
   ''' element exists.
   ''' </summary>
   Public Function GetConfigFileSetting(ByVal ConfigurationFile As String, ByVal key As String) As String
      Dim m_xmld As XmlDocument
      Dim m_node As XmlNode

      'Create the XML Document
      m_xmld = New XmlDocument()
      ' With no resolver, external DTDs and entities are not fetched while loading.
      m_xmld.XmlResolver = Nothing
      'Load the Xml file
      If Not File.Exists(ConfigurationFile) Then
         CreateConfigFile(ConfigurationFile)
      End If
      Dim i As Integer

      ' Up to 100 load attempts are made, each preceded by a pause, so even a first success costs
      ' at least about 0.1 s. A failure on the last attempt is rethrown, which means a file that
      ' stays unreadable gives up after roughly 10 to 20 seconds.
      For i = 1 To 100
         Try
            Thread.Sleep(100 + Int(100 * Rnd()) + 1) 'wait between 100 and 200 milliseconds
            m_xmld.Load(ConfigurationFile)
         Catch exp As Exception
            If i = 100 Then
               Throw exp
            End If
            Continue For
         End Try
         ' Reached only after a successful load.
         Exit For
      Next
      'Get the name node
      m_node = m_xmld.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")

      If Not m_node Is Nothing Then
         ' If the matching element has no value attribute, GetNamedItem returns Nothing and this
         ' line throws.
         Return m_node.Attributes.GetNamedItem("value").Value
      End If
      Return Nothing
   End Function

   ''' <summary>
   ''' Sets the value on the matching add element, or appends a new one, creating appSettings under
   ''' configuration if needed. The whole document is then saved over the file. Loading uses the
   ''' same retry loop as GetConfigFileSetting, but the save is attempted once.
   ''' </summary>
   Public Sub SaveConfigFileSetting(ByVal ConfigurationFile As String, ByVal key As String, ByVal value As String)
      Dim m_xmld As XmlDocument
      'Create the XML Document
      m_xmld = New XmlDocument()
      m_xmld.XmlResolver = Nothing
      'Load the Xml file
      If Not File.Exists(ConfigurationFile) Then
         CreateConfigFile(ConfigurationFile)
      End If
      Dim i As Integer
      For i = 1 To 100
         Try
            Thread.Sleep(100 + Int(100 * Rnd()) + 1) 'wait between 100 and 200 milliseconds
            m_xmld.Load(ConfigurationFile)
         Catch exp As Exception
            If i = 100 Then
               Throw exp
            End If
            Continue For
         End Try
         Exit For
      Next
      Dim m_element As XmlElement
  
      'Create the new node element
      m_element = DirectCast(m_xmld.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]"), XmlElement)

      If Not m_element Is Nothing Then
         m_element.Attributes.GetNamedItem("value").Value = value
      Else
         m_element = m_xmld.CreateElement("add")
         m_element.SetAttribute("key", key)
         m_element.SetAttribute("value", value)
         Dim xnode As XmlNode
         xnode = m_xmld.DocumentElement.SelectSingleNode("/configuration/appSettings")
         ' If the root is not configuration, the lookup yields Nothing and AppendChild fails; that
         ' failure is rewrapped as Could not set value.
         If xnode Is Nothing Then
            Try
               xnode = m_xmld.DocumentElement.SelectSingleNode("/configuration")
               xnode.AppendChild(m_xmld.CreateElement("appSettings"))
               xnode = m_xmld.DocumentElement.SelectSingleNode("/configuration/appSettings")
               xnode.AppendChild(m_element)
            Catch exp As Exception
               Throw New Exception("Could not set value", exp)
            End Try
         Else
            xnode.AppendChild(m_element)
         End If
      End If
      m_xmld.Save(ConfigurationFile)
   End Sub
   ''' <summary>
   ''' Returns False instead of throwing on any failure. The Static flag lets source registration
   ''' run only on the first call in the process, even if that call failed or used another AppName;
   ''' later calls only write.
   ''' </summary>
   Public Function WriteToEventLog(ByVal Entry As String, ByVal AppName As String, ByVal EventType As EventLogEntryType, ByVal LogName As String) As Boolean
      'Returns True if no error occured. Otherwise false.
      Dim objEventLog As New EventLog()
      Static EventSourceBound As Boolean = False
      Try

         'Register the App as an Event Source
         If Not EventSourceBound Then
            EventSourceBound = True
            If Not EventLog.SourceExists(AppName) Then
               EventLog.CreateEventSource(AppName, LogName)
               objEventLog.Source = AppName
               objEventLog.ModifyOverflowPolicy(OverflowAction.OverwriteAsNeeded, 7)
            End If
         End If

         objEventLog.Source = AppName

         'WriteEntry is overloaded; this is one
         'of the easier versions to use.
         objEventLog.WriteEntry(Entry, EventType)
         Return True
      Catch ex As Exception
         Return False
      Finally
         objEventLog.Dispose()
      End Try
   End Function

   ''' <summary>
   ''' Uses the per-user application data folder plus company and program folders, with a trailing
   ''' backslash so file names can be appended directly.
   ''' </summary>
   Private Function LogFolder() As String
      'Return a folder where to write to.
      Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & _
         ccProgramCompany & "\" & ccProgramName & "\"
   End Function

   ''' <summary>
   ''' The name carries the year, a two-digit month and a two-digit day (month 3 becomes 03). These
   ''' fixed-width digits make names of the same prefix sort by date as plain strings.
   ''' </summary>
   Public Function LogFile() As String
      'Contains the name of the logfile
      Const LogfileName As String = "Logfile "
      Const Extension As String = ".log"

      Return LogFolder() & LogfileName & Now.Year & Format(Now.Month, "00") & Format(Now.Day, "00") & Extension
   End Function

   ''' <summary>
   ''' Never throws: the console write and the file work are caught separately, and file errors are
   ''' reported on the console. Static locals keep the created folder, the first-call notice and the
   ''' next cleanup time across calls.
   ''' </summary>
   Public Sub LogDebug(ByRef LogMsg As String)
      Dim FreeFileNr As Integer
      Dim LogFile As String
      Dim dtFirmDeleteDate As New Date
      Const LogfileName As String = "Logfile "
      Dim sFirmFileName As String
      Dim cfilestofirmdelete As String()

      'Erst ein Kreischen
      Try
         Console.WriteLine(Now & vbTab & LogMsg)
      Catch ex As Exception

      End Try
      ' append 1 line to the logfile (of today)
      Try
         Static ApplDataPath As String = ""

         LogFile = Licenses.LogFile
         ' Starts at the time of the first call, so a cleanup pass normally runs on that call and
         ' then at most once a day.
         Static NextDeleteDate As Date = Now()

         If Len(ApplDataPath) = 0 Then
            ApplDataPath = Licenses.LogFolder
            If Not Directory.Exists(ApplDataPath) Then Directory.CreateDirectory(ApplDataPath)
         End If

         Static NewLogfile As Boolean = True
         If NewLogfile Then
            NewLogfile = False
            Console.WriteLine("Logfile is written to " & Licenses.LogFile)
         End If

         FreeFileNr = FreeFile()
         ' The file is opened in shared append mode and closed for each message, so no handle
         ' stays open between calls.
         FileOpen(FreeFileNr, Licenses.LogFile, OpenMode.Append, , OpenShare.Shared)
         PrintLine(FreeFileNr, Now & vbTab & LogMsg)
         FileClose(FreeFileNr)
         ' between now and the date on which the logfiles should be deleted
         If NextDeleteDate < Now Then
            NextDeleteDate = Now.AddDays(+1)

            ' The cutoff is built like LogFile's name, but for the date 15 days back. Because both
            ' strings are lower-cased and fixed-width, a file one day older sorts lower and is
            ' deleted, while the cutoff day's own file compares equal and is kept.
            dtFirmDeleteDate = Now.AddDays(-15)
            sFirmFileName = (LogfileName & dtFirmDeleteDate.Year & Format((dtFirmDeleteDate.Month), "00") & Format((dtFirmDeleteDate.Day), "00"))
            sFirmFileName = sFirmFileName.ToLower

            cfilestofirmdelete = System.IO.Directory.GetFiles(ApplDataPath) 'Get a list of files in the directory.
            For Each LogFile In cfilestofirmdelete
               Dim sFilename As String
               sFilename = System.IO.Path.GetFileNameWithoutExtension(LogFile.ToString.ToLower)
               ' Only names starting with the log prefix are compared, so other files in the
               ' folder survive.
               If sFilename.StartsWith(LogfileName.ToLower) Then
                  If sFilename < sFirmFileName Then
                     System.IO.File.Delete(LogFile)
                  End If
               End If
            Next
         End If

      Catch mye As Exception
         Console.WriteLine("LogDebug error: " & mye.Message)
      End Try

   End Sub

End Module
