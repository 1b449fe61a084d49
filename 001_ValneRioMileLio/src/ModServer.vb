Public Module ModServer
    ''' <summary>The folder of the running program, where site.xml and database.mdb are looked for.</summary>
    Public _EnvironmentVariable_ExecutingAssemblyLocation As String

    ''' <summary>Writes an entry to the given event log, creating the source when needed. False when it could not.</summary>
    Public Function WriteToEventLog(ByVal Entry As String, ByVal AppName As String, ByVal EventType As EventLogEntryType, ByVal LogName As String) As Boolean
        Try
            If Not EventLog.SourceExists(AppName) Then EventLog.CreateEventSource(AppName, LogName)
            Using objEventLog As New EventLog(LogName)
                objEventLog.Source = AppName
                objEventLog.WriteEntry(Entry, EventType)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
