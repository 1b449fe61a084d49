Imports Janus.Windows.Ribbon
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.InteropServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    'Purpose to convert to network time
    Public Sub SetSystemTime(ByVal value As Date)

        ' Failures are written to the application output window instead of being thrown. A zero
        ' result from the set call is logged with its Win32 error text, and any other exception is
        ' caught below, so callers never see an error.
        Try
            Dim mySt As New SYSTEMTIME

            mySt.wYear = value.Year
            mySt.wMonth = value.Month

            mySt.wDay = value.Day
            mySt.wHour = value.Hour

            mySt.wMinute = value.Minute
            mySt.wSecond = value.Second

            mySt.wMilliseconds = value.Millisecond

            If SetSystemTime(mySt) = 0 Then
                OutputWindowApplication.Add("Error setting system time: " & New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error()).Message)
            End If

        Catch ex As Exception
            OutputWindowApplication.Add("Error setting system time: " & ex.Message)
        End Try
    End Sub

    'Private variables
    Public WithEvents _server As MileLio.IServer
    ''' <summary>
    ''' The main timer. Each tick either connects to the server and loads its data, or checks that
    ''' an existing connection is still alive; see _tmr_Elapsed.
    ''' </summary>
    Private WithEvents _tmr As System.Timers.Timer
    ''' <summary>
    ''' Started once in frmMain_Load with AutoReset off, so it fires once unless something starts it
    ''' again. It has no SynchronizingObject, so its Elapsed event runs on a thread-pool thread.
    ''' </summary>
    Private WithEvents _tmrThumbnails As System.Timers.Timer
    ''' <summary>
    ''' Quick-access copy of the ribbon's Save command. The document tabs set its Enabled state
    ''' along with DropDownCommandSave.
    ''' </summary>
    Public WithEvents QATBSave As Janus.Windows.Ribbon.ButtonCommand

    ''' <summary>
    ''' Each time the form is activated, the focus goes back to this link label.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        LinkLabelAddANewPlayer.Focus()
    End Sub

    ''' <summary>
    ''' Settings are saved before any tab is checked, so they are written even if a tab's Cancel
    ''' later stops the close. The loop walks a copy of the page list because each page is removed
    ''' inside the loop.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, _
                         ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Save the application settings
        SaveApplicationSettings()

        'Closing the application
        Try
            ' over a copy: pages are removed as the loop goes
            For Each _TabPage As TabPage In New ArrayList(Me.TabControlMain.TabPages)
                ' Stays False for any other kind of tab, so such tabs are removed without a
                ' prompt.
                Dim _modified As Boolean = False
                'Save the file if it is modified
                If TypeOf _TabPage Is PlayerTab Then
                    Dim obj As PlayerTab = CType(_TabPage, PlayerTab)
                    _modified = obj.Modified
                ElseIf TypeOf _TabPage Is GroupTab Then
                    Dim obj As GroupTab = CType(_TabPage, GroupTab)
                    _modified = obj.Modified
                ElseIf TypeOf _TabPage Is PlaylistTab Then
                    Dim obj As PlaylistTab = CType(_TabPage, PlaylistTab)
                    _modified = obj.Modified
                ElseIf TypeOf _TabPage Is TickerTab Then
                    Dim obj As TickerTab = CType(_TabPage, TickerTab)
                    _modified = obj.Modified
                ElseIf TypeOf _TabPage Is TickerTabNoPreview Then
                    Dim obj As TickerTabNoPreview = CType(_TabPage, TickerTabNoPreview)
                    _modified = obj.Modified
                End If

                If _modified = True Then
                    ' Yes saves the tab and goes on to remove it. No removes it without saving.
                    ' Cancel stops the close, but tabs handled earlier in the loop have already
                    ' been saved or dropped and removed.
                    Select Case MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, ccProgramName)
                        Case MsgBoxResult.Yes 'Save first

                            If TypeOf _TabPage Is PlayerTab Then
                                Dim obj As PlayerTab = CType(_TabPage, PlayerTab)
                                obj.Save()
                            ElseIf TypeOf _TabPage Is GroupTab Then
                                Dim obj As GroupTab = CType(_TabPage, GroupTab)
                                obj.Save()
                            ElseIf TypeOf _TabPage Is PlaylistTab Then
                                Dim obj As PlaylistTab = CType(_TabPage, PlaylistTab)
                                obj.Save()
                            ElseIf TypeOf _TabPage Is TickerTab Then
                                Dim obj As TickerTab = CType(_TabPage, TickerTab)
                                obj.Save()
                            ElseIf TypeOf _TabPage Is TickerTabNoPreview Then
                                Dim obj As TickerTabNoPreview = CType(_TabPage, TickerTabNoPreview)
                                obj.Save()
                            End If

                        Case MsgBoxResult.No 'Just close without saving

                        Case MsgBoxResult.Cancel 'Stop closing the application
                            e.Cancel = True
                            Exit Sub
                    End Select
                End If

                'Remove the controls
                If TypeOf _TabPage Is PlayerTab Then
                    Dim obj As PlayerTab = CType(_TabPage, PlayerTab)
                    TabControlMain.TabPages.Remove(obj)
                ElseIf TypeOf _TabPage Is GroupTab Then
                    Dim obj As GroupTab = CType(_TabPage, GroupTab)
                    TabControlMain.TabPages.Remove(obj)
                ElseIf TypeOf _TabPage Is PlaylistTab Then
                    Dim obj As PlaylistTab = CType(_TabPage, PlaylistTab)
                    TabControlMain.TabPages.Remove(obj)
                ElseIf TypeOf _TabPage Is TickerTab Then
                    Dim obj As TickerTab = CType(_TabPage, TickerTab)
                    TabControlMain.TabPages.Remove(obj)
                ElseIf TypeOf _TabPage Is TickerTabNoPreview Then
                    Dim obj As TickerTabNoPreview = CType(_TabPage, TickerTabNoPreview)
                    TabControlMain.TabPages.Remove(obj)
                End If
            Next
        Catch ex As Exception
            ' Any exception in the loop, such as a failing Save, cancels the close and shows its
            ' message. The open tabs that remain stay open.
            OutputWindowApplication.Add("Error while closing: " & ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, ccProgramName)
            e.Cancel = True
            Exit Sub
        End Try


        ' The server is told about the disconnect only while connected. Any error from that call
        ' is ignored so that closing goes ahead.
        Try
            If _running = True Then
                '  Close connection with the server
                _server.Disconnect(_clientid)
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each statement that fails during loading is skipped, and loading carries on with the
        ' next one.
        On Error Resume Next
        'Initiate the thradexception utility
        Dim handler As New ThreadExceptionHandler
        ' Exceptions on the UI thread that nothing else catches go to ThreadExceptionHandler.
        AddHandler Application.ThreadException, AddressOf handler.Application_ThreadException

        Me.RibbonGroup4.Visible = False


        ' CurrentUserApplicationData ends in the company, product and version folders. Taking
        ' GetDirectoryName twice removes the version and product folders, so the XML file named
        ' after the program sits in the company folder.
        _configfile = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        _configfile = System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(_configfile)) & "\" & ccProgramName & ".xml"

        ServerComputerName = GetConfigFileSetting(_configfile, "ServerComputerName")
        ServerPortNumber = GetConfigFileSetting(_configfile, "ServerPortNumber")
        ' Appending "" turns a missing (Nothing) setting into an empty string.
        ServerPublicMachineName = GetConfigFileSetting(_configfile, "PublicMachineName") & ""
        ServerAuthenticationString = GetConfigFileSetting(_configfile, "ServerAuthenticationString") & ""
        Dim activeConnectionSetting As String = GetConfigFileSetting(_configfile, "ServerActiveConnection") & ""
        ' "1" or a missing value selects an active connection, and "0" selects a passive one. Any
        ' other text leaves ServerActiveConnection as it was.
        Select Case activeConnectionSetting
            Case "1", "" 'Active connection (defaulr)
                ServerActiveConnection = True
            Case "0" 'Passive connection 
                ServerActiveConnection = False
        End Select


        ''Set the name of theapplication
        Me.Text = ccProgramName

        ' The icon is optional: it is loaded from icon.ico next to the executable only when that
        ' file exists.
        Dim fn As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        fn = System.IO.Path.GetDirectoryName(fn) & "\icon.ico"
        If System.IO.File.Exists(fn) Then
            Me.Icon = New Icon(fn)
            Me.ButtonCommandAbout.Icon = New Icon(fn)
        End If

        'Read application settings
        ReadApplicationSettings()

        'Load strings
        Me.ButtonCommandAbout.Text = ccProgramGroupName 'Set the name of the application

        'Write to the outputwindow
        OutputWindowApplication.Add("Starting application")
        OutputWindowApplication.Add("Version " & Application.ProductVersion)

        ' Disable Cross Threading errors
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False


        'Inform the user about the server status
        Me.tssServer.Text = "Disconnected from server"

        'Initiate the main timer
        _tmr = New Timers.Timer()
        ' The first tick comes after 1 second. SynchronizingObject = Me makes Elapsed run on the
        ' form's thread. With AutoReset off, the handler restarts the timer itself, at 5 seconds.
        _tmr.Interval = 1000
        _tmr.SynchronizingObject = Me
        _tmr.AutoReset = False
        _tmr.Start()

        'Add server parameters
        _serverproperties = New ServerProperties(ServerComputerName, ServerPortNumber)
        ' The property grid shows the server's settings until a tab shows its own properties.
        Me.PropertyGrid1.SelectedObject = _serverproperties

        'Show or hide help info
        If (ccProgramCompany = "AlraLix") Then
            Me.ButtonCommandCheckForUpdates.Visible = False
            Me.ButtonCommandHelp.Visible = False
            Me.ButtonCommandWebsite.Visible = False
            Me.RibbonGroup3.Visible = False
        End If

        'Create an extra save function
        QATBSave = New Janus.Windows.Ribbon.ButtonCommand
        QATBSave.Text = DropDownCommandSave.Text
        QATBSave.Image = DropDownCommandSave.Image
        QATBSave.QuickAccessVisibility = CType(1, Janus.Windows.Ribbon.QuickAccessVisibility)
        QATBSave.Enabled = False
        Ribbon1.QuickAccessCommands.Add(QATBSave)

        _tmrThumbnails = New System.Timers.Timer
        With _tmrThumbnails
            .Interval = 1000
            .Enabled = True
            .AutoReset = False
            .Start()
        End With

    End Sub

    ''' <summary>
    ''' Asks for the connection details only when no server computer name is known. Cancelling the
    ''' dialog leaves the stored values as they were, and the connection attempt still runs with
    ''' them.
    ''' </summary>
    Private Sub ConnectServer()


        Try
            ' A port that is Nothing takes ccDefaultServerPortNumber.
            If ServerPortNumber = Nothing Then ServerPortNumber = ccDefaultServerPortNumber
            If ServerComputerName = Nothing OrElse ServerComputerName.Length = 0 Then
                Dim obj As New frmConnection
                obj.ComputerName = ServerComputerName
                obj.PortNumber = ServerPortNumber
                obj.AuthenticationString = ServerAuthenticationString
                obj.ActiveConnection = ServerActiveConnection
                If obj.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ServerComputerName = obj.ComputerName
                    ServerPortNumber = obj.PortNumber
                    ServerAuthenticationString = obj.AuthenticationString
                    ServerActiveConnection = obj.ActiveConnection

                    ' The settings are persisted right away. The active flag is written as "1" or
                    ' "0", which are the values frmMain_Load reads back.
                    SaveConfigFileSetting(_configfile, "ServerComputerName", ServerComputerName)
                    SaveConfigFileSetting(_configfile, "ServerPortNumber", ServerPortNumber)
                    SaveConfigFileSetting(_configfile, "ServerAuthenticationString", ServerAuthenticationString)
                    Select Case ServerActiveConnection
                        Case True
                            SaveConfigFileSetting(_configfile, "ServerActiveConnection", "1")
                        Case False
                            SaveConfigFileSetting(_configfile, "ServerActiveConnection", "0")
                    End Select

                End If
            End If


            _serverproperties.ServerName = ServerComputerName
            _serverproperties.PortNumber = ServerPortNumber

            'Connect to the remote object
            OutputWindowApplication.Add("Connecting to " & ServerComputerName & ":" & ServerPortNumber)
            Me.tssServerInfo.Text = ServerComputerName & ":" & ServerPortNumber

            ' The TCP channel is registered only once per process, so later reconnects reuse it.
            ' Port 0 lets the system pick a free local port on which the server can call back into
            ' this client. machineName, when set, is the host name given to the server for those
            ' callbacks.
            If ChannelServices.RegisteredChannels.Length = 0 Then

                Dim serverFormatter As New BinaryServerFormatterSinkProvider
                Dim clientFormatter As New BinaryClientFormatterSinkProvider
                Dim props As IDictionary = New Hashtable

                serverFormatter.TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Low

                props("name") = ccProgramName
                props("port") = 0

                If ServerPublicMachineName <> "" Then
                    props("machineName") = ServerPublicMachineName
                End If

                _channel = New Channels.Tcp.TcpChannel(props, clientFormatter, serverFormatter)
                ChannelServices.RegisterChannel(_channel, False)
            End If

            _channelstring = "tcp://" & ServerComputerName & ":" & ServerPortNumber & "/Connect"

            ' Activator.GetObject only builds a proxy and does not contact the server. The first
            ' real remote call is Connect below, which is where an unreachable server makes this
            ' method fail.
            _server = CType(System.Activator.GetObject(GetType(MileLio.Server), _channelstring), MileLio.IServer)
            OutputWindowApplication.Add("Connected to " & ServerComputerName & ":" & ServerPortNumber)

            ' Hoster is the object passed to the server in Connect. Main links it back to this
            ' form.
            _client = New Hoster
            _client.Main = Me

            'Define extra parameters
            Dim extraparameters As Hashtable

            'Register the client with the server
            OutputWindowApplication.Add("Registering application")
            extraparameters = New Hashtable

            Dim result As Integer
            For result = 1 To 1
                If ServerActiveConnection = True Then
                    ' The flag passed to Connect tells the server whether to push notices (active)
                    ' or have them polled (passive). The returned _clientid is passed on every
                    ' later server call.
                    _clientid = _server.Connect("*", My.Computer.Name, True, _client, ServerAuthenticationString, extraparameters)
                Else
                    _clientid = _server.Connect("*", My.Computer.Name, False, _client, ServerAuthenticationString, extraparameters)
                End If
                OutputWindowApplication.Add("Application registered")
                _running = True
            Next
            Me.tssServer.Text = "Connected to server"


            ' Moves the connection progress bar one step within the 1 to 7 range that _tmr_Elapsed
            ' sets up.
            _progressbarValue += 1
            UpdateProgressBarThread()

            _firsttimeconnectionerror = True

            'Get the properties of the server
            _serverproperties.Connected = True
            _serverproperties.ConnectedSince = Now

            'Server license info
            If _server.IsDemo(_clientid) = True Then
                ' A demo server passes 1 and a licensed server passes 2, along with its end date
                ' and limits. If the server is neither, the license info is left unchanged.
                _serverproperties.LicenseInfo(1, _server.EndDate(_clientid), _server.MaxSchedulers(_clientid), _server.MaxPlayers(_clientid))
            ElseIf _server.IsLicensed(_clientid) Then
                _serverproperties.LicenseInfo(2, _server.EndDate(_clientid), _server.MaxSchedulers(_clientid), _server.MaxPlayers(_clientid))
            End If

            Me.Refresh()


            Try
                'Get the time on the server
                If _firsttimeconnect = True Then
                    _firsttimeconnect = False
                    Dim dtTemp As Date = _server.SystemTime
                    Dim dtLocal As Date = System.DateTime.UtcNow
                End If
            Catch ex1 As Exception

            End Try
        Catch ex As Exception
            ' On failure the connection state is reset and the message is rethrown. The caller,
            ' _tmr_Elapsed, catches it, leaves _running False and tries again on a later tick.
            _running = False
            _clientid = Nothing
            OutputWindowApplication.Add("Failed to connect to server: " & ex.Message)
            Me.tssServer.Text = "Disconnected from server"
            _progressbarValue = 0
            If _firsttimeconnectionerror = True Then
                _firsttimeconnectionerror = False
            End If
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' When not running, the tick connects and then loads everything. When running, it pings the
    ''' server and, in passive mode, polls for notices. Exit Sub still passes through Finally, so
    ''' the timer keeps ticking while _canconnect is False.
    ''' </summary>
    Private Sub _tmr_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _tmr.Elapsed
        Try
            If _canconnect = False Then Exit Sub
            If _running = False Then

                ' The progress bar range covers the connection and loading steps, and the bar
                ' stays hidden while ConnectServer runs.
                _progressbarMinimum = 1
                _progressbarMaximum = 7
                _progressbarValue = _progressbarMinimum
                _progressbarVisible = False
                UpdateProgressBarThread()

                ConnectServer()


                If _running = True Then
                    _progressbarVisible = True
                    UpdateProgressBarThread()
                    ' Runs only after a successful connect. It loads the server data, opens the
                    ' file view, sets up the controls and focuses the first tab, then hides the
                    ' progress bar.
                    GetServerData()

                    'Show loading files
                    Me.ToolStripMenuItemFile_Click(Nothing, Nothing)

                    'Set the controls
                    SetControls()

                    'Set focus on the first item
                    Me.TabControlMain.SelectedIndex = 0
                    Me.TabControlMain.Focus()

                    _progressbarVisible = False
                    UpdateProgressBarThread()
                End If
            Else
                Try
                    ' IsAlive is used only as a ping. If it fails, the client disconnects and
                    ' rethrows, so the outer Catch marks the client not running and the next tick
                    ' reconnects.
                    _server.IsAlive(_clientid)
                Catch ex As Exception
                    DisconnectServer()
                    OutputWindowApplication.Add("Connection to server lost: " & ex.Message)
                    Throw New Exception(ex.Message)
                End Try

                'Notifications
                If ServerActiveConnection = False Then
                    Try
                        Dim notificationList As ArrayList = _server.GetNotifications(_clientid)
                        If Not notificationList Is Nothing AndAlso notificationList.Count > 0 Then
                            _client.Notifications(notificationList)
                        End If
                    Catch ex As Exception
                        DisconnectServer()
                        OutputWindowApplication.Add("Connection to server lost: " & ex.Message)
                        Throw New Exception(ex.Message)
                    End Try
                End If

            End If
        Catch ex As Exception
            _running = False
        Finally
            ' After the first 1-second tick, the interval is 5 seconds. Because the timer is
            ' restarted only here, ticks never overlap, and each wait starts when the previous
            ' tick ends.
            If _tmr.Interval <> 5000 Then _tmr.Interval = 5000
            _tmr.Start()
        End Try
    End Sub

End Class
