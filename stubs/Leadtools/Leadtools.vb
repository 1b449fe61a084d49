' Stand-in for the LEADTOOLS Multimedia capture ActiveX control (AxLTMMLib.AxltmmCaptureCtrl, LTMMLib) and
' its licensing kernel (LMDSKernelLib2), used for the TV input. There is no capture card, tuner or
' DirectShow here: the control derives from Control, shows nothing, and describes one stand-in TV capture
' device (inputs "Video Tuner" and "Video Composite", a tuner, a few capture sizes, no LEAD codecs). It
' keeps device/input/size selections, the tuner's channel, input type and format, volume and settings.
' The kernel accepts no unlock key.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace LTMMLib

    Public Enum ltmmPreviewSource
        ltmmPreviewSource_None = 0
    End Enum

    Public Enum ltmmSizeMode
        ltmmSizeMode_FitToContainer = 1
    End Enum

    Public Enum ltmmTVInputType
        ltmmTVInputType_Cable = 0
        ltmmTVInputType_Antenna = 1
    End Enum

    ''' <summary>A list of which at most one entry is selected; Selection -1 selects none.</summary>
    Public Class LtmmSelectableList(Of T)
        Protected ReadOnly Items As New List(Of T)
        Private _selection As Integer = -1
        Friend SelectionChanged As Action

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return Items(index)
            End Get
        End Property

        Public Property Selection As Integer
            Get
                Return _selection
            End Get
            Set(ByVal value As Integer)
                If value < -1 OrElse value >= Items.Count Then Throw New ArgumentOutOfRangeException(NameOf(Selection), value, "No such entry.")
                _selection = value
                If SelectionChanged IsNot Nothing Then SelectionChanged()
            End Set
        End Property

        Friend Sub Fill(ByVal entries As IEnumerable(Of T))
            Items.Clear()
            Items.AddRange(entries)
            _selection = -1
        End Sub
    End Class

    Public Class IltmmDevice
        Friend Sub New(ByVal name As String)
            FriendlyName = name
        End Sub
        Public ReadOnly Property FriendlyName As String
    End Class

    Public Class IltmmDevices
        Inherits LtmmSelectableList(Of IltmmDevice)
    End Class

    Public Class IltmmCaptureInput
        Friend Sub New(ByVal inputName As String)
            Name = inputName
        End Sub
        Public ReadOnly Property Name As String
    End Class

    Public Class IltmmCaptureInputs
        Inherits LtmmSelectableList(Of IltmmCaptureInput)

        ''' <summary>Index of the input with this name, or -1.</summary>
        Public Function Find(ByVal name As String) As Integer
            Return Items.FindIndex(Function(i) i.Name = name)
        End Function
    End Class

    Public Class IltmmCompressor
        Friend Sub New(ByVal compressorName As String)
            Name = compressorName
        End Sub
        Public ReadOnly Property Name As String
    End Class

    Public Class IltmmCompressors
        Inherits LtmmSelectableList(Of IltmmCompressor)

        ''' <summary>Index of the compressor with this moniker name, or -1.</summary>
        Public Function Find(ByVal name As String) As Integer
            Return Items.FindIndex(Function(c) c.Name = name)
        End Function
    End Class

    Public Class IltmmCaptureSize
        Friend Sub New(ByVal w As Integer, ByVal h As Integer)
            Width = w
            Height = h
        End Sub
        Public ReadOnly Property Width As Integer
        Public ReadOnly Property Height As Integer
    End Class

    Public Class IltmmCaptureSizes
        Inherits LtmmSelectableList(Of IltmmCaptureSize)

        ''' <summary>Index of the size with exactly this width and height, or -1.</summary>
        Public Function Find(ByVal width As Integer, ByVal height As Integer) As Integer
            Return Items.FindIndex(Function(s) s.Width = width AndAlso s.Height = height)
        End Function
    End Class

    ''' <summary>The stand-in device's analog tuner. Channel ranges follow the input type (antenna 2-69, cable 1-125).</summary>
    Public Class IltmmTVTuner
        Private _channel As Integer = 2
        Private _inputType As ltmmTVInputType = ltmmTVInputType.ltmmTVInputType_Antenna

        Public ReadOnly Property Channel As Integer
            Get
                Return _channel
            End Get
        End Property

        Public ReadOnly Property ChannelMin As Integer
            Get
                Return If(_inputType = ltmmTVInputType.ltmmTVInputType_Cable, 1, 2)
            End Get
        End Property

        Public ReadOnly Property ChannelMax As Integer
            Get
                Return If(_inputType = ltmmTVInputType.ltmmTVInputType_Cable, 125, 69)
            End Get
        End Property

        Public ReadOnly Property NumInputConnections As Integer = 1
        Public Property ConnectInput As Integer
        Public Property TVFormat As Integer = 1   ' NTSC M

        ''' <summary>Tunes a channel; -1 for the video/audio sub-channels keeps the defaults.</summary>
        Public Sub SetChannel(ByVal channel As Integer, ByVal videoSubChannel As Integer, ByVal audioSubChannel As Integer)
            If channel < ChannelMin OrElse channel > ChannelMax Then Throw New ArgumentOutOfRangeException(NameOf(channel), channel, "Channel out of range.")
            _channel = channel
        End Sub

        Public Sub SetInputType(ByVal index As Integer, ByVal inputType As ltmmTVInputType)
            If index < 0 OrElse index >= NumInputConnections Then Throw New ArgumentOutOfRangeException(NameOf(index))
            _inputType = inputType
            _channel = Math.Max(ChannelMin, Math.Min(_channel, ChannelMax))
        End Sub

        ''' <summary>Tunes the channel and reports whether a signal was found there; no antenna is connected, so never.</summary>
        Public Function AutoTune(ByVal channel As Integer) As Integer
            SetChannel(channel, -1, -1)
            Return 0
        End Function

        Public Sub StoreAutoTune()
        End Sub
    End Class

End Namespace

Namespace AxLTMMLib

    Public Class AxltmmCaptureCtrl
        Inherits Control
        Implements ISupportInitialize

        Private Const TunerInput As String = "Video Tuner"
        Private _volume As Integer
        Private ReadOnly _tuner As New LTMMLib.IltmmTVTuner

        Public Sub New()
            VideoDevices.Fill({New LTMMLib.IltmmDevice("Stand-in TV capture device")})
            AudioDevices.Fill({New LTMMLib.IltmmDevice("Stand-in audio capture device")})
            ' The inputs and capture sizes are those of the selected video device.
            VideoDevices.SelectionChanged =
                Sub()
                    Dim selected As Boolean = VideoDevices.Selection >= 0
                    VideoInputs.Fill(If(selected, {New LTMMLib.IltmmCaptureInput(TunerInput), New LTMMLib.IltmmCaptureInput("Video Composite")}, {}))
                    VideoCaptureSizes.Fill(If(selected, {New LTMMLib.IltmmCaptureSize(320, 240), New LTMMLib.IltmmCaptureSize(640, 480),
                                                   New LTMMLib.IltmmCaptureSize(720, 480), New LTMMLib.IltmmCaptureSize(720, 576)}, {}))
                End Sub
        End Sub

        ''' <summary>The designer's saved ActiveX state; nothing to restore in a stand-in.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OcxState As AxHost.State

        <Browsable(False)> Public ReadOnly Property VideoDevices As New LTMMLib.IltmmDevices
        <Browsable(False)> Public ReadOnly Property AudioDevices As New LTMMLib.IltmmDevices
        <Browsable(False)> Public ReadOnly Property VideoInputs As New LTMMLib.IltmmCaptureInputs
        <Browsable(False)> Public ReadOnly Property VideoCaptureSizes As New LTMMLib.IltmmCaptureSizes
        <Browsable(False)> Public ReadOnly Property VideoCompressors As New LTMMLib.IltmmCompressors
        <Browsable(False)> Public ReadOnly Property AudioCompressors As New LTMMLib.IltmmCompressors

        ''' <summary>The tuner, present while the selected video input is the device's tuner input.</summary>
        <Browsable(False)>
        Public ReadOnly Property TVTuner As LTMMLib.IltmmTVTuner
            Get
                If VideoInputs.Selection >= 0 AndAlso VideoInputs(VideoInputs.Selection).Name = TunerInput Then Return _tuner
                Return Nothing
            End Get
        End Property

        Private _editing As Boolean     ' EnterEdit holds the control's events back until LeaveEdit

        Public Sub EnterEdit()
            _editing = True
        End Sub

        Public Sub LeaveEdit()
            _editing = False
        End Sub

        Public Property ShowDialogPreview As Boolean
        Public Property PreviewSource As LTMMLib.ltmmPreviewSource
        Public Property AudioBufferSize As Double
        Public Property FrameRate As Double
        Public Property UseFrameRate As Boolean
        Public Property Preview As Boolean
        Public Property CloseCaptioning As Boolean
        Public Property VideoWindowSizeMode As LTMMLib.ltmmSizeMode

        ''' <summary>Audio volume in hundredths of a decibel, -10000 (silent) to 0 (full).</summary>
        Public Property Volume As Integer
            Get
                Return _volume
            End Get
            Set(ByVal value As Integer)
                If value < -10000 OrElse value > 0 Then Throw New ArgumentOutOfRangeException(NameOf(Volume), value, "Volume is -10000 to 0.")
                _volume = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace

Namespace LMDSKernelLib2

    Public Enum LMDSKERNEL_F_IMAGE_FORMATS
        LMDSKERNEL_F_FILEFORMAT_READ_WRITE = 1
    End Enum

    ''' <summary>The LEADTOOLS unlock kernel. No key is valid for this stand-in, so every unlock is refused.</summary>
    Public Class LMDSKernel2Class
        Public Sub UnlockModule(ByVal key As String, ByVal flags As LMDSKERNEL_F_IMAGE_FORMATS, ByVal appId As String)
            Throw New UnauthorizedAccessException("Invalid LEADTOOLS unlock key.")
        End Sub

        Public Sub LockModules(ByVal appId As String, ByVal flags As LMDSKERNEL_F_IMAGE_FORMATS)
        End Sub
    End Class

End Namespace
