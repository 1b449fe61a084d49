' Stand-in for WMPLib, the COM type library of the Windows Media Player control (wmp.dll):
' the play states, playlists, media items, settings, controls and error queue that
' AxWMPLib.AxWindowsMediaPlayer hands out. Nothing here decodes or plays media.
Imports System.Collections.Generic

Namespace WMPLib

    Public Enum WMPPlayState
        wmppsUndefined = 0
        wmppsStopped = 1
        wmppsPaused = 2
        wmppsPlaying = 3
        wmppsScanForward = 4
        wmppsScanReverse = 5
        wmppsBuffering = 6
        wmppsWaiting = 7
        wmppsMediaEnded = 8
        wmppsTransitioning = 9
        wmppsReady = 10
        wmppsReconnecting = 11
        wmppsLast = 12
    End Enum

    ''' <summary>One media item: a file path or a stream URL.</summary>
    Public Class IWMPMedia
        Friend Sub New(url As String)
            sourceURL = url
        End Sub
        Public ReadOnly Property sourceURL As String
    End Class

    ''' <summary>An ordered list of media items the player works through.</summary>
    Public Interface IWMPPlaylist
        ReadOnly Property count As Integer
        Sub appendItem(pIWMPMedia As IWMPMedia)
    End Interface

    Friend Class Playlist
        Implements IWMPPlaylist
        Friend ReadOnly Items As New List(Of IWMPMedia)
        Friend Sub New(ParamArray media As IWMPMedia())
            Items.AddRange(media)
        End Sub
        Public ReadOnly Property count As Integer Implements IWMPPlaylist.count
            Get
                SyncLock Items
                    Return Items.Count
                End SyncLock
            End Get
        End Property
        Public Sub appendItem(pIWMPMedia As IWMPMedia) Implements IWMPPlaylist.appendItem
            SyncLock Items
                Items.Add(pIWMPMedia)
            End SyncLock
        End Sub
    End Class

    ''' <summary>Volume (0 to 100), mute and the loop mode of the player.</summary>
    Public Class IWMPSettings
        Private _volume As Integer = 50
        Private ReadOnly _modes As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Public Property mute As Boolean
        Public Property volume As Integer
            Get
                Return _volume
            End Get
            Set(value As Integer)
                _volume = Math.Max(0, Math.Min(100, value))
            End Set
        End Property
        ''' <summary>Switches a mode such as "loop" or "shuffle" on or off.</summary>
        Public Sub setMode(bstrMode As String, varfMode As Boolean)
            SyncLock _modes
                _modes(bstrMode) = varfMode
            End SyncLock
        End Sub
        Friend Function getMode(bstrMode As String) As Boolean
            Dim v As Boolean
            SyncLock _modes
                Return _modes.TryGetValue(bstrMode, v) AndAlso v
            End SyncLock
        End Function
    End Class

    ''' <summary>Transport controls; play and stop act on the player that owns them.</summary>
    Public Class IWMPControls
        Private ReadOnly _owner As IPlayer
        Friend Sub New(owner As IPlayer)
            _owner = owner
        End Sub
        Public Sub play()
            _owner.Play()
        End Sub
        Public Sub [stop]()
            _owner.Stop()
        End Sub
    End Class

    Friend Interface IPlayer
        Sub Play()
        Sub [Stop]()
    End Interface

    Public Class IWMPErrorItem
        Friend Sub New(description As String)
            errorDescription = description
        End Sub
        Public ReadOnly Property errorDescription As String
    End Class

    ''' <summary>The player's error queue, newest error last.</summary>
    Public Class IWMPError
        Friend ReadOnly Items As New List(Of IWMPErrorItem)
        Public ReadOnly Property errorCount As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(dwIndex As Integer) As IWMPErrorItem
            Get
                Return Items(dwIndex)
            End Get
        End Property
    End Class

End Namespace
