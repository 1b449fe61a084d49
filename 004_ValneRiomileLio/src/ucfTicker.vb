' Drives a scrolling ticker. Properties hold the text, speed, font, colours, screen edge and
' scroll direction, and an ElementHost shows a WPF element that carries the text. Animate has two
' paths: it either queues AnimateTicker(False) on the WPF dispatcher to lay the ticker out without
' moving it, or it arms a one-shot timer whose Elapsed handler hands a NextItemThread to a new
' thread. AnimateTicker measures the rendered text, sizes this control and the owning frmTicker,
' docks that window to the top or bottom of the screen, and, when asked to run, scrolls the text
' with a storyboard. Animate must receive a frmTicker before any layout pass, because the layout
' writes to that window.
Imports System
Imports System.Threading
Imports System.Drawing.Text
Imports System.Windows.Media.Animation
Imports System.Drawing
Imports System.Timers
Imports System.Windows.Threading

Partial Public Class ucfTicker
    Partial Public Class NextItemThread
        ''' <summary>
        ''' The Elapsed handler sets value to True and _me to the ticker that owns the timer before
        ''' the thread starts.
        ''' </summary>
        Public value As Boolean
        Public _me As ucfTicker
    End Class
    Public Delegate Sub ShowDelegate(ByRef f As System.Windows.Forms.Form)
    Public Delegate Sub AnimateDelegate(ByVal Run As Boolean)

    ''' <summary>
    ''' da and da2 are configured only in BEFOREAnimateTicker, and only da is started there, on the
    ''' text element's Margin.
    ''' </summary>
    Public WithEvents da As New ThicknessAnimation
    Public WithEvents da2 As New DoubleAnimation
    ''' <summary>
    ''' A new animation replaces this on every running pass of AnimateTicker.
    ''' </summary>
    WithEvents daX As DoubleAnimation


    ''' <summary>
    ''' Used as a one-shot delay: Animate starts it with a 10 ms interval, and the Elapsed handler
    ''' stops it before doing its work.
    ''' </summary>
    WithEvents timerAnimation As Timers.Timer = New Timers.Timer
    Private _text As String = ""
    ''' <summary>
    ''' Larger is faster: AnimateTicker turns this into (100 - speed) / 5 milliseconds per pixel of
    ''' travel, raised to 1 when that is zero or less.
    ''' </summary>
    Private _speed As Double = 1
    Private _fontsize As Double = 30
    Private _fontfamily As New System.Windows.Media.FontFamily("Arial")
    Private _foreground As Drawing.Color = Drawing.Color.White
    Private _background As Drawing.Color = Drawing.Color.Black
    Private _location As Server.TickerLocation = Server.TickerLocation.Bottom
    Private _direction As Server.TickerDirection = Server.TickerDirection.RightLeft
    ''' <summary>
    ''' This is the ticker window that the layout pass resizes, recolours and positions. Only
    ''' Animate sets it, and it stays Nothing until Animate receives a non-null form.
    ''' </summary>
    Private _me As frmTicker
    Private _FormShown As Boolean

    Private Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' Stores the location as its enum but exposes it as a number, so callers pass enum values as
    ''' Doubles; Direction works the same way.
    ''' </summary>
    Public Property TickerLocation() As Double
        Get
            Return CType(_location, Double)
        End Get
        Set(ByVal Value As Double)
            _location = CType(Value, Server.TickerLocation)

        End Set
    End Property
    Public Property TickerText() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            _text = Value
        End Set
    End Property
    Public Property Speed() As Double
        Get
            Return _speed
        End Get
        Set(ByVal Value As Double)
            _speed = Value
        End Set
    End Property
    Public Property Direction() As Double
        Get
            Return CType(_direction, Double)
        End Get
        Set(ByVal Value As Double)
            _direction = CType(Value, Server.TickerDirection)
        End Set
    End Property
    Public Property FontSize() As Double
        Get
            Return _fontsize
        End Get
        Set(ByVal Value As Double)
            _fontsize = Value
        End Set
    End Property
    Public Property FontFamily() As String
        Get
            Return _fontfamily.ToString
        End Get
        Set(ByVal Value As String)
            ' A name that is not an installed font is logged. If construction throws, the exception
            ' is swallowed. Either way the previous font family is kept.
            Try
                Dim a As New System.Windows.Media.FontFamily(Value)
                Dim installed As Boolean = False
                Using ifc As New InstalledFontCollection()
                    ' Matches against GDI+ family names, exactly apart from case, so the string
                    ' must name one installed family.
                    installed = Array.Exists(ifc.Families, Function(f) String.Equals(f.Name, Value, StringComparison.OrdinalIgnoreCase))
                End Using
                If Not installed Then
                    myLogging.LogEvent("Font " & Value & " not found.", EventLogEntryType.Error)
                Else
                    _fontfamily = a
                End If
            Catch ex As Exception

            End Try

        End Set
    End Property
    Public Property TickerBackground() As Drawing.Color
        Get
            Return _background
        End Get
        Set(ByVal Value As Drawing.Color)
            _background = Value
        End Set
    End Property
    Public Property TickerForeGround() As Drawing.Color
        Get
            Return _foreground
        End Get
        Set(ByVal Value As Drawing.Color)
            _foreground = Value
        End Set
    End Property
    ''' <summary>
    ''' Queues ShowRun on the WPF element's dispatcher at Send priority, so the form is shown on
    ''' that dispatcher's thread rather than the caller's.
    ''' </summary>
    Public Sub ShowTicker(ByRef f As Object)
        Dim ShowDel As New ShowDelegate(AddressOf ShowRun)
        Me.UserControl11.Dispatcher.BeginInvoke(DispatcherPriority.Send, ShowDel, f)

    End Sub
    Public Sub StopTicker()
        On Error Resume Next
        ' After the dispatcher shuts down, no further work queued on it runs; any error here is
        ' ignored.
        Me.UserControl11.Dispatcher.BeginInvokeShutdown(DispatcherPriority.Normal)

    End Sub
    Public Sub ShowRun(ByRef f As System.Windows.Forms.Form)
        f.Show()
        f.BringToFront()

    End Sub
    ''' <summary>
    ''' A null f keeps the form stored earlier. Run False queues a still layout pass, while Run True
    ''' only arms the timer; any failure is swallowed.
    ''' </summary>
    Public Sub Animate(ByVal Run As Boolean, ByVal f As frmTicker)
        Try
            If Not f Is Nothing Then
                _me = f
            End If
            If Run = False Then

                Dim AnDel As New AnimateDelegate(AddressOf AnimateTicker)
                Me.UserControl11.Dispatcher.BeginInvoke(DispatcherPriority.Send, AnDel, False)
                Exit Sub
            End If
            timerAnimation.Interval = 10
            timerAnimation.Enabled = True

        Catch ex As Exception

        End Try

    End Sub
    Private Sub AnimateTicker(ByVal run As Boolean)

        Try
            With Me
                ' Painting the text in the background colour hides it while the layout below is
                ' measured and resized.
                .UserControl11.Ticker.Foreground = ConvertToBrush(_background)
                .UserControl11.Ticker.Background = ConvertToBrush(_background)
                .BackColor = _background
                Try
                    ' A transparent colour is not copied to the window, and an error here is
                    ' ignored so the layout continues.
                    If _background <> Drawing.Color.Transparent Then
                        _me.BackColor = _background
                    End If
                Catch
                End Try

                Dim text As String = ._text


                .UserControl11.Width = 0
                text = modFunctions.GetFixedTickerText(text)
                text = OneLineText(text)
                .UserControl11.Ticker.Text = OneLineText(text)
                .UserControl11.Ticker.FontFamily = ._fontfamily
                .UserControl11.Ticker.FontSize = ._fontsize
                'show text to get width
                .UserControl11.Ticker.UpdateLayout()
                .UserControl11.Width = .UserControl11.Ticker.ActualWidth

                Dim textWidth As Double = .UserControl11.Ticker.ActualWidth


                .ElementHost1.Width = .Width
                .ElementHost1.Height = CType(.UserControl11.Ticker.ActualHeight, Integer)
                .Height = CType(.UserControl11.Ticker.ActualHeight + 0, Integer)
                _me.Height = .Height
                ' TickerLocation returns a Double that is compared here with the enum values; any
                ' other location leaves the window's Top unchanged.
                Select Case TickerLocation
                    Case Server.TickerLocation.Top
                        _me.Top = 0
                    Case Server.TickerLocation.Bottom
                        ' Bottom docks the window so that its lower edge sits on ScreenYmax.
                        _me.Top = ScreenYmax - _me.Height
                End Select
                .UserControl11.Width = textWidth
                ' The element is kept at least as wide as this control, so short text still spans
                ' the whole strip.
                If .UserControl11.Width < .Width Then .UserControl11.Width = .Width
                .ElementHost1.Width = .Width

                Dim Width As Double = textWidth
                If Width < .Width Then Width = .Width
                ' Speed 50 gives 10 ms per pixel. Speed 100 or more gives 0 or less, which is
                ' raised to 1 ms.
                Dim duration As Double = (100 - ._speed) / 5
                If duration <= 0 Then duration = 1
                If run = True Then
                    .UserControl11.Ticker.Foreground = ConvertToBrush(_foreground)
                    .UserControl11.Ticker.Background = ConvertToBrush(_background)
                    .BackColor = _background
                    Dim dramaStoryboard As New Storyboard()

                    ' The total time covers the full travel of control width plus text width. For
                    ' example, a 1000-pixel control, 500-pixel text and speed 50 give 1500 × 10 =
                    ' 15000 ms.
                    Dim duration11 As New System.Windows.Duration(TimeSpan.FromMilliseconds((.Width + textWidth) * duration))
                    Select Case _direction
                        Case Server.TickerDirection.LeftRight
                            ' Left-to-right starts with the text fully past the left edge and ends
                            ' just past the right edge; the default case runs the reverse.
                            daX = New DoubleAnimation(-textWidth, .Width, duration11)
                        Case Else
                            daX = New DoubleAnimation(.Width, -textWidth, duration11)
                    End Select
                    ' The name is resolved in the Ticker element's scope when Begin is called with
                    ' it, so a TranslateTransform named TickerTransform must exist there;
                    ' otherwise Begin throws and the outer Catch swallows it.
                    Storyboard.SetTargetName(daX, "TickerTransform")
                    Storyboard.SetTargetProperty(daX, New System.Windows.PropertyPath(System.Windows.Media.TranslateTransform.XProperty))
                    dramaStoryboard.Children.Add(daX)
                    dramaStoryboard.Begin(Me.UserControl11.Ticker)

                End If


            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' This alternative layout-and-scroll pass moves the text by animating its Margin instead of a
    ''' transform. It skips GetFixedTickerText and always copies the background to the window.
    ''' </summary>
    Private Sub BEFOREAnimateTicker(ByVal run As Boolean)

        Try
            With Me
                .UserControl11.Ticker.Foreground = ConvertToBrush(_background)
                .UserControl11.Ticker.Background = ConvertToBrush(_background)
                .BackColor = _background
                _me.BackColor = _background
                .UserControl11.Ticker.Text = OneLineText(._text)
                .UserControl11.Ticker.FontFamily = ._fontfamily
                .UserControl11.Ticker.FontSize = ._fontsize
                'show text to get width
                .UserControl11.Ticker.UpdateLayout()


                Dim textWidth As Double = .UserControl11.Ticker.ActualWidth


                .ElementHost1.Width = .Width
                .ElementHost1.Height = CType(.UserControl11.Ticker.ActualHeight, Integer)
                .Height = CType(.UserControl11.Ticker.ActualHeight + 0, Integer)
                _me.Height = .Height
                Select Case TickerLocation
                    Case Server.TickerLocation.Top
                        _me.Top = 0
                    Case Server.TickerLocation.Bottom
                        _me.Top = ScreenYmax - _me.Height
                End Select
                .UserControl11.Width = textWidth
                If .UserControl11.Width < .Width Then .UserControl11.Width = .Width
                .ElementHost1.Width = .Width

                Dim Width As Double = textWidth
                If Width < .Width Then Width = .Width
                Dim duration As Double = (100 - ._speed) / 5
                If duration <= 0 Then duration = 1

                .da.Duration = New System.Windows.Duration(TimeSpan.FromMilliseconds((.Width + textWidth) * duration))
                .da2.Duration = New System.Windows.Duration(TimeSpan.FromMilliseconds((.Width + textWidth) * duration))
                Console.WriteLine(.da.Duration.TimeSpan.Milliseconds)

                ' The margin moves from left = control width, with the text just past the right
                ' edge, to left = -textWidth, with the text just past the left edge.
                .da.From = New System.Windows.Thickness(.Width, 0, -textWidth, 0)


                .da.To = New System.Windows.Thickness(-textWidth, 0, textWidth, 0)

                .da2.From = .Width
                .da2.To = 0


                If run = True Then
                    .UserControl11.Ticker.Foreground = ConvertToBrush(_foreground)
                    .UserControl11.Ticker.Background = ConvertToBrush(_background)
                    .BackColor = _background
                    _me.BackColor = _background
                    .UserControl11.Ticker.BeginAnimation(System.Windows.FrameworkElement.MarginProperty, .da)

                End If


            End With
        Catch ex As Exception

        End Try
    End Sub
    Public Function ConvertToBrush(ByVal c As Drawing.Color) As System.Windows.Media.Brush
        On Error Resume Next
        Dim scb As New System.Windows.Media.SolidColorBrush()
        ' Alpha and RGB channels are copied one to one, so a transparent colour stays transparent.
        scb.Color = System.Windows.Media.Color.FromArgb(c.A, c.R, c.G, c.B)
        Return scb

    End Function
    Public Function ConvertToBrush2(ByVal c As Drawing.Color) As System.Windows.Media.Brush
        Dim col As String = c.ToString
        Select Case c
            Case Drawing.Color.AliceBlue
                Return System.Windows.Media.Brushes.AliceBlue


        End Select
    End Function


    Private Sub timerAnimation_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles timerAnimation.Elapsed
        ' Stopping the timer on entry turns it into a single delayed call after Animate(True).
        timerAnimation.Stop()
        timerAnimation.Enabled = False
        Dim ShowDel As New ShowDelegate(AddressOf ShowRun)
        Dim c As New NextItemThread


        c.value = True
        c._me = Me

        ' The handed-off work runs on its own thread, so this timer callback returns at once.
        Dim b As New Thread(AddressOf c.StartThread)


        b.Start()

    End Sub

    Private Sub frmTicker_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Only Alt+F4 is flagged as handled; every other key passes through untouched.
        If e.Alt = True And e.KeyValue = Windows.Forms.Keys.F4 Then
            e.Handled = True

        End If

    End Sub

    Private Sub ucfTicker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AddHandler Me.KeyDown, AddressOf frmTicker_KeyDown
    End Sub
End Class
