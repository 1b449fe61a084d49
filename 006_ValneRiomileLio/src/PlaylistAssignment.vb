' Dialog form for editing one playlist assignment, either for a single player or for a group,
' shown as the one fixed entry in the name box. The caller sets Player or Group, which fixes the
' mode, then Playlists, and may pass an existing Assignment to fill the controls. Reading
' Assignment copies every control back into that same object, or into a new one if none was given.
' btnOK_Click checks the selections, dates, times and weekdays, and keeps the dialog open on any
' failure. Weekday boxes are labelled and mapped by the culture's first day of week, so the
' labels, the getter and the setter must stay in step.
Imports System.Globalization
Imports System.ComponentModel
Imports ValneRio.MileLio.Server

Public Class PlaylistAssignment

    ''' <summary>
    ''' Mode flag: "P" writes the chosen name to Assignment.Player and "G" writes it to
    ''' Assignment.Group. It starts as "P" and only the Group setter changes it to "G", so setting
    ''' Group at any point puts the dialog in group mode.
    ''' </summary>
    Private _PorG As String = "P"
    Private _group As Group
    Private _player As Player
    Private _players As Collection
    ''' <summary>
    ''' Kept from the setter and reused by the getter, so the caller's object is updated in place.
    ''' It is created on first read if no object was given.
    ''' </summary>
    Private _assignment As Assignment
    Private _playlists As Collection

#Region "Properties"

    ''' <summary>
    ''' Switches to group mode and shows the group's name as a fixed, disabled choice. value must
    ''' not be Nothing because its Name is read. Items are added, not replaced, so index 0 is
    ''' whatever name was added first.
    ''' </summary>
    Public Property Group() As Group
        Get
            Return _group
        End Get
        Set(ByVal value As Group)
            _PorG = "G"
            Me.lblPorG.Text = "Group:"
            _group = value
            Me.ComboBoxPlayer.Items.Add(value.Name)
            Me.ComboBoxPlayer.SelectedIndex = 0
            Me.ComboBoxPlayer.Enabled = False
        End Set
    End Property

    ''' <summary>
    ''' Player-mode counterpart of Group: shows one fixed player name and leaves the combo disabled.
    ''' </summary>
    Public Property Player() As Player
        Get
            Return _player
        End Get
        Set(ByVal value As Player)
            _PorG = "P"
            Me.lblPorG.Text = "Player:"
            _player = value
            Me.ComboBoxPlayer.Items.Add(value.Name)
            Me.ComboBoxPlayer.SelectedIndex = 0
            Me.ComboBoxPlayer.Enabled = False
        End Set
    End Property

    ''' <summary>
    ''' Each playlist's Name becomes a combo item, in collection order, and the getter later stores
    ''' only the selected name. A Nothing collection leaves the list untouched.
    ''' </summary>
    Public Property Playlists() As Collection
        Get
            Return _playlists
        End Get
        Set(ByVal value As Collection)
            _playlists = value
            If Not value Is Nothing Then
                Dim playlist As Playlist
                For Each playlist In value
                    Me.ComboBoxPlaylist.Items.Add(playlist.Name)
                Next
                If Me.ComboBoxPlaylist.Items.Count > 0 Then Me.ComboBoxPlaylist.SelectedIndex = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fills the name combo with a choice of players and selects the first. It leaves the combo
    ''' enabled, unlike the Player and Group setters.
    ''' </summary>
    Public Property Players() As Collection
        Get
            Return _players
        End Get
        Set(ByVal value As Collection)
            _players = value
            If Not value Is Nothing Then
                Dim aPlayer As Player
                For Each aPlayer In value
                    Me.ComboBoxPlayer.Items.Add(aPlayer.Name)
                Next
                If Me.ComboBoxPlayer.Items.Count > 0 Then Me.ComboBoxPlayer.SelectedIndex = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the assignment from the controls on every read, overwriting whatever the setter
    ''' stored. The result is the same instance each time.
    ''' </summary>
    Public Property Assignment() As Assignment
        Get
            If _assignment Is Nothing Then
                _assignment = New Assignment()
            End If
            With _assignment
                If _PorG = "P" Then
                    .Group = ""
                    .Player = CStr(Me.ComboBoxPlayer.SelectedItem)
                Else
                    .Group = CStr(Me.ComboBoxPlayer.SelectedItem)
                    .Player = ""
                End If
                .Playlist = CStr(Me.ComboBoxPlaylist.SelectedItem)
                ' The priority combo holds PlaylistPriority values, so CDbl stores each value's
                ' numeric form.
                .Priority = CDbl(Me.ComboBoxPriority.SelectedItem)
                .DateFrom = Me.DateTimePickerDateFrom.Value
                .DateTo = Me.DateTimePickerDateTo.Value
                ' All day is stored as 00:00 for both times, and the setter reads that same
                ' pattern back as All day.
                If Me.CheckBoxAllDay.Checked Then
                    .TimeFrom = New System.TimeSpan(0, 0, 0)
                    .TimeTo = New System.TimeSpan(0, 0, 0)
                Else
                    ' CDate throws on text it cannot parse. btnOK_Click parses the same boxes
                    ' first, so a dialog closed with OK reaches this point with parseable times.
                    Dim time As Date = CDate(Me.MaskedTextBoxTimeFrom.Text)
                    .TimeFrom = New System.TimeSpan(time.Hour, time.Minute, 0)
                    time = CDate(Me.MaskedTextBoxTimeTo.Text)
                    .TimeTo = New System.TimeSpan(time.Hour, time.Minute, time.Second)
                End If

                ' The weekday boxes are labelled from Monday on a Monday-first system and from
                ' Sunday otherwise (see New), so box 1 is Monday or Sunday. The setter must use
                ' the same mapping.
                If System.Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = System.DayOfWeek.Monday Then
                    .Mondays = Me.CheckBoxDay1.Checked
                    .Tuesdays = Me.CheckBoxDay2.Checked
                    .Wednesdays = Me.CheckBoxDay3.Checked
                    .Thursdays = Me.CheckBoxDay4.Checked
                    .Fridays = Me.CheckBoxDay5.Checked
                    .Saturdays = Me.CheckBoxDay6.Checked
                    .Sundays = Me.CheckBoxDay7.Checked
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

        Set(ByVal value As Assignment)
            _assignment = value
            If Not value Is Nothing Then
                Me.ComboBoxPlaylist.SelectedItem = value.Playlist
                Me.DateTimePickerDateFrom.Value = value.DateFrom
                Me.DateTimePickerDateTo.Value = value.DateTo
                ' Turns a stored priority back into a combo index. For example, 103 gives index 3,
                ' while 152 falls to the other branch and gives 152 - 150 = 2. The result must
                ' land within the five items added in New.
                If value.Priority >= 100 And value.Priority < 150 Then
                    Me.ComboBoxPriority.SelectedIndex = CInt(value.Priority - 100)
                Else
                    Me.ComboBoxPriority.SelectedIndex = CInt(value.Priority - 150)
                End If
                ' Only hours and minutes are tested, so 00:00 to 00:00 reads as All day, and the
                ' time boxes keep their defaults. Any other pair is written as TimeSpan text, such
                ' as 08:30:00.
                If value.TimeFrom.Hours = 0 And _
                   value.TimeFrom.Minutes = 0 And _
                   value.TimeTo.Hours = 0 And _
                   value.TimeTo.Minutes = 0 Then
                    Me.CheckBoxAllDay.Checked = True
                Else
                    Me.CheckBoxAllDay.Checked = False
                    Me.MaskedTextBoxTimeFrom.Text = value.TimeFrom.ToString()
                    Me.MaskedTextBoxTimeTo.Text = value.TimeTo.ToString()
                End If
                ' This uses the same mapping as the getter: on a Sunday-first system, box 1 holds
                ' Sundays and boxes 2 to 7 hold Monday to Saturday.
                If System.Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = System.DayOfWeek.Monday Then
                    Me.CheckBoxDay1.Checked = value.Mondays
                    Me.CheckBoxDay2.Checked = value.Tuesdays
                    Me.CheckBoxDay3.Checked = value.Wednesdays
                    Me.CheckBoxDay4.Checked = value.Thursdays
                    Me.CheckBoxDay5.Checked = value.Fridays
                    Me.CheckBoxDay6.Checked = value.Saturdays
                    Me.CheckBoxDay7.Checked = value.Sundays
                Else
                    Me.CheckBoxDay2.Checked = value.Mondays
                    Me.CheckBoxDay3.Checked = value.Tuesdays
                    Me.CheckBoxDay4.Checked = value.Wednesdays
                    Me.CheckBoxDay5.Checked = value.Thursdays
                    Me.CheckBoxDay6.Checked = value.Fridays
                    Me.CheckBoxDay7.Checked = value.Saturdays
                    Me.CheckBoxDay1.Checked = value.Sundays
                End If
            End If
        End Set
    End Property

#End Region

    Private Sub Assignment_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Any error while locating or loading icon.ico beside the executable is skipped, and the
        ' form keeps its existing icon.
        On Error Resume Next
        '/ Form Icon
        On Error Resume Next
        Dim str As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        str = System.IO.Path.GetDirectoryName(str) & "\icon.ico"
        If System.IO.File.Exists(str) Then Me.Icon = New Icon(str)
    End Sub

    ''' <summary>
    ''' The time boxes are editable only while All day is off. This runs from New and on every
    ''' toggle of All day.
    ''' </summary>
    Private Sub SetControls()
        MaskedTextBoxTimeFrom.Enabled = Not CheckBoxAllDay.Checked
        MaskedTextBoxTimeTo.Enabled = Not CheckBoxAllDay.Checked
    End Sub

    Private Sub CheckBoxAllDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAllDay.CheckedChanged
        SetControls()
        ' Moves the cursor straight into the start time when the user turns All day off.
        If Not CheckBoxAllDay.Checked AndAlso MaskedTextBoxTimeFrom.Enabled Then MaskedTextBoxTimeFrom.Focus()
    End Sub

    ''' <summary>
    ''' Each failed check clears DialogResult, which keeps the modal form open after the click, then
    ''' returns before any later check runs. If every check passes, DialogResult is left as the
    ''' click set it.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Try
            ' The name combo holds players or a group, so this one check covers both modes.
            If ComboBoxPlayer.SelectedIndex = -1 Then
                MsgBox("No player selected.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, ccProgramName)
                Me.DialogResult = DialogResult.None
                Return
            End If

            If ComboBoxPlaylist.SelectedIndex = -1 Then
                MsgBox("No playlist selected.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, ccProgramName)
                Me.DialogResult = DialogResult.None
                Return
            End If

            If ComboBoxPriority.SelectedIndex = -1 Then
                MsgBox("No priority selected.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, ccProgramName)
                Me.DialogResult = DialogResult.None
                Return
            End If

            ' Equal dates pass, so a range that starts and ends on the same day is allowed.
            If DateTimePickerDateTo.Value < DateTimePickerDateFrom.Value Then
                MsgBox("Date from must be before Date to.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, ccProgramName)
                Me.DialogResult = DialogResult.None
                Return
            End If

            ' The time boxes are parsed only when All day is off; All day ignores their text.
            If Not CheckBoxAllDay.Checked Then
                Dim hFrom As Date = CDate(MaskedTextBoxTimeFrom.Text)
                Dim timeFrom As TimeSpan = New System.TimeSpan(hFrom.Hour, hFrom.Minute, hFrom.Second)
                Dim hTo As Date = CDate(MaskedTextBoxTimeTo.Text)
                Dim timeTo As TimeSpan = New System.TimeSpan(hTo.Hour, hTo.Minute, hTo.Second)
                ' For example, 18:00 to 08:00 is rejected, while 08:00 to 08:00 passes because
                ' only a strictly earlier end fails.
                If timeTo < timeFrom And Not (timeFrom = New System.TimeSpan(0, 0, 0) And timeFrom = timeTo) Then
                    MsgBox("Start time must be before End time.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, ccProgramName)
                    Me.DialogResult = DialogResult.None
                    Return
                End If
            End If

            ' The form is rejected only when all seven weekday boxes are clear.
            If Not CheckBoxDay1.Checked And Not CheckBoxDay2.Checked And _
               Not CheckBoxDay3.Checked And Not CheckBoxDay4.Checked And _
               Not CheckBoxDay5.Checked And Not CheckBoxDay6.Checked And _
               Not CheckBoxDay7.Checked Then
                MsgBox("There are no days of the week selected. Choose at least one.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, ccProgramName)
                Me.DialogResult = DialogResult.None
                Return
            End If

        Catch ep As Exception
            If Not ep Is Nothing Then
                ' Any parse failure above is reported and the dialog stays open.
                MsgBox("Error occured: " & ep.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, ccProgramName)
                Me.DialogResult = DialogResult.None
            End If
        End Try

    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Both dates start at today. DateTo is then pushed out by the default allocation period,
        ' and a value that matches no case leaves it at today.
        Me.DateTimePickerDateFrom.Value = Now.Date
        Me.DateTimePickerDateTo.Value = Now.Date

        Select Case _DefaultAllocationPeriod
            Case ServerOptions.enumDefaultAllocationPeriod.OneDay
                Me.DateTimePickerDateTo.Value = Now.Date
            Case ServerOptions.enumDefaultAllocationPeriod.OneWeek
                Me.DateTimePickerDateTo.Value = Now.Date.AddDays(7)
            Case ServerOptions.enumDefaultAllocationPeriod.OneMonth
                Me.DateTimePickerDateTo.Value = Now.Date.AddMonths(1)
            Case ServerOptions.enumDefaultAllocationPeriod.OneYear
                Me.DateTimePickerDateTo.Value = Now.Date.AddYears(1)
            Case ServerOptions.enumDefaultAllocationPeriod.Infinitive
                ' The endless period is represented by a fixed far-future end date.
                Me.DateTimePickerDateTo.Value = New Date(2100, 12, 31)
        End Select

        Me.MaskedTextBoxTimeFrom.Text = "08:00"
        Me.MaskedTextBoxTimeTo.Text = "18:00"

        ' This item order fixes the index mapping that the Assignment setter relies on.
        ' AboveNormal is the initial choice.
        Me.ComboBoxPriority.Items.Add(PlaylistPriority.VeryHigh)
        Me.ComboBoxPriority.Items.Add(PlaylistPriority.High)
        Me.ComboBoxPriority.Items.Add(PlaylistPriority.AboveNormal)
        Me.ComboBoxPriority.Items.Add(PlaylistPriority.Normal)
        Me.ComboBoxPriority.Items.Add(PlaylistPriority.Low)
        Me.ComboBoxPriority.SelectedItem = PlaylistPriority.AboveNormal

        ' WeekdayName counts from Monday on a Monday-first system and from Sunday otherwise.
        Dim firstDay As FirstDayOfWeek = If(System.Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = System.DayOfWeek.Monday, FirstDayOfWeek.Monday, FirstDayOfWeek.Sunday)
        Me.CheckBoxDay1.Text = WeekdayName(1, , firstDay)
        Me.CheckBoxDay2.Text = WeekdayName(2, , firstDay)
        Me.CheckBoxDay3.Text = WeekdayName(3, , firstDay)
        Me.CheckBoxDay4.Text = WeekdayName(4, , firstDay)
        Me.CheckBoxDay5.Text = WeekdayName(5, , firstDay)
        Me.CheckBoxDay6.Text = WeekdayName(6, , firstDay)
        Me.CheckBoxDay7.Text = WeekdayName(7, , firstDay)

        ' All weekdays start checked, so a new assignment passes the weekday check unless the user
        ' clears them.
        Me.CheckBoxDay1.Checked = True
        Me.CheckBoxDay2.Checked = True
        Me.CheckBoxDay3.Checked = True
        Me.CheckBoxDay4.Checked = True
        Me.CheckBoxDay5.Checked = True
        Me.CheckBoxDay6.Checked = True
        Me.CheckBoxDay7.Checked = True

        ' CheckedChanged has not run yet, so this call sets the time boxes' enabled state to match
        ' the initial All day state.
        Me.SetControls()
    End Sub

    Private Sub MaskedTextBoxTimeFrom_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTimeFrom.GotFocus
        ' Puts the caret at the start of the masked time text when the box is entered.
        MaskedTextBoxTimeFrom.SelectionStart = 0
    End Sub

    ''' <summary>
    ''' This handler only warns: e.Cancel is not set, so focus can leave a box whose text does not
    ''' parse. btnOK_Click parses the box again and reports the error through its Catch.
    ''' </summary>
    Private Sub MaskedTextBoxTimeFrom_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MaskedTextBoxTimeFrom.Validating
        Try
            Dim time As Date = CDate(MaskedTextBoxTimeFrom.Text)
        Catch ex As Exception
            MsgBox("Start time is invalid.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, ccProgramName)
        End Try
    End Sub

    Private Sub MaskedTextBoxTimeTo_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTimeTo.GotFocus
        MaskedTextBoxTimeTo.SelectionStart = 0
    End Sub

    ''' <summary>
    ''' Applies the same warning-only parse check to the end time box.
    ''' </summary>
    Private Sub MaskedTextBoxTimeTo_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MaskedTextBoxTimeTo.Validating
        Try
            Dim time As Date = CDate(MaskedTextBoxTimeTo.Text)
        Catch ex As Exception
            MsgBox("End time is invalid.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, ccProgramName)
        End Try
    End Sub

End Class
