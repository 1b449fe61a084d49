' Edits one MMS-type assignment, which links a player or group to a channel, priority, screen
' area, date range, daily time window and weekdays. A caller first sets Player, Group or Players
' to fill the target combo box. It may then set Assignment to load an existing record into the
' controls. Reading Assignment copies the controls back into that same object. btnOK checks the
' inputs in a fixed order and keeps the dialog open at the first failure. Editing the channel text
' restarts a preview in wmMMS, and closing the form stops it.
Imports ValneRio.MileLio.Server
Imports System.Reflection
Imports System.IO
Imports System.ComponentModel

Public Class MMSAssignment


    ''' <summary>
    ''' Holds "P" or "G" and defaults to "P". The Assignment getter uses it to decide whether the
    ''' combo text is stored as the Player or the Group. A caller that only sets Players therefore
    ''' gets player assignments.
    ''' </summary>
    Dim _PorG As String = "P"
    Dim _group As Group
    Public Property Group() As Group
        Get
            Return _group
        End Get
        Set(ByVal value As Group)
            ' The setter appends the name without clearing the combo, then disables the combo so
            ' the target cannot be changed. Name is read directly, so value must not be Nothing.
            ' Set this before reading Assignment, because the getter depends on _PorG and on the
            ' combo selection.
            _PorG = "G"
            lblPorG.Text = "Group:"
            _group = value
            ComboBoxPlayer.Items.Add(value.Name)
            ComboBoxPlayer.SelectedIndex = 0
            ComboBoxPlayer.Enabled = False
        End Set
    End Property

    Dim _player As Player
    Public Property Player() As Player
        Get
            Return _player
        End Get
        Set(ByVal value As Player)
            ' Works like the Group setter but switches back to player mode. Whichever of Player or
            ' Group is set last decides _PorG.
            _PorG = "P"
            lblPorG.Text = "Player:"
            _player = value
            ComboBoxPlayer.Items.Add(value.Name)
            ComboBoxPlayer.SelectedIndex = 0
            ComboBoxPlayer.Enabled = False
        End Set
    End Property

    Dim _players As Collection
    Public Property Players() As Collection
        Get
            Return _players
        End Get
        Set(ByVal value As Collection)
            _players = value
            ' When value is Nothing the combo is left unchanged. Each item must be a Player, or
            ' the For Each cast throws. The combo stays enabled so the user can pick, and _PorG is
            ' not touched.
            If Not value Is Nothing Then
                For Each p As Player In value
                    ComboBoxPlayer.Items.Add(p.Name)
                Next
                If ComboBoxPlayer.Items.Count > 0 Then
                    ComboBoxPlayer.SelectedIndex = 0
                End If
            End If
        End Set
    End Property


    Dim _assignment As Assignment
    Dim _playlists As Collection
    Public Property Assignment() As Assignment
        Get
            ' Creates the object only on the first read when the Assignment setter was never given
            ' one.
            If _assignment Is Nothing Then
                _assignment = New Assignment
            End If

            ' Every read overwrites the fields from the current controls. The object returned is
            ' the same instance passed to the setter, so the caller's reference sees the edits.
            With _assignment
                If _PorG = "P" Then ' we assign a playlist to player
                    .Group = ""
                    .Player = CType(ComboBoxPlayer.SelectedItem, String)
                Else 'we assign playlist to a group
                    .Group = CType(ComboBoxPlayer.SelectedItem, String)
                    .Player = ""
                End If
                .Priority = CDbl(ComboBoxPriority.SelectedItem)
                .Type = AssignmentType.MMS
                .MMSChannel = TextBoxMMSChannel.Text

                ' If neither radio button is checked, MMSMode and the coordinates keep their
                ' previous values. Full-screen mode also leaves the old coordinates in place.
                If RadioButtonFullScreen.Checked Then
                    .MMSMode = MMSMode.mFull
                Else
                    If RadioButtonManualSize.Checked Then
                        .MMSMode = MMSMode.mView
                        .MMSLeft = CDbl(NumericUpDownLeft.Value)
                        .MMSTop = CDbl(NumericUpDownTop.Value)
                        .MMSWidth = CDbl(NumericUpDownWidth.Value)
                        .MMSHeight = CDbl(NumericUpDownHeight.Value)

                    End If
                End If

                .DateFrom = DateTimePickerDateFrom.Value
                .DateTo = DateTimePickerDateTo.Value
                ' All-day is stored as a 00:00 to 00:00 window, and the setter reads that window
                ' back as all-day.
                If CheckBoxAllDay.Checked Then
                    .TimeFrom = New TimeSpan(0, 0, 0)
                    .TimeTo = New TimeSpan(0, 0, 0)
                Else
                    ' CDate throws on text it cannot parse, and this getter has no guard. Read it
                    ' only after btnOK's checks pass. For example, "08:00" gives a TimeFrom of
                    ' 08:00:00. TimeFrom drops seconds, while TimeTo keeps them.
                    Dim dtFrom As DateTime = CDate(MaskedTextBoxTimeFrom.Text)
                    .TimeFrom = New TimeSpan(dtFrom.Hour, dtFrom.Minute, 0)
                    Dim dtTo As DateTime = CDate(MaskedTextBoxTimeTo.Text)
                    .TimeTo = New TimeSpan(dtTo.Hour, dtTo.Minute, dtTo.Second)
                End If

                ' CheckBoxDay1 shows Monday on a Monday-first system and Sunday otherwise (see
                ' WeekdayName in New). The setter mirrors the same mapping.
                If System.Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = DayOfWeek.Monday Then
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
        Set(ByVal value As Assignment)
            _assignment = value
            If Not value Is Nothing Then
                ' The combo index is Priority minus 175. This assumes the five items added in New
                ' hold the values 175 to 179 in order. For example, 177 selects index 2,
                ' AboveNormal. A value of 174 gives -1 and clears the selection. A value below 174
                ' or above 179 throws ArgumentOutOfRangeException.
                ComboBoxPriority.SelectedIndex = CInt(value.Priority - 175)
                TextBoxMMSChannel.Text = value.MMSChannel
                ' Setting the text raises TextChanged, which already calls GetPreview when the
                ' text really changes. This explicit call also covers the case where the text was
                ' unchanged.
                GetPreview()
                DateTimePickerDateFrom.Value = value.DateFrom
                DateTimePickerDateTo.Value = value.DateTo

                ' A mode that is neither mFull nor mView leaves the radio buttons and size boxes
                ' as they were.
                If value.MMSMode = MMSMode.mFull Then
                    RadioButtonFullScreen.Checked = True
                Else
                    If value.MMSMode = MMSMode.mView Then
                        RadioButtonManualSize.Checked = True
                        NumericUpDownLeft.Value = CDec(value.MMSLeft)
                        NumericUpDownTop.Value = CDec(value.MMSTop)
                        NumericUpDownWidth.Value = CDec(value.MMSWidth)
                        NumericUpDownHeight.Value = CDec(value.MMSHeight)
                    End If
                End If

                With value
                    ' Only hours and minutes are tested, so 00:00 to 00:00 is shown as all-day
                    ' whatever its seconds. Changing CheckBoxAllDay.Checked raises CheckedChanged,
                    ' which enables or disables the time boxes.
                    If .TimeFrom.Hours = 0 And value.TimeFrom.Minutes = 0 And _
                    value.TimeTo.Hours = 0 And value.TimeTo.Minutes = 0 Then
                        CheckBoxAllDay.Checked = True
                    Else
                        CheckBoxAllDay.Checked = False
                        MaskedTextBoxTimeFrom.Text = value.TimeFrom.ToString
                        MaskedTextBoxTimeTo.Text = value.TimeTo.ToString
                    End If
                End With


                If System.Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = DayOfWeek.Monday Then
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

                ' RadioButton Click handlers do not run when Checked is set in code. This call
                ' brings the coordinate boxes' enabled state into line with the loaded mode.
                SetControls()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Stops the preview so playback does not outlive the dialog.
    ''' </summary>
    Private Sub MMSAssignment_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        StopPreview()
    End Sub
    Private Sub Assignment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors are ignored so that a missing or unreadable icon never stops the form from
        ' loading. The icon is looked for next to the running assembly.
        On Error Resume Next
        On Error Resume Next
        Dim strIconPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        strIconPath = Path.Combine(Path.GetDirectoryName(strIconPath), "icon.ico")
        If File.Exists(strIconPath) Then
            Me.Icon = New System.Drawing.Icon(strIconPath)
        End If
    End Sub

    ''' <summary>
    ''' Derives each control's enabled state from the all-day checkbox and the mode radios. If
    ''' neither radio is checked, the coordinate boxes keep their current state.
    ''' </summary>
    Private Sub SetControls()
        'TimeFrom
        MaskedTextBoxTimeFrom.Enabled = Not CheckBoxAllDay.Checked
        MaskedTextBoxTimeTo.Enabled = Not CheckBoxAllDay.Checked

        'size and position
        If RadioButtonFullScreen.Checked Then
            NumericUpDownLeft.Enabled = False
            NumericUpDownTop.Enabled = False
            NumericUpDownWidth.Enabled = False
            NumericUpDownHeight.Enabled = False
        Else
            If RadioButtonManualSize.Checked Then
                NumericUpDownLeft.Enabled = True
                NumericUpDownTop.Enabled = True
                NumericUpDownWidth.Enabled = True
                NumericUpDownHeight.Enabled = True
            End If
        End If
    End Sub
    Private Sub CheckBoxAllDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAllDay.CheckedChanged
        SetControls()
        ' Moves the cursor straight to the start time once the user unchecks all-day.
        If Not CheckBoxAllDay.Checked Then
            If MaskedTextBoxTimeFrom.Enabled = True Then MaskedTextBoxTimeFrom.Focus()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try

            'check if everything is fine -
            'player selected/chanel/priority/left/top/width/height
            If ComboBoxPlayer.SelectedIndex = -1 Then
                MsgBox("No player selected.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
                Me.DialogResult = Windows.Forms.DialogResult.None
            ElseIf TextBoxMMSChannel.Text.Length = 0 Then
                MsgBox("No MMS channel specified.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
                Me.DialogResult = Windows.Forms.DialogResult.None
            ElseIf ComboBoxPriority.SelectedIndex = -1 Then
                MsgBox("No priority selected.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
                Me.DialogResult = Windows.Forms.DialogResult.None
            Else

                'position and size must be positive
                If RadioButtonManualSize.Checked Then
                    If NumericUpDownLeft.Value < 0 Then
                        MsgBox("Left position must be greater or equal to 0.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        Return
                    ElseIf NumericUpDownTop.Value < 0 Then
                        MsgBox("Top position must be greater or equal to 0.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        Return
                    ElseIf NumericUpDownWidth.Value < 0 Then
                        MsgBox("Width position must be greater or equal to 0.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        Return
                    ElseIf NumericUpDownHeight.Value < 0 Then
                        MsgBox("Height position must be greater or equal to 0.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        Return
                    End If
                End If

                'check if dates are ok
                If DateTimePickerDateTo.Value < DateTimePickerDateFrom.Value Then
                    MsgBox("Date from must be before Date to.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
                    Me.DialogResult = Windows.Forms.DialogResult.None

                Else
                    'timings must be ok
                    Dim tldFrom As New TimeSpan(0, 0, 0)
                    Dim tldTo As New TimeSpan(0, 0, 0)
                    ' In all-day mode both times stay 00:00, which passes the next comparison.
                    If Not CheckBoxAllDay.Checked Then
                        Dim dtFrom As DateTime = CDate(MaskedTextBoxTimeFrom.Text)
                        tldFrom = New TimeSpan(dtFrom.Hour, dtFrom.Minute, dtFrom.Second)
                        Dim dtTo As DateTime = CDate(MaskedTextBoxTimeTo.Text)
                        tldTo = New TimeSpan(dtTo.Hour, dtTo.Minute, dtTo.Second)
                    End If
                    ' Only an end strictly before the start is rejected. For example, 18:00 to
                    ' 08:00 fails, while 08:00 to 08:00 passes. Unlike the Assignment getter, this
                    ' check keeps the seconds of the start time.
                    If tldTo < tldFrom And Not (tldFrom = New TimeSpan(0, 0, 0) And tldFrom = tldTo) Then
                        MsgBox("Start time must be before End time.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
                        Me.DialogResult = Windows.Forms.DialogResult.None

                    Else
                        'check days of the week
                        If Not CheckBoxDay1.Checked And Not CheckBoxDay2.Checked And Not CheckBoxDay3.Checked And _
                        Not CheckBoxDay4.Checked And Not CheckBoxDay5.Checked And Not CheckBoxDay6.Checked And _
                        Not CheckBoxDay7.Checked Then
                            MsgBox("There are no days of the week selected. Choose at least one.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
                            Me.DialogResult = Windows.Forms.DialogResult.None
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            If Not ex Is Nothing Then
                ' Any exception, for example from CDate, is shown as a message and the dialog
                ' stays open.
                MsgBox("Error occured: " & ex.Message, MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
                Me.DialogResult = Windows.Forms.DialogResult.None
            End If
        End Try

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DateTimePickerDateFrom.Value = Now.Date
        DateTimePickerDateTo.Value = Now.Date

        ' The end date comes from the option in modVar. OneWeek gives today plus 7 days, and
        ' Infinitive gives a fixed far-future date. Any other value leaves the end date at today,
        ' the same as OneDay.
        If modVar._DefaultAllocationPeriod = ServerOptions.enumDefaultAllocationPeriod.OneDay Then
            DateTimePickerDateTo.Value = Now.Date
        ElseIf modVar._DefaultAllocationPeriod = ServerOptions.enumDefaultAllocationPeriod.OneWeek Then
            DateTimePickerDateTo.Value = Now.Date.AddDays(7)
        ElseIf modVar._DefaultAllocationPeriod = ServerOptions.enumDefaultAllocationPeriod.OneMonth Then
            DateTimePickerDateTo.Value = Now.Date.AddMonths(1)
        ElseIf modVar._DefaultAllocationPeriod = ServerOptions.enumDefaultAllocationPeriod.OneYear Then
            DateTimePickerDateTo.Value = Now.Date.AddYears(1)
        ElseIf modVar._DefaultAllocationPeriod = ServerOptions.enumDefaultAllocationPeriod.Infinitive Then
            DateTimePickerDateTo.Value = New DateTime(2100, 12, 31)
        End If

        ' Default window for a new assignment. The Assignment setter may replace it.
        MaskedTextBoxTimeFrom.Text = "08:00"
        MaskedTextBoxTimeTo.Text = "18:00"

        ' Items are added in descending order. The Assignment setter's Priority minus 175 index
        ' depends on this order.
        ComboBoxPriority.Items.Add(PlaylistPriority.VeryHigh)
        ComboBoxPriority.Items.Add(PlaylistPriority.High)
        ComboBoxPriority.Items.Add(PlaylistPriority.AboveNormal)
        ComboBoxPriority.Items.Add(PlaylistPriority.Normal)
        ComboBoxPriority.Items.Add(PlaylistPriority.Low)
        ComboBoxPriority.SelectedItem = PlaylistPriority.AboveNormal

        'fill the day checkboxes
        Dim firstDay As FirstDayOfWeek = If(System.Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = DayOfWeek.Monday, FirstDayOfWeek.Monday, FirstDayOfWeek.Sunday)
        CheckBoxDay1.Text = WeekdayName(1, , firstDay)
        CheckBoxDay2.Text = WeekdayName(2, , firstDay)
        CheckBoxDay3.Text = WeekdayName(3, , firstDay)
        CheckBoxDay4.Text = WeekdayName(4, , firstDay)
        CheckBoxDay5.Text = WeekdayName(5, , firstDay)
        CheckBoxDay6.Text = WeekdayName(6, , firstDay)
        CheckBoxDay7.Text = WeekdayName(7, , firstDay)

        ' All days start checked, so a new assignment passes the weekday check without any edits.
        CheckBoxDay1.Checked = True
        CheckBoxDay2.Checked = True
        CheckBoxDay3.Checked = True
        CheckBoxDay4.Checked = True
        CheckBoxDay5.Checked = True
        CheckBoxDay6.Checked = True
        CheckBoxDay7.Checked = True

        ' Applies the enabled rules to the defaults set above.
        SetControls()
    End Sub

    Private Sub MaskedTextBoxTimeFrom_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTimeFrom.GotFocus
        MaskedTextBoxTimeFrom.SelectionStart = 0 ' on focus, select the first digit
    End Sub

    Private Sub MaskedTextBoxTimeFrom_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MaskedTextBoxTimeFrom.Validating
        Try
            ' e.Cancel is never set, so the message only warns and focus can still leave. Bad text
            ' is caught again in btnOK, where CDate throws inside its Try.
            Dim dt As DateTime = CDate(MaskedTextBoxTimeFrom.Text) ' check if value is ok. Raises error if it's not
        Catch ex As Exception
            MsgBox("Start time is invalid.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
        End Try
    End Sub

    Private Sub MaskedTextBoxTimeTo_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTimeTo.GotFocus
        MaskedTextBoxTimeTo.SelectionStart = 0 'on focus, select the first digit
    End Sub

    ''' <summary>
    ''' Same warning-only check as the start time; it does not cancel the focus change.
    ''' </summary>
    Private Sub MaskedTextBoxTimeTo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MaskedTextBoxTimeTo.Validating
        Try
            Dim dt As DateTime = CDate(MaskedTextBoxTimeTo.Text)
        Catch ex As Exception
            MsgBox("End time is invalid.", MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Click runs only for user clicks, which is why the setter calls SetControls itself.
    ''' </summary>
    Private Sub RadioButtonFullScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonFullScreen.Click
        SetControls()

    End Sub

    Private Sub RadioButtonManualSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonManualSize.Click
        SetControls()

    End Sub

    Private Sub TextBoxMMSChannel_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxMMSChannel.TextChanged
        GetPreview()
    End Sub

    Private Sub GetPreview()
        ' Errors from the player control are ignored, so an unusable channel string never raises
        ' here.
        On Error Resume Next
        ' The preview uses the trimmed text, while the Assignment getter stores the untrimmed
        ' text. Blank or whitespace-only text stops playback instead of loading a URL.
        Dim sMMS As String = Trim(TextBoxMMSChannel.Text)
        If sMMS.Length = 0 Then
            wmMMS.Ctlcontrols.stop()
            Return
        End If

        wmMMS.URL = sMMS
        wmMMS.Ctlcontrols.play()
    End Sub

    Private Sub StopPreview()
        ' Ignores errors so that closing the form cannot fail when the player control has nothing
        ' loaded.
        On Error Resume Next
        wmMMS.Ctlcontrols.stop()
    End Sub

End Class
