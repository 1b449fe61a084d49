' Stand-in for AxWMPLib.AxWindowsMediaPlayer, the Windows Media Player ActiveX control. ActiveX
' cannot be hosted here, so this is a plain Control: it keeps the player's state (URL, playlist,
' current media, settings, play state, error queue) and raises PlayStateChange and ErrorEvent
' where that state changes, but it decodes and plays nothing; it shows the current media's name.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports WMPLib

Namespace AxWMPLib

    Public Class _WMPOCXEvents_PlayStateChangeEvent
        Public newState As Integer
        Public Sub New(newState As Integer)
            Me.newState = newState
        End Sub
    End Class

    Public Delegate Sub _WMPOCXEvents_PlayStateChangeEventHandler(sender As Object, e As _WMPOCXEvents_PlayStateChangeEvent)

    Public Class AxWindowsMediaPlayer
        Inherits Control
        Implements ISupportInitialize, IPlayer

        Private ReadOnly _sync As New Object
        Private _url As String = ""
        Private _playlist As IWMPPlaylist = New Playlist()
        Private _index As Integer
        Private _state As WMPPlayState = WMPPlayState.wmppsUndefined

        Public Event PlayStateChange As _WMPOCXEvents_PlayStateChangeEventHandler
        Public Event ErrorEvent As EventHandler

        Public Sub New()
            BackColor = Color.Black
            ForeColor = Color.White
            Ctlcontrols = New IWMPControls(Me)
        End Sub

        ''' <summary>Saved ActiveX state from the designer's resources; kept as given.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OcxState As AxHost.State

        Public ReadOnly Property Ctlcontrols As IWMPControls
        Public ReadOnly Property settings As New IWMPSettings
        Public ReadOnly Property [Error] As New IWMPError
        Public Property uiMode As String = "full"
        Public Property stretchToFit As Boolean

        Public ReadOnly Property playState As WMPPlayState
            Get
                Return _state
            End Get
        End Property

        ''' <summary>Opening a URL replaces the playlist with that one item and closes what was open.</summary>
        Public Property URL As String
            Get
                Return _url
            End Get
            Set(value As String)
                SyncLock _sync
                    _url = If(value, "")
                    _playlist = If(_url.Length = 0, New Playlist(), New Playlist(newMedia(_url)))
                    _index = 0
                End SyncLock
                Close()
            End Set
        End Property

        Public Property currentPlaylist As IWMPPlaylist
            Get
                Return _playlist
            End Get
            Set(value As IWMPPlaylist)
                SyncLock _sync
                    _playlist = If(value, New Playlist())
                    _index = 0
                    _url = ""
                End SyncLock
                Close()
            End Set
        End Property

        ''' <summary>The item of the current playlist the player is on, or Nothing when it is empty.</summary>
        Public ReadOnly Property currentMedia As IWMPMedia
            Get
                Dim p = TryCast(_playlist, Playlist)
                If p Is Nothing Then Return Nothing
                SyncLock p.Items
                    Return If(_index < p.Items.Count, p.Items(_index), Nothing)
                End SyncLock
            End Get
        End Property

        Public Function newMedia(bstrURL As String) As IWMPMedia
            Return New IWMPMedia(bstrURL)
        End Function

        Public Function newPlaylist(bstrName As String, bstrURL As String) As IWMPPlaylist
            If String.IsNullOrEmpty(bstrURL) Then Return New Playlist()
            Return New Playlist(newMedia(bstrURL))
        End Function

        ''' <summary>
        ''' Starts the current media. A local file that does not exist is reported through the
        ''' error queue and ErrorEvent, as the player does; otherwise the state becomes Playing
        ''' and stays so until stop, since nothing is really decoded.
        ''' </summary>
        Private Sub Play() Implements IPlayer.Play
            Dim m = currentMedia
            If m Is Nothing OrElse _state = WMPPlayState.wmppsPlaying Then Return
            If Not m.sourceURL.Contains("://") AndAlso Not File.Exists(m.sourceURL) Then
                SyncLock _sync
                    [Error].Items.Add(New IWMPErrorItem("Cannot find the file " & m.sourceURL & "."))
                End SyncLock
                RaiseEvent ErrorEvent(Me, EventArgs.Empty)
                Return
            End If
            SetState(WMPPlayState.wmppsTransitioning)
            SetState(WMPPlayState.wmppsPlaying)
        End Sub

        Private Sub [Stop]() Implements IPlayer.Stop
            If _state = WMPPlayState.wmppsPlaying OrElse _state = WMPPlayState.wmppsPaused Then
                SetState(WMPPlayState.wmppsStopped)
            End If
        End Sub

        ''' <summary>A new URL or playlist ends what was playing; the player is then ready.</summary>
        Private Sub Close()
            If _state = WMPPlayState.wmppsPlaying OrElse _state = WMPPlayState.wmppsPaused Then
                SetState(WMPPlayState.wmppsReady)
            Else
                Invalidate()
            End If
        End Sub

        Private Sub SetState(state As WMPPlayState)
            _state = state
            Invalidate()
            RaiseEvent PlayStateChange(Me, New _WMPOCXEvents_PlayStateChangeEvent(state))
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim m = currentMedia
            Dim s = _state.ToString().Substring(5)
            If m IsNot Nothing Then s &= ": " & m.sourceURL.Substring(m.sourceURL.LastIndexOfAny("/".ToCharArray()) + 1)
            If settings.getMode("loop") Then s &= " (loop)"
            TextRenderer.DrawText(e.Graphics, s, Font, ClientRectangle, ForeColor,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
