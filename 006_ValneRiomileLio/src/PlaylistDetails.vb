''' <summary>
''' Edits a playlist's items: a list box shows one row per file or folder, and a keyed Collection of
''' PlaylistItemProperties holds each row's editable details. The PlaylistItems setter fills both
''' stores from server items, and the getter rebuilds server items from them in row order, so rows
''' and keys must stay aligned through every add, remove, move and clear. Selecting a row puts its
''' entry in the parent form's property grid. When that entry raises Changed, the row's text is
''' rewritten. Changed is raised to the host after edits, and BeginLoad/EndLoad bracket a bulk load
''' to mute some of those raises.
''' </summary>
Public Class PlaylistDetails
    Public ParentObject As frmMain
    Public Playlist As MileLio.Server.Playlist
    Public _playlistproperties As PlaylistProperties
    Public _playlistitems As Collection
    ''' <summary>
    ''' Keyed by 1-based row position as a string, so list row n is found under key CStr(n + 1);
    ''' every method that edits rows rekeys these entries to keep that match.
    ''' </summary>
    Public _itemproperties As New Collection
    ''' <summary>
    ''' Zero-based index of the selected row, or -1 when nothing is selected; written by the
    ''' SelectedIndexChanged handler and read by the move methods and the property-change handler.
    ''' </summary>
    Dim _currentitemindex As Double
    WithEvents _currentproperties As PlaylistItemProperties
    ''' <summary>
    ''' While True, the control-added/removed handlers and the property-change handler skip raising
    ''' Changed; the add, remove, move and clear paths raise it regardless.
    ''' </summary>
    Dim _loading As Boolean
    Public Sub BeginLoad()
        _loading = True
    End Sub
    Public Sub EndLoad()
        _loading = False
    End Sub
    Public Event Changed()
    Public Event ShowProperties()
    Public Property PlaylistItems() As Collection
        Get
            ' Items are built fresh on each read, so Sequence follows the current row order: the
            ' entry under key "2" always comes out with Sequence 2.
            Dim _returnvalue As New Collection
            For i As Integer = 1 To Me.ListBoxItems.Items.Count
                Dim _playlistitem As New MileLio.Server.PlaylistItem
                Dim _itemproperties As PlaylistItemProperties = Me._itemproperties(CStr(i))
                ' Populate ID
                _playlistitem.DBID = _itemproperties.dbid
                ' Populate Playlist
                _playlistitem.PlaylistID = Playlist.DBID
                ' Populate sequence
                _playlistitem.Sequence = i
                _playlistitem.Folder = _itemproperties.Folder
                _playlistitem.FileName = _itemproperties.FileName
                ' Populate Description
                _playlistitem.Description = _itemproperties.Description
                _playlistitem.Expiration = _itemproperties.Expiration
                _returnvalue.Add(_playlistitem)
            Next
            Return _returnvalue
        End Get
        Set(ByVal value As Collection)
            Me._playlistitems = value
            Me.ListBoxItems.Items.Clear()
            Me._itemproperties = New Collection
            ' _playlistproperties must be assigned before items are set, since each item reads its
            ' Selection to choose the row text.
            If Not Me._playlistitems Is Nothing Then
                For Each _playlistitem As MileLio.Server.PlaylistItem In Me._playlistitems
                    ' Files mode shows the file name and AllFilesInFolder shows the folder.
                    If Me._playlistproperties.Selection = MileLio.Server.PlaylistSelection.Files Then
                        Me.ListBoxItems.Items.Add(_playlistitem.FileName)
                    ElseIf Me._playlistproperties.Selection = MileLio.Server.PlaylistSelection.AllFilesInFolder Then
                        Me.ListBoxItems.Items.Add(_playlistitem.Folder)
                    End If
                    ' The count is read after the row is added, so the first item is keyed "1",
                    ' matching list row 0.
                    Me._itemproperties.Add(New PlaylistItemProperties(_playlistitem), ListBoxItems.Items.Count)
                Next
            End If
            ' Buttons are refreshed for the rebuilt list.
            SetControls()
        End Set
    End Property

    Private Sub ListBoxItems_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles ListBoxItems.ControlAdded
        ' Buttons are refreshed, and the host is told of a change unless a load is in progress.
        SetControls()
        If Not _loading Then
            RaiseEvent Changed()
        End If
    End Sub

    Private Sub ListBoxItems_ControlRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles ListBoxItems.ControlRemoved
        SetControls()
        If Not _loading Then
            RaiseEvent Changed()
        End If
    End Sub
    Private Sub SetControls()
        Me.btnAdd.Enabled = True
        ' Remove needs a selection, Up needs a row above the selection and Down a row below; with
        ' 3 rows and row 2 selected, Up is enabled and Down is not, since 2 is not less than 2.
        Me.btnRemove.Enabled = (Me.ListBoxItems.Items.Count > 0) And (Not Me.ListBoxItems.SelectedIndex = -1)
        Me.btnClear.Enabled = (Me.ListBoxItems.Items.Count > 0)
        Me.AddFileToolStripMenuItem.Enabled = Me.btnAdd.Enabled
        Me.RemoveFileToolStripMenuItem.Enabled = Me.btnRemove.Enabled
        Me.btnUp.Enabled = (Me.ListBoxItems.Items.Count > 1) And (Me.ListBoxItems.SelectedIndex > 0)
        Me.btnDown.Enabled = (Me.ListBoxItems.Items.Count > 1) And (Not Me.ListBoxItems.SelectedIndex = -1) And (Me.ListBoxItems.SelectedIndex < (Me.ListBoxItems.Items.Count - 1))
        Me.MoveUpToolStripMenuItem.Enabled = Me.btnUp.Enabled
        Me.MoveDownToolStripMenuItem.Enabled = Me.btnDown.Enabled
    End Sub
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddItem()
    End Sub
    Private Sub AddItem()
        ' Files mode opens a multi-select file dialog and AllFilesInFolder a folder browser; any
        ' other mode adds nothing and only refreshes the buttons.
        If Me._playlistproperties.Selection = MileLio.Server.PlaylistSelection.Files Then
            Dim _fileDialog As New OpenFileDialog
            Dim i As Integer
            Dim _playlistitemproperties As PlaylistItemProperties = Nothing
            Dim _listboxindex As Integer = -1
            _fileDialog.Multiselect = True
            ' Video playlists offer image, presentation, video and Flash types; any other type
            ' gets audio extensions.
            If Me._playlistproperties.Type = MileLio.Server.PlaylistType.Video Then
                _fileDialog.Filter = "Multimedia files|*.bmp;*.jpg;*.gif;*.png;*.ppt;*.pps;*.pptx;*.pptm;*.avi;" & _
                    "*.wmv;*.mpeg;*.asf;*.wmd;*.mpg;*.divx;*.vob;*asx;*.wax;" & _
                    "*.m3u;*.wvx;*.wmx;*.mid;*.m1v;*.mpa;*.mpe;*.ifo;*.asf;*.wm;*.swf|" & _
                    "Images|*.bmp;*.jpg;*.gif;*.png|" & _
                    "Microsoft PowerPoint presentations|*.ppt;*.pps;*.pptx;*.pptm|" & _
                    "Video files|*.avi;*.wmv;*.mpeg;*.asf;*.wmd;*.mpg;*.divx;*.vob;*asx;*.wax;" & _
                    "*.m3u;*.wvx;*.wmx;*.mid;*.m1v;*.mpa;*.mpe;*.ifo;*.asf;*.wm|" & _
                    "Flash files|*.swf|" & _
                    "All Files|*.*"
            Else
                _fileDialog.Filter = "Music files|*.mp2;*.mp3;*.wav;*.wma|All Files|*.*"
            End If
            ' The dialog starts in the folder of the last row's file when that folder still
            ' exists.
            If Me.ListBoxItems.Items.Count > 0 Then
                ' Set the initial path
                Dim _lastitem As Double = Me.ListBoxItems.Items.Count - 1
                Dim _lastvalue As Object = Me.ListBoxItems.Items(_lastitem)
                If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(_lastvalue)) Then
                    _fileDialog.InitialDirectory = System.IO.Path.GetDirectoryName(_lastvalue)
                End If
            End If
            If _fileDialog.ShowDialog = DialogResult.OK Then
                ' Each chosen file becomes a row plus an entry keyed by the new row count; with 2
                ' rows, adding two files gives keys "3" and "4".
                For i = _fileDialog.FileNames.GetLowerBound(0) To _fileDialog.FileNames.GetUpperBound(0)
                    Me.ListBoxItems.Items.Add(_fileDialog.FileNames(i))
                    Dim _playlistitem As New MileLio.Server.PlaylistItem
                    _playlistitem.FileName = _fileDialog.FileNames(i)
                    ' New items get the last day in Date's range as their expiration.
                    _playlistitem.Expiration = (#12/31/9999#)
                    Dim _thisproperties As New PlaylistItemProperties(_playlistitem)
                    ' Only the first chosen file's entry and row index are kept, so the grid and
                    ' selection land on the first new row, not the last.
                    If _playlistitemproperties Is Nothing Then _playlistitemproperties = _thisproperties
                    If _listboxindex = -1 Then
                        _listboxindex = Me.ListBoxItems.Items.Count - 1
                    End If
                    Me._itemproperties.Add(_thisproperties, Me.ListBoxItems.Items.Count)
                Next
                Me.ParentObject.PropertyGrid1.SelectedObject = _playlistitemproperties
                ' Setting SelectedIndex fires SelectedIndexChanged, which also attaches the
                ' playlist properties to the entry and sets _currentproperties.
                Me.ListBoxItems.SelectedIndex = _listboxindex

                RaiseEvent Changed()
            End If
        ElseIf Me._playlistproperties.Selection = MileLio.Server.PlaylistSelection.AllFilesInFolder Then
            Dim _folderdialog As New FolderBrowserDialog
            _folderdialog.Description = "Select a folder you want to use."
            If Me.ListBoxItems.Items.Count > 0 Then
                ' Set the initial path
                Dim _lastitem As Double = Me.ListBoxItems.Items.Count - 1
                Dim _lastvalue As Object = Me.ListBoxItems.Items(_lastitem)
                ' In folder mode, rows hold folder paths, so the last row itself is the starting
                ' folder.
                If System.IO.Directory.Exists(_lastvalue) Then
                    _folderdialog.SelectedPath = _lastvalue
                End If
            End If
            If _folderdialog.ShowDialog = DialogResult.OK Then
                Me.ListBoxItems.Items.Add(_folderdialog.SelectedPath)
                Dim _playlistitem As New MileLio.Server.PlaylistItem
                _playlistitem.Folder = _folderdialog.SelectedPath
                _playlistitem.Expiration = (#12/31/9999#)
                Dim _thisproperties As New PlaylistItemProperties(_playlistitem)
                Me._itemproperties.Add(_thisproperties, Me.ListBoxItems.Items.Count)
                Me.ParentObject.PropertyGrid1.SelectedObject = _thisproperties
                Me.ListBoxItems.SelectedIndex = Me.ListBoxItems.Items.Count - 1

                RaiseEvent Changed()
            End If
        End If
        SetControls()
    End Sub
    ''' <summary>
    ''' Raised by the entry in _currentproperties, the one shown in the grid; its new file name or
    ''' folder replaces the text of the row at _currentitemindex.
    ''' </summary>
    Private Sub _currentproperties_Changed() Handles _currentproperties.Changed
        If Me._playlistproperties.Selection = MileLio.Server.PlaylistSelection.Files Then
            Me.ListBoxItems.Items(Me._currentitemindex) = Me._currentproperties.FileName
        ElseIf Me._playlistproperties.Selection = MileLio.Server.PlaylistSelection.AllFilesInFolder Then
            Me.ListBoxItems.Items(Me._currentitemindex) = Me._currentproperties.Folder
        End If
        If Not _loading Then RaiseEvent Changed()
        SetControls()
    End Sub
    Private Sub ListBoxItems_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBoxItems.MouseDown
        ' The row under the pointer is selected on any button press, so a right-click picks the
        ' row the context menu acts on; empty space gives -1 and clears the selection.
        Me.ListBoxItems.SelectedIndex = Me.ListBoxItems.IndexFromPoint(e.X, e.Y)
    End Sub
    Private Sub ListBoxItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxItems.SelectedIndexChanged
        Me._currentitemindex = Me.ListBoxItems.SelectedIndex
        If Not Me.ListBoxItems.SelectedIndex = -1 Then
            ' The zero-based index is converted to the 1-based key, and the playlist properties
            ' are attached each time a row is selected.
            Me._currentproperties = Me._itemproperties(CStr(_currentitemindex + 1))
            Me._currentproperties.PlaylistProperties = Me._playlistproperties
            Me.ParentObject.PropertyGrid1.SelectedObject = Me._currentproperties
        Else
            Me._currentproperties = Nothing
            Me.ParentObject.PropertyGrid1.SelectedObject = Nothing
        End If
        SetControls()
    End Sub

    Private Sub PlaylistDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' A click on the control asks the host to show the playlist's properties.
        RaiseEvent ShowProperties()
    End Sub

    Private Sub PlaylistDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the initial button state.
        SetControls()
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        MoveDown()
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        MoveUp()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        RemoveItem()
    End Sub
    Private Sub RemoveItem()
        ' Assumes a row is selected; SetControls disables Remove otherwise.
        Dim _index As Double = Me.ListBoxItems.SelectedIndex
        Dim _value As Object = Me.ListBoxItems.Items(_index)
        Me.ListBoxItems.Items.RemoveAt(_index)
        ' The entry is removed, then every later key shifts down by one; with keys "1" to "4" and
        ' row 1 removed, key "2" goes, Count becomes 3, and the loop moves "3" to "2" and "4" to
        ' "3". Each Add reuses a key freed by an earlier Remove, so no key is added twice.
        Me._itemproperties.Remove(CStr(_index + 1))
        For i As Integer = CInt(_index + 1) To Me._itemproperties.Count
            Me._itemproperties.Add(Me._itemproperties(CStr(i + 1)), CStr(i))
            Me._itemproperties.Remove(CStr(i + 1))
        Next
        ' The same position stays selected when a row still sits there, otherwise the new last
        ' row; removing row 3 of 4 leaves 3 rows and selects row 2.
        If Me.ListBoxItems.Items.Count > 0 Then
            ' Set the correct selectedindex
            If _index < Me.ListBoxItems.Items.Count - 1 Then
                Me.ListBoxItems.SelectedIndex = _index
            Else
                Me.ListBoxItems.SelectedIndex = Me.ListBoxItems.Items.Count - 1
            End If
        End If

        SetControls()
        ' Changed is raised even during a load.
        RaiseEvent Changed()
    End Sub

    Private Sub AddFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFileToolStripMenuItem.Click
        AddItem()
    End Sub

    Private Sub RemoveFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFileToolStripMenuItem.Click
        RemoveItem()
    End Sub
    Private Sub MoveUp()
        ' The index is captured before the list is edited because the selection handler rewrites
        ' _currentitemindex as rows move; it must be above 0, as SetControls ensures for Up.
        Dim _index As Double = _currentitemindex
        Dim _value As Object = Me.ListBoxItems.Items(_index)
        ' For zero-based row k, key CStr(k) is the row above and CStr(k + 1) the selected row, and
        ' the two swap keys below; for row 2, keys "2" and "3" swap and the row moves to position
        ' 1.
        Dim _currentvalue As PlaylistItemProperties = Me._itemproperties(CStr(_index))
        Dim _nextvalue As PlaylistItemProperties = Me._itemproperties(CStr(_index + 1))
        Me.ListBoxItems.Items.RemoveAt(_index)
        Me.ListBoxItems.Items.Insert(_index - 1, _value)
        Me._itemproperties.Remove(CStr(_index))
        Me._itemproperties.Remove(CStr(_index + 1))
        Me._itemproperties.Add(_nextvalue, CStr(_index))
        Me._itemproperties.Add(_currentvalue, CStr(_index + 1))
        ' Reselecting fires SelectedIndexChanged, which shows the moved entry under its new key.
        Me.ListBoxItems.SelectedIndex = _index - 1

        SetControls()
        RaiseEvent Changed()
    End Sub
    Private Sub MoveDown()
        ' Like MoveUp, this assumes a row exists below the selection, which SetControls ensures
        ' for Down.
        Dim _index As Double = _currentitemindex
        Dim _value As Object = Me.ListBoxItems.Items(_index)
        ' Key CStr(k + 1) is the selected row and CStr(k + 2) the row below; for row 0, keys "1"
        ' and "2" swap and the row moves to position 1.
        Dim _currentvalue As PlaylistItemProperties = Me._itemproperties(CStr(_index + 1))
        Dim _nextvalue As PlaylistItemProperties = Me._itemproperties(CStr(_index + 2))
        Me.ListBoxItems.Items.RemoveAt(_index)
        Me.ListBoxItems.Items.Insert(_index + 1, _value)
        Me._itemproperties.Remove(CStr(_index + 1))
        Me._itemproperties.Remove(CStr(_index + 2))
        Me._itemproperties.Add(_nextvalue, CStr(_index + 1))
        Me._itemproperties.Add(_currentvalue, CStr(_index + 2))
        Me.ListBoxItems.SelectedIndex = _index + 1

        SetControls()
        RaiseEvent Changed()
    End Sub

    Private Sub MoveUpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUpToolStripMenuItem.Click
        MoveUp()
    End Sub

    Private Sub MoveDownToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDownToolStripMenuItem.Click
        MoveDown()
    End Sub


    Private Sub PlayListPropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayListPropertiesToolStripMenuItem.Click
        RaiseEvent ShowProperties()
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Both stores are emptied together, so keys restart at "1" on the next add.
        Me.ListBoxItems.Items.Clear()
        Me._itemproperties.Clear()
        SetControls()
        ' an emptied list is a change to save, as a removed item is
        RaiseEvent Changed()
    End Sub

    Private Sub ContextMenuStripFiles_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripFiles.Opening
        ' The menu is relabeled to match what AddItem and RemoveItem act on in the current mode.
        Select Case Me._playlistproperties.Selection
            Case MileLio.Server.PlaylistSelection.Files
                Me.AddFileToolStripMenuItem.Text = "Add file"
                Me.RemoveFileToolStripMenuItem.Text = "Remove file"
            Case MileLio.Server.PlaylistSelection.AllFilesInFolder
                Me.AddFileToolStripMenuItem.Text = "Add folder"
                Me.RemoveFileToolStripMenuItem.Text = "Remove folder"
        End Select
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Saving is handed to the parent form.
        Me.ParentObject.ControlMainSaveSelectedTab()
    End Sub
End Class
