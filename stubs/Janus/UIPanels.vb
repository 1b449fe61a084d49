' Stand-in for Janus.Windows.UI.Dock (the Janus UIPanelManager docking panels): panels with a
' caption and an optional close button, docked in the manager's container as the panel info
' the designer records says (left, fill, ... with a size); a closed panel is hidden and the
' others take its room.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Janus.Windows.UI

    Public Enum InheritableBoolean
        [Default]
        [True]
        [False]
    End Enum

End Namespace

Namespace Janus.Windows.UI.Dock

    Public Enum PanelVisualStyle
        Standard
    End Enum

    Public Enum PanelDockStyle
        Left
        Right
        Top
        Bottom
        Fill
    End Enum

    ''' <summary>The area of a panel that holds its controls, below the caption.</summary>
    Public Class UIPanelInnerContainer
        Inherits Panel
    End Class

    Public Class UIPanel
        Inherits Control
        Implements ISupportInitialize

        Private _inner As UIPanelInnerContainer
        Private _caption As InheritableBoolean = InheritableBoolean.Default

        Public Event Closed As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            ApplyCaption()
        End Sub

        Public Property Id As Guid
        Public Property CloseButtonVisible As InheritableBoolean
        Public Property BorderPanel As InheritableBoolean

        Public Property CaptionVisible As InheritableBoolean
            Get
                Return _caption
            End Get
            Set(value As InheritableBoolean)
                _caption = value
                ApplyCaption()
            End Set
        End Property

        ''' <summary>The container of the panel's controls; it fills the panel under the caption.</summary>
        Public Property InnerContainer As UIPanelInnerContainer
            Get
                Return _inner
            End Get
            Set(value As UIPanelInnerContainer)
                If _inner IsNot Nothing Then Controls.Remove(_inner)
                _inner = value
                If value IsNot Nothing Then
                    value.Dock = DockStyle.Fill
                    Controls.Add(value)
                End If
            End Set
        End Property

        Private ReadOnly Property CaptionHeight As Integer
            Get
                Return If(_caption = InheritableBoolean.False, 0, Font.Height + 8)
            End Get
        End Property

        Private ReadOnly Property CloseBox As Rectangle
            Get
                If CloseButtonVisible <> InheritableBoolean.True OrElse CaptionHeight = 0 Then Return Rectangle.Empty
                Return New Rectangle(Width - CaptionHeight, 2, CaptionHeight - 4, CaptionHeight - 4)
            End Get
        End Property

        Private Sub ApplyCaption()
            PerformLayout()
            Invalidate()
        End Sub

        ''' <summary>Docked content goes below the caption, inside the border.</summary>
        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Return New Rectangle(1, CaptionHeight + 1, Math.Max(0, Width - 2), Math.Max(0, Height - CaptionHeight - 2))
            End Get
        End Property

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            ApplyCaption()
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            If BorderPanel <> InheritableBoolean.False Then g.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
            If CaptionHeight = 0 Then Return
            Dim cap As New Rectangle(1, 1, Width - 2, CaptionHeight - 1)
            g.FillRectangle(SystemBrushes.ActiveCaption, cap)
            TextRenderer.DrawText(g, Text, Font, cap, SystemColors.ActiveCaptionText, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            Dim cb = CloseBox
            If Not cb.IsEmpty Then
                g.DrawLine(SystemPens.ActiveCaptionText, cb.Left + 3, cb.Top + 3, cb.Right - 3, cb.Bottom - 3)
                g.DrawLine(SystemPens.ActiveCaptionText, cb.Left + 3, cb.Bottom - 3, cb.Right - 3, cb.Top + 3)
            End If
        End Sub

        ''' <summary>The close button hides the panel and raises Closed.</summary>
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If CloseBox.Contains(e.Location) Then
                Visible = False
                RaiseEvent Closed(Me, EventArgs.Empty)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Docks its panels (children of ContainerControl) as the recorded panel info says.</summary>
    Public Class UIPanelManager
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly _dock As New Dictionary(Of Guid, Tuple(Of PanelDockStyle, Size, Boolean))
        Private ReadOnly _float As New Dictionary(Of Guid, Tuple(Of Point, Size, Boolean))

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public Property ContainerControl As ContainerControl
        Public Property VisualStyle As PanelVisualStyle
        Public ReadOnly Property Panels As New Collection(Of UIPanel)

        Public Sub BeginPanelInfo()
            _dock.Clear()
            _float.Clear()
        End Sub

        Public Sub AddDockPanelInfo(id As Guid, dockStyle As PanelDockStyle, size As Size, visible As Boolean)
            _dock(id) = Tuple.Create(dockStyle, size, visible)
        End Sub

        Public Sub AddFloatingPanelInfo(id As Guid, location As Point, size As Size, visible As Boolean)
            _float(id) = Tuple.Create(location, size, visible)
        End Sub

        ''' <summary>
        ''' Applies the info: a docked panel takes its side and size (its width on the left or
        ''' right, its height on top or bottom) or fills the rest; a visible floating panel is
        ''' shown in a tool window of its own at the recorded place.
        ''' </summary>
        Public Sub EndPanelInfo()
            For Each p In Panels
                Dim d As Tuple(Of PanelDockStyle, Size, Boolean) = Nothing
                Dim f As Tuple(Of Point, Size, Boolean) = Nothing
                If _float.TryGetValue(p.Id, f) AndAlso f.Item3 Then
                    Dim w As New Form With {.FormBorderStyle = FormBorderStyle.SizableToolWindow, .ShowInTaskbar = False, .Text = p.Text,
                                            .StartPosition = FormStartPosition.Manual, .Location = f.Item1, .ClientSize = f.Item2, .Owner = TryCast(ContainerControl, Form)}
                    p.Dock = DockStyle.Fill
                    w.Controls.Add(p)
                    w.Show()
                ElseIf _dock.TryGetValue(p.Id, d) Then
                    p.Dock = {DockStyle.Left, DockStyle.Right, DockStyle.Top, DockStyle.Bottom, DockStyle.Fill}(d.Item1)
                    If d.Item1 = PanelDockStyle.Left OrElse d.Item1 = PanelDockStyle.Right Then p.Width = d.Item2.Width
                    If d.Item1 = PanelDockStyle.Top OrElse d.Item1 = PanelDockStyle.Bottom Then p.Height = d.Item2.Height
                    p.Visible = d.Item3
                End If
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
