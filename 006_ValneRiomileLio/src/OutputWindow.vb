''' <summary>
''' One output pane: the scheduler's own log, the server's log, the errors, or one player's log
''' (then PlayerID holds the player's DBID). Lines arrive from the UI thread, from timer threads
''' and from the remoting threads of the server's notices, so Add passes itself to the UI thread.
''' </summary>
Public Class OutputWindow
    Inherits System.Windows.Forms.UserControl

    Public Enum LoggingType
        Scheduler
        Server
        Errors
        Player
    End Enum

    Public OutputType As LoggingType
    Public PlayerID As String

    Private WithEvents _list As New ListBox

    Public Sub New()
        _list.Dock = DockStyle.Fill
        _list.BorderStyle = BorderStyle.None
        _list.IntegralHeight = False
        _list.HorizontalScrollbar = True
        Controls.Add(_list)
    End Sub

    Protected Overrides Sub OnForeColorChanged(ByVal e As EventArgs)
        MyBase.OnForeColorChanged(e)
        _list.ForeColor = ForeColor
    End Sub

    ''' <summary>Adds one line, stamped with the local time, and scrolls it into view.</summary>
    Public Sub Add(ByVal s As String)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String)(AddressOf Add), s)
            Return
        End If
        SyncLock _list
            _list.Items.Add(Now.ToString("HH:mm:ss") & "  " & s)
            _list.TopIndex = _list.Items.Count - 1
        End SyncLock
    End Sub
End Class
