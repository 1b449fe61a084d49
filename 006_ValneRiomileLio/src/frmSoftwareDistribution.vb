''' <summary>
''' A five-page wizard that copies files from a chosen folder to selected players and then restarts
''' those players. _index holds the current page, and SetControls maps it to the visible tab and the
''' button states. Picking a folder fills the page 3 file list by a recursive scan. Entering page 4
''' rebuilds the list of live players, and showing page 5 builds a report table. btnRun copies the
''' checked files and players into sorted lists and starts the BackgroundWorker, which sends every
''' file to each player, pauses, waits up to 20 seconds and restarts the players, updating progress
''' and report rows on the UI thread through StepProgress and SetRowItem. When the worker finishes,
''' the Run button turns into Close and, unless the run was cancelled, Completed shows a summary
''' with the error count.
''' </summary>
Public Class frmSoftwareDistribution
  ''' <summary>
  ''' Current wizard page, 1-based; SetControls selects tab _index - 1, so page 1 shows tab 0.
  ''' </summary>
  Private _index As Integer = 1
  ''' <summary>
  ''' Full paths of the checked files, each stored as both key and value; filled by btnRun_Click and
  ''' read by the worker.
  ''' </summary>
  Private _htfiles As SortedList
  ''' <summary>
  ''' Checked player names keyed by themselves, so the worker visits players in sorted key order;
  ''' SortedList.Add throws if two checked entries have the same name.
  ''' </summary>
  Private _htcomputers As SortedList
  ''' <summary>
  ''' Report table with one row per checked player, rebuilt every time page 5 is shown.
  ''' </summary>
  Private _dt As DataTable
  ''' <summary>
  ''' Keeps Completed from being raised twice; DoWork resets it at the start of each run.
  ''' </summary>
  Private _completionSignaled As Boolean = False
  ''' <summary>
  ''' Counts exceptions in the transfer phase, at most one per player, because an exception ends
  ''' that player's file loop; restart failures are not counted.
  ''' </summary>
  Private _nbrErrors As Double
  ''' <summary>
  ''' Copy of the folder text taken before the worker starts, so the worker can strip this prefix
  ''' without reading the text box.
  ''' </summary>
  Private _folder As String

  Private Const ccCloseText As String = "Close"

  Public Players As Collection
  Public Server As ValneRio.MileLio.Server
  Public ParentObject As frmMain

  Private Event Completed()

  Private Sub frmSoftwareDistribution_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    ' If the icon file is missing or cannot be loaded, the error is skipped and the form still
    ' loads.
    On Error Resume Next

    'Icon
    Dim strIcon As String = Reflection.Assembly.GetExecutingAssembly.Location
    strIcon = IO.Path.GetDirectoryName(strIcon) & "\icon.ico"
    If IO.File.Exists(strIcon) Then Me.Icon = New System.Drawing.Icon(strIcon)

    'Set labels
    lblP1Intro.Text = "Before you start distributing new software to your players, you should first install the software on a test computer. There you have to make sure that all functionalities are working. " & vbCrLf & vbCrLf & "After that you can use this wizard to distribute the new software version to all your players. " & vbCrLf & vbCrLf & "The receiving player needs to run with the proper administrative rights otherwise the installation will fail. " & vbCrLf & vbCrLf & "After the installation a restart of the software is executed."

    chkAgree.Text = "I agree with the statement above."
    lblP2Intro.Text = "Select the folder that contains the new software version."
    lblP2SelectFolder.Text = "Folder:"
    lblP3Intro.Text = "Verify the files you want to distribute. Configuration files are best excluded."
    lblP4Intro.Text = "Select the computer(s) you want to distribute to."
    lblP5Intro.Text = "Execution report."

    ' Without this, CancelAsync in btnCancel_Click would throw; the worker polls
    ' CancellationPending between files, pauses and players.
    BackgroundWorker1.WorkerSupportsCancellation = True

    SetControls()

  End Sub

  Private Sub SetControls()
    WizardTabControl1.SelectedIndex = _index - 1
    Select Case _index
      Case 1
        btnCancel.Enabled = True
        btnBack.Enabled = False
        btnNext.Enabled = chkAgree.Checked
        btnRun.Enabled = False
      Case 2
        btnCancel.Enabled = True
        btnBack.Enabled = True
        ' Next needs a folder that is filled in and exists; both operands are evaluated because
        ' And does not short-circuit.
        btnNext.Enabled = txtP2SelectedFolder.Text.Length > 0 And IO.Directory.Exists(txtP2SelectedFolder.Text)
        btnRun.Enabled = False
      Case 3
        btnCancel.Enabled = True
        btnBack.Enabled = True
        btnNext.Enabled = chlbP3Files.CheckedIndices.Count > 0
        btnRun.Enabled = False
      Case 4
        btnCancel.Enabled = True
        btnBack.Enabled = True
        btnNext.Enabled = chlbP4SelectedPlayers.CheckedIndices.Count > 0
        btnRun.Enabled = False
      Case 5
        ' Data table init.
        _dt = New DataTable
        _dt.Columns.Add("Player", GetType(System.String))
        _dt.Columns.Add("Status", GetType(System.String))
        _dt.Columns.Add("Errors", GetType(System.String))
        Dim dr As DataRow
        For ctr As Integer = 0 To chlbP4SelectedPlayers.CheckedIndices.Count - 1
          dr = _dt.NewRow
          dr("Player") = chlbP4SelectedPlayers.Items(chlbP4SelectedPlayers.CheckedIndices(ctr)).ToString
          dr("Status") = ""
          dr("Errors") = ""
          _dt.Rows.Add(dr)
        Next
        DataGridView1.DataSource = _dt
        ' Column indexes follow the order of the Columns.Add calls above: Player, Status, Errors.
        DataGridView1.Columns(0).Width = 200
        DataGridView1.Columns(1).Width = 200
        DataGridView1.Columns(2).Width = 300
        ' Progress init.
        ProgressBar1.Value = 0
        ' Buttons.
        btnCancel.Enabled = True
        btnBack.Enabled = True
        btnNext.Enabled = False
        btnRun.Enabled = True
    End Select
  End Sub

  Private Sub chkAgree_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAgree.CheckedChanged
    SetControls()
  End Sub

  Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
    ' CancelAsync only raises the flag that the worker checks; the dialog then closes with Cancel.
    BackgroundWorker1.CancelAsync()
    Me.DialogResult = DialogResult.Cancel
  End Sub

  Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
    _index -= 1
    SetControls()
  End Sub

  Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
    _index += 1
    ' Page 4 is being entered, so the player list is rebuilt from Players and any earlier checks
    ' are lost.
    If _index = 4 Then
      ' Load the available players (they could have changed).
      chlbP4SelectedPlayers.Items.Clear()
      Dim p As ValneRio.MileLio.Server.Player
      For Each p In Players
        If ParentObject.PlayerIsAlive(p.Name) Then
          chlbP4SelectedPlayers.Items.Add(p.Name, False)
        End If
      Next
    End If
    SetControls()
  End Sub

  Private Sub btnP2Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP2Browse.Click
    Dim f As New OpenDirectoryDialog
    Select Case f.ShowBrowser
      Case Windows.Forms.DialogResult.OK
        ' Only a different path is written, and writing it is what starts the rescan in
        ' txtP2SelectedFolder_TextChanged.
        If txtP2SelectedFolder.Text <> f.Path Then
          txtP2SelectedFolder.Text = f.Path
        End If
    End Select
  End Sub

  ''' <summary>
  ''' Adds every file under di, depth-first with files before subfolders, as a path relative to
  ''' Path; for example, Path "C:\App" and file "C:\App\bin\a.dll" give "\bin\a.dll". Files ending
  ''' in .xml are added unchecked and all others checked.
  ''' </summary>
  Private Sub AddFilesFound(ByVal Path As String, ByVal di As IO.DirectoryInfo)
    Dim di2 As IO.DirectoryInfo
    Dim fi As IO.FileInfo
    For Each fi In di.GetFiles
      ' Keeps the form responsive while large folder trees are scanned.
      Application.DoEvents()
      If fi.Extension.ToLower = ".xml" Then
        chlbP3Files.Items.Add(Mid$(fi.FullName, Len(Path) + 1), False)
      Else
        chlbP3Files.Items.Add(Mid$(fi.FullName, Len(Path) + 1), True)
      End If
    Next
    For Each di2 In di.GetDirectories
      AddFilesFound(Path, di2)
    Next
  End Sub

  Private Sub btnP3Select_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP3Select.Click
    Me.Cursor = Windows.Forms.Cursors.WaitCursor
    For ctr As Integer = 0 To chlbP3Files.Items.Count - 1
      chlbP3Files.SetItemChecked(ctr, True)
    Next
    Me.Cursor = Windows.Forms.Cursors.Default
    SetControls()
  End Sub

  Private Sub btnP3Deselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP3Deselect.Click
    Me.Cursor = Windows.Forms.Cursors.WaitCursor
    For ctr As Integer = 0 To chlbP3Files.Items.Count - 1
      chlbP3Files.SetItemChecked(ctr, False)
    Next
    Me.Cursor = Windows.Forms.Cursors.Default
    SetControls()
  End Sub

  Private Sub btnP4Select_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP4Select.Click
    Me.Cursor = Windows.Forms.Cursors.WaitCursor
    For ctr As Integer = 0 To chlbP4SelectedPlayers.Items.Count - 1
      chlbP4SelectedPlayers.SetItemChecked(ctr, True)
    Next
    Me.Cursor = Windows.Forms.Cursors.Default
    SetControls()
  End Sub

  Private Sub btnP4Deselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnP4Deselect.Click
    Me.Cursor = Windows.Forms.Cursors.WaitCursor
    For ctr As Integer = 0 To chlbP4SelectedPlayers.Items.Count - 1
      chlbP4SelectedPlayers.SetItemChecked(ctr, False)
    Next
    Me.Cursor = Windows.Forms.Cursors.Default
    SetControls()
  End Sub

  Private Sub chlbP3Files_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chlbP3Files.ItemCheck
    ' ItemCheck fires before the new state is applied, so CheckedIndices does not yet include this
    ' item; this enables Next on the first check, when SetControls would still see zero.
    If chlbP3Files.CheckedIndices.Count = 0 And e.NewValue = CheckState.Checked Then
      btnNext.Enabled = True
    End If
  End Sub
  
  Private Sub chlbP3Files_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chlbP3Files.SelectedValueChanged
    SetControls()
  End Sub

  Private Sub chlbP4SelectedPlayers_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chlbP4SelectedPlayers.ItemCheck
    If chlbP4SelectedPlayers.CheckedIndices.Count = 0 And e.NewValue = CheckState.Checked Then
      btnNext.Enabled = True
    End If
  End Sub

  Private Sub chlbP4SelectedPlayers_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chlbP4SelectedPlayers.SelectedValueChanged
    SetControls()
  End Sub

  Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click

    Dim ctr As Integer

    ' After a run, btnRun acts as the Close button, which ends the dialog as Cancel does.
    If btnRun.Text = ccCloseText Then
      Me.DialogResult = DialogResult.Cancel
    Else

      ' Back and Run stay disabled for the whole run; RunWorkerCompleted enables Run again, now
      ' labelled Close.
      btnRun.Enabled = False
      btnBack.Enabled = False

      ' Progress bar init.
      ProgressBar1.Minimum = 0
      ProgressBar1.Value = 0
      ' Maximum equals files × players, plus 5 pause steps per player, plus one restart step per
      ' player, plus 20 final-wait steps; for example, 10 files and 3 players give 30 + 15 + 3 +
      ' 20 = 68.
      ProgressBar1.Maximum = chlbP3Files.CheckedIndices.Count * chlbP4SelectedPlayers.CheckedIndices.Count
      ProgressBar1.Maximum = ProgressBar1.Maximum + chlbP4SelectedPlayers.CheckedIndices.Count * 5
      ProgressBar1.Maximum = ProgressBar1.Maximum + chlbP4SelectedPlayers.CheckedIndices.Count + 20

      ' Add files to be shifted.
      _htfiles = New SortedList
      For ctr = 0 To chlbP3Files.CheckedIndices.Count - 1
        ' Joins the folder text and the relative item, for example "C:\App" + "\bin\a.dll" gives
        ' "C:\App\bin\a.dll".
        _htfiles.Add(txtP2SelectedFolder.Text & chlbP3Files.Items.Item(chlbP3Files.CheckedIndices(ctr)).ToString, txtP2SelectedFolder.Text & chlbP3Files.Items.Item(chlbP3Files.CheckedIndices(ctr)).ToString)
      Next

      ' Add computers to be shifted.
      _htcomputers = New SortedList
      For ctr = 0 To chlbP4SelectedPlayers.CheckedIndices.Count - 1
        _htcomputers.Add(chlbP4SelectedPlayers.Items.Item(chlbP4SelectedPlayers.CheckedIndices(ctr)).ToString, chlbP4SelectedPlayers.Items.Item(chlbP4SelectedPlayers.CheckedIndices(ctr)).ToString)
      Next

      ' Start thread & return.
      _folder = txtP2SelectedFolder.Text
      BackgroundWorker1.RunWorkerAsync()

    End If
  End Sub

  Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
    Dim drc As DataRow
    Dim ctr As Integer
    Try
      Dim ecomputers As IEnumerator = _htcomputers.GetEnumerator
      Dim efiles As IEnumerator = _htfiles.GetEnumerator
      _completionSignaled = False
      _nbrErrors = 0
      While ecomputers.MoveNext AndAlso Not BackgroundWorker1.CancellationPending
        Try
          ' Finds the player's report row by name; the name passes through QuoteSafe before it
          ' goes inside the single-quoted filter.
          drc = _dt.Select("Player='" & QuoteSafe(ecomputers.Current.value) & "'")(0)
          ' Rewinds the shared file enumerator so each player receives the full file list.
          efiles.Reset()
          While efiles.MoveNext AndAlso Not BackgroundWorker1.CancellationPending
            SetRowItem(drc, "Status", "Transferring " & efiles.Current.value)
            Dim fi As New IO.FileInfo(efiles.Current.value)
            ' The whole file is read into memory with a single Read call and passed to PutFile as
            ' one buffer.
            Dim fs As IO.FileStream = fi.OpenRead
            Dim Length As Long = fs.Length
            Dim buffer(Length - 1) As Byte
            fs.Read(buffer, 0, Length)
            fs.Close()
            ' The remote path is the local path minus the folder prefix and any leading
            ' separators; for example, "C:\App\bin\a.dll" with folder "C:\App" gives "bin\a.dll".
            Server.PutFile(_clientid, ecomputers.Current.value, Mid$(efiles.Current.value, Len(_folder) + 1).TrimStart(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar), buffer)
            StepProgress(1)
          End While
          ' A cancel during the file loop skips this player's pause and its Completed status.
          If BackgroundWorker1.CancellationPending Then Exit While
          ' Pauze.
          For ctr1 As Integer = 1 To 5
            System.Threading.Thread.Sleep(1000)
            StepProgress(1)
          Next
          SetRowItem(drc, "Status", "Completed")
          ' An error text already in the row is kept; "None" is written only when the field is
          ' empty.
          If drc.Item("Errors") = "" Then SetRowItem(drc, "Errors", "None")
        Catch ex As Exception
          ' Any failure ends the remaining files for this player, and the loop moves on to the
          ' next player.
          _nbrErrors += 1
          ' Add to progress bar.
          ctr = _htfiles.Count - 1
          ' The jump is applied only while it stays within Maximum, and the completion handler fills the
          ' bar anyway.
          StepProgress(ctr + 10)
          ' The error is appended after " - " and prefixed with the path of the file that was
          ' current at the time.
          SetRowItem(drc, "Status", "")
          If drc.Item("Errors") = "" Then
            SetRowItem(drc, "Errors", efiles.Current.value & ": " & ex.Message)
          Else
            SetRowItem(drc, "Errors", drc.Item("Errors") & " - " & efiles.Current.value & ": " & ex.Message)
          End If
        End Try
      End While
      ' Pauze 20 seconds or until the clients all are restarted.
      For ctr1 As Integer = 1 To 20
        ' This waits the full 20 seconds unless the run is cancelled.
        If BackgroundWorker1.CancellationPending Then Exit For
        System.Threading.Thread.Sleep(1000)
        StepProgress(1)
      Next
      ' Restart players.
      ecomputers.Reset()
      While ecomputers.MoveNext AndAlso Not BackgroundWorker1.CancellationPending
        Try
          drc = _dt.Select("Player='" & QuoteSafe(ecomputers.Current.value) & "'")(0)
          Server.RestartPlayer(_clientid, ecomputers.Current.value)
          StepProgress(1)
        Catch ex As Exception
          SetRowItem(drc, "Status", "")
          If drc.Item("Errors") = "" Then
            SetRowItem(drc, "Errors", ex.Message)
          Else
            SetRowItem(drc, "Errors", drc.Item("Errors") & " - " & ex.Message)
          End If
        End Try
      End While

    Catch ex As Exception
      ' A negative step fills the bar before the message is shown.
      StepProgress(-1)
      MsgBox(ex.Message)
    Finally
      ' RunWorkerCompleted receives this as e.Cancelled, which suppresses the summary.
      e.Cancel = BackgroundWorker1.CancellationPending
    End Try
  End Sub

  Private Delegate Sub StepProgressDelegate(ByVal steps As Integer)
  Private Delegate Sub SetRowItemDelegate(ByVal drc As DataRow, ByVal column As String, ByVal value As String)

  Private Sub StepProgress(ByVal steps As Integer)
    ' Calls from the worker thread are passed to the UI thread; Invoke blocks the worker until the
    ' update has been applied.
    If Me.InvokeRequired Then
      Me.Invoke(New StepProgressDelegate(AddressOf StepProgress), steps)
    ElseIf steps < 0 Then
      ProgressBar1.Value = ProgressBar1.Maximum
    ElseIf ProgressBar1.Value + steps <= ProgressBar1.Maximum Then
      ProgressBar1.Value += steps
    End If
  End Sub

  Private Sub SetRowItem(ByVal drc As DataRow, ByVal column As String, ByVal value As String)
    If Me.InvokeRequired Then
      Me.Invoke(New SetRowItemDelegate(AddressOf SetRowItem), drc, column, value)
    Else
      ' The row belongs to the table bound to DataGridView1, so it is changed on the UI thread.
      drc.Item(column) = value
    End If
  End Sub

  Private Sub txtP2SelectedFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtP2SelectedFolder.TextChanged
    Dim di As IO.DirectoryInfo
    ' The file list is rescanned only for an existing folder; otherwise it keeps its old items and
    ' page 2 blocks Next.
    If IO.Directory.Exists(txtP2SelectedFolder.Text) Then
      Me.Cursor = Cursors.WaitCursor
      chlbP3Files.Items.Clear()
      di = New IO.DirectoryInfo(txtP2SelectedFolder.Text)
      AddFilesFound(txtP2SelectedFolder.Text, di)
      Me.Cursor = Cursors.Default
    End If
    SetControls()
  End Sub

  Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
    ' The bar is filled whatever steps were skipped or dropped during the run.
    ProgressBar1.Value = ProgressBar1.Maximum
    btnCancel.Enabled = False
    ' From now on a click on btnRun ends the dialog, through the ccCloseText check in
    ' btnRun_Click.
    btnRun.Text = ccCloseText
    btnRun.Enabled = True
    ' No summary is shown after a cancel, or if completion was already signalled.
    If _completionSignaled OrElse e.Cancelled Then
      Exit Sub
    Else
      _completionSignaled = True
      RaiseEvent Completed()
    End If
  End Sub

  Private Sub frmSoftwareDistribution_Completed() Handles Me.Completed
    Beep()
    ' _nbrErrors counts failed transfer phases, not individual files or failed restarts.
    If _nbrErrors = 0 Then
      MsgBox("Distribution completed without errors.", MsgBoxStyle.OkOnly, ccProgramName)
    Else
      MsgBox("Distribution completed with " & _nbrErrors & " error(s). Check the distribution log.", MsgBoxStyle.OkOnly, ccProgramName)
    End If
  End Sub

End Class
