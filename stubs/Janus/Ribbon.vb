' Stand-in for Janus.Windows.Ribbon (the Janus Ribbon control): a strip with an application-menu
' button, quick-access commands and tabs, under which the selected tab's groups show their
' commands as buttons. Clicking a command raises its Click event; a drop-down command first
' raises DropDownOpening and, when it holds commands, opens them as a menu.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Janus.Windows.Ribbon

    Public Enum Office2007ColorScheme
        Silver
    End Enum

    Public Enum CommandSizeStyle
        [Default]
        Small
    End Enum

    Public Enum QuickAccessVisibility
        Hidden
        Visible
    End Enum

    Public Class CommandEventArgs
        Inherits EventArgs
        Public Sub New(command As CommandBase)
            Me.Command = command
        End Sub
        Public ReadOnly Property Command As CommandBase
    End Class

    Public Class CommandCancelEventArgs
        Inherits CancelEventArgs
        Public Sub New(command As CommandBase)
            Me.Command = command
        End Sub
        Public ReadOnly Property Command As CommandBase
    End Class

    ''' <summary>Tool-tip settings of an item; the provider is kept as the designer sets it.</summary>
    Public Class SuperTipSettings
        Public Property ImageListProvider As Object
    End Class

    ''' <summary>A list of ribbon items that repaints its ribbon when it changes.</summary>
    Public Class RibbonItemCollection(Of T)
        Inherits Collection(Of T)
        Friend Owner As RibbonItem
        Public Sub AddRange(items As T())
            For Each i In items
                Add(i)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            Owner?.Changed()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Owner?.Changed()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Owner?.Changed()
        End Sub
    End Class

    ''' <summary>Common part of tabs, groups and commands: names, text, visibility.</summary>
    Public MustInherit Class RibbonItem
        Private _text As String = ""
        Private _visible As Boolean = True
        Friend Host As Ribbon
        Public Property Key As String
        Public Property Name As String
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Changed()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property
        Public ReadOnly Property SuperTipSettings As New SuperTipSettings
        Friend Sub Changed()
            Host?.Invalidate()
        End Sub
        Friend ReadOnly Property Caption As String
            Get
                Return _text.Replace("&", "")
            End Get
        End Property
    End Class

    Public MustInherit Class CommandBase
        Inherits RibbonItem
        Private _enabled As Boolean = True
        Private _image As Image
        Private _icon As Icon
        Private _picture As Image
        Public Event Click(sender As Object, e As CommandEventArgs)
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                Changed()
            End Set
        End Property
        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                _picture = Nothing
                Changed()
            End Set
        End Property
        Public Property Icon As Icon
            Get
                Return _icon
            End Get
            Set(value As Icon)
                _icon = value
                _picture = Nothing
                Changed()
            End Set
        End Property
        ''' <summary>
        ''' KeyTip is stored but never shown or matched to key presses. In the library's ribbon, key
        ''' tips let the user reach commands from the keyboard.
        ''' </summary>
        Public Property KeyTip As String
        Public Property SizeStyle As CommandSizeStyle
        Public Property QuickAccessVisibility As QuickAccessVisibility
        ''' <summary>The picture drawn for the command: its Image, else its Icon.</summary>
        Friend Function Picture() As Image
            If _picture Is Nothing Then _picture = If(_image, _icon?.ToBitmap())
            Return _picture
        End Function
        Friend Overridable Sub Execute()
            If Enabled Then RaiseEvent Click(Me, New CommandEventArgs(Me))
        End Sub
    End Class

    Public Class ButtonCommand
        Inherits CommandBase
    End Class

    Public Class SeparatorCommand
        Inherits CommandBase
    End Class

    Public Class DropDownCommand
        Inherits CommandBase
        Public Event DropDownOpening(sender As Object, e As CommandCancelEventArgs)
        Public ReadOnly Property Commands As New RibbonItemCollection(Of CommandBase)
        Public Sub New()
            Commands.Owner = Me
        End Sub
        ''' <summary>
        ''' Raises DropDownOpening; unless that cancels, a command holding commands opens them as
        ''' a menu below the given point, and one holding none is clicked.
        ''' </summary>
        Friend Sub Open(owner As Control, location As Point)
            If Not Enabled OrElse Not RaiseOpening() Then Return
            If Commands.Count = 0 Then
                Execute()
            Else
                Ribbon.BuildMenu(Commands).Show(owner, location)
            End If
        End Sub
        ''' <summary>Raises DropDownOpening; False when a handler cancelled the opening.</summary>
        Friend Function RaiseOpening() As Boolean
            Dim e As New CommandCancelEventArgs(Me)
            RaiseEvent DropDownOpening(Me, e)
            Return Not e.Cancel
        End Function
        Friend Overrides Sub Execute()
            If Commands.Count = 0 Then MyBase.Execute()
        End Sub
    End Class

    Public Class RibbonGroup
        Inherits RibbonItem
        Public ReadOnly Property Commands As New RibbonItemCollection(Of CommandBase)
        Public ReadOnly Property DialogButtonSuperTipSettings As New SuperTipSettings
        Public Sub New()
            Commands.Owner = Me
        End Sub
    End Class

    Public Class RibbonTab
        Inherits RibbonItem
        Public ReadOnly Property Groups As New RibbonItemCollection(Of RibbonGroup)
        Public Sub New()
            Groups.Owner = Me
        End Sub
    End Class

    ''' <summary>The application menu behind the round button: left and bottom command lists.</summary>
    Public Class ControlBoxMenu
        Inherits RibbonItem
        Public ReadOnly Property LeftCommands As New RibbonItemCollection(Of CommandBase)
        Public ReadOnly Property BottomCommands As New RibbonItemCollection(Of CommandBase)
    End Class

    ''' <summary>Tool-tip behaviour of the ribbon: how long a tip stays and its font.</summary>
    Public Class SuperTipComponent
        ''' <summary>
        ''' Only AutoPopDelay reaches the plain ToolTip, and that tip shows only the command's
        ''' caption. Font and ImageList are kept but never used, whereas the library's super tips
        ''' draw styled tips that can include images.
        ''' </summary>
        Public Property AutoPopDelay As Integer = 5000
        Public Property Font As Font
        Public Property ImageList As ImageList
    End Class

    Public Class Ribbon
        Inherits Control
        Implements ISupportInitialize

        Private Const TabRowHeight As Integer = 24
        Private Const ButtonWidth As Integer = 64
        Private ReadOnly _hits As New List(Of KeyValuePair(Of Rectangle, Object))
        Private ReadOnly _tip As New ToolTip
        Private _selectedTab As RibbonTab
        Private _hover As Object
        Private Shared ReadOnly AppMenuButton As New Object

        Public ReadOnly Property Tabs As New RibbonItemCollection(Of RibbonTab)
        Public ReadOnly Property QuickAccessCommands As New RibbonItemCollection(Of CommandBase)
        Public ReadOnly Property ControlBoxMenu As New ControlBoxMenu
        Public ReadOnly Property SuperTipComponent As New SuperTipComponent
        ''' <summary>
        ''' The stub stores the colour scheme but never reads it: it always paints with the fixed
        ''' BackColor set in New and system colours, whereas the library's ribbon changes its look
        ''' to match the chosen Office 2007 scheme.
        ''' </summary>
        Public Property Office2007ColorScheme As Office2007ColorScheme

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            ' a ribbon takes no focus when clicked, as a tool strip does
            SetStyle(ControlStyles.Selectable, False)
            Dock = DockStyle.Top
            BackColor = Color.FromArgb(221, 226, 231)
            ControlBoxMenu.Host = Me
            Tabs.Owner = ControlBoxMenu
            QuickAccessCommands.Owner = ControlBoxMenu
            ControlBoxMenu.LeftCommands.Owner = ControlBoxMenu
            ControlBoxMenu.BottomCommands.Owner = ControlBoxMenu
        End Sub

        Friend Property SelectedTab As RibbonTab
            Get
                If _selectedTab Is Nothing OrElse Not Tabs.Contains(_selectedTab) OrElse Not _selectedTab.Visible Then
                    _selectedTab = Tabs.FirstOrDefault(Function(t) t.Visible)
                End If
                Return _selectedTab
            End Get
            Set(value As RibbonTab)
                _selectedTab = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Repaints from any thread (the callers switch commands from timer threads).</summary>
        Public Shadows Sub Invalidate()
            If IsHandleCreated AndAlso InvokeRequired Then
                BeginInvoke(New MethodInvoker(AddressOf MyBase.Invalidate))
            Else
                MyBase.Invalidate()
            End If
        End Sub

        ''' <summary>A menu of the given commands; sub-commands open as sub-menus.</summary>
        Friend Shared Function BuildMenu(commands As IEnumerable(Of CommandBase)) As ContextMenuStrip
            Dim menu As New ContextMenuStrip
            AddMenuItems(menu.Items, commands)
            Return menu
        End Function

        Private Shared Sub AddMenuItems(items As ToolStripItemCollection, commands As IEnumerable(Of CommandBase))
            For Each c In commands.Where(Function(x) x.Visible).ToList()
                If TypeOf c Is SeparatorCommand Then
                    items.Add(New ToolStripSeparator)
                    Continue For
                End If
                Dim cmd = c
                Dim mi As New ToolStripMenuItem(cmd.Text, cmd.Picture()) With {.Enabled = cmd.Enabled}
                Dim dd = TryCast(cmd, DropDownCommand)
                If dd IsNot Nothing Then
                    ' Sub-menus are filled when they open, after DropDownOpening had its say.
                    mi.DropDownItems.Add(New ToolStripMenuItem)
                    AddHandler mi.DropDownOpening, Sub()
                                                       mi.DropDownItems.Clear()
                                                       If dd.RaiseOpening() Then AddMenuItems(mi.DropDownItems, dd.Commands)
                                                   End Sub
                    If dd.Commands.Count = 0 Then mi.DropDownItems.Clear()
                End If
                AddHandler mi.Click, Sub() cmd.Execute()
                items.Add(mi)
            Next
        End Sub

        ''' <summary>Places the app-menu button, quick-access commands, tabs and the selected tab's groups.</summary>
        Private Sub ArrangeItems(g As Graphics)
            _hits.Clear()
            Dim x = 4
            Dim add = Sub(r As Rectangle, o As Object)
                          _hits.Add(New KeyValuePair(Of Rectangle, Object)(r, o))
                      End Sub
            add(New Rectangle(x, 2, 40, TabRowHeight - 4), AppMenuButton)
            x += 44
            For Each c In QuickAccessCommands.Where(Function(q) q.Visible AndAlso q.QuickAccessVisibility = QuickAccessVisibility.Visible)
                c.Host = Me
                add(New Rectangle(x, 2, TabRowHeight - 4, TabRowHeight - 4), c)
                x += TabRowHeight
            Next
            x += 8
            For Each t In Tabs.Where(Function(i) i.Visible)
                t.Host = Me
                Dim w = TextRenderer.MeasureText(g, t.Caption, Font).Width + 16
                add(New Rectangle(x, 2, w, TabRowHeight - 2), t)
                x += w
            Next
            Dim tab = SelectedTab
            If tab Is Nothing Then Return
            x = 4
            Dim top = TabRowHeight + 4, h = Height - top - 4
            For Each grp In tab.Groups.Where(Function(i) i.Visible)
                grp.Host = Me
                Dim gx = x
                For Each c In grp.Commands.Where(Function(i) i.Visible)
                    c.Host = Me
                    If TypeOf c Is SeparatorCommand Then x += 6 : Continue For
                    Dim w = Math.Max(ButtonWidth, TextRenderer.MeasureText(g, c.Caption, Font).Width + 8)
                    add(New Rectangle(x + 2, top + 2, w, h - 22), c)
                    x += w + 2
                Next
                x = Math.Max(x + 4, gx + TextRenderer.MeasureText(g, grp.Caption, Font).Width + 12)
                add(New Rectangle(gx, top, x - gx, h), grp)
                x += 4
            Next
        End Sub

        Private Function HitAt(p As Point) As Object
            For Each kv In _hits
                If kv.Key.Contains(p) AndAlso Not TypeOf kv.Value Is RibbonGroup Then Return kv.Value
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            ArrangeItems(g)
            g.FillRectangle(SystemBrushes.Window, 0, TabRowHeight, Width, Height - TabRowHeight)
            For Each kv In _hits
                Dim r = kv.Key, o = kv.Value
                Dim hot = o Is _hover
                If o Is AppMenuButton Then
                    g.FillEllipse(If(hot, Brushes.SteelBlue, Brushes.LightSteelBlue), r)
                    TextRenderer.DrawText(g, ChrW(&H2261), Font, r, Color.Black, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                ElseIf TypeOf o Is RibbonTab Then
                    If o Is SelectedTab Then
                        g.FillRectangle(SystemBrushes.Window, r)
                        g.DrawLines(SystemPens.ControlDark, {New Point(r.Left, r.Bottom), r.Location, New Point(r.Right, r.Top), New Point(r.Right, r.Bottom)})
                    ElseIf hot Then
                        g.FillRectangle(Brushes.Gainsboro, r)
                    End If
                    TextRenderer.DrawText(g, DirectCast(o, RibbonTab).Caption, Font, r, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                ElseIf TypeOf o Is RibbonGroup Then
                    g.DrawRectangle(SystemPens.ControlLight, r.X, r.Y, r.Width - 1, r.Height - 1)
                    TextRenderer.DrawText(g, DirectCast(o, RibbonGroup).Caption, Font, New Rectangle(r.X, r.Bottom - 18, r.Width, 16), SystemColors.GrayText, TextFormatFlags.HorizontalCenter)
                Else
                    Dim c = DirectCast(o, CommandBase)
                    If hot AndAlso c.Enabled Then g.FillRectangle(Brushes.LightSteelBlue, r)
                    Dim pic = c.Picture()
                    Dim small = r.Height <= TabRowHeight
                    Dim size = If(small, r.Height - 4, 32)
                    If pic IsNot Nothing Then
                        Dim pr As New Rectangle(r.X + (r.Width - size) \ 2, r.Y + 2, size, size)
                        g.DrawImage(pic, pr)
                        If Not c.Enabled Then
                            Using b As New SolidBrush(Color.FromArgb(160, Color.White))
                                g.FillRectangle(b, pr)
                            End Using
                        End If
                    End If
                    If Not small Then
                        TextRenderer.DrawText(g, c.Caption, Font, New Rectangle(r.X, r.Y + 36, r.Width, r.Height - 36),
                                              If(c.Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.HorizontalCenter Or TextFormatFlags.WordBreak)
                    ElseIf pic Is Nothing Then
                        TextRenderer.DrawText(g, FirstChar(c.Caption), Font, r, If(c.Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                    End If
                End If
            Next
        End Sub

        Private Shared Function FirstChar(s As String) As String
            Return If(s.Length <= 1, s, s.Substring(0, 1))
        End Function

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim o = HitAt(e.Location)
            If o IsNot _hover Then
                _hover = o
                MyBase.Invalidate()
                Dim c = TryCast(o, CommandBase)
                _tip.AutoPopDelay = SuperTipComponent.AutoPopDelay
                _tip.SetToolTip(Me, If(c Is Nothing, Nothing, c.Caption))
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _hover = Nothing
            MyBase.Invalidate()
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim o = HitAt(e.Location)
            Dim r = _hits.FirstOrDefault(Function(kv) kv.Value Is o).Key
            If o Is AppMenuButton Then
                Dim items As New List(Of CommandBase)(ControlBoxMenu.LeftCommands)
                If ControlBoxMenu.BottomCommands.Count > 0 Then items.Add(New SeparatorCommand)
                items.AddRange(ControlBoxMenu.BottomCommands)
                BuildMenu(items).Show(Me, New Point(r.Left, r.Bottom))
            ElseIf TypeOf o Is RibbonTab Then
                SelectedTab = DirectCast(o, RibbonTab)
            ElseIf TypeOf o Is DropDownCommand Then
                DirectCast(o, DropDownCommand).Open(Me, New Point(r.Left, r.Bottom))
            ElseIf TypeOf o Is CommandBase Then
                DirectCast(o, CommandBase).Execute()
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

    End Class

End Namespace
