' A Windows Forms dialog that edits one television assignment for a player or a group. A caller
' first sets Group, Player or Players to fill the target combo box, and may set Assignment to load
' an existing assignment into the controls. btnOK checks the entries, and reading Assignment
' afterwards copies the control values back into the stored object. The field _PorG, set by Group
' or Player, decides whether the selected combo item is stored as the assignment's Group or
' Player. The channel list is built from _TelevisionChannels, either in the Assignment setter or,
' if it is still empty, on Load.
Imports System.IO
Imports System.Reflection

Public Class VideoSignalAssignment

	''' <summary>
	''' Holds "P" or "G". It starts as "P", so the combo selection is written to Player unless the
	''' Group setter has run.
	''' </summary>
	Dim _PorG As String = "P"
	''' <summary>
	''' Setting a group switches the dialog to group mode, shows the group's name as the only choice
	''' and locks the combo. Each set adds another item, but the selection stays on index 0.
	''' </summary>
	Public Property Group() As ValneRio.MileLio.Server.Group
        Get
            Group = _group
        End Get
        Set(ByVal Value As ValneRio.MileLio.Server.Group)
            _PorG = "G"
            lblPorG.Text = "Group:"
            _group = Value
            ComboBoxPlayer.Items.Add(Value.Name)
            ComboBoxPlayer.SelectedIndex = 0
            ComboBoxPlayer.Enabled = False
        End Set
    End Property
	Private _group As ValneRio.MileLio.Server.Group
	''' <summary>
	''' Setting a player works like Group but in player mode. The name is added, selected at index 0
	''' and the combo is disabled.
	''' </summary>
	Public Property Player() As ValneRio.MileLio.Server.Player
        Get
            Player = _player
        End Get
        Set(ByVal Value As ValneRio.MileLio.Server.Player)
            _PorG = "P"
            lblPorG.Text = "Player:"
            _player = Value
            ComboBoxPlayer.Items.Add(Value.Name)
            ComboBoxPlayer.SelectedIndex = 0
            ComboBoxPlayer.Enabled = False
        End Set
    End Property
	Private _player As ValneRio.MileLio.Server.Player
	''' <summary>
	''' Adds the name of every player in the collection and leaves the combo enabled so the user can
	''' pick one. _PorG is not changed, so the choice is stored as Player. Existing items are not
	''' cleared, and a Nothing collection adds nothing.
	''' </summary>
	Public Property Players() As Collection
        Get
            Players = _players
        End Get
        Set(ByVal Value As Collection)
            Dim oPlayer As ValneRio.MileLio.Server.Player
            _players = Value
            If Not Value Is Nothing Then
                For Each oPlayer In Value
                    ComboBoxPlayer.Items.Add(oPlayer.Name)
                Next
                If ComboBoxPlayer.Items.Count > 0 Then
                    ComboBoxPlayer.SelectedIndex = 0
                End If
            End If
        End Set
    End Property
	Private _players As Collection

    ''' <summary>
    ''' Returns the channel number at the start of a list item. For example, "12 - News" splits on
    ''' spaces into "12", which becomes 12. A Nothing value leaves the function without a Return, so
    ''' it yields the Short default 0. A first field that is not numeric makes CShort throw.
    ''' </summary>
    Private Function getTVChannel(ByVal value As String) As Short
        If Not (value Is Nothing) Then
            Dim arrFields() As String
            arrFields = value.Split(CChar(" "))
            Return CShort(arrFields(0))
        End If
    End Function

	''' <summary>
	''' Each read writes the current control values into the stored assignment, creating one if none
	''' was set. The caller reads this property to collect the user's edits.
	''' </summary>
	Public Property Assignment() As ValneRio.MileLio.Server.Assignment
        Get
            If _assignment Is Nothing Then
                _assignment = New ValneRio.MileLio.Server.Assignment
            End If
            With _assignment
                If _PorG = "P" Then
                    .Group = ""
                    .Player = ComboBoxPlayer.SelectedItem
                Else
                    .Group = ComboBoxPlayer.SelectedItem
                    .Player = ""
                End If
                .Priority = PlaylistPriority.Television
                .Type = AssignmentType.Television

                ' With no channel selected, SelectedItem is Nothing and the channel becomes 0.
                .TVChannel = getTVChannel(ComboboxTVChannel.SelectedItem)
                ' If neither radio button is checked, TVMode keeps its earlier value. The window
                ' coordinates are written only in manual mode, so full screen keeps any earlier
                ' TVLeft/TVTop/TVWidth/TVHeight.
                If RadioButtonFullScreen.Checked = True Then
                    .TVMode = TVMode.FullScreen 'Full screen
                ElseIf RadioButtonManualSize.Checked = True Then
                    .TVMode = TVMode.Window 'Manual size
                    .TVLeft = NumericUpDownLeft.Value
                    .TVTop = NumericUpDownTop.Value
                    .TVWidth = NumericUpDownWidth.Value
                    .TVHeight = NumericUpDownHeight.Value
                End If

                .DateFrom = DateTimePickerDateFrom.Value
                .DateTo = DateTimePickerDateTo.Value
                Dim aDateTime As Date
                ' All day is stored as both times 00:00. The setter treats that same pattern as
                ' All day when loading.
                If CheckBoxAllDay.Checked = True Then
                    .TimeFrom = New TimeSpan(0, 0, 0)
                    .TimeTo = New TimeSpan(0, 0, 0)
                Else
                    ' CDate turns text such as "18:00" into a Date with Hour 18 and Minute 0. The
                    ' start time keeps only hours and minutes, while the end time also keeps
                    ' seconds.
                    aDateTime = CDate(MaskedTextBoxTimeFrom.Text)
                    .TimeFrom = New TimeSpan(aDateTime.Hour, aDateTime.Minute, 0)
                    aDateTime = CDate(MaskedTextBoxTimeTo.Text)
                    .TimeTo = New TimeSpan(aDateTime.Hour, aDateTime.Minute, aDateTime.Second)
                End If
                ' With Monday as the culture's first day of week, Day1 is Monday and Day7 is
                ' Sunday. Otherwise Day1 is Sunday. This mapping must match the constructor's
                ' WeekdayName labels and the setter below.
                If Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = DayOfWeek.Monday Then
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
            Assignment = _assignment
        End Get
        Set(ByVal Value As ValneRio.MileLio.Server.Assignment)
            Dim oKVP As Object
            _assignment = Value
            ' The channel list is rebuilt on every set, even when Value is Nothing. Each key
            ' becomes a Short and then a string, with the name appended after " - " when one
            ' exists. For example, key 5 with "News" gives "5 - News", and with an empty name just
            ' "5"; getTVChannel reads 5 from either form.
            ComboboxTVChannel.Items.Clear()
            For Each oKVP In _TelevisionChannels
                If Not oKVP.key Is Nothing Then
                    Dim aTVToAddToList As String = CStr(CShort(oKVP.key))
                    If oKVP.value <> "" Then
                        aTVToAddToList = aTVToAddToList & " - " & oKVP.value
                    End If
                    ComboboxTVChannel.Items.Add(aTVToAddToList)
                End If
            Next
            If Not Value Is Nothing Then

                ' The range test treats the first and last list items as the lowest and highest
                ' channels, so the list must be in ascending order. An empty list selects nothing.
                If ComboboxTVChannel.Items.Count = 0 Then
                    ' No channels to select.
                ElseIf Value.TVChannel >= getTVChannel(ComboboxTVChannel.Items(0)) And Value.TVChannel <= getTVChannel(ComboboxTVChannel.Items(ComboboxTVChannel.Items.Count - 1)) Then
                    ' Selects the item whose number equals the stored channel. If the channel lies
                    ' within the range but matches no item, the freshly cleared list stays
                    ' unselected. A channel outside the range falls to the else branch and selects
                    ' the first item.
                    Dim I As Double
                    For I = 0 To ComboboxTVChannel.Items.Count - 1
                        If getTVChannel(ComboboxTVChannel.Items(CInt(I))) = Value.TVChannel Then
                            ComboboxTVChannel.SelectedIndex = CInt(I)
                        End If
                    Next I
                Else
                    ComboboxTVChannel.SelectedIndex = 0
                End If
                DateTimePickerDateFrom.Value = Value.DateFrom
                DateTimePickerDateTo.Value = Value.DateTo

                ' A TVMode other than FullScreen or Window leaves both radio buttons as they were.
                If Value.TVMode = TVMode.FullScreen Then
                    RadioButtonFullScreen.Checked = True
                ElseIf Value.TVMode = TVMode.Window Then
                    RadioButtonManualSize.Checked = True
                    NumericUpDownLeft.Value = Value.TVLeft
                    NumericUpDownTop.Value = Value.TVTop
                    NumericUpDownWidth.Value = Value.TVWidth
                    NumericUpDownHeight.Value = Value.TVHeight
                End If
                ' Only hours and minutes are compared, so 00:00 to 00:00 is shown as All day. Any
                ' other pair is written as TimeSpan text, for example "08:00:00".
                If Value.TimeFrom.Hours = 0 And Value.TimeFrom.Minutes = 0 And Value.TimeTo.Hours = 0 And Value.TimeTo.Minutes = 0 Then
                    CheckBoxAllDay.Checked = True
                Else
                    CheckBoxAllDay.Checked = False
                    MaskedTextBoxTimeFrom.Text = Value.TimeFrom.ToString
                    MaskedTextBoxTimeTo.Text = Value.TimeTo.ToString
                End If
                If Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = DayOfWeek.Monday Then
                    CheckBoxDay1.Checked = Value.Mondays
                    CheckBoxDay2.Checked = Value.Tuesdays
                    CheckBoxDay3.Checked = Value.Wednesdays
                    CheckBoxDay4.Checked = Value.Thursdays
                    CheckBoxDay5.Checked = Value.Fridays
                    CheckBoxDay6.Checked = Value.Saturdays
                    CheckBoxDay7.Checked = Value.Sundays
                Else
                    CheckBoxDay2.Checked = Value.Mondays
                    CheckBoxDay3.Checked = Value.Tuesdays
                    CheckBoxDay4.Checked = Value.Wednesdays
                    CheckBoxDay5.Checked = Value.Thursdays
                    CheckBoxDay6.Checked = Value.Fridays
                    CheckBoxDay7.Checked = Value.Saturdays
                    CheckBoxDay1.Checked = Value.Sundays
                End If
                ' Changing the All day check raises CheckedChanged, which refreshes the time
                ' boxes. The radio buttons only refresh the size boxes on Click, so this call is
                ' needed to bring their enabled state into line.
                SetControls()
            End If
        End Set
    End Property
	Private _assignment As ValneRio.MileLio.Server.Assignment

    Dim _playlists As Collection


	''' <summary>
	''' On Error Resume Next skips any failing statement without notice, such as a bad icon file.
	''' </summary>
	Private Sub Assignment_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        On Error Resume Next

		On Error Resume Next

		Dim sTemp As String
		' Looks for icon.ico in the folder of the running assembly and uses it as the window icon
		' if it exists.
		sTemp = System.Reflection.Assembly.GetExecutingAssembly.Location
		sTemp = System.IO.Path.GetDirectoryName(sTemp) & "\icon.ico"

		If System.IO.File.Exists(sTemp) Then

			Me.Icon = New System.Drawing.Icon(sTemp)

		End If

		' Fills the channel list only if the Assignment setter has not already done so. In that
		' case nothing is selected, and reading Assignment would give channel 0.
		If ComboboxTVChannel.Items.Count = 0 And _TelevisionChannels.Count > 0 Then

			Dim oKVP As Object
			ComboboxTVChannel.Items.Clear()
			For Each oKVP In _TelevisionChannels
				If Not oKVP.key Is Nothing Then
					Dim aTVToAddToList As String = CStr(CShort(oKVP.key))
					If oKVP.value <> "" Then
						aTVToAddToList = aTVToAddToList & " - " & oKVP.value
					End If
					ComboboxTVChannel.Items.Add(aTVToAddToList)
				End If
			Next


		End If
	End Sub

	''' <summary>
	''' The time boxes are enabled only while All day is off. The four size boxes follow the radio
	''' buttons, and are left as they are if neither is checked.
	''' </summary>
	Private Sub SetControls()
		MaskedTextBoxTimeFrom.Enabled = Me.CheckBoxAllDay.Checked = False
		MaskedTextBoxTimeTo.Enabled = Me.CheckBoxAllDay.Checked = False
		If RadioButtonFullScreen.Checked = True Then
			NumericUpDownLeft.Enabled = False
			NumericUpDownTop.Enabled = False
			NumericUpDownWidth.Enabled = False
			NumericUpDownHeight.Enabled = False
		ElseIf RadioButtonManualSize.Checked = True Then
			NumericUpDownLeft.Enabled = True
			NumericUpDownTop.Enabled = True
			NumericUpDownWidth.Enabled = True
			NumericUpDownHeight.Enabled = True
		End If
	End Sub

	''' <summary>
	''' Turning All day off moves the focus to the start time so the user can type at once.
	''' </summary>
	Private Sub CheckBoxAllDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAllDay.CheckedChanged
		SetControls()
		If CheckBoxAllDay.Checked = False Then
			If MaskedTextBoxTimeFrom.Enabled = True Then
				MaskedTextBoxTimeFrom.Focus()
			End If
		End If
	End Sub

    ''' <summary>
    ''' Each failed check shows a message, sets the form's DialogResult to None so the click does
    ''' not close the dialog with a result, and exits. When every check passes, nothing here changes
    ''' the result.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try

            If ComboBoxPlayer.SelectedIndex = -1 Then
                MsgBox("No player selected.", MsgBoxStyle.Exclamation, ccProgramName)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

            ' Size values are checked only in manual mode, because full screen does not use them.
            If RadioButtonManualSize.Checked Then

                If NumericUpDownLeft.Value < 0 Then
                    MsgBox("Left position must be greater or equal to 0.", MsgBoxStyle.Exclamation, ccProgramName)
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If

                If NumericUpDownTop.Value < 0 Then
                    MsgBox("Top position must be greater or equal to 0.", MsgBoxStyle.Exclamation, ccProgramName)
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If

                If NumericUpDownWidth.Value < 0 Then
                    MsgBox("Width position must be greater or equal to 0.", MsgBoxStyle.Exclamation, ccProgramName)
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If

                If NumericUpDownHeight.Value < 0 Then
                    MsgBox("Height position must be greater or equal to 0.", MsgBoxStyle.Exclamation, ccProgramName)
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If

            End If

            ' The two pickers are compared as full DateTime values, so equal dates pass.
            If DateTimePickerDateTo.Value < DateTimePickerDateFrom.Value Then
                MsgBox("Date from must be before Date to.", MsgBoxStyle.Exclamation, ccProgramName)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

            ' The times are parsed only when All day is off; All day ignores the disabled boxes'
            ' text.
            If CheckBoxAllDay.Checked = False Then
                Dim aDateTimeFrom As DateTime
                aDateTimeFrom = CDate(MaskedTextBoxTimeFrom.Text)
                Dim aTimeFrom As New TimeSpan(aDateTimeFrom.Hour, aDateTimeFrom.Minute, aDateTimeFrom.Second)
                Dim aDateTimeTo As DateTime
                aDateTimeTo = CDate(MaskedTextBoxTimeTo.Text)
                Dim aTimeTo As New TimeSpan(aDateTimeTo.Hour, aDateTimeTo.Minute, aDateTimeTo.Second)
                ' An end time earlier than the start time is rejected. For example, 18:00 to 08:00
                ' fails, while equal times such as 00:00 to 00:00 pass.
                If aTimeTo < aTimeFrom And Not (aTimeFrom = New TimeSpan(0, 0, 0) And aTimeFrom = aTimeTo) Then
                    MsgBox("Start time must be before End time.", MsgBoxStyle.Exclamation, ccProgramName)
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            End If
            ' At least one weekday must be ticked, whichever culture order the boxes follow.
            If CheckBoxDay1.Checked = False And CheckBoxDay2.Checked = False And CheckBoxDay3.Checked = False And CheckBoxDay4.Checked = False And CheckBoxDay5.Checked = False And CheckBoxDay6.Checked = False And CheckBoxDay7.Checked = False Then
                MsgBox("There are no days of the week selected. Choose at least one.", MsgBoxStyle.Exclamation, ccProgramName)
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
        Catch ex As Exception
            If Not ex Is Nothing Then
                MsgBox("Error occured: " & ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
                Me.DialogResult = Windows.Forms.DialogResult.None
            End If
        End Try
    End Sub

	''' <summary>
	''' Sets the defaults for a new assignment. Both dates start as today, the end date is extended
	''' by _DefaultAllocationPeriod, the times are set to 08:00 to 18:00 and every day is ticked.
	''' </summary>
	Public Sub New()
		' This call is required by the Windows Form Designer.
		InitializeComponent()
		Me.DateTimePickerDateFrom.Value = Now.Date
		Me.DateTimePickerDateTo.Value = Now.Date
		' A value that matches no case leaves the end date at today. Infinitive uses the fixed
		' date 31 December 2100.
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
				Me.DateTimePickerDateTo.Value = New DateTime(2100, 12, 31)
		End Select
		Me.MaskedTextBoxTimeFrom.Text = "08:00"
		Me.MaskedTextBoxTimeTo.Text = "18:00"
		' Labels the boxes in the culture's week order. When Monday is the first day, Day1 shows
		' Monday's name and Day7 shows Sunday's; otherwise Day1 shows Sunday's. The getter and
		' setter use the same mapping.
		Dim aFirstDay As FirstDayOfWeek = If(Globalization.DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek = DayOfWeek.Monday, FirstDayOfWeek.Monday, FirstDayOfWeek.Sunday)
		Me.CheckBoxDay1.Text = WeekdayName(1, , aFirstDay)
		Me.CheckBoxDay2.Text = WeekdayName(2, , aFirstDay)
		Me.CheckBoxDay3.Text = WeekdayName(3, , aFirstDay)
		Me.CheckBoxDay4.Text = WeekdayName(4, , aFirstDay)
		Me.CheckBoxDay5.Text = WeekdayName(5, , aFirstDay)
		Me.CheckBoxDay6.Text = WeekdayName(6, , aFirstDay)
		Me.CheckBoxDay7.Text = WeekdayName(7, , aFirstDay)
		Me.CheckBoxDay1.Checked = True
		Me.CheckBoxDay2.Checked = True
		Me.CheckBoxDay3.Checked = True
		Me.CheckBoxDay4.Checked = True
		Me.CheckBoxDay5.Checked = True
		Me.CheckBoxDay6.Checked = True
		Me.CheckBoxDay7.Checked = True
		' Makes the enabled state match the defaults just set.
		SetControls()
	End Sub

	''' <summary>
	''' Moves the caret to the start of the box when it gets focus, so typing begins at the first
	''' character of the time.
	''' </summary>
	Private Sub MaskedTextBoxTimeFrom_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTimeFrom.GotFocus
		MaskedTextBoxTimeFrom.SelectionStart = 0
	End Sub

	''' <summary>
	''' Only warns when the text cannot be parsed as a time. e.Cancel is not set, so focus can still
	''' leave the box, and btnOK parses the text again.
	''' </summary>
	Private Sub MaskedTextBoxTimeFrom_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MaskedTextBoxTimeFrom.Validating
		Try
			Dim aDateTime As Date
			aDateTime = CDate(MaskedTextBoxTimeFrom.Text)
		Catch ex As Exception
			MsgBox("Start time is invalid.", MsgBoxStyle.Exclamation, ccProgramName)
		End Try
	End Sub

	Private Sub MaskedTextBoxTimeTo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTimeTo.GotFocus
		MaskedTextBoxTimeTo.SelectionStart = 0
	End Sub

	''' <summary>
	''' Works like the start-time check, but for the end time.
	''' </summary>
	Private Sub MaskedTextBoxTimeTo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MaskedTextBoxTimeTo.Validating
		Try
			Dim aDateTime As Date
			aDateTime = CDate(MaskedTextBoxTimeTo.Text)
		Catch ex As Exception
			MsgBox("End time is invalid.", MsgBoxStyle.Exclamation, ccProgramName)
		End Try
	End Sub

	''' <summary>
	''' Clicking either size-mode radio button refreshes which coordinate boxes are enabled.
	''' </summary>
	Private Sub RadioButtonFullScreen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonFullScreen.Click
		SetControls()
	End Sub

	Private Sub RadioButtonManualSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonManualSize.Click
		SetControls()
	End Sub

End Class
