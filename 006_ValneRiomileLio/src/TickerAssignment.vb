''' <summary>
''' Dialog that edits one ticker assignment aimed at a single player, a single group, or a player
''' picked from a list. The caller fills the two combo boxes through Group, Player or Players and
''' through Tickers, may preload the remaining fields through the Assignment setter, and then reads
''' Assignment to have the control values written back into an assignment object. The _PorG flag,
''' set by the Group and Player setters, is the state that tells the Assignment getter whether the
''' chosen name is a player or a group. btnOK_Click checks the input and resets DialogResult to None
''' on any problem, so the form stays open until the values pass. The day check boxes map to
''' weekdays by the system's first day of the week, and the constructor, the getter and the setter
''' all follow that rule.
''' </summary>
Public Class TickerAssignment
    ''' <summary>
    ''' "P" or "G"; it starts as "P", so the combo is treated as a player list unless the Group
    ''' setter runs, and only the Assignment getter reads it.
    ''' </summary>
    Private _PorG As String = "P"
    Private _group As Server.Group
    Private _player As Server.Player
    ''' <summary>
    ''' The collections are kept only for their getters; the combo boxes hold plain name strings,
    ''' and those names are what end up in the assignment.
    ''' </summary>
    Private _players As Collection
    Private _assignment As Server.Assignment
    Private _tickers As Collection

    Public Property Group() As Server.Group
        Get
            Return _group
        End Get
        Set(ByVal value As Server.Group)
            ' Switches to group mode and locks the combo, so the user cannot change the target;
            ' index 0 is this group's name only when the combo was empty beforehand, because
            ' Items.Add appends.
            _PorG = "G"
            lblPorG.Text = "Group:"
            _group = value
            ComboBoxPlayer.Items.Add(value.Name)
            ComboBoxPlayer.SelectedIndex = 0
            ComboBoxPlayer.Enabled = False
        End Set
    End Property

    Public Property Player() As Server.Player
        Get
            Return _player
        End Get
        Set(ByVal value As Server.Player)
            ' Mirror of the Group setter in player mode: the name is appended, index 0 is selected
            ' and the combo is locked.
            _PorG = "P"
            lblPorG.Text = "Player:"
            _player = value
            ComboBoxPlayer.Items.Add(value.Name)
            ComboBoxPlayer.SelectedIndex = 0
            ComboBoxPlayer.Enabled = False
        End Set
    End Property

    Public Property Players() As Collection
        Get
            Return _players
        End Get
        Set(ByVal value As Collection)
            ' Nothing leaves the combo untouched, every element is cast to Server.Player, and the
            ' combo stays enabled for picking; an empty collection leaves no selection, which
            ' btnOK_Click then rejects as "No player selected."
            _players = value
            If Not value Is Nothing Then
                For Each cPlayer As Server.Player In value
                    ComboBoxPlayer.Items.Add(cPlayer.Name)
                Next
                If ComboBoxPlayer.Items.Count > 0 Then
                    ComboBoxPlayer.SelectedIndex = 0
                End If
            End If
        End Set
    End Property

    Public Property Tickers() As Collection
        Get
            Return _tickers
        End Get
        Set(ByVal value As Collection)
            ' Only ticker names go into the combo, and the Assignment getter stores the selected
            ' name string, not the Server.Ticker object.
            _tickers = value
            If Not value Is Nothing Then
                For Each cTicker As Server.Ticker In value
                    ComboboxTicker.Items.Add(cTicker.Name)
                Next
                If ComboboxTicker.Items.Count > 0 Then
                    ComboboxTicker.SelectedIndex = 0
                End If
            End If
        End Set
    End Property

    Public Property Assignment() As Server.Assignment
        Get
            ' Created lazily, and every read rewrites the same instance from the controls, so an
            ' object passed to the setter is updated in place and then returned.
            If _assignment Is Nothing Then
                _assignment = New Server.Assignment
            End If
            With _assignment
                ' Exactly one of Group and Player receives the combo's selected name, and the
                ' other is set to an empty string.
                If _PorG = "P" Then
                    .Group = ""
                    .Player() = CStr(ComboBoxPlayer.SelectedItem)
                Else
                    .Group = CStr(ComboBoxPlayer.SelectedItem)
                    .Player() = ""
                End If
                ' Priority and Type are always forced to the ticker values, whatever the preloaded
                ' assignment held.
                .Priority = PlaylistPriority.Ticker
                .Type = AssignmentType.Ticker
                .Ticker = CStr(ComboboxTicker.SelectedItem)
                .DateFrom = DateTimePickerDateFrom.Value
                .DateTo = DateTimePickerDateTo.Value
                ' All day is stored as 00:00 to 00:00; the setter reads that same pair back as All
                ' day, which lets the setting round-trip.
                If CheckBoxAllDay.Checked Then
                    .TimeFrom = New TimeSpan(0, 0, 0)
                    .TimeTo = New TimeSpan(0, 0, 0)
                Else
                    ' CDate parses the masked text as a time of day, and the start time keeps only
                    ' its hour and minute, so "08:00" becomes 08:00:00.
                    Dim time As Date = CDate(MaskedTextBoxTimeFrom.Text)
                    .TimeFrom = New TimeSpan(time.Hour, time.Minute, 0)
                    time = CDate(MaskedTextBoxTimeTo.Text)
                    .TimeTo = New TimeSpan(time.Hour, time.Minute, time.Second)
                End If
                ' Day1 is Monday on a Monday-first system and Sunday otherwise, the same rule as
                ' the WeekdayName labels set in New. The setter below must stay in step with this
                ' mapping.
                If System.Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = System.DayOfWeek.Monday Then
                    .Mondays = CheckBoxDay1.Checked
                    .Tuesdays = CheckBoxDay2.Checked
                    .Wednesdays = CheckBoxDay3.Checked
                    .Thursdays = CheckBoxDay4.Checked
                    .Fridays = CheckBoxDay5.Checked
                    .Saturdays = CheckBoxDay6.Checked
                    .Sundays = CheckBoxDay7.Checked
                Else
                    .Mondays = CheckBoxDay2.Checked
                    .Tuesdays = CheckBoxDay3.Checked
                    .Wednesdays = CheckBoxDay4.Checked
                    .Thursdays = CheckBoxDay5.Checked
                    .Fridays = CheckBoxDay6.Checked
                    .Saturdays = CheckBoxDay7.Checked
                    .Sundays = CheckBoxDay1.Checked
                End If
            End With
            Return _assignment
        End Get
        Set(ByVal value As Server.Assignment)
            ' Holds the reference so the getter later updates this same object; it does not touch
            ' the player combo or _PorG, so the target must be set separately through Group,
            ' Player or Players.
            _assignment = value
            If Not value Is Nothing Then
                ' Setting SelectedItem can only pick a name the list already contains, so Tickers
                ' has to be set before Assignment.
                ComboboxTicker.SelectedItem = value.Ticker
                DateTimePickerDateFrom.Value = value.DateFrom
                DateTimePickerDateTo.Value = value.DateTo
                ' Only hours and minutes are compared; for example, 00:00 to 00:00 checks All day,
                ' while 00:00 to 06:00 leaves it off and fills both boxes.
                If value.TimeFrom.Hours = 0 And value.TimeFrom.Minutes = 0 And value.TimeTo.Hours = 0 And value.TimeTo.Minutes = 0 Then
                    CheckBoxAllDay.Checked = True
                Else
                    CheckBoxAllDay.Checked = False
                    ' TimeSpan.ToString formats as hh:mm:ss, so 08:00 arrives in the box as
                    ' "08:00:00".
                    MaskedTextBoxTimeFrom.Text = value.TimeFrom.ToString
                    MaskedTextBoxTimeTo.Text = value.TimeTo.ToString
                End If
                If System.Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = System.DayOfWeek.Monday Then
                    CheckBoxDay1.Checked = value.Mondays
                    CheckBoxDay2.Checked = value.Tuesdays
                    CheckBoxDay3.Checked = value.Wednesdays
                    CheckBoxDay4.Checked = value.Thursdays
                    CheckBoxDay5.Checked = value.Fridays
                    CheckBoxDay6.Checked = value.Saturdays
                    CheckBoxDay7.Checked = value.Sundays
                Else
                    CheckBoxDay2.Checked = value.Mondays
                    CheckBoxDay3.Checked = value.Tuesdays
                    CheckBoxDay4.Checked = value.Wednesdays
                    CheckBoxDay5.Checked = value.Thursdays
                    CheckBoxDay6.Checked = value.Fridays
                    CheckBoxDay7.Checked = value.Saturdays
                    CheckBoxDay1.Checked = value.Sundays
                End If
                ' Called explicitly because assigning Checked its current value raises no
                ' CheckedChanged, so the time boxes' Enabled state would otherwise not be
                ' refreshed.
                SetControls()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads icon.ico from the folder of the executing assembly when that file exists; On Error
    ''' Resume Next makes any failure on the way leave the default icon in place.
    ''' </summary>
    Private Sub Assignment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        On Error Resume Next
        Dim iconLoc As String
        iconLoc = System.Reflection.Assembly.GetExecutingAssembly.Location
        iconLoc = IO.Path.GetDirectoryName(iconLoc) & "\icon.ico"
        If IO.File.Exists(iconLoc) Then
            Me.Icon = New Drawing.Icon(iconLoc)
        End If
    End Sub

    ''' <summary>
    ''' The time boxes are editable only while All day is off, and every path that can change All
    ''' day calls this.
    ''' </summary>
    Private Sub SetControls()
        MaskedTextBoxTimeFrom.Enabled = Not CheckBoxAllDay.Checked
        MaskedTextBoxTimeTo.Enabled = Not CheckBoxAllDay.Checked
    End Sub

    Private Sub CheckBoxAllDay_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxAllDay.CheckedChanged
        SetControls()
        ' Turning All day off moves the caret straight into the start time box so the user can
        ' type a time.
        If Not CheckBoxAllDay.Checked Then If MaskedTextBoxTimeFrom.Enabled Then MaskedTextBoxTimeFrom.Focus()
    End Sub

    ''' <summary>
    ''' The checks run in order: a target is selected, the dates are ordered, the times are ordered,
    ''' and at least one day is ticked; the first failure shows a message and sets DialogResult to
    ''' None, which keeps the form open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If ComboBoxPlayer.SelectedIndex = -1 Then
                MsgBox("No player selected.", MsgBoxStyle.Exclamation, ccProgramName)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            Else
                ' Full DateTime values are compared, so the same date for both passes.
                If DateTimePickerDateTo.Value < DateTimePickerDateFrom.Value Then
                    MsgBox("Date from must be before Date to.", MsgBoxStyle.Exclamation, ccProgramName)
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                Else
                    ' Unassigned TimeSpan variables are zero, which is the 00:00 pair the All day
                    ' case relies on.
                    Dim tsTimeFrom As TimeSpan
                    Dim tsTimeTo As TimeSpan
                    ' The time boxes are parsed only when All day is off; All day ignores their
                    ' text and leaves both times at 00:00.
                    If Not CheckBoxAllDay.Checked Then
                        Dim time As Date = CDate(MaskedTextBoxTimeFrom.Text)
                        tsTimeFrom = New TimeSpan(time.Hour, time.Minute, time.Second)
                        time = CDate(MaskedTextBoxTimeTo.Text)
                        tsTimeTo = New TimeSpan(time.Hour, time.Minute, time.Second)
                    End If

                    ' Here seconds count as well; for example, 18:00 to 08:00 is rejected, while
                    ' 08:00 to 08:00 passes because the end is not less than the start.
                    If tsTimeTo < tsTimeFrom And Not (tsTimeFrom = New TimeSpan(0, 0, 0) And tsTimeFrom = tsTimeTo) Then
                        MsgBox("Start time must be before End time.", MsgBoxStyle.Exclamation, ccProgramName)
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        Exit Sub
                    End If
                    ' The test ignores the weekday mapping, because any one ticked box is enough.
                    If Not CheckBoxDay1.Checked And Not CheckBoxDay2.Checked And Not CheckBoxDay3.Checked And Not CheckBoxDay4.Checked And Not CheckBoxDay5.Checked And Not CheckBoxDay6.Checked And Not CheckBoxDay7.Checked Then
                        MsgBox("There are no days of the week selected. Choose at least one.", MsgBoxStyle.Exclamation, ccProgramName)
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        Exit Sub
                    End If

                End If
            End If

        Catch ex As Exception
            If Not ex Is Nothing Then
                ' Any failure here, such as CDate on unparseable time text, is shown as a
                ' message and keeps the dialog open.
                MsgBox("Error occured: " & ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
                Me.DialogResult = Windows.Forms.DialogResult.None
            End If
        End Try
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DateTimePickerDateFrom.Value = Now.Date
        ' DateTo starts at today and is then moved by the default period option; OneDay keeps
        ' today, OneWeek gives today plus 7 days, and any value not listed leaves today.
        DateTimePickerDateTo.Value = Now.Date
        Select Case _DefaultAllocationPeriod
            Case ServerOptions.enumDefaultAllocationPeriod.OneDay
                DateTimePickerDateTo.Value = Now.Date
            Case ServerOptions.enumDefaultAllocationPeriod.OneWeek
                DateTimePickerDateTo.Value = Now.Date.AddDays(7)
            Case ServerOptions.enumDefaultAllocationPeriod.OneMonth
                DateTimePickerDateTo.Value = Now.Date.AddMonths(1)
            Case ServerOptions.enumDefaultAllocationPeriod.OneYear
                DateTimePickerDateTo.Value = Now.Date.AddYears(1)
            Case ServerOptions.enumDefaultAllocationPeriod.Infinitive
                DateTimePickerDateTo.Value = New DateTime(2100, 12, 31) 'hard coded. 
        End Select
        ' These defaults apply while All day is off, and they already pass the start-before-end
        ' check.
        MaskedTextBoxTimeFrom.Text = "08:00"
        MaskedTextBoxTimeTo.Text = "18:00"
        ' Label 1 is Monday on a Monday-first system and Sunday otherwise.
        Dim firstDay As FirstDayOfWeek = If(System.Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = System.DayOfWeek.Monday, FirstDayOfWeek.Monday, FirstDayOfWeek.Sunday)
        ' WeekdayName counts from firstDay and returns full, culture-formatted names because the
        ' second argument is False.
        CheckBoxDay1.Text = WeekdayName(1, False, firstDay)
        CheckBoxDay2.Text = WeekdayName(2, False, firstDay)
        CheckBoxDay3.Text = WeekdayName(3, False, firstDay)
        CheckBoxDay4.Text = WeekdayName(4, False, firstDay)
        CheckBoxDay5.Text = WeekdayName(5, False, firstDay)
        CheckBoxDay6.Text = WeekdayName(6, False, firstDay)
        CheckBoxDay7.Text = WeekdayName(7, False, firstDay)
        ' Every day starts ticked, so the day check in btnOK_Click passes unless the user clears
        ' them all.
        CheckBoxDay1.Checked = True
        CheckBoxDay2.Checked = True
        CheckBoxDay3.Checked = True
        CheckBoxDay4.Checked = True
        CheckBoxDay5.Checked = True
        CheckBoxDay6.Checked = True
        CheckBoxDay7.Checked = True
        ' Brings the time boxes' Enabled state in line with whatever All day state the designer
        ' set.
        SetControls()
    End Sub

    Private Sub MaskedTextBoxTimeFrom_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTimeFrom.GotFocus
        ' Puts the caret at the start of the masked text, so typing fills the time from its first
        ' position.
        MaskedTextBoxTimeFrom.SelectionStart = 0
    End Sub

    Private Sub MaskedTextBoxTimeFrom_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MaskedTextBoxTimeFrom.Validating
        Try
            ' CDate serves only as a parse test; its result is discarded, and a failure shows a
            ' message.
            Dim time As Date = CDate(MaskedTextBoxTimeFrom.Text)
        Catch ex As Exception
            MsgBox("Start time is invalid.", MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    Private Sub MaskedTextBoxTimeTo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTimeTo.GotFocus
        MaskedTextBoxTimeTo.SelectionStart = 0
    End Sub

    Private Sub MaskedTextBoxTimeTo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MaskedTextBoxTimeTo.Validating
        Try
            ' Same parse test as for the start time, applied to the end time box.
            Dim time As Date = CDate(MaskedTextBoxTimeTo.Text)
        Catch ex As Exception
            MsgBox("End time is invalid.", MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing but call SetControls, so its only effect is on the time boxes' Enabled state;
    ''' the same holds for the handler below.
    ''' </summary>
    Private Sub RadioButtonFullScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetControls()
    End Sub

    Private Sub RadioButtonManualSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetControls()
    End Sub


End Class
