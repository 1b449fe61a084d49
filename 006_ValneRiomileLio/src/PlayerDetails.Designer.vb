<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlayerDetails
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblPlaylistInfo1 = New System.Windows.Forms.Label
        Me.lblPlaylistInfo2 = New System.Windows.Forms.Label
        Me.lblPlaylistInfo3 = New System.Windows.Forms.Label
        Me.PictureBoxThumbnail = New System.Windows.Forms.PictureBox
        Me.lblPlaylistInfo4 = New System.Windows.Forms.Label
        Me.ContextMenuStripMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemAssignments = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripMainSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemThumbnailSize = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemThumbnailSize1x = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemThumbnailSize2x = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemThumbnailSize3x = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripMainActivity = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripMainSpecialsActions = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripMainSynchronizeFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ContextMenuStripMainStartViewer = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripMainStopViewer = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ContextMenuStripMainRestartSoftware = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripMainShutdown = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripMainReboot = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.PictureBoxThumbnail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPlaylistInfo1
        '
        Me.lblPlaylistInfo1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPlaylistInfo1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblPlaylistInfo1.Location = New System.Drawing.Point(5, 186)
        Me.lblPlaylistInfo1.Name = "lblPlaylistInfo1"
        Me.lblPlaylistInfo1.Size = New System.Drawing.Size(233, 17)
        Me.lblPlaylistInfo1.TabIndex = 1
        Me.lblPlaylistInfo1.Visible = False
        '
        'lblPlaylistInfo2
        '
        Me.lblPlaylistInfo2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPlaylistInfo2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblPlaylistInfo2.Location = New System.Drawing.Point(5, 209)
        Me.lblPlaylistInfo2.Name = "lblPlaylistInfo2"
        Me.lblPlaylistInfo2.Size = New System.Drawing.Size(233, 17)
        Me.lblPlaylistInfo2.TabIndex = 2
        Me.lblPlaylistInfo2.Visible = False
        '
        'lblPlaylistInfo3
        '
        Me.lblPlaylistInfo3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPlaylistInfo3.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblPlaylistInfo3.Location = New System.Drawing.Point(5, 232)
        Me.lblPlaylistInfo3.Name = "lblPlaylistInfo3"
        Me.lblPlaylistInfo3.Size = New System.Drawing.Size(233, 17)
        Me.lblPlaylistInfo3.TabIndex = 4
        Me.lblPlaylistInfo3.Visible = False
        '
        'PictureBoxThumbnail
        '
        Me.PictureBoxThumbnail.BackColor = System.Drawing.Color.Black
        Me.PictureBoxThumbnail.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBoxThumbnail.Location = New System.Drawing.Point(5, 5)
        Me.PictureBoxThumbnail.Name = "PictureBoxThumbnail"
        Me.PictureBoxThumbnail.Size = New System.Drawing.Size(233, 173)
        Me.PictureBoxThumbnail.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxThumbnail.TabIndex = 0
        Me.PictureBoxThumbnail.TabStop = False
        '
        'lblPlaylistInfo4
        '
        Me.lblPlaylistInfo4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPlaylistInfo4.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblPlaylistInfo4.Location = New System.Drawing.Point(5, 255)
        Me.lblPlaylistInfo4.Name = "lblPlaylistInfo4"
        Me.lblPlaylistInfo4.Size = New System.Drawing.Size(233, 17)
        Me.lblPlaylistInfo4.TabIndex = 5
        Me.lblPlaylistInfo4.Visible = False
        '
        'ContextMenuStripMain
        '
        Me.ContextMenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemAssignments, Me.ContextMenuStripMainSeparator1, Me.ToolStripMenuItemThumbnailSize, Me.ContextMenuStripMainActivity, Me.ContextMenuStripMainSpecialsActions})
        Me.ContextMenuStripMain.Name = "ContextMenuStripMain"
        Me.ContextMenuStripMain.Size = New System.Drawing.Size(155, 98)
        '
        'ToolStripMenuItemAssignments
        '
        Me.ToolStripMenuItemAssignments.Name = "ToolStripMenuItemAssignments"
        Me.ToolStripMenuItemAssignments.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItemAssignments.Text = "Assignments"
        '
        'ContextMenuStripMainSeparator1
        '
        Me.ContextMenuStripMainSeparator1.Name = "ContextMenuStripMainSeparator1"
        Me.ContextMenuStripMainSeparator1.Size = New System.Drawing.Size(151, 6)
        '
        'ToolStripMenuItemThumbnailSize
        '
        Me.ToolStripMenuItemThumbnailSize.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemThumbnailSize1x, Me.ToolStripMenuItemThumbnailSize2x, Me.ToolStripMenuItemThumbnailSize3x})
        Me.ToolStripMenuItemThumbnailSize.Name = "ToolStripMenuItemThumbnailSize"
        Me.ToolStripMenuItemThumbnailSize.Size = New System.Drawing.Size(154, 22)
        Me.ToolStripMenuItemThumbnailSize.Text = "Thumbnail size"
        '
        'ToolStripMenuItemThumbnailSize1x
        '
        Me.ToolStripMenuItemThumbnailSize1x.Name = "ToolStripMenuItemThumbnailSize1x"
        Me.ToolStripMenuItemThumbnailSize1x.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripMenuItemThumbnailSize1x.Text = "1x"
        '
        'ToolStripMenuItemThumbnailSize2x
        '
        Me.ToolStripMenuItemThumbnailSize2x.Name = "ToolStripMenuItemThumbnailSize2x"
        Me.ToolStripMenuItemThumbnailSize2x.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripMenuItemThumbnailSize2x.Text = "2x"
        '
        'ToolStripMenuItemThumbnailSize3x
        '
        Me.ToolStripMenuItemThumbnailSize3x.Name = "ToolStripMenuItemThumbnailSize3x"
        Me.ToolStripMenuItemThumbnailSize3x.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripMenuItemThumbnailSize3x.Text = "3x"
        '
        'ContextMenuStripMainActivity
        '
        Me.ContextMenuStripMainActivity.Name = "ContextMenuStripMainActivity"
        Me.ContextMenuStripMainActivity.Size = New System.Drawing.Size(154, 22)
        Me.ContextMenuStripMainActivity.Text = "View activity"
        '
        'ContextMenuStripMainSpecialsActions
        '
        Me.ContextMenuStripMainSpecialsActions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextMenuStripMainSynchronizeFolder, Me.ToolStripSeparator1, Me.ContextMenuStripMainStartViewer, Me.ContextMenuStripMainStopViewer, Me.ToolStripSeparator2, Me.ContextMenuStripMainRestartSoftware, Me.ContextMenuStripMainShutdown, Me.ContextMenuStripMainReboot})
        Me.ContextMenuStripMainSpecialsActions.Name = "ContextMenuStripMainSpecialsActions"
        Me.ContextMenuStripMainSpecialsActions.Size = New System.Drawing.Size(154, 22)
        Me.ContextMenuStripMainSpecialsActions.Text = "Special actions"
        '
        'ContextMenuStripMainSynchronizeFolder
        '
        Me.ContextMenuStripMainSynchronizeFolder.Enabled = False
        Me.ContextMenuStripMainSynchronizeFolder.Name = "ContextMenuStripMainSynchronizeFolder"
        Me.ContextMenuStripMainSynchronizeFolder.Size = New System.Drawing.Size(172, 22)
        Me.ContextMenuStripMainSynchronizeFolder.Text = "Synchronize folder"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(169, 6)
        '
        'ContextMenuStripMainStartViewer
        '
        Me.ContextMenuStripMainStartViewer.Enabled = False
        Me.ContextMenuStripMainStartViewer.Name = "ContextMenuStripMainStartViewer"
        Me.ContextMenuStripMainStartViewer.Size = New System.Drawing.Size(172, 22)
        Me.ContextMenuStripMainStartViewer.Text = "Start viewer"
        '
        'ContextMenuStripMainStopViewer
        '
        Me.ContextMenuStripMainStopViewer.Enabled = False
        Me.ContextMenuStripMainStopViewer.Name = "ContextMenuStripMainStopViewer"
        Me.ContextMenuStripMainStopViewer.Size = New System.Drawing.Size(172, 22)
        Me.ContextMenuStripMainStopViewer.Text = "Stop viewer"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(169, 6)
        '
        'ContextMenuStripMainRestartSoftware
        '
        Me.ContextMenuStripMainRestartSoftware.Enabled = False
        Me.ContextMenuStripMainRestartSoftware.Name = "ContextMenuStripMainRestartSoftware"
        Me.ContextMenuStripMainRestartSoftware.Size = New System.Drawing.Size(172, 22)
        Me.ContextMenuStripMainRestartSoftware.Text = "Restart software"
        '
        'ContextMenuStripMainShutdown
        '
        Me.ContextMenuStripMainShutdown.Enabled = False
        Me.ContextMenuStripMainShutdown.Name = "ContextMenuStripMainShutdown"
        Me.ContextMenuStripMainShutdown.Size = New System.Drawing.Size(172, 22)
        Me.ContextMenuStripMainShutdown.Text = "Shutdown"
        '
        'ContextMenuStripMainReboot
        '
        Me.ContextMenuStripMainReboot.Enabled = False
        Me.ContextMenuStripMainReboot.Name = "ContextMenuStripMainReboot"
        Me.ContextMenuStripMainReboot.Size = New System.Drawing.Size(172, 22)
        Me.ContextMenuStripMainReboot.Text = "Reboot"
        '
        'PlayerDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ContextMenuStrip = Me.ContextMenuStripMain
        Me.Controls.Add(Me.lblPlaylistInfo4)
        Me.Controls.Add(Me.lblPlaylistInfo3)
        Me.Controls.Add(Me.lblPlaylistInfo2)
        Me.Controls.Add(Me.lblPlaylistInfo1)
        Me.Controls.Add(Me.PictureBoxThumbnail)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Name = "PlayerDetails"
        Me.Size = New System.Drawing.Size(244, 284)
        CType(Me.PictureBoxThumbnail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBoxThumbnail As System.Windows.Forms.PictureBox
    Friend WithEvents lblPlaylistInfo1 As System.Windows.Forms.Label
    Friend WithEvents lblPlaylistInfo2 As System.Windows.Forms.Label
    Friend WithEvents lblPlaylistInfo3 As System.Windows.Forms.Label
    Friend WithEvents lblPlaylistInfo4 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStripMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemAssignments As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMainSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemThumbnailSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemThumbnailSize1x As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemThumbnailSize2x As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemThumbnailSize3x As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMainActivity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMainSpecialsActions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMainRestartSoftware As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMainShutdown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMainReboot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMainSynchronizeFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMainStartViewer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMainStopViewer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

End Class
