Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters
Imports System.Threading

''' <summary>
''' Publishes real Server instances on one loopback TcpChannel of this test process (the channel setup
''' MileLioServer uses), each on its own data folder, and hands out proxies to them.
''' </summary>
Friend Module Loopback
    Private _lock As New Object
    Private _port As Integer

    Private Function Port() As Integer
        SyncLock _lock
            If _port = 0 Then
                Dim provServer As New BinaryServerFormatterSinkProvider With {.TypeFilterLevel = TypeFilterLevel.Full}
                Dim props As New Hashtable From {{"port", 0}, {"bindTo", "127.0.0.1"}, {"machineName", "127.0.0.1"}}
                Dim chan As New TcpChannel(props, New BinaryClientFormatterSinkProvider, provServer)
                ChannelServices.RegisterChannel(chan, False)
                RemotingConfiguration.CustomErrorsMode = CustomErrorsModes.Off
                _port = New Uri(CType(chan.ChannelData, ChannelDataStore).ChannelUris(0)).Port
            End If
            Return _port
        End SyncLock
    End Function

    ''' <summary>A new folder laid out as a site install: site.xml and a licence database (here unreadable).</summary>
    Public Function NewSiteFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath, "milelio-server-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "site.xml"), "<configuration><appSettings /></configuration>")
        File.WriteAllText(Path.Combine(folder, "database.mdb"), "")
        Return folder
    End Function

    ''' <summary>
    ''' Starts a Server as the program would from that folder and returns a remoting proxy to it; unless
    ''' licensed is False the test gives it a licence for ten players (see License).
    ''' </summary>
    Public Function StartServer(ByVal folder As String, Optional ByRef instance As Server = Nothing, Optional ByVal licensed As Boolean = True) As IServer
        Dim uri As String = "Connect" & Guid.NewGuid.ToString("N")
        SyncLock _lock
            ModServer._EnvironmentVariable_ExecutingAssemblyLocation = folder
            instance = New Server
            If licensed Then License(instance, Today.AddDays(1), 10)
            RemotingServices.Marshal(instance, uri)
        End SyncLock
        Return CType(Activator.GetObject(GetType(Server), "tcp://127.0.0.1:" & Port() & "/" & uri), IServer)
    End Function

    Public Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 5)
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition() OrElse Now > until
            Thread.Sleep(50)
        Loop
        Assert.True(condition(), "condition not met in time")
    End Sub

    Public Function OfType(Of T)(ByVal list As ArrayList) As List(Of T)
        OfType = New List(Of T)
        SyncLock list
            For Each o As Object In list
                If TypeOf o Is T Then OfType.Add(o)
            Next
        End SyncLock
    End Function
End Module

''' <summary>A scheduler callback object that records what reaches its Notifications.</summary>
Public Class TestScheduler
    Inherits SchedulerApplication
    Public Received As New ArrayList
    Public Overrides ReadOnly Property SchedulerName() As String
        Get
            Return "scheduler"
        End Get
    End Property
    Public Sub Notifications(ByVal al As ArrayList)
        SyncLock Received
            Received.AddRange(al)
        End SyncLock
    End Sub
End Class

''' <summary>A player callback object that records what reaches its Notifications.</summary>
Public Class TestPlayer
    Inherits PlayerApplication
    Public Received As New ArrayList
    Public Overrides ReadOnly Property PlayerName() As String
        Get
            Return "player"
        End Get
    End Property
    Public Sub Notifications(ByVal al As ArrayList)
        SyncLock Received
            Received.AddRange(al)
        End SyncLock
    End Sub
End Class
