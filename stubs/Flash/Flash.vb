' Stand-in for the Shockwave Flash ActiveX control (AxShockwaveFlashObjects.AxShockwaveFlash, Flash.ocx)
' and its COM class (ProgId "ShockwaveFlash.ShockwaveFlash"). ActiveX cannot be hosted under Mono, so the
' control derives from Control and draws nothing. It keeps the movie's state honestly: the SWF header
' gives the frame count and frame rate, and Play runs a clock over them, so IsPlaying turns False once
' the last frame is reached (unless Loop is set). A file that is missing or not an uncompressed/zlib SWF
' loads no movie and never plays.
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms

Namespace ShockwaveFlashObjects

    ''' <summary>The COM class, created by CreateObject("ShockwaveFlash.ShockwaveFlash") to test that Flash is there.</summary>
    <Runtime.InteropServices.ProgId("ShockwaveFlash.ShockwaveFlash")>
    Public Class ShockwaveFlash
    End Class

End Namespace

Namespace AxShockwaveFlashObjects

    Public Class AxShockwaveFlash
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _lock As New Object
        Private _movie As String = ""
        Private _frames As Integer          ' 0 = no movie loaded
        Private _fps As Double = 1
        Private _startFrame As Integer      ' frame the clock was started from
        Private ReadOnly _clock As New Stopwatch

        ''' <summary>The designer's saved ActiveX state; nothing to restore in a stand-in.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OcxState As AxHost.State

        Public Property [Loop] As Boolean = True
        Public Property ScaleMode As Integer

        ''' <summary>Setting a movie loads its header and starts it, as Flash does; "" unloads it.</summary>
        Public Property Movie As String
            Get
                Return _movie
            End Get
            Set(ByVal value As String)
                SyncLock _lock
                    _clock.Reset()
                    _startFrame = 0
                    _movie = If(value, "")
                    _frames = 0
                    If _movie <> "" AndAlso ReadHeader(_movie, _frames, _fps) Then _clock.Start()
                End SyncLock
            End Set
        End Property

        ''' <summary>The current frame, 0-based; setting it jumps there.</summary>
        Public Property FrameNum As Integer
            Get
                SyncLock _lock
                    Return CurrentFrame()
                End SyncLock
            End Get
            Set(ByVal value As Integer)
                SyncLock _lock
                    Dim running As Boolean = _clock.IsRunning
                    _startFrame = Math.Max(0, Math.Min(value, Math.Max(_frames - 1, 0)))
                    _clock.Reset()
                    If running Then _clock.Start()
                End SyncLock
            End Set
        End Property

        Public Sub Play()
            SyncLock _lock
                If _frames = 0 Then Exit Sub
                If CurrentFrame() >= _frames - 1 AndAlso Not [Loop] Then _startFrame = 0 : _clock.Reset()
                _clock.Start()
            End SyncLock
        End Sub

        Public Sub StopPlay()
            SyncLock _lock
                _startFrame = CurrentFrame()
                _clock.Reset()
            End SyncLock
        End Sub

        Public Function IsPlaying() As Boolean
            SyncLock _lock
                If Not _clock.IsRunning Then Return False
                If Not [Loop] AndAlso _startFrame + _clock.Elapsed.TotalSeconds * _fps >= _frames Then
                    _startFrame = _frames - 1
                    _clock.Reset()
                    Return False
                End If
                Return True
            End SyncLock
        End Function

        Private Function CurrentFrame() As Integer
            If _frames = 0 Then Return 0
            Dim f As Long = _startFrame + CLng(Math.Floor(_clock.Elapsed.TotalSeconds * _fps))
            If [Loop] Then Return CInt(f Mod _frames)
            Return CInt(Math.Min(f, _frames - 1))
        End Function

        ''' <summary>
        ''' Reads frame rate and count from an SWF header: "FWS" is plain, "CWS" is zlib-compressed after
        ''' byte 8. After the 8-byte head come a RECT (5-bit size, then 4 fields), the rate (8.8 fixed)
        ''' and the frame count (UI16), all little-endian.
        ''' </summary>
        Private Shared Function ReadHeader(ByVal file As String, ByRef frames As Integer, ByRef fps As Double) As Boolean
            Try
                Using fs As New FileStream(file, FileMode.Open, FileAccess.Read)
                    Dim head(7) As Byte
                    If fs.Read(head, 0, 8) < 8 OrElse head(1) <> AscW("W"c) OrElse head(2) <> AscW("S"c) Then Return False
                    Dim body As Stream = fs
                    If head(0) = AscW("C"c) Then
                        fs.ReadByte() : fs.ReadByte()           ' zlib header
                        body = New DeflateStream(fs, CompressionMode.Decompress)
                    ElseIf head(0) <> AscW("F"c) Then
                        Return False
                    End If
                    Dim b(39) As Byte, n As Integer, r As Integer
                    Do
                        r = body.Read(b, n, b.Length - n)
                        n += r
                    Loop While r > 0 AndAlso n < b.Length
                    Dim rectBytes As Integer = (5 + 4 * (b(0) >> 3) + 7) \ 8
                    If n < rectBytes + 4 Then Return False
                    fps = b(rectBytes + 1) + b(rectBytes) / 256.0
                    If fps <= 0 Then fps = 1
                    frames = b(rectBytes + 2) Or (CInt(b(rectBytes + 3)) << 8)
                    Return frames > 0
                End Using
            Catch ex As IOException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            End Try
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
