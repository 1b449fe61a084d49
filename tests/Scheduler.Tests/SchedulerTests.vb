Imports System.Collections.Generic
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters
Imports System.Threading
Imports ValneRio.mileLio

<Collection("frmMain")>
Public Class SchedulerTests

    ''' <summary>
    ''' The connect job as the program runs it: frmMain reads the server from its config file, its
    ''' timer connects to a Server published in this process on a free loopback port, registers,
    ''' fills the side grid with the connection, and then refuses to load anything because the
    ''' server has no licence here.
    ''' </summary>
    <Fact>
    Public Sub ConnectsToServerThenRefusesWithoutLicence()
        ' a Server published in this test process on a free loopback port (see Harness)
        Dim h As New Harness(connect:=False)
        Dim port As Integer = Harness.Port
        Dim file As String = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(FileIO.SpecialDirectories.CurrentUserApplicationData)), "mileLio Scheduler.xml")
        IO.File.WriteAllText(file, "<configuration><appSettings>" &
            "<add key=""ServerComputerName"" value=""127.0.0.1"" />" &
            "<add key=""ServerPortNumber"" value=""" & port & """ />" &
            "<add key=""ServerActiveConnection"" value=""0"" /></appSettings></configuration>")

        Dim shown As String = Nothing
        Dim lines As New List(Of String)
        Dim form As New frmMain
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        Dim ticks As Integer = 0
        Dim grid As ServerProperties = Nothing
        Dim players As Integer = -1
        AddHandler timer.Tick,
            Sub()
                ticks += 1
                Dim boxOpen As Boolean = False
                ' The box opens and closes on another thread, which may change the list meanwhile.
                For Each f As Form In Harness.OpenForms
                    If f.GetType().Name = "MessageBoxForm" Then
                        boxOpen = True
                        If shown Is Nothing Then
                            ' Mono's message box keeps its text in this field; it runs on the
                            ' scheduler's timer thread, so it is closed on that thread.
                            shown = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)
                            f.BeginInvoke(New MethodInvoker(Sub() f.DialogResult = DialogResult.OK))
                        End If
                    End If
                Next
                If grid Is Nothing Then lines = OutputLines(form.OutputWindowApplication)
                ' Once the box has gone the form is closed; Close is repeated until it takes.
                If (shown IsNot Nothing AndAlso Not boxOpen AndAlso lines.Exists(Function(l) l.EndsWith("Application registered"))) OrElse ticks > 600 Then
                    If grid Is Nothing Then
                        grid = form.PropertyGrid1.SelectedObject
                        players = form.tvPlayers.Nodes.Count
                    End If
                    form.Close()
                End If
            End Sub
        Try
            timer.Start()
            Application.Run(form)
        Finally
            timer.Dispose()
            h.Dispose()
        End Try

        Assert.Equal("No valid license available or license expired.", shown)
        Assert.Contains(lines, Function(l) l.EndsWith("Connecting to 127.0.0.1:" & port))
        Assert.Contains(lines, Function(l) l.EndsWith("Application registered"))
        Assert.DoesNotContain(lines, Function(l) l.EndsWith("Application ready for operations"))
        Assert.True(grid.Connected)
        Assert.Equal("127.0.0.1", grid.ServerName)
        Assert.Equal(0, players)
    End Sub

    Private Shared Function OutputLines(ByVal ow As OutputWindow) As List(Of String)
        Dim list As ListBox = ow.Controls.OfType(Of ListBox).First
        Return list.Items.Cast(Of String).ToList
    End Function

End Class
