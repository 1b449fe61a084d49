' Stand-in for Janus.Windows.TimeLine (the Janus TimeLine control): shows the rows of its
' DataSource as bars on a time scale (start/end/text/tool-tip columns named by the *Member
' properties), grouped in bands by a field whose DefaultGroupInterval is Value, with three header
' tiers, selection, scrolling, the ItemDrag/ItemRemoved events and a drop-down calendar.
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Linq
Imports System.Windows.Forms

Namespace Janus.Windows.TimeLine

    Public Enum TimeLineInterval
        Year
        Month
        Week
        Day
        Hour
        Minute
    End Enum

    Public Enum AlphaMode
        Opaque
        UseAlpha
    End Enum

    Public Enum GridLines
        None
        Major
    End Enum

    Public Enum TimeFormat
        Hours24
        Hours12
    End Enum

    Public Enum TimeLineArea
        None
        Header
        Items
    End Enum

    Public Enum FieldCompareTarget
        Value
        Text
    End Enum

    Public Enum GroupInterval
        [Default]
        Value
    End Enum

    ''' <summary>The layout the designer saved; kept as given.</summary>
    Public Class TimeLineLayout
        Public Property LayoutString As String
    End Class

    Public Class TimeLineFormatStyle
        Public Property BackColor As Color = Color.Empty
        Public Property BackColorAlphaMode As AlphaMode
        Public Property Alpha As Integer = 255
    End Class

    ''' <summary>One row of the header: the interval it marks and the font of its labels.</summary>
    Public Class TimeLineTier
        Friend Owner As TimeLine
        Private _interval As TimeLineInterval
        Public Property Font As Font
        Public Property Interval As TimeLineInterval
            Get
                Return _interval
            End Get
            Set(value As TimeLineInterval)
                _interval = value
                Owner?.ScaleChanged()
            End Set
        End Property
    End Class

    ''' <summary>Value-to-text pairs of a field, in the order they were given.</summary>
    Public Class TimeLineValueList
        Friend ReadOnly Pairs As New List(Of KeyValuePair(Of Object, String))

        ''' <summary>
        ''' Fills the list from list: each element's valueMember (or the element itself when it has
        ''' no such member) with its textMember (or the value) as text. Replaces what was there.
        ''' </summary>
        Public Sub PopulateValueList(list As IEnumerable, valueMember As String, Optional textMember As String = Nothing)
            Pairs.Clear()
            For Each o In list
                Dim v = MemberOf(o, valueMember)
                Dim t = If(String.IsNullOrEmpty(textMember), v, MemberOf(o, textMember))
                Pairs.Add(New KeyValuePair(Of Object, String)(v, Convert.ToString(t)))
            Next
        End Sub

        Private Shared Function MemberOf(o As Object, member As String) As Object
            Dim p = TypeDescriptor.GetProperties(o).Find(member, True)
            Return If(p Is Nothing, o, p.GetValue(o))
        End Function

        Friend Function TextOf(value As Object) As String
            For Each kv In Pairs
                If Equals(kv.Key, value) OrElse (IsNumeric(kv.Key) AndAlso IsNumeric(value) AndAlso CDbl(kv.Key) = CDbl(value)) Then Return kv.Value
            Next
            Return Convert.ToString(value)
        End Function
    End Class

    ''' <summary>A column of the DataSource as the timeline sees it.</summary>
    Public Class TimeLineField
        Friend Sub New(key As String)
            Me.Key = key
        End Sub
        Public ReadOnly Property Key As String
        Public Property HasValueList As Boolean
        Public ReadOnly Property ValueList As New TimeLineValueList
        Public Property CompareTarget As FieldCompareTarget
        Public Property DefaultGroupInterval As GroupInterval
    End Class

    Public Class TimeLineFieldCollection
        Private ReadOnly _owner As TimeLine
        Friend ReadOnly Fields As New Dictionary(Of String, TimeLineField)(StringComparer.OrdinalIgnoreCase)
        Friend Sub New(owner As TimeLine)
            _owner = owner
        End Sub
        ''' <summary>The field of a DataSource column, or Nothing when there is no such column.</summary>
        Default Public ReadOnly Property Item(key As String) As TimeLineField
            Get
                Dim f As TimeLineField = Nothing
                If Not Fields.TryGetValue(key, f) Then
                    Dim v = _owner.View
                    If v Is Nothing OrElse Not v.Table.Columns.Contains(key) Then Return Nothing
                    f = New TimeLineField(v.Table.Columns(key).ColumnName)
                    Fields.Add(key, f)
                End If
                Return f
            End Get
        End Property
    End Class

    ''' <summary>One bar: a row of the DataSource.</summary>
    Public Class TimeLineItem
        Private ReadOnly _owner As TimeLine
        Friend Sub New(owner As TimeLine, row As DataRowView)
            _owner = owner
            DataRow = row
        End Sub
        Private _row As DataRowView
        Public Property DataRow As DataRowView
            Get
                Return _row
            End Get
            Friend Set(value As DataRowView)
                _row = value
            End Set
        End Property
        Public Property Tag As Object
        Public ReadOnly Property ItemBarFomatStyle As New TimeLineFormatStyle
        ''' <summary>The item itself, as a selected entry hands out the item it stands for.</summary>
        Public ReadOnly Property Item As TimeLineItem
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property StartTime As Date
            Get
                Return DateOf(_owner.StartTimeMember)
            End Get
        End Property
        Public ReadOnly Property EndTime As Date
            Get
                Return DateOf(_owner.EndTimeMember)
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return ValueOf(_owner.TextMember)
            End Get
        End Property
        Private _toolTipText As String
        ''' <summary>The tip shown over the item: the ToolTipMember column unless set here.</summary>
        Public Property ToolTipText As String
            Get
                Return If(_toolTipText, ValueOf(_owner.ToolTipMember))
            End Get
            Set(value As String)
                _toolTipText = value
            End Set
        End Property
        Friend ReadOnly Property IsLive As Boolean
            Get
                Return _row.Row.RowState <> DataRowState.Detached AndAlso _row.Row.RowState <> DataRowState.Deleted
            End Get
        End Property
        Public Property Selected As Boolean
            Get
                Return _owner.SelectedItems.Contains(Me)
            End Get
            Set(value As Boolean)
                If value Then _owner.SelectedItems.Add(Me) Else _owner.SelectedItems.Remove(Me)
            End Set
        End Property
        Friend Function ValueOf(member As String) As String
            If String.IsNullOrEmpty(member) Then Return ""
            Return Convert.ToString(DataRow.Row(member))
        End Function
        Private Function DateOf(member As String) As Date
            Dim v = If(String.IsNullOrEmpty(member), Nothing, DataRow.Row(member))
            Return If(TypeOf v Is Date, CDate(v), Date.MinValue)
        End Function
    End Class

    Public Class TimeLineItemCollection
        Implements IEnumerable
        Private ReadOnly _owner As TimeLine
        Friend Sub New(owner As TimeLine)
            _owner = owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _owner.CurrentItems().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As TimeLineItem
            Get
                Return _owner.CurrentItems()(index)
            End Get
        End Property
        ''' <summary>Removes every item by deleting its row from the DataSource.</summary>
        Public Sub Clear()
            For Each i In _owner.CurrentItems().ToArray()
                If i.IsLive Then i.DataRow.Delete()
            Next
        End Sub
        ''' <summary>Enumerates a snapshot, so rows may be deleted while going through it.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _owner.CurrentItems().ToArray().GetEnumerator()
        End Function
    End Class

    Public Class TimeLineSelectedItemCollection
        Implements IEnumerable
        Private ReadOnly _owner As TimeLine
        Friend ReadOnly List As New List(Of TimeLineItem)
        Friend Sub New(owner As TimeLine)
            _owner = owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                _owner.CurrentItems()
                Return List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As TimeLineItem
            Get
                _owner.CurrentItems()
                Return List(index)
            End Get
        End Property
        Public Function Contains(item As TimeLineItem) As Boolean
            Return List.Contains(item)
        End Function
        Public Sub Add(item As TimeLineItem)
            If item Is Nothing OrElse List.Contains(item) Then Return
            If Not _owner.MultiSelect Then List.Clear()
            List.Add(item)
            _owner.SelectionChanged()
        End Sub
        Public Sub Remove(item As TimeLineItem)
            If List.Remove(item) Then _owner.SelectionChanged()
        End Sub
        Public Sub Clear()
            If List.Count = 0 Then Return
            List.Clear()
            _owner.SelectionChanged()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class ItemEventArgs
        Inherits EventArgs
        Public Sub New(item As TimeLineItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As TimeLineItem
    End Class

    Public Class ItemDragEventArgs
        Inherits CancelEventArgs
        Public Sub New(item As TimeLineItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As TimeLineItem
    End Class

    Public Class TimeLine
        Inherits Control
        Implements ISupportInitialize

        Private _dataSource As Object
        Private _view As DataView
        Private _dirty As Boolean = True
        Private _list As New List(Of TimeLineItem)
        Private _byRow As New Dictionary(Of DataRow, TimeLineItem)
        Private _first As Date = Date.Today
        Private _lastSeen As Date
        Private _minDate As New Date(1753, 1, 1)
        Private _maxDate As New Date(9998, 12, 31)
        Private _intervalSize As Integer = 100
        Private _initializing As Boolean
        Private _mouse As Point
        Private _scrollY As Integer
        Private _dragItem As TimeLineItem
        Private _dragStart As Point
        Private _dragging As Boolean
        Private _tipItem As TimeLineItem
        Private ReadOnly _rects As New List(Of KeyValuePair(Of Rectangle, TimeLineItem))
        Private ReadOnly _bands As New List(Of KeyValuePair(Of Integer, String))
        Private ReadOnly _scroll As New HScrollBar With {.Dock = DockStyle.Bottom}
        Private ReadOnly _tip As New ToolTip With {.OwnerDraw = True}
        Private _scrollRatio As Double = 1
        Private ReadOnly _calendarDrop As New ToolStripDropDown

        Public Event FirstDateChanged As EventHandler
        Public Event LastDateChanged As EventHandler
        Public Event SelectedItemsChanged As EventHandler
        Public Event ItemRemoved(sender As Object, e As ItemEventArgs)
        Public Event ItemDrag(sender As Object, e As ItemDragEventArgs)

        Public ReadOnly Property TopTier As New TimeLineTier With {.Interval = TimeLineInterval.Year}
        Public ReadOnly Property MiddleTier As New TimeLineTier With {.Interval = TimeLineInterval.Week}
        Public ReadOnly Property BottomTier As New TimeLineTier With {.Interval = TimeLineInterval.Day}
        Public ReadOnly Property ItemsBarFormatStyle As New TimeLineFormatStyle With {.BackColor = Color.SteelBlue}
        Public ReadOnly Property ItemsFormatStyle As New TimeLineFormatStyle
        Public ReadOnly Property DropDownCalendar As New MonthCalendar
        Public ReadOnly Property Fields As TimeLineFieldCollection
        Public ReadOnly Property Items As TimeLineItemCollection
        Public ReadOnly Property SelectedItems As TimeLineSelectedItemCollection
        Public Property DesignTimeLayout As TimeLineLayout
        Public Property AllowEdit As Boolean = True
        Public Property MultiSelect As Boolean = True
        Public Property ForceDropOnIntervals As Boolean
        Public Property HighlightCurrentTime As Boolean
        Public Property GridLines As GridLines
        Public Property TimeFormat As TimeFormat
        Public Property ToolTipDelay As Integer = 5000
        Public Property TooltipFont As Font

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            Fields = New TimeLineFieldCollection(Me)
            Items = New TimeLineItemCollection(Me)
            SelectedItems = New TimeLineSelectedItemCollection(Me)
            For Each t In {TopTier, MiddleTier, BottomTier}
                t.Owner = Me
            Next
            Controls.Add(_scroll)
            AddHandler _scroll.Scroll, Sub() FirstDate = FromUnits(Units(_minDate) + _scroll.Value * _scrollRatio)
            AddHandler _tip.Popup, Sub(s, e) e.ToolTipSize = TextRenderer.MeasureText(_tip.GetToolTip(Me), TipFont) + New Size(8, 6)
            AddHandler _tip.Draw, Sub(s, e)
                                      e.DrawBackground()
                                      e.DrawBorder()
                                      TextRenderer.DrawText(e.Graphics, e.ToolTipText, TipFont, e.Bounds, SystemColors.InfoText, TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter)
                                  End Sub
            AddHandler DropDownCalendar.DateSelected, Sub(s, e)
                                                          FirstDate = e.Start
                                                          _calendarDrop.Close()
                                                      End Sub
            _calendarDrop.Items.Add(New ToolStripControlHost(DropDownCalendar))
        End Sub

        Private ReadOnly Property TipFont As Font
            Get
                Return If(TooltipFont, Font)
            End Get
        End Property

#Region "Data"
        ''' <summary>A DataTable or DataView whose rows become the items.</summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                If _view IsNot Nothing Then RemoveHandler _view.ListChanged, AddressOf DataChanged
                _dataSource = value
                _view = If(TryCast(value, DataView), TryCast(value, DataTable)?.DefaultView)
                If _view IsNot Nothing Then AddHandler _view.ListChanged, AddressOf DataChanged
                Fields.Fields.Clear()
                DataChanged(Nothing, Nothing)
            End Set
        End Property

        Public Property StartTimeMember As String
        Public Property EndTimeMember As String
        Public Property TextMember As String
        Public Property ToolTipMember As String

        Friend ReadOnly Property View As DataView
            Get
                Return _view
            End Get
        End Property

        Private Sub DataChanged(sender As Object, e As ListChangedEventArgs)
            _dirty = True
            Invalidate()
        End Sub

        ''' <summary>
        ''' The items of the current rows. An item lives as long as its row, so its colours, tag
        ''' and selection stay; items of rows that are gone leave the selection.
        ''' </summary>
        Friend Function CurrentItems() As List(Of TimeLineItem)
            If Not _dirty Then Return _list
            Dim byRow As New Dictionary(Of DataRow, TimeLineItem)
            Dim list As New List(Of TimeLineItem)
            If _view IsNot Nothing Then
                For Each drv As DataRowView In _view
                    Dim it As TimeLineItem = Nothing
                    If _byRow.TryGetValue(drv.Row, it) Then it.DataRow = drv Else it = New TimeLineItem(Me, drv)
                    byRow(drv.Row) = it
                    list.Add(it)
                Next
            End If
            _byRow = byRow
            _list = list
            _dirty = False
            SelectedItems.List.RemoveAll(Function(i) Not byRow.ContainsValue(i))
            Return _list
        End Function

        Friend Sub SelectionChanged()
            Invalidate()
            RaiseEvent SelectedItemsChanged(Me, EventArgs.Empty)
        End Sub
#End Region

#Region "Time scale"
        Public Property MinDate As Date
            Get
                Return _minDate
            End Get
            Set(value As Date)
                _minDate = value
                If _first < value Then FirstDate = value Else ScaleChanged()
            End Set
        End Property

        Public Property MaxDate As Date
            Get
                Return _maxDate
            End Get
            Set(value As Date)
                _maxDate = value
                If _first > value Then FirstDate = value Else ScaleChanged()
            End Set
        End Property

        ''' <summary>The time at the left edge, kept between MinDate and MaxDate.</summary>
        Public Property FirstDate As Date
            Get
                Return _first
            End Get
            Set(value As Date)
                If value < _minDate Then value = _minDate
                If value > _maxDate Then value = _maxDate
                If value = _first Then Return
                _first = value
                If Not _initializing Then RaiseEvent FirstDateChanged(Me, EventArgs.Empty)
                ScaleChanged()
            End Set
        End Property

        ''' <summary>The time at the right edge.</summary>
        Public ReadOnly Property LastDate As Date
            Get
                Return FromUnits(Units(_first) + Math.Max(0, ClientSize.Width) / _intervalSize)
            End Get
        End Property

        ''' <summary>Width in pixels of one bottom-tier interval.</summary>
        Public Property IntervalSize As Integer
            Get
                Return _intervalSize
            End Get
            Set(value As Integer)
                _intervalSize = Math.Max(1, value)
                ScaleChanged()
            End Set
        End Property

        ''' <summary>Raises LastDateChanged when the right edge moved, and repaints.</summary>
        Friend Sub ScaleChanged()
            Dim last = LastDate
            If last <> _lastSeen Then
                _lastSeen = last
                If Not _initializing Then RaiseEvent LastDateChanged(Me, EventArgs.Empty)
            End If
            Dim range = Math.Max(1, Units(_maxDate) - Units(_minDate))
            _scrollRatio = Math.Max(1, range / 1000000000.0)
            _scroll.Maximum = CInt(range / _scrollRatio)
            _scroll.LargeChange = Math.Max(1, CInt(Math.Max(1, ClientSize.Width) / _intervalSize / _scrollRatio))
            _scroll.Value = Math.Max(0, Math.Min(_scroll.Maximum, CInt((Units(_first) - Units(_minDate)) / _scrollRatio)))
            Invalidate()
        End Sub

        ''' <summary>Bottom-tier intervals from 1 January of year 1 to t.</summary>
        Private Function Units(t As Date) As Double
            Select Case BottomTier.Interval
                Case TimeLineInterval.Minute : Return t.Ticks / TimeSpan.TicksPerMinute
                Case TimeLineInterval.Hour : Return t.Ticks / TimeSpan.TicksPerHour
                Case TimeLineInterval.Day : Return t.Ticks / TimeSpan.TicksPerDay
                Case TimeLineInterval.Week : Return t.Ticks / TimeSpan.TicksPerDay / 7
                Case TimeLineInterval.Month
                    Dim m0 As New Date(t.Year, t.Month, 1)
                    Return t.Year * 12 + t.Month - 1 + (t - m0).Ticks / (m0.AddMonths(1) - m0).Ticks
                Case Else
                    Dim y0 As New Date(t.Year, 1, 1)
                    Return t.Year + (t - y0).Ticks / (y0.AddYears(1) - y0).Ticks
            End Select
        End Function

        Private Function FromUnits(u As Double) As Date
            Dim ticks As Double
            u = Math.Min(Math.Max(u, Units(New Date(2, 1, 1))), Units(New Date(9998, 1, 1)))
            Select Case BottomTier.Interval
                Case TimeLineInterval.Minute : ticks = u * TimeSpan.TicksPerMinute
                Case TimeLineInterval.Hour : ticks = u * TimeSpan.TicksPerHour
                Case TimeLineInterval.Day : ticks = u * TimeSpan.TicksPerDay
                Case TimeLineInterval.Week : ticks = u * TimeSpan.TicksPerDay * 7
                Case TimeLineInterval.Month
                    Dim n = Math.Floor(u)
                    Dim m0 As New Date(CInt(Math.Floor(n / 12)), CInt(n - Math.Floor(n / 12) * 12) + 1, 1)
                    ticks = m0.Ticks + (u - n) * (m0.AddMonths(1) - m0).Ticks
                Case Else
                    Dim y0 As New Date(CInt(Math.Floor(u)), 1, 1)
                    ticks = y0.Ticks + (u - Math.Floor(u)) * (y0.AddYears(1) - y0).Ticks
            End Select
            Return New Date(CLng(Math.Max(0, Math.Min(Date.MaxValue.Ticks, ticks))))
        End Function

        Private Function X(t As Date) As Single
            Return CSng((Units(t) - Units(_first)) * _intervalSize)
        End Function

        Private Shared Function PeriodStart(t As Date, i As TimeLineInterval) As Date
            Select Case i
                Case TimeLineInterval.Year : Return New Date(t.Year, 1, 1)
                Case TimeLineInterval.Month : Return New Date(t.Year, t.Month, 1)
                Case TimeLineInterval.Week
                    Dim fd = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
                    Return t.Date.AddDays(-((t.DayOfWeek - fd + 7) Mod 7))
                Case TimeLineInterval.Day : Return t.Date
                Case TimeLineInterval.Hour : Return t.Date.AddHours(t.Hour)
                Case Else : Return t.Date.AddHours(t.Hour).AddMinutes(t.Minute)
            End Select
        End Function

        Private Shared Function NextPeriod(t As Date, i As TimeLineInterval) As Date
            Select Case i
                Case TimeLineInterval.Year : Return t.AddYears(1)
                Case TimeLineInterval.Month : Return t.AddMonths(1)
                Case TimeLineInterval.Week : Return t.AddDays(7)
                Case TimeLineInterval.Day : Return t.AddDays(1)
                Case TimeLineInterval.Hour : Return t.AddHours(1)
                Case Else : Return t.AddMinutes(1)
            End Select
        End Function

        Private Function Label(t As Date, i As TimeLineInterval) As String
            Select Case i
                Case TimeLineInterval.Year : Return t.ToString("yyyy")
                Case TimeLineInterval.Month : Return t.ToString("MMMM yyyy")
                Case TimeLineInterval.Week : Return t.ToString("d MMM")
                Case TimeLineInterval.Day : Return t.ToString("ddd d")
                Case Else : Return t.ToString(If(TimeFormat = TimeFormat.Hours12, "h:mm tt", "HH:mm"))
            End Select
        End Function
#End Region

#Region "Layout and painting"
        Private Function TierHeight(t As TimeLineTier) As Integer
            Return If(t.Font, Font).Height + 6
        End Function

        Private ReadOnly Property HeaderHeight As Integer
            Get
                Return TierHeight(TopTier) + TierHeight(MiddleTier) + TierHeight(BottomTier)
            End Get
        End Property

        ''' <summary>The field items are banded by: one whose DefaultGroupInterval is Value.</summary>
        Private Function GroupField() As TimeLineField
            Return Fields.Fields.Values.FirstOrDefault(Function(f) f.DefaultGroupInterval = GroupInterval.Value)
        End Function

        ''' <summary>Places every item: bands of the group field, lanes so bars do not overlap.</summary>
        Private Sub Arrange()
            _rects.Clear()
            _bands.Clear()
            Dim rowH = Font.Height + 6
            Dim y = HeaderHeight + 2 - _scrollY
            Dim gf = GroupField()
            Dim groups As IEnumerable(Of IGrouping(Of String, TimeLineItem))
            If gf Is Nothing Then
                groups = CurrentItems().GroupBy(Function(i) "")
            Else
                Dim keyText = Function(i As TimeLineItem) If(gf.HasValueList, gf.ValueList.TextOf(i.DataRow.Row(gf.Key)), i.ValueOf(gf.Key))
                Dim g = CurrentItems().GroupBy(Function(i) keyText(i))
                If gf.CompareTarget = FieldCompareTarget.Text Then
                    groups = g.OrderBy(Function(band) band.Key)
                Else
                    groups = g.OrderBy(Function(band) band.First().DataRow.Row(gf.Key), Comparer(Of Object).Default)
                End If
            End If
            For Each grp In groups
                If gf IsNot Nothing Then
                    _bands.Add(New KeyValuePair(Of Integer, String)(y, grp.Key))
                    y += rowH
                End If
                Dim laneEnds As New List(Of Date)
                For Each it In grp.OrderBy(Function(i) i.StartTime)
                    Dim lane = laneEnds.FindIndex(Function(e) e <= it.StartTime)
                    If lane < 0 Then laneEnds.Add(it.EndTime) : lane = laneEnds.Count - 1 Else laneEnds(lane) = it.EndTime
                    Dim x1 = Math.Max(-10, X(it.StartTime)), x2 = Math.Min(ClientSize.Width + 10, X(it.EndTime))
                    If x2 > x1 Then _rects.Add(New KeyValuePair(Of Rectangle, TimeLineItem)(New Rectangle(CInt(x1), y + lane * rowH, Math.Max(2, CInt(x2 - x1)), rowH - 2), it))
                Next
                y += Math.Max(1, laneEnds.Count) * rowH + 4
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            Arrange()
            Dim itemsTop = HeaderHeight
            Dim bottom = ClientSize.Height - _scroll.Height
            ' Bands and bars, clipped below the header.
            g.SetClip(New Rectangle(0, itemsTop, ClientSize.Width, bottom - itemsTop))
            If GridLines = GridLines.Major Then DrawPeriods(g, MiddleTier, itemsTop, bottom - itemsTop, False)
            For Each b In _bands
                g.DrawLine(SystemPens.ControlLight, 0, b.Key, ClientSize.Width, b.Key)
                TextRenderer.DrawText(g, b.Value, Font, New Point(4, b.Key + 2), SystemColors.GrayText)
            Next
            For Each kv In _rects
                Dim r = kv.Key, it = kv.Value
                If it Is _dragItem AndAlso _dragging Then r.Offset(_mouse.X - _dragStart.X, 0)
                Dim c = it.ItemBarFomatStyle.BackColor
                If c.IsEmpty Then c = ItemsBarFormatStyle.BackColor
                If ItemsFormatStyle.BackColorAlphaMode = AlphaMode.UseAlpha Then c = Color.FromArgb(Math.Max(0, Math.Min(255, ItemsFormatStyle.Alpha)), c)
                Using b As New SolidBrush(c)
                    g.FillRectangle(b, r)
                End Using
                Dim sel = SelectedItems.List.Contains(it)
                Using p As New Pen(If(sel, SystemColors.Highlight, Color.DimGray), If(sel, 3, 1))
                    g.DrawRectangle(p, r)
                End Using
                ' The text starts at the left edge when the bar began before it.
                Dim tr = Rectangle.FromLTRB(Math.Max(r.Left, 0) + 2, r.Top, r.Right, r.Bottom)
                TextRenderer.DrawText(g, it.Text, Font, tr, Color.Black, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
            Next
            If HighlightCurrentTime Then
                Dim nx = X(Now)
                g.DrawLine(Pens.Red, nx, itemsTop, nx, bottom)
            End If
            g.ResetClip()
            ' Header: top, middle and bottom tiers.
            Dim y = 0
            For Each t In {TopTier, MiddleTier, BottomTier}
                g.FillRectangle(SystemBrushes.Control, 0, y, ClientSize.Width, TierHeight(t))
                DrawPeriods(g, t, y, TierHeight(t), True)
                y += TierHeight(t)
            Next
            g.DrawLine(SystemPens.ControlDark, 0, y - 1, ClientSize.Width, y - 1)
        End Sub

        ''' <summary>Draws the boundaries of tier's periods in a strip, with their labels when asked.</summary>
        Private Sub DrawPeriods(g As Graphics, tier As TimeLineTier, top As Integer, height As Integer, labels As Boolean)
            Dim last = LastDate
            Dim t = PeriodStart(_first, tier.Interval)
            For n = 1 To 2000
                If t > last Then Exit For
                Dim nt = NextPeriod(t, tier.Interval)
                Dim x1 = X(t), x2 = X(nt)
                g.DrawLine(SystemPens.ControlDark, x1, top, x1, top + height)
                If labels Then
                    Dim lx = Math.Max(x1, 0)
                    TextRenderer.DrawText(g, Label(t, tier.Interval), If(tier.Font, Font), New Rectangle(CInt(lx) + 2, top + 2, CInt(Math.Max(0, x2 - lx)) - 2, height - 4),
                                          ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
                End If
                t = nt
            Next
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            ScaleChanged()
        End Sub
#End Region

#Region "Mouse and keyboard"
        ''' <summary>The part of the control under the mouse pointer.</summary>
        Public Function HitTest() As TimeLineArea
            If Not ClientRectangle.Contains(_mouse) Then Return TimeLineArea.None
            If _mouse.Y < HeaderHeight Then Return TimeLineArea.Header
            If _mouse.Y < ClientSize.Height - _scroll.Height Then Return TimeLineArea.Items
            Return TimeLineArea.None
        End Function

        ''' <summary>The item under the mouse pointer, or Nothing.</summary>
        Public Function GetItemAt() As TimeLineItem
            Arrange()
            For i = _rects.Count - 1 To 0 Step -1
                If _rects(i).Key.Contains(_mouse) Then Return _rects(i).Value
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            _mouse = e.Location
            Focus()
            If HitTest() = TimeLineArea.Items Then
                Dim it = GetItemAt()
                If it IsNot Nothing AndAlso MultiSelect AndAlso ModifierKeys = Keys.Control Then
                    it.Selected = Not it.Selected
                ElseIf Not (it IsNot Nothing AndAlso SelectedItems.List.Count = 1 AndAlso it.Selected) Then
                    SelectedItems.List.Clear()
                    If it IsNot Nothing Then SelectedItems.List.Add(it)
                    SelectionChanged()
                End If
                If e.Button = MouseButtons.Left Then _dragItem = it : _dragStart = e.Location
            ElseIf HitTest() = TimeLineArea.Header AndAlso e.Y < TierHeight(TopTier) Then
                DropDownCalendar.SetDate(If(_first < DropDownCalendar.MinDate, DropDownCalendar.MinDate, _first))
                _calendarDrop.Show(Me, e.Location)
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            _mouse = e.Location
            If _dragItem IsNot Nothing AndAlso Not _dragging AndAlso
               (Math.Abs(e.X - _dragStart.X) > SystemInformation.DragSize.Width OrElse Math.Abs(e.Y - _dragStart.Y) > SystemInformation.DragSize.Height) Then
                Dim a As New ItemDragEventArgs(_dragItem)
                RaiseEvent ItemDrag(Me, a)
                If a.Cancel OrElse Not AllowEdit Then _dragItem = Nothing Else _dragging = True
            End If
            If _dragging Then Invalidate()
            Dim it = If(HitTest() = TimeLineArea.Items, GetItemAt(), Nothing)
            If it IsNot _tipItem Then
                _tipItem = it
                _tip.AutoPopDelay = ToolTipDelay
                _tip.SetToolTip(Me, If(it Is Nothing, Nothing, it.ToolTipText))
            End If
            MyBase.OnMouseMove(e)
        End Sub

        ''' <summary>Ends a drag: the item's row gets the shifted start and end times.</summary>
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _mouse = e.Location
            If _dragging Then
                Dim du = (e.X - _dragStart.X) / _intervalSize
                If ForceDropOnIntervals Then du = Math.Round(du)
                Dim st = _dragItem.StartTime, en = _dragItem.EndTime
                Dim ns = FromUnits(Units(st) + du)
                _dragItem.DataRow.Row(StartTimeMember) = ns
                _dragItem.DataRow.Row(EndTimeMember) = ns + (en - st)
            End If
            _dragItem = Nothing
            _dragging = False
            Invalidate()
            MyBase.OnMouseUp(e)
        End Sub

        ''' <summary>The wheel scrolls the bands; with Shift it scrolls the time scale.</summary>
        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If ModifierKeys = Keys.Shift Then
                FirstDate = FromUnits(Units(_first) - Math.Sign(e.Delta))
            Else
                _scrollY = Math.Max(0, _scrollY - e.Delta \ 4)
                Invalidate()
            End If
        End Sub

        ''' <summary>Delete removes the selected items when editing is allowed.</summary>
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right Then
                FirstDate = FromUnits(Units(_first) + If(e.KeyCode = Keys.Left, -1, 1))
            ElseIf e.KeyCode = Keys.Delete AndAlso AllowEdit Then
                For Each it In SelectedItems.List.ToArray()
                    If Not it.IsLive Then Continue For
                    it.DataRow.Delete()
                    RaiseEvent ItemRemoved(Me, New ItemEventArgs(it))
                Next
            End If
        End Sub
#End Region

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            _lastSeen = LastDate
            ScaleChanged()
        End Sub

    End Class

End Namespace
