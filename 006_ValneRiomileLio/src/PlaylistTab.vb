''' <summary>
''' A tab page that hosts one server playlist. The Playlist setter builds a PlaylistProperties
''' object, and the PlaylistItems setter builds a PlaylistDetails control that is linked to it, so
''' Playlist must be set before PlaylistItems. Changed events from both objects set Modified, which
''' adds an asterisk to the caption and enables the save commands on ParentObject. Save writes the
''' playlist and its items to Server, reloads the items, and clears Modified.
''' </summary>
Public Class PlaylistTab
    Inherits TabPage

    Public Server As ValneRio.MileLio.Server
    Private _Playlist As ValneRio.MileLio.Server.Playlist
    Private WithEvents _properties As PlaylistProperties
    Private WithEvents _details As PlaylistDetails
    Private _isModified As Boolean = False
    Private _ModifiedWarningShown As Boolean = False
    Public ParentObject As frmMain

    Public Property Playlist() As ValneRio.MileLio.Server.Playlist
        Get
            _Playlist.Name = _properties.Name
            _Playlist.Description = _properties.Description
            _Playlist.Type = _properties.Type
            _Playlist.Selection = _properties.Selection
            _Playlist.FolderFiles = _properties.FolderFiles
            _Playlist.CopyLocal = _properties.CopyLocal
            _Playlist.Randomize = _properties.Randomize
            _Playlist.AdvanceTime = _properties.AdvanceTime
            Return _Playlist
        End Get

        Set(ByVal value As ValneRio.MileLio.Server.Playlist)
            _Playlist = value
            Text = "Playlist " & value.Name
            _properties = New PlaylistProperties(_Playlist)
        End Set
    End Property

    Public Property PlaylistItems As Collection
        Get
            Return _details.PlaylistItems
        End Get
        Set(ByVal value As Collection)
            _details = New PlaylistDetails
            _details.ParentObject = ParentObject
            _details.Left = 0
            _details.Top = 0
            _details.Dock = DockStyle.Fill

            _details._playlistproperties = _properties
            _details.PlaylistItems = value
            _details.Playlist = _Playlist
            If _properties IsNot Nothing Then _properties.PlaylistDetails = _details

            Controls.Add(_details)
        End Set
    End Property

    Public Sub ShowProperties()
        ParentObject.PropertyGrid1.SelectedObject = _properties
    End Sub

    Private Sub _properties_Changed() Handles _properties.Changed
        Modified = True
    End Sub
    Public Property Modified() As Boolean
        Get
            Return _isModified
        End Get
        Set(ByVal value As Boolean)
            _isModified = value
            If _isModified = False Then
                Text = "Playlist " & _Playlist.Name
            Else
                Text = "Playlist " & _Playlist.Name & " *"
                If ((_ModifiedWarningShown = False) And (_ShowWarningPlaylistModified)) Then
                    Using frm As New frmWarningPlaylistModified
                        _ModifiedWarningShown = True
                        frm.ShowDialog()
                        If frm.chbDoNotShow.Checked Then _ShowWarningPlaylistModified = False
                    End Using
                End If

            End If
            ParentObject.DropDownCommandSave.Enabled = _isModified
            ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
            _details.btnSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        End Set
    End Property

    Public Sub Save()
        Try
            'Save the playlist
            Server.EditPlaylist(_clientid, Playlist)

            'Save the playlist items
            Server.SavePlaylistItems(_clientid, Playlist, _details.PlaylistItems)

            If _details.PlaylistItems.Count = 0 Then
                MsgBox("This playlist contains no files nor folders.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, ccProgramName)
            End If

            'Refresh
            Dim items As Collection = Server.PlaylistItems(_clientid, Playlist.DBID, False)
            _details.PlaylistItems = items

            Modified = False

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    Private Sub _details_Changed() Handles _details.Changed
        Modified = True
    End Sub

    Private Sub _details_ShowProperties() Handles _details.ShowProperties
        ShowProperties()
    End Sub

    Private Sub _properties_ClearItemList() Handles _properties.ClearItemList
        _details.PlaylistItems = Nothing
    End Sub

    Private Sub PlaylistTab_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ParentObject.DropDownCommandSave.Enabled = _isModified
        ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        ParentObject.DropDownCommandClose.Enabled = True
    End Sub

    Private Sub PlaylistTab_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ParentObject.DropDownCommandSave.Enabled = False
        ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        ParentObject.DropDownCommandClose.Enabled = False
    End Sub

    Private Sub PlaylistTab_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
    End Sub
End Class
