<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlayerThumbnail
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
        Me.components = New System.ComponentModel.Container()
        Me.lblComputerName = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAssignments = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemThumbnailSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemSize1x = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemSize2x = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemSize3x = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemSize4x = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemSize5x = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoggingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpecialActionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SynchronizeFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.StartViewerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopViewerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.RestartSoftwareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShutdownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RebootToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbVolume = New Janus.Windows.EditControls.UITrackBar()
        Me.tmrControls = New System.Windows.Forms.Timer(Me.components)
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.pbAssignments = New System.Windows.Forms.PictureBox()
        Me.pbSoundEnabled = New System.Windows.Forms.PictureBox()
        Me.pbThumbnail = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.pbAssignments, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbSoundEnabled, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbThumbnail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblComputerName
        '
        Me.lblComputerName.AutoSize = True
        Me.lblComputerName.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lblComputerName.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblComputerName.Location = New System.Drawing.Point(0, 0)
        Me.lblComputerName.Name = "lblComputerName"
        Me.lblComputerName.Size = New System.Drawing.Size(53, 20)
        Me.lblComputerName.TabIndex = 0
        Me.lblComputerName.Text = "Label1"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.ToolStripMenuItemAssignments, Me.ToolStripSeparator1, Me.ToolStripMenuItemThumbnailSize, Me.LoggingToolStripMenuItem, Me.SpecialActionsToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(178, 130)
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(177, 24)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'ToolStripMenuItemAssignments
        '
        Me.ToolStripMenuItemAssignments.Name = "ToolStripMenuItemAssignments"
        Me.ToolStripMenuItemAssignments.Size = New System.Drawing.Size(177, 24)
        Me.ToolStripMenuItemAssignments.Text = "Assignments"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(174, 6)
        '
        'ToolStripMenuItemThumbnailSize
        '
        Me.ToolStripMenuItemThumbnailSize.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemSize1x, Me.ToolStripMenuItemSize2x, Me.ToolStripMenuItemSize3x, Me.ToolStripMenuItemSize4x, Me.ToolStripMenuItemSize5x})
        Me.ToolStripMenuItemThumbnailSize.Name = "ToolStripMenuItemThumbnailSize"
        Me.ToolStripMenuItemThumbnailSize.Size = New System.Drawing.Size(177, 24)
        Me.ToolStripMenuItemThumbnailSize.Text = "Thumbnail size"
        '
        'ToolStripMenuItemSize1x
        '
        Me.ToolStripMenuItemSize1x.Name = "ToolStripMenuItemSize1x"
        Me.ToolStripMenuItemSize1x.Size = New System.Drawing.Size(93, 24)
        Me.ToolStripMenuItemSize1x.Text = "1x"
        '
        'ToolStripMenuItemSize2x
        '
        Me.ToolStripMenuItemSize2x.Name = "ToolStripMenuItemSize2x"
        Me.ToolStripMenuItemSize2x.Size = New System.Drawing.Size(93, 24)
        Me.ToolStripMenuItemSize2x.Text = "2x"
        '
        'ToolStripMenuItemSize3x
        '
        Me.ToolStripMenuItemSize3x.Name = "ToolStripMenuItemSize3x"
        Me.ToolStripMenuItemSize3x.Size = New System.Drawing.Size(93, 24)
        Me.ToolStripMenuItemSize3x.Text = "3x"
        '
        'ToolStripMenuItemSize4x
        '
        Me.ToolStripMenuItemSize4x.Name = "ToolStripMenuItemSize4x"
        Me.ToolStripMenuItemSize4x.Size = New System.Drawing.Size(93, 24)
        Me.ToolStripMenuItemSize4x.Text = "4x"
        '
        'ToolStripMenuItemSize5x
        '
        Me.ToolStripMenuItemSize5x.Name = "ToolStripMenuItemSize5x"
        Me.ToolStripMenuItemSize5x.Size = New System.Drawing.Size(93, 24)
        Me.ToolStripMenuItemSize5x.Text = "5x"
        '
        'LoggingToolStripMenuItem
        '
        Me.LoggingToolStripMenuItem.Name = "LoggingToolStripMenuItem"
        Me.LoggingToolStripMenuItem.Size = New System.Drawing.Size(177, 24)
        Me.LoggingToolStripMenuItem.Text = "View activity"
        '
        'SpecialActionsToolStripMenuItem
        '
        Me.SpecialActionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SynchronizeFolderToolStripMenuItem, Me.ToolStripSeparator2, Me.StartViewerToolStripMenuItem, Me.StopViewerToolStripMenuItem, Me.ToolStripSeparator3, Me.RestartSoftwareToolStripMenuItem, Me.ShutdownToolStripMenuItem, Me.RebootToolStripMenuItem})
        Me.SpecialActionsToolStripMenuItem.Name = "SpecialActionsToolStripMenuItem"
        Me.SpecialActionsToolStripMenuItem.Size = New System.Drawing.Size(177, 24)
        Me.SpecialActionsToolStripMenuItem.Text = "Special actions"
        '
        'SynchronizeFolderToolStripMenuItem
        '
        Me.SynchronizeFolderToolStripMenuItem.Enabled = False
        Me.SynchronizeFolderToolStripMenuItem.Name = "SynchronizeFolderToolStripMenuItem"
        Me.SynchronizeFolderToolStripMenuItem.Size = New System.Drawing.Size(201, 24)
        Me.SynchronizeFolderToolStripMenuItem.Text = "Synchronize folder"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(198, 6)
        '
        'StartViewerToolStripMenuItem
        '
        Me.StartViewerToolStripMenuItem.Enabled = False
        Me.StartViewerToolStripMenuItem.Name = "StartViewerToolStripMenuItem"
        Me.StartViewerToolStripMenuItem.Size = New System.Drawing.Size(201, 24)
        Me.StartViewerToolStripMenuItem.Text = "Start viewer"
        '
        'StopViewerToolStripMenuItem
        '
        Me.StopViewerToolStripMenuItem.Enabled = False
        Me.StopViewerToolStripMenuItem.Name = "StopViewerToolStripMenuItem"
        Me.StopViewerToolStripMenuItem.Size = New System.Drawing.Size(201, 24)
        Me.StopViewerToolStripMenuItem.Text = "Stop viewer"
        Me.StopViewerToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(198, 6)
        '
        'RestartSoftwareToolStripMenuItem
        '
        Me.RestartSoftwareToolStripMenuItem.Enabled = False
        Me.RestartSoftwareToolStripMenuItem.Name = "RestartSoftwareToolStripMenuItem"
        Me.RestartSoftwareToolStripMenuItem.Size = New System.Drawing.Size(201, 24)
        Me.RestartSoftwareToolStripMenuItem.Text = "Restart software"
        '
        'ShutdownToolStripMenuItem
        '
        Me.ShutdownToolStripMenuItem.Enabled = False
        Me.ShutdownToolStripMenuItem.Name = "ShutdownToolStripMenuItem"
        Me.ShutdownToolStripMenuItem.Size = New System.Drawing.Size(201, 24)
        Me.ShutdownToolStripMenuItem.Text = "Shutdown"
        '
        'RebootToolStripMenuItem
        '
        Me.RebootToolStripMenuItem.Enabled = False
        Me.RebootToolStripMenuItem.Name = "RebootToolStripMenuItem"
        Me.RebootToolStripMenuItem.Size = New System.Drawing.Size(201, 24)
        Me.RebootToolStripMenuItem.Text = "Reboot"
        '
        'tbVolume
        '
        Me.tbVolume.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbVolume.BackColor = System.Drawing.Color.Transparent
        Me.tbVolume.Location = New System.Drawing.Point(30, 59)
        Me.tbVolume.Maximum = 100
        Me.tbVolume.Name = "tbVolume"
        Me.tbVolume.Size = New System.Drawing.Size(80, 23)
        Me.tbVolume.TabIndex = 2
        Me.tbVolume.ThumbColor = System.Drawing.SystemColors.Control
        Me.tbVolume.Visible = False
        '
        'tmrControls
        '
        Me.tmrControls.Enabled = True
        '
        'tmrUpdate
        '
        Me.tmrUpdate.Interval = 10
        '
        'pbAssignments
        '
        Me.pbAssignments.BackColor = System.Drawing.Color.Transparent
        Me.pbAssignments.Image = My.Resources.Resources.icardres_dll_mui_I012d_0409
        Me.pbAssignments.Location = New System.Drawing.Point(10, 13)
        Me.pbAssignments.Name = "pbAssignments"
        Me.pbAssignments.Size = New System.Drawing.Size(24, 24)
        Me.pbAssignments.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbAssignments.TabIndex = 4
        Me.pbAssignments.TabStop = False
        '
        'pbSoundEnabled
        '
        Me.pbSoundEnabled.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbSoundEnabled.BackColor = System.Drawing.Color.Transparent
        Me.pbSoundEnabled.Image = My.Resources.Resources.SoundOn2
        Me.pbSoundEnabled.Location = New System.Drawing.Point(10, 58)
        Me.pbSoundEnabled.Name = "pbSoundEnabled"
        Me.pbSoundEnabled.Size = New System.Drawing.Size(24, 24)
        Me.pbSoundEnabled.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbSoundEnabled.TabIndex = 3
        Me.pbSoundEnabled.TabStop = False
        Me.pbSoundEnabled.Visible = False
        '
        'pbThumbnail
        '
        Me.pbThumbnail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbThumbnail.BackColor = System.Drawing.Color.Black
        Me.pbThumbnail.ContextMenuStrip = Me.ContextMenuStrip1
        Me.pbThumbnail.Location = New System.Drawing.Point(5, 20)
        Me.pbThumbnail.Name = "pbThumbnail"
        Me.pbThumbnail.Size = New System.Drawing.Size(117, 87)
        Me.pbThumbnail.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbThumbnail.TabIndex = 1
        Me.pbThumbnail.TabStop = False
        '
        'PlayerThumbnail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Controls.Add(Me.pbSoundEnabled)
        Me.Controls.Add(Me.tbVolume)
        Me.Controls.Add(Me.pbAssignments)
        Me.Controls.Add(Me.pbThumbnail)
        Me.Controls.Add(Me.lblComputerName)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Name = "PlayerThumbnail"
        Me.Size = New System.Drawing.Size(127, 113)
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.pbAssignments, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbSoundEnabled, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbThumbnail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblComputerName As System.Windows.Forms.Label
    Friend WithEvents pbThumbnail As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpecialActionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShutdownToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RebootToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoggingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestartSoftwareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemThumbnailSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemSize1x As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemSize2x As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemSize3x As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemSize4x As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemSize5x As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAssignments As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SynchronizeFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartViewerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopViewerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbVolume As Janus.Windows.EditControls.UITrackBar
    Friend WithEvents pbSoundEnabled As System.Windows.Forms.PictureBox
    Friend WithEvents tmrControls As System.Windows.Forms.Timer
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
    Friend WithEvents pbAssignments As System.Windows.Forms.PictureBox

End Class
