' Top-most strip that shows a scrolling ticker from the Ticker1 control, with each appearance
' property passed straight through to Ticker1. Load widens the form to myViewer and sets the
' ticker's height to zero. Start then sizes the form to the ticker while keeping its bottom edge
' fixed, shows it, and runs Animate(True) on a separate thread. Stop only hides the form, and
' closing it disposes Ticker1.
Imports System.Threading
Imports System.Windows.Forms

Public Class frmTicker

    Private _fm As frmMain

    Public Sub Start()
        PrepareTicker()
        Me.Visible = True   ' Show me, on the thread that calls Start and owns the form
        ' The thread is a foreground thread, so the process stays alive while it runs; no
        ' reference to it is kept, so Stop has no way to join or end it.
        Dim thread As System.Threading.Thread = New System.Threading.Thread(AddressOf AnimateTicker)
        thread.SetApartmentState(System.Threading.ApartmentState.STA)
        thread.IsBackground = False
        thread.Priority = System.Threading.ThreadPriority.Highest
        thread.Start()

    End Sub
    ''' <summary>
    ''' Example: with the form's bottom at 700 and Ticker1 40 pixels high after the non-animating
    ''' Animate call, the form becomes 40 high with its top at 660, so it resizes upward from a
    ''' fixed bottom.
    ''' </summary>
    Private Sub PrepareTicker()
        Me.TopMost = True
        Ticker1.Animate(False, Me)
        Dim iBottom As Integer = Me.Bottom
        Me.Height = Ticker1.Height
        Me.Top = iBottom - Me.Height

        Ticker1.Width = Me.Width
    End Sub
    ''' <summary>
    ''' Runs on the thread made in Start, not the UI thread; the form is already shown by then.
    ''' </summary>
    Sub AnimateTicker()
        Ticker1.Animate(True, Me)
    End Sub
    ''' <summary>
    ''' Hiding does not close the form, so FormClosing does not run and Ticker1 is not disposed
    ''' here.
    ''' </summary>
    Sub [Stop]()
        Me.Hide()


    End Sub

    Private Sub frmTicker_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Ticker1.Dispose()

    End Sub

    Private Sub frmTicker_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' In VB the comparison binds tighter than And, so this tests for Alt held together with
        ' F4.
        If e.Alt And e.KeyValue = Keys.F4 Then
            e.Handled = True
        End If
    End Sub
    Private Sub frmTicker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Control.CheckForIllegalCrossThreadCalls = False

        ' A new handler object is attached to Application.ThreadException each time this form
        ' loads.
        Dim exHandler As New ThreadExceptionHandler()
        AddHandler Application.ThreadException, AddressOf exHandler.Application_ThreadException

        Dim sFamily As String
        Dim family As System.Drawing.FontFamily
        Dim fc As New System.Drawing.Text.InstalledFontCollection()
        Dim FontFamily As System.Drawing.FontFamily()

        FontFamily = fc.Families

        ' sFamily ends as the installed Arial name in any casing when present, otherwise the first
        ' installed family, or Nothing when the collection is empty.
        sFamily = Nothing
        For Each family In FontFamily
            If sFamily Is Nothing Then sFamily = family.Name ' First font
            If family.Name.ToUpper = "ARIAL" Then sFamily = family.Name
        Next


        ' The form spans the viewer's width, and the ticker is matched to it below.
        Me.Width = myViewer.Width

        Ticker1.Width = Me.Width
        ' The height starts at zero; PrepareTicker later takes the form's height from
        ' Ticker1.Height as it stands after Animate(False, Me).
        Ticker1.Height = 0
        AddHandler Me.KeyDown, AddressOf frmTicker_KeyDown
    End Sub
    Public Property TickerText() As String
        Get
            TickerText = Ticker1.TickerText
        End Get
        Set(ByVal Value As String)
            Ticker1.TickerText = Value
        End Set
    End Property
    Public Property Speed() As Double
        Get
            Speed = Ticker1.Speed
        End Get
        Set(ByVal Value As Double)
            Ticker1.Speed = Value
        End Set
    End Property
    Public Property Direction() As Server.TickerDirection
        Get
            Direction = Ticker1.Direction
        End Get
        Set(ByVal Value As Server.TickerDirection)
            Ticker1.Direction = Value
        End Set
    End Property
    Public Property FontSize() As Double
        Get
            FontSize = Ticker1.FontSize
        End Get
        Set(ByVal Value As Double)
            Ticker1.FontSize = Value
        End Set
    End Property

    Public Property FontFamily() As String
        Get
            FontFamily = Ticker1.FontFamily
        End Get
        Set(ByVal Value As String)
            Ticker1.FontFamily = Value
        End Set
    End Property
    Public Property Background() As Drawing.Color
        Get
            Background = Ticker1.BackColor
        End Get
        Set(ByVal Value As Drawing.Color)
            Ticker1.BackColor = Value
        End Set
    End Property
    Public Property ForeGround() As Drawing.Color
        Get
            ForeGround = Ticker1.ForeColor
        End Get
        Set(ByVal Value As Drawing.Color)
            Ticker1.ForeColor = Value
        End Set
    End Property

    Private Sub frmTicker_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The size is logged only when myLogging has been set.
        If Not myLogging Is Nothing Then myLogging.LogDebug("Resize event ticker " & Me.Width & " " & Me.Height)

    End Sub

End Class
