' Settings dialog that collects a remoting server's host, port and authentication string plus an
' active/passive choice, and checks them by calling the server. ConnectionSuccess builds a TCP
' remoting URI from the text boxes, gets a proxy and calls TestConnectPlayer. Any exception is
' stored as LastError and enables the ignore-error checkbox. The test button only reports the
' outcome, while OK accepts the dialog only after a successful call unless ignore-error is ticked.
' Load attaches one process-wide thread-exception handler and uses an icon.ico beside the
' executing assembly when one exists.
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp

Public Class frmSettings
    Public ReadOnly Property LastError() As String
        Get
            LastError = _lasterror
        End Get
    End Property
    Private _lasterror As String = ""
    Private Shared _exHandler As ThreadExceptionHandler
    ''' <summary>
    ''' The two radio buttons are kept opposite, so true checks RadioButton1 and false checks
    ''' RadioButton2.
    ''' </summary>
    Public Property ActiveConnection() As Boolean
        Get
            ActiveConnection = RadioButton1.Checked
        End Get
        Set(ByVal value As Boolean)
            RadioButton1.Checked = value
            RadioButton2.Checked = Not value
        End Set
    End Property

    Public Property ServerComputerName() As String
        Get
            ServerComputerName = txtServer.Text
        End Get
        Set(ByVal Value As String)
            txtServer.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Reading converts txtPort's text implicitly, so non-numeric text throws; inside
    ''' ConnectionSuccess that lands in the Catch and is reported as a failed connection.
    ''' </summary>
    Public Property ServerPortNumber() As Integer
        Get
            ServerPortNumber = txtPort.Text
        End Get
        Set(ByVal Value As Integer)
            txtPort.Text = Value
        End Set
    End Property
    Public Property ServerAuthenticationString() As String
        Get
            ServerAuthenticationString = txtAuthentication.Text
        End Get
        Set(ByVal Value As String)
            txtAuthentication.Text = Value
        End Set
    End Property

    Public Function ConnectionSuccess() As Boolean

        Dim sURI As String

        Dim TestServer As IServer

        Try
            Me.Cursor = Cursors.WaitCursor

            _lasterror = ""
            ' A client channel is registered only when no channel of any kind exists yet, so
            ' repeated tests reuse the first one; port 0 lets the system pick a free port.
            If ChannelServices.RegisteredChannels.Length = 0 Then
                ' Connection channel for Remoting object.
                Dim channel As New TcpChannel(0)
                ChannelServices.RegisterChannel(channel, False)
            End If


            sURI = "tcp://" & ServerComputerName & ":" & ServerPortNumber & "/Connect"

            ' create an instance of the server remote object
            TestServer = CType(Activator.GetObject(GetType(Server), sURI), IServer)
            Me.Cursor = Cursors.Default
            ConnectionSuccess = TestServer.TestConnectPlayer("*", ServerAuthenticationString)
        Catch ex As Exception


            _lasterror = ex.Message


            Me.Cursor = Cursors.Default

            ' After a failure the user can tick ignore-error, which btnOK then uses to accept the
            ' settings without a working connection.
            chkIgnoreError.Enabled = True
            ConnectionSuccess = False

        End Try


    End Function


    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Try
            If ConnectionSuccess() Then
                MsgBox("Successfully connected.", MsgBoxStyle.Information, ccProgramName)
            Else
                MsgBox("Connection failed. " & _lasterror, MsgBoxStyle.Information, ccProgramName)
            End If
        Catch ex As Exception
            MsgBox("Connection failed. " & ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try



    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If chkIgnoreError.Checked Then
            Me.DialogResult = DialogResult.OK

        Else
            ' When the call fails, DialogResult stays unset, so the dialog remains open for
            ' corrections.
            If ConnectionSuccess() Then
                Me.DialogResult = DialogResult.OK
            Else
                MsgBox("Connection failed. " & _lasterror, MsgBoxStyle.Exclamation, ccProgramName)
            End If
        End If
    End Sub

    Private Sub frmSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Control.CheckForIllegalCrossThreadCalls = False

        ' The handler is held in a Shared field, so it is attached only once per process however
        ' often the dialog loads.
        If _exHandler Is Nothing Then
            _exHandler = New ThreadExceptionHandler()
            AddHandler Application.ThreadException, AddressOf _exHandler.Application_ThreadException
        End If

        Dim sIconname As String

        sIconname = System.Reflection.Assembly.GetExecutingAssembly.Location
        sIconname = System.IO.Path.GetDirectoryName(sIconname) & "\icon.ico"

        If System.IO.File.Exists(sIconname) Then Me.Icon = New Icon(sIconname)

        Me.BringToFront()
        Me.TopMost = True
        txtServer.Focus()
        Me.Activate()

    End Sub

    
End Class
