' Stand-in for Janus.Windows.EditControls.UITrackBar (the Janus track bar): a horizontal
' slider from 0 to Maximum drawn on a transparent background; dragging, clicking or the arrow
' keys change Value and raise ValueChanged.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Janus.Windows.EditControls

    ''' <summary>
    ''' Maps Value to a pixel along Track and back: the thumb sits at Track.Left + Track.Width *
    ''' Value \ Maximum, and a left press or drag inverts and rounds that, so with Width 111
    ''' (Track.Width 100) and Maximum 10, x 55 gives Value 5. Value throws outside 0 to Maximum and
    ''' raises ValueChanged only on change; lowering Maximum pulls Value down.
    ''' </summary>
    Public Class UITrackBar
        Inherits Control

        Private _maximum As Integer = 10
        Private _value As Integer

        Public Event ValueChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.Selectable, True)
        End Sub

        Public Property ThumbColor As Color = SystemColors.Control

        Public Property Maximum As Integer
            Get
                Return _maximum
            End Get
            Set(value As Integer)
                _maximum = Math.Max(0, value)
                If _value > _maximum Then Me.Value = _maximum Else Invalidate()
            End Set
        End Property

        Public Property Value As Integer
            Get
                Return _value
            End Get
            Set(value As Integer)
                If value < 0 OrElse value > _maximum Then Throw New ArgumentOutOfRangeException(NameOf(Value))
                If value = _value Then Return
                _value = value
                Invalidate()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private ReadOnly Property Track As Rectangle
            Get
                Return New Rectangle(5, Height \ 2 - 2, Math.Max(1, Width - 11), 4)
            End Get
        End Property

        Private Function ThumbAt(v As Integer) As Rectangle
            Dim x = Track.Left + If(_maximum = 0, 0, CInt(CLng(Track.Width) * v \ _maximum))
            Return New Rectangle(x - 4, 2, 9, Math.Max(4, Height - 4))
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder3D(e.Graphics, Track, Border3DStyle.Sunken)
            Dim t = ThumbAt(_value)
            Using b As New SolidBrush(ThumbColor)
                e.Graphics.FillRectangle(b, t)
            End Using
            e.Graphics.DrawRectangle(If(Focused, SystemPens.Highlight, SystemPens.ControlDark), t.X, t.Y, t.Width - 1, t.Height - 1)
        End Sub

        Private Sub SetFromX(x As Integer)
            Value = Math.Max(0, Math.Min(_maximum, CInt(Math.Round((x - Track.Left) * _maximum / Track.Width))))
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If e.Button = MouseButtons.Left Then SetFromX(e.X)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If e.Button = MouseButtons.Left Then SetFromX(e.X)
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Return keyData = Keys.Left OrElse keyData = Keys.Right OrElse MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Left AndAlso _value > 0 Then Value -= 1
            If e.KeyCode = Keys.Right AndAlso _value < _maximum Then Value += 1
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub
    End Class

End Namespace
