' Form that displays the Pptv1 capture picture above the viewer, placed and tuned from a schedule.
' Start starts the capture first, then has Playlist set size, position, volume, channel and input,
' then raises the form and tells the viewer's video layer to activate PowerPoint. Ready is false
' for the whole of that sequence. Stop hides the form and stops the capture. Playlist reads the
' myViewer bounds and the myPlayer sound and input settings.
Partial Public Class frmTV
    Delegate Sub StartDel(ByVal value As clsLocalDatabase.Schedule)
    Delegate Sub PlaylistDel(ByVal value As clsLocalDatabase.Schedule)
    Delegate Sub StopDel()
    ''' <summary>
    ''' Cleared at the start of Start and set only after the form is tuned and shown, so it is true
    ''' only after a Start call has finished.
    ''' </summary>
    Public Ready As Boolean
    Public Property TVInput() As mileLio.Server.TVInput
        Get
            Return Me.Pptv1.TVInput
        End Get
        Set(ByVal value As mileLio.Server.TVInput)
            Me.Pptv1.TVInput = value
        End Set
    End Property
    Public Property Channel() As Integer
        Get
            Return Me.Pptv1.Channel
        End Get
        Set(ByVal value As Integer)
            Me.Pptv1.Channel = value
        End Set
    End Property

    Public Sub Start(ByVal Schedule As clsLocalDatabase.Schedule)
        myLogging.LogDebug("Start frmTV ")
        Ready = False
        Pptv1.Start(Schedule)
        Playlist(Schedule)
        Me.TopMost = True
        Me.Visible = True
        Me.BringToFront()
        If Not myViewer Is Nothing Then
            If Not myViewer.VideoLayer Is Nothing Then
                myViewer.VideoLayer.ActivatePowerPoint()
            End If
        End If

        myLogging.LogDebug("Start frmTV 3 " & Visible)
        Ready = True
    End Sub
    Public Sub [Stop]()
        ' Errors are ignored here, so Pptv1.Stop is still reached even if hiding the form fails.
        On Error Resume Next
        Me.Visible = False
        Pptv1.Stop()
    End Sub
    Public Sub Playlist(ByVal value As clsLocalDatabase.Schedule)
        ' Only FullScreen and Window change the geometry; any other mode keeps the current bounds.
        ' In Window mode the offsets are relative to the viewer: viewer Left 100 and TVLeft 20
        ' give form Left 120.
        Select Case value.TVMode
            Case Server.TVMode.FullScreen 'Fullscreen
                If Me.Left <> ScreenXmin Then
                    Me.Left = ScreenXmin
                End If
                If Me.Top <> ScreenYmin Then
                    Me.Top = ScreenYmin
                End If
                If Me.Width <> myViewer.Width Then
                    Me.Width = myViewer.Width
                End If
                If Me.Height <> myViewer.Height Then
                    Me.Height = myViewer.Height
                End If
            Case Server.TVMode.Window 'Window
                If Me.Left <> myViewer.Left + value.TVLeft Then
                    Me.Left = myViewer.Left + value.TVLeft
                End If
                If Me.Top <> myViewer.Top + value.TVTop Then
                    Me.Top = myViewer.Top + value.TVTop
                End If
                If Me.Width <> value.TVWidth Then
                    Me.Width = value.TVWidth
                End If
                If Me.Height <> value.TVHeight Then
                    Me.Height = value.TVHeight
                End If
        End Select
        ' With sound enabled the player's volume is copied through the Volume property; otherwise
        ' the control is forced to silence.
        If myPlayer.Player.SoundEnabled Then
            If Me.Volume <> myPlayer.Player.SoundVolume Then
                Me.Volume = myPlayer.Player.SoundVolume
            End If
        Else
            ' The capture control's volume is an attenuation: -10000 is silence, 0 full volume.
            If Not Pptv1.Volume = -10000 Then
                Pptv1.Volume = -10000
            End If
        End If

        myLogging.LogDebug("frmTV Playlist, channel = " & Pptv1.Channel)
        If Not Pptv1.Channel = value.TVChannel Then
            Pptv1.Channel = value.TVChannel
        End If
        myLogging.LogDebug("frmTV Playlist, TVInput = " & Pptv1.TVInput)
        If Not Pptv1.TVInput = myPlayer.Player.TVInput Then
            Pptv1.TVInput = myPlayer.Player.TVInput
        End If
    End Sub
    Public Property Volume As Integer
        Get
            ' Maps attenuation back to percent: -1000 gives (4000 - 1000) / 40 = 75, while silence
            ' at -10000 reads as -150.
            Return CInt((4000 + Pptv1.ltmmCapture.Volume) / 40)
        End Get
        Set(ByVal value As Integer)
            ' Percent becomes attenuation in 40-unit steps: 75 gives -(100 - 75) * 40 = -1000, and
            ' 0 gives -4000.
            Pptv1.ltmmCapture.Volume = -(100 - value) * 40
        End Set
    End Property

    Private Sub frmTV_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Alt = True And e.KeyValue = Keys.F4 Then
            e.Handled = True
        End If
    End Sub

    Private Sub frmTV_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave

    End Sub

    Private Sub frmTV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        ' Cross-thread checks are turned off, so other threads can set this form's properties
        ' without raising an exception.
        Control.CheckForIllegalCrossThreadCalls = False
        Dim exHandler As New ThreadExceptionHandler
        ' Unhandled exceptions on the UI thread are routed to a ThreadExceptionHandler instead of
        ' the default dialog.
        AddHandler Application.ThreadException, AddressOf exHandler.Application_ThreadException
        AddHandler Me.KeyDown, AddressOf frmTV_KeyDown
    End Sub
End Class
