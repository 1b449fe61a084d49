Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters
Imports System.Threading
Imports ValneRio.mileLio
Imports ValneRio.MileLio.IServer

''' <summary>
''' A real Server published at "Connect" on a loopback channel of this test process, and the
''' scheduler's frmMain connected to it by its own ConnectServer (active mode: the server pushes
''' its notices to frmMain's Hoster). The jobs' tests begin behind the licence check of
''' GetServerData: the harness runs the populate steps GetServerData would run after it, and gives
''' its server a licence state in memory, so that the tests' players connect.
''' </summary>
Public NotInheritable Class Harness
    Implements IDisposable

    Public Shared ReadOnly Port As Integer
    Public ReadOnly Instance As ValneRio.MileLio.Server
    ''' <summary>A second scheduler's session, used to seed data and to see what the form sent.</summary>
    Public ReadOnly Other As IServer
    Public ReadOnly OtherId As Guid
    Public ReadOnly Form As frmMain
    Public ReadOnly Folder As String
    Private ReadOnly _alive As New List(Of Guid)
    Private ReadOnly _keepAlive As Timer
    Private _watchdog As Windows.Forms.Timer
    Private _stuck As String
    Private Shared _last As ValneRio.MileLio.Server

    Shared Sub New()
        Dim props As New Hashtable From {{"port", 0}, {"bindTo", "127.0.0.1"}, {"machineName", "127.0.0.1"}}
        Dim chan As New TcpChannel(props, New BinaryClientFormatterSinkProvider, New BinaryServerFormatterSinkProvider With {.TypeFilterLevel = TypeFilterLevel.Full})
        ChannelServices.RegisterChannel(chan, False)
        RemotingConfiguration.CustomErrorsMode = CustomErrorsModes.Off
        Port = New Uri(CType(chan.ChannelData, ChannelDataStore).ChannelUris(0)).Port
        ' Mono's file dialog keeps its recent files in ~/.mono/mwf_config; once that list is full of
        ' deleted test folders the dialog no longer closes on Open, so each run starts without it.
        File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".mono", "mwf_config"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath, "scheduler-tests-" & Guid.NewGuid.ToString("N")))
        ' the dialog then opens in the Desktop folder, and its Save refuses one that does not exist
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
    End Sub

    ''' <summary>With connect False only the server is published (for the connect job's own test).</summary>
    Public Sub New(Optional ByVal seed As Action(Of IServer, Guid) = Nothing, Optional ByVal connect As Boolean = True)
        Folder = Path.Combine(Path.GetTempPath, "scheduler-server-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "site.xml"), "<configuration><appSettings /></configuration>")
        File.WriteAllText(Path.Combine(Folder, "database.mdb"), "")
        ValneRio.MileLio.ModServer._EnvironmentVariable_ExecutingAssemblyLocation = Folder
        ' the server of a harness whose constructor failed, never disposed, would hold "Connect"
        If _last IsNot Nothing Then RemotingServices.Disconnect(_last)
        Instance = New ValneRio.MileLio.Server
        ' the jobs' tests begin behind the licence check, and their players connect only under a valid licence
        If connect Then License(Instance, Today.AddDays(1), 10)
        _last = Instance
        RemotingServices.Marshal(Instance, "Connect")
        Other = CType(Activator.GetObject(GetType(ValneRio.MileLio.Server), "tcp://127.0.0.1:" & Port & "/Connect"), IServer)
        OtherId = Other.Connect("*", "OTHER", False, Nothing, "", New Hashtable)
        If seed IsNot Nothing Then seed(Other, OtherId)
        ' the server drops sessions silent for 15 s: keep this one and the test's players alive
        KeepAlive(OtherId)
        _keepAlive = New Timer(Sub()
                                   SyncLock _alive
                                       For Each id As Guid In _alive
                                           Try
                                               Other.IsAlive(id)
                                           Catch
                                           End Try
                                       Next
                                   End SyncLock
                               End Sub, Nothing, 2000, 2000)
        If Not connect Then Exit Sub

        Dim config As String = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(FileIO.SpecialDirectories.CurrentUserApplicationData)), "mileLio Scheduler.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(config))
        File.WriteAllText(config, "<configuration><appSettings>" &
            "<add key=""ServerComputerName"" value=""127.0.0.1"" /><add key=""ServerPortNumber"" value=""" & Port & """ />" &
            "<add key=""ServerActiveConnection"" value=""1"" /></appSettings></configuration>")

        ' a dialog nobody answers would hang the run: it is closed after 60 s and the test fails
        Dim opened As New Dictionary(Of Form, Date)
        _watchdog = New Windows.Forms.Timer With {.Interval = 1000}
        AddHandler _watchdog.Tick,
            Sub()
                For Each d As Form In OpenForms.Where(Function(x) x.Modal)
                    If Not opened.ContainsKey(d) Then opened(d) = Now
                    If Now > opened(d).AddSeconds(60) Then
                        _stuck = d.Text
                        ' on the dialog's own thread (a message box of the form's timer has its own)
                        d.BeginInvoke(New MethodInvoker(AddressOf d.Close))
                    End If
                Next
            End Sub
        _watchdog.Start()
        Form = New frmMain
        ' The form's own timer would connect and then stop at the licence check: the harness connects.
        SetField("_canconnect", False)
        Form.Show()
        Run("ConnectServer")
        Assert.True(GetField("_running"))
        ' GetServerData after its licence check
        For Each stepName As String In {"PopulatePlayersThread", "PopulateGroupsThread", "PopulatePlaylistsThread", "PopulateTickersThread"}
            Run(stepName)
        Next
        Form.GetServerSettings()
        Pump()
        Run("SetControls")
        ' from now on the form's timer keeps the connection alive (IsAlive every 5 s)
        SetField("_canconnect", True)
    End Sub

    ''' <summary>The open forms; a box on another thread may change the list meanwhile, then it is read again.</summary>
    Public Shared Function OpenForms() As List(Of Form)
        Do
            Try
                Return Application.OpenForms.Cast(Of Form).ToList
            Catch ex As InvalidOperationException
            End Try
        Loop
    End Function

    Public Sub KeepAlive(ByVal id As Guid)
        SyncLock _alive
            _alive.Add(id)
        End SyncLock
    End Sub

    Public Function Run(ByVal name As String, ParamArray args() As Object) As Object
        Dim m As MethodInfo = GetType(frmMain).GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).First(Function(x) x.Name = name AndAlso x.GetParameters.Length = args.Length)
        Try
            Return m.Invoke(Form, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Calls a method of one of the scheduler's objects by name, as its own event wiring would.</summary>
    Public Shared Function [Call](ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Dim m As MethodInfo = target.GetType.GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).First(Function(x) x.Name = name AndAlso x.GetParameters.Length = args.Length)
        Try
            Return m.Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Public Function GetField(ByVal name As String) As Object
        Return GetType(frmMain).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Form)
    End Function

    Public Sub SetField(ByVal name As String, ByVal value As Object)
        GetType(frmMain).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(Form, value)
    End Sub

    ''' <summary>Handles the UI thread's messages until condition holds (or for a moment when none is given).</summary>
    Public Shared Sub Pump(Optional ByVal condition As Func(Of Boolean) = Nothing, Optional ByVal seconds As Double = 10, <Runtime.CompilerServices.CallerLineNumber> Optional ByVal line As Integer = 0)
        Dim until As Date = Now.AddSeconds(If(condition Is Nothing, 0.3, seconds))
        Do
            Application.DoEvents()
            If condition IsNot Nothing AndAlso condition() Then Exit Sub
            Thread.Sleep(20)
        Loop While Now < until
        If condition IsNot Nothing Then Assert.True(condition(), "condition of line " & line & " not met in time")
    End Sub

    ''' <summary>
    ''' Runs action, answering the first modal form of type T it opens with answer (on the UI thread,
    ''' from inside the modal loop); returns the dialog, or Nothing when none opened.
    ''' </summary>
    Public Shared Function WithDialog(Of T As Form)(ByVal action As Action, ByVal answer As Action(Of T)) As T
        Dim seen As T = Nothing
        Dim failure As Exception = Nothing
        Dim before As List(Of Form) = OpenForms()
        Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick,
            Sub()
                Dim f As T = OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Modal AndAlso Not before.Contains(x))
                If f IsNot Nothing AndAlso seen Is Nothing Then
                    seen = f
                    tmr.Stop()
                    Try
                        answer(f)
                    Catch ex As Exception
                        ' a failed answer must not leave the dialog open
                        failure = ex
                        f.Close()
                    End Try
                End If
            End Sub
        tmr.Start()
        Try
            action()
        Finally
            tmr.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("answering " & GetType(T).Name & ": " & failure.Message, failure)
        Return seen
    End Function

    ''' <summary>Runs action and returns the text of the message box it showed (answered with answer), or Nothing.</summary>
    Public Shared Function MessageOf(ByVal action As Action, Optional ByVal answer As DialogResult = DialogResult.OK) As String
        Dim text As String = Nothing
        WithDialog(Of Form)(action,
            Sub(f)
                text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)
                f.DialogResult = answer
            End Sub)
        Return text
    End Function

    ''' <summary>Edits property name of obj with its grid editor (a UITypeEditor), as the property grid would.</summary>
    Public Shared Sub EditInGrid(ByVal obj As Object, ByVal name As String)
        Dim pd As ComponentModel.PropertyDescriptor = ComponentModel.TypeDescriptor.GetProperties(obj)(name)
        Dim ed As Drawing.Design.UITypeEditor = pd.GetEditor(GetType(Drawing.Design.UITypeEditor))
        Dim ctx As New GridContext(obj, pd)
        pd.SetValue(obj, ed.EditValue(ctx, ctx, pd.GetValue(obj)))
    End Sub

    Private Class GridContext
        Implements ComponentModel.ITypeDescriptorContext, Windows.Forms.Design.IWindowsFormsEditorService
        Private ReadOnly _obj As Object, _pd As ComponentModel.PropertyDescriptor
        Public Sub New(ByVal obj As Object, ByVal pd As ComponentModel.PropertyDescriptor)
            _obj = obj : _pd = pd
        End Sub
        Public ReadOnly Property Container As ComponentModel.IContainer Implements ComponentModel.ITypeDescriptorContext.Container
        Public ReadOnly Property Instance As Object Implements ComponentModel.ITypeDescriptorContext.Instance
            Get
                Return _obj
            End Get
        End Property
        Public ReadOnly Property PropertyDescriptor As ComponentModel.PropertyDescriptor Implements ComponentModel.ITypeDescriptorContext.PropertyDescriptor
            Get
                Return _pd
            End Get
        End Property
        Public Sub OnComponentChanged() Implements ComponentModel.ITypeDescriptorContext.OnComponentChanged
        End Sub
        Public Function OnComponentChanging() As Boolean Implements ComponentModel.ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return If(serviceType Is GetType(Windows.Forms.Design.IWindowsFormsEditorService), Me, Nothing)
        End Function
        Public Sub CloseDropDown() Implements Windows.Forms.Design.IWindowsFormsEditorService.CloseDropDown
        End Sub
        Public Sub DropDownControl(ByVal control As Control) Implements Windows.Forms.Design.IWindowsFormsEditorService.DropDownControl
        End Sub
        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements Windows.Forms.Design.IWindowsFormsEditorService.ShowDialog
            Return dialog.ShowDialog()
        End Function
    End Class

    ''' <summary>A tiny SMTP server on a free loopback port that keeps the messages it is given.</summary>
    Public Class MailServer
        Implements IDisposable
        Public ReadOnly Port As Integer
        Public ReadOnly Messages As New List(Of String)
        Private ReadOnly _listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Public Sub New()
            _listener.Start()
            Port = CType(_listener.LocalEndpoint, Net.IPEndPoint).Port
            Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
            t.Start()
        End Sub
        Private Sub Serve()
            Try
                Using c As Net.Sockets.TcpClient = _listener.AcceptTcpClient, r As New StreamReader(c.GetStream), w As New StreamWriter(c.GetStream)
                    w.AutoFlush = True
                    w.Write("220 localhost" & vbCrLf)
                    Dim data As New Text.StringBuilder, inData As Boolean
                    Do
                        Dim line As String = r.ReadLine
                        If line Is Nothing Then Exit Do
                        If inData Then
                            If line = "." Then
                                inData = False
                                SyncLock Messages
                                    Messages.Add(data.ToString)
                                End SyncLock
                                w.Write("250 OK" & vbCrLf)
                            Else
                                data.AppendLine(line)
                            End If
                        ElseIf line.StartsWith("DATA") Then
                            inData = True
                            w.Write("354 go on" & vbCrLf)
                        ElseIf line.StartsWith("QUIT") Then
                            w.Write("221 bye" & vbCrLf)
                            Exit Do
                        Else
                            w.Write("250 OK" & vbCrLf)
                        End If
                    Loop
                End Using
            Catch
            End Try
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            _listener.Stop()
        End Sub
    End Class

    Public Function Lines(ByVal ow As OutputWindow) As List(Of String)
        Return ow.Controls.OfType(Of ListBox).First.Items.Cast(Of String).ToList
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _keepAlive.Dispose()
        _watchdog?.Dispose()
        If Form IsNot Nothing Then
            ' notices still on their way are handled while the form is connected: after the disconnect
            ' they would open an error box on the server's thread, and Mono's X11 driver can then hang
            ' the test thread
            Dim quiet As Date = Now.AddSeconds(1)
            Pump(Function() Now > quiet)
            SetField("_canconnect", False)
            Try
                Run("DisconnectServer")
            Catch
            End Try
            Form.Dispose()
        End If
        RemotingServices.Disconnect(Instance)
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
        Assert.True(_stuck Is Nothing, "dialog left open: " & _stuck)
    End Sub
End Class
