''' <summary>
''' Hosts the editor for one group inside a tab page. A GroupProperties object is shown in the main
''' form's property grid, and a GroupDetails control lists players with check boxes. Group must be
''' set before Tickers, Playlists or Assignments, because those setters only pass values on when the
''' properties object exists. Players creates and docks the details control the first time it is
''' assigned. Change events from either part set Modified, which puts an asterisk in the tab caption
''' and drives the main form's save commands. Save sends the group, its checked players and, when
''' flagged, its assignments to the server, then clears Modified.
''' </summary>
Public Class GroupTab
    Inherits TabPage

    Public Server As MileLio.Server
    Public ParentObject As frmMain
    Private _Group As MileLio.Server.Group
    Private _playlists As Collection
    Private _tickers As Microsoft.VisualBasic.Collection
    Private _Assignments As Microsoft.VisualBasic.Collection

    Public WithEvents _properties As GroupProperties
    Private WithEvents _details As GroupDetails

    Public Property Group() As MileLio.Server.Group
        Get
            ' Edits made in the property grid live in _properties, so the getter copies name and
            ' description back before returning; callers such as Save therefore get the current
            ' values.
            _Group.Name = _properties.Name
            _Group.Description = _properties.Description

            Return _Group
        End Get
        Set(ByVal value As MileLio.Server.Group)
            _Group = value
            Me.Text = "Group " & value.Name
            ' A new properties object is built for every group assigned, so Tickers, Playlists or
            ' Assignments passed to an earlier one are not carried over.
            _properties = New GroupProperties(_Group)
        End Set
    End Property

    Public Property Players() As Microsoft.VisualBasic.Collection
        Get
            Return _details.Players

        End Get
        Set(ByVal value As Microsoft.VisualBasic.Collection)

            ' The details control is created, docked to fill the tab and linked to this tab and
            ' the main form only on the first assignment; later assignments just replace its
            ' player list.
            Dim newTab As Boolean = False
            If _details Is Nothing Then
                newTab = True
                _details = New GroupDetails
                _details.Left = 0
                _details.Top = 0
                _details.Dock = DockStyle.Fill
                _details.ParentTab = Me
                _details.ParentObject = ParentObject


            End If
            _details.Players = value

            If newTab Then Me.Controls.Add(_details)
        End Set
    End Property
    Public Property Tickers() As Microsoft.VisualBasic.Collection
        Get
            Return _tickers
        End Get
        Set(ByVal value As Microsoft.VisualBasic.Collection)
            _tickers = value
            If _properties IsNot Nothing Then
                _properties.Tickers = _tickers
            End If
        End Set
    End Property
    Public Property SelectedPlayers() As Microsoft.VisualBasic.Collection
        Get
            Dim ret As Collection

        End Get
        Set(ByVal value As Microsoft.VisualBasic.Collection)
            ' List items are matched against each entry's Player member, and the inner loop stops
            ' at the first match. The collection index runs from 1 and the list box index from 0.
            _details.BeginLoad()
            For x As Integer = 1 To value.Count
                For i As Integer = 0 To _details.CheckedListBoxPlayers.Items.Count - 1
                    If _details.CheckedListBoxPlayers.Items.Item(i) = value.Item(x).Player Then

                        _details.CheckedListBoxPlayers.SetItemChecked(i, True)
                        Exit For
                    End If
                Next

            Next
            _details.EndLoad()
        End Set
    End Property

    Public Sub ShowProperties()
        ParentObject.PropertyGrid1.SelectedObject = _properties

    End Sub
    Private Sub _properties_Changed() Handles _properties.Changed
        Modified = True
    End Sub
    Private _isModified As Boolean = False
    Public Property Modified() As Boolean
        Get
            Return _isModified
        End Get
        Set(ByVal value As Boolean)
            _isModified = value
            ' The caption is rebuilt on every set, even when the value has not changed; for a
            ' group named North, True gives "Group North *".
            If _isModified = False Then
                Me.Text = "Group " & _Group.Name
            Else
                Me.Text = "Group " & _Group.Name & " *"
            End If
            ' The toolbar button always copies the drop-down command, so both save commands follow
            ' the flag.
            ParentObject.DropDownCommandSave.Enabled = _isModified
            ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        End Set
    End Property

    Private Sub _details_Changed() Handles _details.Changed
        Modified = True
    End Sub
    Public Sub Save()
        Try
            Server.EditGroup(_clientid, Group)
            ' Each checked item is added with its own value as the key, so a repeated item raises
            ' an error that the catch block reports.
            Dim coll As Collection = New Collection
            For i As Integer = 0 To _details.CheckedListBoxPlayers.Items.Count - 1
                If _details.CheckedListBoxPlayers.GetItemChecked(i) Then
                    coll.Add(_details.CheckedListBoxPlayers.Items.Item(i), _details.CheckedListBoxPlayers.Items.Item(i))
                End If
            Next
            Server.SaveGroupPlayers(_clientid, Group, coll)

            ' The flag belongs to this tab's properties, and is cleared only after the
            ' assignments are saved.
            If _properties.AssignmentsChanged Then
                Server.SaveAssignments(_clientid, _Group.DBID, 0, _properties.Assignments)
                _properties.AssignmentsChanged = False
            End If

            ' Modified is cleared only when every server call succeeds; on an exception the
            ' message is shown and the tab stays marked as modified.
            Modified = False
        Catch Ex As Exception
            MsgBox(Ex.Message, , ccProgramName)
        End Try
    End Sub
    Public Property Playlists() As Collection
        Get
            Return _playlists
        End Get
        Set(ByVal value As Collection)
            _playlists = value
            If _properties IsNot Nothing Then
                _properties.Playlists = _playlists
            End If
        End Set
    End Property
    Public Property Assignments() As Microsoft.VisualBasic.Collection
        Get
            Return _Assignments
        End Get
        Set(ByVal value As Microsoft.VisualBasic.Collection)
            _Assignments = value
            If _properties IsNot Nothing Then
                _properties.Assignments = _Assignments
            End If
        End Set
    End Property
    Private Sub GroupTab_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' Enter restores the save commands from this tab's flag and Leave disables them, so only
        ' the active group tab controls them.
        ParentObject.DropDownCommandSave.Enabled = _isModified
        ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        ParentObject.DropDownCommandClose.Enabled = True
    End Sub

    Private Sub GroupTab_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ParentObject.DropDownCommandSave.Enabled = False
        ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        ParentObject.DropDownCommandClose.Enabled = False
    End Sub
End Class
