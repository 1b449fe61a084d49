' A panel for one player inside a player tab. On load it clears its three playlist labels. It
' opens a modal editor for the player's assignments and writes accepted edits back into the owning
' tab's properties. Context menu commands (logging, restart, shutdown, reboot, folder sync, viewer
' start and stop) go to the main form by player name. ParentObject, ParentTab and Player must be
' set before the menu handlers run, and IsAlive decides which remote commands the menu enables
' when it opens.
Imports System.ComponentModel

Public Class PlayerDetails

    Private Sub PlayerDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clears the designer text so all three playlist labels start blank.
        lblPlaylistInfo1.Text = ""
        lblPlaylistInfo2.Text = ""
        lblPlaylistInfo3.Text = ""
    End Sub

    Private Sub ContextMenuStripMainClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ParentTab.Modified Then
            ' Yes saves and then closes, No closes without saving, and Cancel exits before the tab
            ' is removed, so the tab stays open.
            Select Case MsgBox("Do you want to save the changes?", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, ccProgramName)
                Case MsgBoxResult.Yes
                    Save()
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        ' Reached when the tab was unmodified or the user chose Yes or No; removing the page from
        ' the main form's tab control closes it.
        ParentObject.TabControlMain.TabPages.Remove(ParentTab)

    End Sub

    Private Sub ContextMenuStripMainSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Save()

    End Sub

    ''' <summary>
    ''' Saving goes through the owning tab, so persistence lives there rather than in this panel.
    ''' </summary>
    Private Sub Save()
        ParentTab.Save()
    End Sub

    Public Event Changed()
    Public Event ShowProperties()
    Public ParentObject As frmMain
    Public ParentTab As PlayerTab
    Public Player As Server.Player
    ''' <summary>
    ''' Starts False, so until the owner marks the player alive, the context menu disables every
    ''' remote command.
    ''' </summary>
    Public IsAlive As Boolean = False

    Private Sub ToolStripMenuItemAssignments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAssignments.Click

        Try
            ' Using disposes the dialog once it closes, including when an exception jumps to the
            ' Catch below.
            Using frmAssignments As New AssignmentEditor
                frmAssignments.Player = Player
                frmAssignments.Playlists = ParentTab.Playlists
                ' The tab's current assignments are handed in and replaced only on OK with Changed
                ' set, so Cancel, or OK without edits, leaves the tab's assignments untouched.
                frmAssignments.Assignments = ParentTab._properties.Assignments
                frmAssignments.Tickers = ParentTab.Tickers

                frmAssignments._fmain = ParentObject

                If frmAssignments.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    If frmAssignments.Changed Then
                        ' The change flag is set on the tab's properties before the edited list
                        ' replaces the old one.
                        ParentTab._properties.AssignmentsChanged = True
                        ParentTab._properties.Assignments = frmAssignments.Assignments
                    End If

                End If
            End Using
        Catch ex As Exception
            ' Any failure while building or showing the editor is shown as a message instead of
            ' escaping the click handler.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ccProgramName)
        End Try
    End Sub

    Private WithEvents _currentproperties As PlayerProperties

    Private Sub ToolStripMenuItemThumbnailSize1x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemThumbnailSize1x.Click
        ' The size lives on the main form, so the Opening handler below reads it back to set the
        ' check marks.
        ParentObject.ThumbnailPlayerSize = 1
    End Sub

    Private Sub ToolStripMenuItemThumbnailSize2x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemThumbnailSize2x.Click
        ParentObject.ThumbnailPlayerSize = 2
    End Sub

    Private Sub ToolStripMenuItemThumbnailSize3x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemThumbnailSize3x.Click
        ParentObject.ThumbnailPlayerSize = 3
    End Sub


    Private Sub ContextMenuStripMainActivity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStripMainActivity.Click
        ParentObject.OpenPlayerLogging(Player.Name)
    End Sub

    Private Sub ContextMenuStripMainRestartSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStripMainRestartSoftware.Click
        ParentObject.RestartSoftware(Player.Name)
    End Sub

    Private Sub ContextMenuStripMainShutdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStripMainShutdown.Click
        ParentObject.ShutdownPlayer(Player.Name)
    End Sub

    Private Sub ContextMenuStripMainReboot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStripMainReboot.Click
        ParentObject.RebootPlayer(Player.Name)
    End Sub

    Private Sub ContextMenuStripMainSynchronizeFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStripMainSynchronizeFolder.Click
        ParentObject.SynchronizeFolder(Player.Name)
    End Sub


    Private Sub ContextMenuStripMain_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripMain.Opening
        If IsAlive Then
            ContextMenuStripMainReboot.Enabled = True
            ContextMenuStripMainStartViewer.Enabled = True
            ContextMenuStripMainStopViewer.Enabled = True
            ContextMenuStripMainRestartSoftware.Enabled = True
            ContextMenuStripMainShutdown.Enabled = True
            ' Even for a live player, folder sync is enabled only when the player's
            ' FolderSynchronization is on.
            ContextMenuStripMainSynchronizeFolder.Enabled = Player.FolderSynchronization
        Else
            ContextMenuStripMainReboot.Enabled = False
            ContextMenuStripMainStartViewer.Enabled = False
            ContextMenuStripMainStopViewer.Enabled = False
            ContextMenuStripMainRestartSoftware.Enabled = False
            ContextMenuStripMainShutdown.Enabled = False
            ContextMenuStripMainSynchronizeFolder.Enabled = False
        End If

        With ParentObject
            ' Exactly one size item ends up checked for 1, 2 or 3; any other value matches no case
            ' and leaves the previous check marks as they were.
            Select Case .ThumbnailPlayerSize
                Case 1
                    ToolStripMenuItemThumbnailSize1x.Checked = True
                    ToolStripMenuItemThumbnailSize2x.Checked = False
                    ToolStripMenuItemThumbnailSize3x.Checked = False
                Case 2
                    ToolStripMenuItemThumbnailSize1x.Checked = False
                    ToolStripMenuItemThumbnailSize2x.Checked = True
                    ToolStripMenuItemThumbnailSize3x.Checked = False
                Case 3
                    ToolStripMenuItemThumbnailSize1x.Checked = False
                    ToolStripMenuItemThumbnailSize2x.Checked = False
                    ToolStripMenuItemThumbnailSize3x.Checked = True
            End Select
        End With
    End Sub

    Private Sub ContextMenuStripMainStartViewer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStripMainStartViewer.Click
        ParentObject.StartViewer(Player.Name)
    End Sub

    Private Sub ContextMenuStripMainStopViewer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStripMainStopViewer.Click
        ParentObject.StopViewer(Player.Name)
    End Sub

    Private Sub PictureBoxThumbnail_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxThumbnail.DoubleClick
        ' Double-clicking the thumbnail opens the same assignment editor; that handler ignores
        ' sender and e, so Nothing is passed for both.
        ToolStripMenuItemAssignments_Click(Nothing, Nothing)
    End Sub
End Class
