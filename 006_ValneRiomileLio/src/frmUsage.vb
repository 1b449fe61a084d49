' Lets the user pick players, playlist types and a date range, then fetches usage rows from the
' parent form's server connection and shows them in a grid, optionally merging back-to-back rows
' into longer periods. The Players property must be set before retrieving, because it fills the
' player list and retrieval sizes its name array from the stored collection. SetControls is re-run
' after every check change, so Retrieve is enabled only while at least one player and one type are
' checked. The _Retrieving flag stops Retrieve and Clear from acting while a retrieval is in
' progress. The table shown in the grid, whether raw or consolidated, is what Export writes to
' XML.
Imports System.Globalization

Public Class frmUsage

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Collection handed in through Players; ButtonRetrieve_Click uses its Count to size the array
    ''' of selected names.
    ''' </summary>
    Private _Players As Collection
    ''' <summary>
    ''' True from the start of a retrieval until its Finally block, so Retrieve and Clear ignore
    ''' clicks in that window.
    ''' </summary>
    Private _Retrieving As Boolean
    Public Server As ValneRio.MileLio.Server
    ''' <summary>
    ''' Owning form; retrieval calls GetUsage on its _server member.
    ''' </summary>
    Public ParentObject As frmMain

    ''' <summary>
    ''' Stores the collection and adds each player's Name to the checklist unchecked, so a player
    ''' must be checked before Retrieve is enabled.
    ''' </summary>
    Public WriteOnly Property Players() As Collection
        Set(ByVal value As Collection)
            _Players = value
            Dim p As Server.Player

            For Each p In value
                Me.CheckedListBoxPlayers.Items.Add(p.Name, False)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Checks all five playlist types and presets the date pickers; errors are ignored through On
    ''' Error Resume Next.
    ''' </summary>
    Private Sub frmUsage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Dim FirstOfMonth As Date
        Dim LastOfMonth As Date

        Me.CheckedListBoxPlaylistTypes.SetItemCheckState(0, CheckState.Checked)
        Me.CheckedListBoxPlaylistTypes.SetItemCheckState(1, CheckState.Checked)
        Me.CheckedListBoxPlaylistTypes.SetItemCheckState(2, CheckState.Checked)
        Me.CheckedListBoxPlaylistTypes.SetItemCheckState(3, CheckState.Checked)
        Me.CheckedListBoxPlaylistTypes.SetItemCheckState(4, CheckState.Checked)

        FirstOfMonth = Today

        FirstOfMonth = FirstOfMonth.AddMonths(-1)
        ' On day 17, subtracting 16 days moves back to day 1, so the start becomes the first day
        ' of the previous month.
        FirstOfMonth = FirstOfMonth.AddDays(-FirstOfMonth.Day + 1)
        Me.DateTimePickerStart.Value = FirstOfMonth

        ' One month past that first day, minus one day, is the last day of the previous month.
        LastOfMonth = FirstOfMonth.AddMonths(1)
        LastOfMonth = LastOfMonth.AddDays(-1)
        Me.DateTimePickerEnd.Value = LastOfMonth

        ' These assignments run last, so the pickers end up showing yesterday to today rather than
        ' the previous month.
        Me.DateTimePickerStart.Value = DateAndTime.Today.AddDays(-1)
        Me.DateTimePickerEnd.Value = DateAndTime.Today

    End Sub

    ''' <summary>
    ''' Enables Retrieve only when both checklists have at least one checked item; each loop exits
    ''' at the first checked entry.
    ''' </summary>
    Private Sub SetControls()
        Dim CheckedPlayer As Boolean
        Dim CheckedPlaylistType As Boolean

        For Idx As Integer = 0 To (Me.CheckedListBoxPlayers.Items.Count - 1)
            If Me.CheckedListBoxPlayers.GetItemCheckState(Idx) = CheckState.Checked Then
                CheckedPlayer = True
                Exit For
            End If
        Next

        For Idx As Integer = 0 To (Me.CheckedListBoxPlaylistTypes.Items.Count - 1)
            If Me.CheckedListBoxPlaylistTypes.GetItemCheckState(Idx) = CheckState.Checked Then
                CheckedPlaylistType = True
                Exit For
            End If
        Next

        If CheckedPlayer And CheckedPlaylistType Then
            Me.ButtonRetrieve.Enabled = True
        Else
            Me.ButtonRetrieve.Enabled = False
        End If


    End Sub

    Private Sub ButtonSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectAll.Click
        For Idx As Integer = 0 To (Me.CheckedListBoxPlayers.Items.Count - 1)
            Me.CheckedListBoxPlayers.SetItemCheckState(Idx, CheckState.Checked)
        Next
        SetControls()
    End Sub

    Private Sub ButtonDeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDeselectAll.Click
        For Idx As Integer = 0 To (Me.CheckedListBoxPlayers.Items.Count - 1)
            Me.CheckedListBoxPlayers.SetItemCheckState(Idx, CheckState.Unchecked)
        Next
        SetControls()
    End Sub

    ''' <summary>
    ''' Ignored during a retrieval; otherwise empties the grid and disables Export, since there is
    ''' no table left to write.
    ''' </summary>
    Private Sub ButtonClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClear.Click
        If _Retrieving Then Exit Sub
        DataGridView1.DataSource = Nothing
        Me.ButtonExport.Enabled = False
    End Sub

    ''' <summary>
    ''' Fetches usage for the checked players and types. When Consolidate is ticked, it also merges
    ''' rows that follow on directly from each other and shows progress while doing so.
    ''' </summary>
    Private Sub ButtonRetrieve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRetrieve.Click
        Dim Idx As Integer
        Dim Players() As String
        Dim PlaylistTypes() As Double
        Dim dc As DataColumn
        Dim dt As DataTable
        Dim i As Double
        Dim ConsolidatedTable As DataTable

        If _Retrieving Then Exit Sub
        _Retrieving = True
        Try
            If Me.CheckBoxConsolidate.Checked Then
                ' Display progress
                Me.ProgressBarOverall.Minimum = 0
                Me.ProgressBarOverall.Maximum = 2
                Me.ProgressBarOverall.Value = Me.ProgressBarOverall.Minimum
                Me.PanelProcessing.Visible = True
                Me.PanelProcessing.Refresh()

                ' Status updates
                Me.LabelRunningStatus.Text = "Retrieving information from server..."
                Me.LabelRunningStatus.Refresh()
            End If

            ' Change cursor to indicate a long running process
            Me.Cursor = Cursors.WaitCursor

            ' Reset data grid
            Me.DataGridView1.DataSource = Nothing

            ' Load parameters
            ReDim Players(_Players.Count)
            ReDim PlaylistTypes(Me.CheckedListBoxPlaylistTypes.Items.Count - 1)
            i = 0
            For Idx = 0 To (Me.CheckedListBoxPlayers.Items.Count - 1)
                If Me.CheckedListBoxPlayers.GetItemCheckState(Idx) = CheckState.Checked Then
                    Players(i) = Me.CheckedListBoxPlayers.Items(Idx)
                    i = i + 1
                End If
            Next
            ' Each checked list position is stored as a type code: positions 0 to 4 give codes 1,
            ' 2, 4, 3 and 5. Unchecked positions stay 0. These codes match the labels in the
            ' computed column below.
            If Me.CheckedListBoxPlaylistTypes.GetItemCheckState(0) = CheckState.Checked Then
                PlaylistTypes(0) = 1
            End If
            If Me.CheckedListBoxPlaylistTypes.GetItemCheckState(1) = CheckState.Checked Then
                PlaylistTypes(1) = 2
            End If
            If Me.CheckedListBoxPlaylistTypes.GetItemCheckState(2) = CheckState.Checked Then
                PlaylistTypes(2) = 4
            End If
            If Me.CheckedListBoxPlaylistTypes.GetItemCheckState(3) = CheckState.Checked Then
                PlaylistTypes(3) = 3
            End If
            If Me.CheckedListBoxPlaylistTypes.GetItemCheckState(4) = CheckState.Checked Then
                PlaylistTypes(4) = 5
            End If

            dt = ParentObject._server.GetUsage(_clientid, Players, PlaylistTypes, Me.DateTimePickerStart.Value, Me.DateTimePickerEnd.Value)
            If Me.CheckBoxConsolidate.Checked Then
                Me.ProgressBarOverall.Value = Me.ProgressBarOverall.Value + 1
            End If

            ' Computed column that turns the numeric Type into a readable label, with 'Unknown'
            ' for any other code. It is appended after the server's columns, so the column indexes
            ' used below are not affected.
            dc = New DataColumn("Playlist type", GetType(String), "IIf([Type]=1,'Video playlist',IIf([Type]=2,'Audio playlist',IIf([Type]=3,'Video signal',IIf([Type]=4,'Ticker',IIf([Type]=5,'Streaming video','Unknown')))))")
            dt.Columns.Add(dc)

            If Me.CheckBoxConsolidate.Checked Then
                ' Clone copies only the schema, so the consolidated table starts empty with the
                ' same columns, including the computed one.
                ConsolidatedTable = dt.Clone

                ' Status updates
                If Me.CheckBoxConsolidate.Checked Then
                    Me.ProgressBarSpecific.Minimum = 0
                    ' The specific bar runs from 0 to Count - 1 so that value n matches the loop
                    ' index; with no rows the maximum is held at 0.
                    If dt.Rows.Count = 0 Then
                        Me.ProgressBarSpecific.Maximum = 0
                    Else
                        Me.ProgressBarSpecific.Maximum = dt.Rows.Count - 1
                    End If
                    Me.ProgressBarSpecific.Value = Me.ProgressBarSpecific.Minimum
                End If

                Dim CurrentDataRow As DataRow
                Dim CurrentDataView As DataView

                For n As Integer = 0 To dt.Rows.Count - 1
                    ' Status updates
                    If Me.CheckBoxConsolidate.Checked Then
                        Me.ProgressBarSpecific.Value = n
                        Me.LabelRunningStatus.Text = "Consolidating information. Line " & CStr(n + 1) & " of " & dt.Rows.Count & ". "
                        Me.LabelRunningStatus.Refresh()
                    End If

                    ' Rows deleted because they were merged into an earlier row are skipped here.
                    If Not dt.Rows(n).RowState = DataRowState.Deleted Then

                        Dim strExpression As String
                        Dim PlayerName As String
                        Dim ItemName As String
                        Dim CurrentStartTimeZoneAdjusted As Date
                        Dim NextStartTimeZoneAdjusted As Date

                        CurrentDataRow = dt.Rows(n)
                        CurrentDataView = New DataView(dt)
                        ' Each row is compared only with later rows. The result is found by
                        ' filtering and sorting a view, not by scanning the table directly.
                        CurrentStartTimeZoneAdjusted = CDate(CurrentDataRow("Start"))
                        NextStartTimeZoneAdjusted = CurrentStartTimeZoneAdjusted.AddHours(6)
                        strExpression = ""

                        PlayerName = dt.Rows(n).Item("Player")
                        ItemName = dt.Rows(n).Item("Item")

                        ' Fix apostrophes
                        PlayerName = PlayerName.Replace("'", "''")
                        ItemName = ItemName.Replace("'", "''")

                        ' The filter selects rows with the same Type, Player and Item that start
                        ' later than this row. The date literal is written month first: month 3,
                        ' day 5, 14:07:09 and 45 ms becomes #3/5/<year> 14:7:9.045#.
                        strExpression = "" & _
                            "Type=" & (dt.Rows(n).Item("Type")) & " AND Player='" & modMain.QuoteSafe(PlayerName) & "'" & _
                            " AND Item='" & modMain.QuoteSafe(ItemName) & "'" & _
                            " AND Start > #" & _
                                CurrentStartTimeZoneAdjusted.Month & "/" & _
                                CurrentStartTimeZoneAdjusted.Day & "/" & _
                                CurrentStartTimeZoneAdjusted.Year & " " & _
                                CurrentStartTimeZoneAdjusted.Hour & ":" & _
                                CurrentStartTimeZoneAdjusted.Minute & ":" & _
                                CurrentStartTimeZoneAdjusted.Second & "." & _
                                Format(CurrentStartTimeZoneAdjusted.Millisecond, "000") & _
                            "# " & _
                            ""

                        ' The view is sorted by start and includes current rows only, so rows
                        ' already deleted by a merge are left out.
                        CurrentDataView = New DataView(dt, strExpression, "start", DataViewRowState.CurrentRows)

                        ' No later matching row means this row cannot be extended, so it is copied
                        ' as it is, unless it is in the Modified state.
                        If CurrentDataView.Count = 0 Then
                            ' This is a one-row period
                            If Not (CurrentDataRow.RowState = DataRowState.Modified) Then
                                ConsolidatedTable.ImportRow(CurrentDataRow)
                            End If

                        Else
                            ' Possible to consolidate
                            For Each drv As DataRowView In CurrentDataView
                                Dim dr As DataRow = drv.Row

                                ' Walks the later rows in start order. Each row whose Playlist and
                                ' Item match and whose Start equals the current Stop extends the
                                ' current row and is deleted. The first gap or mismatch ends the
                                ' chain. Example: 10:00–10:05 followed by 10:05–10:12 becomes
                                ' 10:00–10:12.
                                If CurrentDataRow("Playlist") = dr("Playlist") And _
                                    CurrentDataRow("Item") = dr("Item") And _
                                    CurrentDataRow("Stop") = dr("Start") Then
                                    CurrentDataRow("Stop") = dr("Stop")
                                    dr.Delete()
                                Else
                                    Exit For
                                End If
                            Next

                            ' The row is imported after the chain is walked, so its Stop already
                            ' holds the end of the last merged row.
                            ConsolidatedTable.ImportRow(CurrentDataRow)
                        End If
                    End If
                    ' Lets the form repaint and the progress bars update during a long
                    ' consolidation.
                    Application.DoEvents()
                Next

                ' Status updates
                If Me.CheckBoxConsolidate.Checked Then
                    Me.ProgressBarOverall.Value = Me.ProgressBarOverall.Maximum
                    Me.ProgressBarSpecific.Value = Me.ProgressBarSpecific.Maximum
                    Me.ProgressBarOverall.Refresh()
                    Me.ProgressBarSpecific.Refresh()
                    Me.LabelRunningStatus.Text = "Finished."
                    Me.LabelRunningStatus.Refresh()
                End If

                Me.DataGridView1.DataSource = ConsolidatedTable
            Else
                Me.DataGridView1.DataSource = dt
            End If

            ' Format datagrid
            DataGridView1.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            DataGridView1.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            DataGridView1.Columns(2).Visible = False
            DataGridView1.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            DataGridView1.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            DataGridView1.Columns(5).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            DataGridView1.Columns(6).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

            ' Shows both the date and the full time in the user's culture patterns, so times that
            ' differ only by seconds can be told apart.
            DataGridView1.Columns(4).DefaultCellStyle.Format = _
                DateTimeFormatInfo.CurrentInfo.ShortDatePattern & " " & _
                DateTimeFormatInfo.CurrentInfo.LongTimePattern
            DataGridView1.Columns(5).DefaultCellStyle.Format = _
                DateTimeFormatInfo.CurrentInfo.ShortDatePattern & " " & _
                DateTimeFormatInfo.CurrentInfo.LongTimePattern
            DataGridView1.Columns(4).HeaderText = "Start (UTC time)"
            DataGridView1.Columns(5).HeaderText = "Stop (UTC time)"

            Me.Cursor = Cursors.Default

            ' Make export button enabled
            Me.ButtonExport.Enabled = True

            ' Hide progress
            Me.PanelProcessing.Visible = False

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            If Me.CheckBoxConsolidate.Checked Then
                Me.LabelRunningStatus.Text = ""
                Me.LabelRunningStatus.Refresh()
            End If
            Me.ButtonExport.Enabled = False
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ccProgramName)
            ' Leaving here still runs the Finally block, which clears _Retrieving and hides the
            ' progress panel.
            Exit Sub

        Finally
            ' Runs on success and failure alike, so the status text, cursor, panel and retrieval
            ' flag are always reset.
            If Me.CheckBoxConsolidate.Checked Then
                Me.LabelRunningStatus.Text = ""
                Me.LabelRunningStatus.Refresh()
            End If
            Me.Cursor = Cursors.Default
            ' Hide progress
            Me.PanelProcessing.Visible = False
            _Retrieving = False
        End Try
    End Sub

    ''' <summary>
    ''' Selecting an item also re-runs SetControls, in addition to the deferred call made after a
    ''' check change.
    ''' </summary>
    Private Sub CheckedListBoxPlayers_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBoxPlayers.SelectedValueChanged
        SetControls()
    End Sub

    ''' <summary>
    ''' A single handler serves both checklists, because either one can change whether Retrieve
    ''' should be enabled.
    ''' </summary>
    Private Sub CheckedListBoxPlayers_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles CheckedListBoxPlayers.ItemCheck, CheckedListBoxPlaylistTypes.ItemCheck
        ' ItemCheck fires before the new state is stored, so the update runs afterwards.
        If Me.IsHandleCreated Then
            Me.BeginInvoke(New MethodInvoker(AddressOf SetControls))
        End If
    End Sub

    ''' <summary>
    ''' Writes the table currently bound to the grid to an XML file chosen by the user. It does
    ''' nothing if the dialog is cancelled or no table is bound.
    ''' </summary>
    Private Sub ButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExport.Click
        ' Export file
        Try
            Dim dt As DataTable

            Try
                With Me.SaveFileDialog1
                    .Title = "Export to file"
                    .Filter = "XML files (*.xml)|*.xml"

                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Me.Cursor = Cursors.WaitCursor
                        ' DataSource holds either the raw or the consolidated table, so the export
                        ' matches what the grid shows.
                        dt = Me.DataGridView1.DataSource

                        If Not (dt Is Nothing) Then
                            dt.WriteXml(.FileName)
                        End If
                    End If
                End With
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                ' The message is shown and the method returns; the outer Finally still restores
                ' the cursor.
                MsgBox("Failed to export file: " & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, ccProgramName)
                Exit Sub
            End Try
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Same purpose as the player list's handler: keeps the Retrieve button in step with the
    ''' playlist-type selection.
    ''' </summary>
    Private Sub CheckedListBoxPlaylistTypes_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBoxPlaylistTypes.SelectedValueChanged
        SetControls()
    End Sub
End Class
