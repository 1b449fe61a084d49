''' <summary>
''' Shows a group's players as names in a checked list, switches between the players and playlists
''' panels from a menu, and edits the assignments held in ParentTab's properties in a modal
''' AssignmentEditor. Ticking a player raises Changed unless a load is in progress. Code that checks
''' items itself should therefore call BeginLoad first and EndLoad afterwards.
''' </summary>
Public Class GroupDetails
    Public Event Changed()
    Public ParentTab As GroupTab
    Public _players As Collection
    ''' <summary>
    ''' While True, ItemCheck events are ignored, so checks set from code do not raise Changed.
    ''' </summary>
    Dim _loading As Boolean
    Public ParentObject As frmMain

    Public Sub BeginLoad()
        _loading = True
    End Sub

    Public Sub EndLoad()
        _loading = False
    End Sub

    Public Property Players() As Collection
        Get
            Return _players
        End Get
        Set(ByVal value As Collection)
            ' The list is rebuilt from the collection in order, so list position 0 holds the
            ' Collection's item 1. The value must not be Nothing, because the loop enumerates it.
            _players = value
            CheckedListBoxPlayers.Items.Clear()
            For Each pp As Server.Player In _players
                CheckedListBoxPlayers.Items.Add(pp.Name)
            Next
        End Set
    End Property

    Private Sub CheckedListBoxPlayers_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBoxPlayers.ItemCheck
        ' ItemCheck fires before the check state changes, so Changed handlers that read
        ' CheckedItems still see the previous state.
        If _loading Then Exit Sub
        RaiseEvent Changed()
    End Sub

    Private Sub ToolStripMenuItemPlayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPlayers.Click
        ' Hiding each Panel that is a direct child and then showing the chosen one makes the menu
        ' act as a page switch.
        For Each obj In Me.Controls
            If TypeOf obj Is Panel Then
                Dim p As Panel = obj
                p.Visible = False
            End If
        Next
        PanelPlayers.Visible = True
    End Sub
    Private Sub ToolStripMenuItemPlayLists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPlayLists.Click
        For Each obj In Me.Controls
            If TypeOf obj Is Panel Then
                Dim p As Panel = obj
                p.Visible = False
            End If
        Next
        PanelPlaylists.Visible = True
    End Sub

    Private Sub ToolStripMenuItemAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAssignments.Click
        Try

            Using f As New AssignmentEditor
                f.Group = ParentTab.Group
                f.Playlists = ParentTab.Playlists
                f.Tickers = ParentTab.Tickers
                f._fmain = ParentObject
                f._CanSave = False
                f.Assignments = ParentTab._properties.Assignments
                ' Cancel, or OK with nothing changed, leaves the tab's assignments untouched.
                If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    If f.Changed Then
                        ' The flag must be set before assigning, because the Assignments setter
                        ' raises Changed only while it is True.
                        ParentTab._properties.AssignmentsChanged = True
                        ParentTab._properties.Assignments = f.Assignments
                    End If
                End If
            End Using
        Catch ex As Exception
            ' Any exception from building or showing the dialog is reported in a message box
            ' instead of leaving the click handler.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, modProductInfo.ccProgramName)
        End Try
    End Sub
End Class
