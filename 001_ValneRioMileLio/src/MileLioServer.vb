Option Strict On
Option Explicit On 
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters
Public Class MileLioServer
    Inherits System.ServiceProcess.ServiceBase

    Private WithEvents tmr As System.Timers.Timer
    Private _svr As Server
    Private _running As Boolean = False
    Private _portnumber As Double = 8000
    Private _chan As TcpChannel
#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Service overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' More than one user Service may run within the same process. To add
        ' another service to this process, change the following line to
        ' create a second service object.
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New MileLioServer}

        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.ServiceName = modProductInfo.ccServiceName
    End Sub

#End Region

    Protected Overrides Sub OnStart(ByVal args() As String)
        ' Add code here to start your service. Your service will not run if this method fails.
        On Error Resume Next
        tmr = New System.Timers.Timer
        tmr.Interval = 5000
        tmr.AutoReset = True
        tmr.Enabled = True
        tmr.Start()

    End Sub

    Protected Overrides Sub OnStop()
        ' Add code here to perform any tear-down necessary to stop your service.
        On Error Resume Next
        tmr.Stop()
        ChannelServices.UnregisterChannel(_chan)
    End Sub

    Private Sub tmr_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmr.Elapsed
        Static IsInProgress As Boolean = False
        If IsInProgress Then Exit Sub
        Try
            IsInProgress = True
            If _running = False Then

                ' first, look in the common application directory
                Dim sFileName As String = Path.GetDirectoryName(Path.GetDirectoryName(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData)) & "\" & ccProgramName & ".xml"
                If CDbl(GetConfigFileSetting(sFileName, "ServerPortNumber")) <> 0 Then _portnumber = CDbl(GetConfigFileSetting(sFileName, "ServerPortNumber"))

                ' Then in the application path

                ModServer._EnvironmentVariable_ExecutingAssemblyLocation = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)
                sFileName = _EnvironmentVariable_ExecutingAssemblyLocation + "\site.xml"
                If System.IO.File.Exists(sFileName) Then
                    _portnumber = CDbl(GetConfigFileSetting(sFileName, "ServerPortNumber"))
                End If

                WriteToEventLog("Starting " & ccProgramName & " at port " & _portnumber, ccProgramName, EventLogEntryType.Information, ccEventLogName)

                Dim provServer As New BinaryServerFormatterSinkProvider
                Dim provClient As New BinaryClientFormatterSinkProvider
                Dim propBag As IDictionary = New Hashtable

                provServer.TypeFilterLevel = TypeFilterLevel.Full
                propBag.Add("port", _portnumber)
                _chan = New TcpChannel(propBag, provClient, provServer)

                ChannelServices.RegisterChannel(_chan, False)
                RemotingConfiguration.RegisterWellKnownServiceType(GetType(Server), "Connect", WellKnownObjectMode.Singleton)
                RemotingConfiguration.CustomErrorsMode = CustomErrorsModes.Off
                _running = True
                WriteToEventLog(ccProgramName & " started", ccProgramName, EventLogEntryType.Information, ccEventLogName)

            End If
            IsInProgress = False
        Catch ex As Exception
            IsInProgress = False
            _running = False
            WriteToEventLog("Failed to start " & ccProgramName & ": " & ex.Message, ccProgramName, EventLogEntryType.Error, ccEventLogName)
            Throw New Exception(ex.Message)
        Finally
        End Try
    End Sub


End Class
