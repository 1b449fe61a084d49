''' <summary>
''' The scheduler's ticker preview, hosted by TickerDetails: TickerText scrolls through the
''' control in Direction, in ForeGround on Background, at the player's pace. The player
''' has its own, WPF-based ucfTicker (part 004); this one draws with GDI+.
''' </summary>
Public Class ucfTicker
    Inherits System.Windows.Forms.UserControl

    Private WithEvents _timer As New Timer
    Private _text As String = ""
    Private _x As Single
    Private _last As Date = Now
    Private _font As Font
    Private _fontFamily As String = "Arial"
    Private _fontSize As Double = 30
    ' Held as Object: the field's type would make WPF's assemblies load with the class.
    Private _da As Object

    Public Speed As Double = 1
    Public Direction As Server.TickerDirection = Server.TickerDirection.RightLeft
    Public TickerLocation As Double

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
        MakeFont()
        _timer.Interval = 40
        _timer.Start()
    End Sub

    ''' <summary>The player's animation object (TickerDetails sets it); the preview does not use it.</summary>
    Public Property da() As System.Windows.Media.Animation.ThicknessAnimation
        Get
            Return CType(_da, System.Windows.Media.Animation.ThicknessAnimation)
        End Get
        Set(ByVal value As System.Windows.Media.Animation.ThicknessAnimation)
            _da = value
        End Set
    End Property

    Public Property Background() As Color
        Get
            Return BackColor
        End Get
        Set(ByVal value As Color)
            ' A control cannot paint a transparent background of its own: Transparent shows black, as on the player.
            If value.A = 255 Then BackColor = value Else BackColor = Color.Black
        End Set
    End Property

    Public Property ForeGround() As Color
        Get
            Return ForeColor
        End Get
        Set(ByVal value As Color)
            ForeColor = value
        End Set
    End Property

    Public Property FontFamily() As String
        Get
            Return _fontFamily
        End Get
        Set(ByVal value As String)
            _fontFamily = value
            MakeFont()
        End Set
    End Property

    Public Property FontSize() As Double
        Get
            Return _fontSize
        End Get
        Set(ByVal value As Double)
            _fontSize = value
            MakeFont()
        End Set
    End Property

    Public Property TickerText() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            If value <> _text Then _x = Width
            _text = value & ""
            Invalidate()
        End Set
    End Property

    Private Sub MakeFont()
        If _fontSize <= 0 Then Return
        ' An unknown family name gives GDI+'s default family.
        Dim family As String = _fontFamily
        If family Is Nothing Then family = "Arial"
        _font = New Font(family, CSng(_fontSize), GraphicsUnit.Pixel)
        Invalidate()
    End Sub

    Private Sub _timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
        ' One pixel every (100 - Speed) / 5 ms, at least 1 ms, as on the player.
        Dim duration As Double = (100 - Speed) / 5
        If duration <= 0 Then duration = 1
        Dim pixels As Single = CSng(Now.Subtract(_last).TotalMilliseconds / duration)
        _last = Now
        If _text = "" Then Return
        If Direction = Server.TickerDirection.LeftRight Then
            _x += pixels
        Else
            _x -= pixels
        End If
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If _text = "" Then Return
        Dim w As Single = e.Graphics.MeasureString(_text, _font).Width
        ' Once the text has left on one side it comes in again from the other.
        If _x < -w Then _x = Width
        If _x > Width Then _x = -w
        Using b As New SolidBrush(ForeColor)
            e.Graphics.DrawString(_text, _font, b, _x, Math.Max(0, (Height - _font.Height) / 2.0F))
        End Using
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then _timer.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
